Imports System.IO
Imports System.Runtime.Serialization.Formatters.Soap

''' <summary>
''' the user to serialize / deserialize.
''' </summary>
''' <remarks></remarks>
<Serializable()>
Friend Class SerializableUser
    Private Const SerializationFileName As String = "ServiceUserRSGE.xml"

    Friend Sub New()
        un_id = 0
        s_user_id = 0
        UserName = String.Empty
        Password = String.Empty

        Dim user = Deserialize()
        If user IsNot Nothing Then
            un_id = user.un_id
            s_user_id = user.s_user_id
            UserName = user.UserName
            Password = Common.Crypto.DecryptText(user.Password)
            ' A file written before the password was encrypted holds it as typed.
            If Password = Common.Crypto.BadData Then Password = user.Password
        End If
    End Sub

    Friend Property un_id As Integer

    Friend Property s_user_id As Integer

    Friend Property UserName As String

    Friend Property Password As String

    ''' <summary>
    ''' Serializes this instance, with the password encrypted (Telbebex.Common.Crypto).
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub Serialize()

        Dim stored As SerializableUser = DirectCast(MemberwiseClone(), SerializableUser)
        stored.Password = Common.Crypto.EncryptText(Password)
        Dim inputStream As FileStream = File.Open(SerializationFileName, FileMode.Create)
        Dim serializer As New SoapFormatter()
        serializer.Serialize(inputStream, stored)
        inputStream.Close()
        inputStream.Dispose()
    End Sub

    ''' <summary>
    ''' Deserializes the file and returns the user object
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Deserialize() As SerializableUser
        If Not File.Exists(SerializationFileName) Then
            Return Nothing
        End If

        Dim user As SerializableUser
        Using outputStream As FileStream = File.Open(SerializationFileName, FileMode.Open)
            Dim deserializer As New SoapFormatter()
            user = DirectCast(deserializer.Deserialize(outputStream), SerializableUser)
        End Using

        Return user
    End Function
End Class
