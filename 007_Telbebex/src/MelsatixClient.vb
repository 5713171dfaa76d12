Imports System.Net
Imports System.Text

''' <summary>
''' Sends one request to the Melsatix service at the base address the settings name
''' (My.Settings.MelsatixService_BaseUrl): the endpoint RequestType names, signed with the request's
''' e-mail and password (Basic). The body is PostByteArray when it is set, else the request as JSON.
''' </summary>
Public Class MelsatixClient
    Implements IDisposable

    Public Enum TEndPoints
        LOGIN_POST
        GET_EXPORTED_DOCUMENTS
    End Enum

    Public Property RequestType As TEndPoints

    Public Property PostByteArray As Byte()

    Private Shared Function EndPointPath(ByVal endPoint As TEndPoints) As String
        Select Case endPoint
            Case TEndPoints.LOGIN_POST
                Return "/api/Users/login"
            Case TEndPoints.GET_EXPORTED_DOCUMENTS
                Return "/exchange/api/documents/getExportedDocuments"
            Case Else
                Throw New ArgumentOutOfRangeException(NameOf(endPoint))
        End Select
    End Function

    ''' <summary>
    ''' With throwOnError False an answer of an error status comes back as a RequestResult of that
    ''' status; only a failure with no answer throws.
    ''' </summary>
    Public Function Send(ByVal request As IRequestDTO, ByVal throwOnError As Boolean) As RequestResult
        Dim web As HttpWebRequest = CType(WebRequest.Create(My.MySettings.Default.MelsatixService_BaseUrl & EndPointPath(RequestType)), HttpWebRequest)
        web.Method = "POST"
        web.Headers("Authorization") = "Basic " & Convert.ToBase64String(Encoding.UTF8.GetBytes(request.Email & ":" & request.Password))

        Dim body As Byte() = PostByteArray
        If body Is Nothing Then
            body = Encoding.UTF8.GetBytes(Newtonsoft.Json.JsonConvert.SerializeObject(request))
            web.ContentType = "application/json"
        Else
            web.ContentType = "application/xml; charset=utf-8"
        End If
        web.ContentLength = body.Length
        Using stream As IO.Stream = web.GetRequestStream()
            stream.Write(body, 0, body.Length)
        End Using

        Try
            Using response As HttpWebResponse = CType(web.GetResponse(), HttpWebResponse)
                Return Read(response)
            End Using
        Catch ex As WebException When Not throwOnError AndAlso ex.Response IsNot Nothing
            Using response As HttpWebResponse = CType(ex.Response, HttpWebResponse)
                Return Read(response)
            End Using
        End Try
    End Function

    Private Shared Function Read(ByVal response As HttpWebResponse) As RequestResult
        Using reader As New IO.StreamReader(response.GetResponseStream())
            Return New RequestResult With {.StatusCode = response.StatusCode, .Content = reader.ReadToEnd()}
        End Using
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        PostByteArray = Nothing
    End Sub

End Class

''' <summary>What every request to the Melsatix service carries: the user's e-mail and password.</summary>
Public Interface IRequestDTO
    Property Email As String
    Property Password As String
End Interface

Public Class AuthorizationDTO
    Implements IRequestDTO

    Public Property Email As String Implements IRequestDTO.Email
    Public Property Password As String Implements IRequestDTO.Password
End Class

''' <summary>
''' The filter of the exported documents, sent as XML; the password goes only in the request's
''' credentials.
''' </summary>
Public Class GetDocumentsFilterDTO
    Implements IRequestDTO

    Public Property Email As String Implements IRequestDTO.Email
    <System.Xml.Serialization.XmlIgnore>
    Public Property Password As String Implements IRequestDTO.Password
    Public Property CompanyEIK As String
    Public Property UserID As String
    Public Property DocumentTypes As Integer
End Class

Public Class RequestResult
    Public Property StatusCode As HttpStatusCode
    Public Property Content As String
End Class
