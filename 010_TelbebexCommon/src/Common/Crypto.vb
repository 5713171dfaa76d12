Imports System.Security.Cryptography
Imports System.Text

Namespace Common

    ''' <summary>
    ''' Encrypts the settings the program writes itself (connection settings, user passwords) and reads
    ''' them back. The same text always gives the same cipher text, because callers compare cipher
    ''' texts (a password is looked up in the users table by its encrypted form). Data written by
    ''' anything other than EncryptText does not decrypt.
    ''' </summary>
    Public NotInheritable Class Crypto

        ''' <summary>What DecryptText answers for a text that EncryptText did not write (licence.vb tests for it).</summary>
        Public Const BadData As String = "Bad Data"

        Private Shared ReadOnly s_salt As Byte() = Encoding.ASCII.GetBytes("Telbebex.Common.Crypto")

        Private Sub New()
        End Sub

        ''' <summary>The encrypted form of text, as Base64.</summary>
        Public Shared Function EncryptText(ByVal text As String) As String
            If String.IsNullOrEmpty(text) Then Return String.Empty
            Using algorithm As SymmetricAlgorithm = CreateAlgorithm(), encryptor As ICryptoTransform = algorithm.CreateEncryptor()
                Dim plain As Byte() = Encoding.UTF8.GetBytes(text)
                Return Convert.ToBase64String(encryptor.TransformFinalBlock(plain, 0, plain.Length))
            End Using
        End Function

        ''' <summary>The text that EncryptText encrypted; BadData for any other text.</summary>
        Public Shared Function DecryptText(ByVal text As String) As String
            If String.IsNullOrEmpty(text) Then Return String.Empty
            Try
                Return Encoding.UTF8.GetString(DecryptArray(Convert.FromBase64String(text)))
            Catch ex As FormatException
                Return BadData
            Catch ex As CryptographicException
                Return BadData
            Catch ex As ArgumentException ' Mono: a length that is no whole number of blocks
                Return BadData
            End Try
        End Function

        ''' <summary>Decrypts the bytes of an encrypted file (the cipher bytes of EncryptText).</summary>
        Public Shared Function DecryptArray(ByVal data As Byte()) As Byte()
            Using algorithm As SymmetricAlgorithm = CreateAlgorithm(), decryptor As ICryptoTransform = algorithm.CreateDecryptor()
                Return decryptor.TransformFinalBlock(data, 0, data.Length)
            End Using
        End Function

        Private Shared Function CreateAlgorithm() As SymmetricAlgorithm
            Dim algorithm As Aes = Aes.Create()
            Using keyBytes As New Rfc2898DeriveBytes("Telbebex settings", s_salt, 1000)
                algorithm.Key = keyBytes.GetBytes(32)
                algorithm.IV = keyBytes.GetBytes(16)
            End Using
            Return algorithm
        End Function

    End Class

End Namespace
