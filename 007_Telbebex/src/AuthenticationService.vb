' Requests an OAuth client-credentials access token and returns it as an AuthenticationToken.
' GetToken posts a URL-encoded form to the token URL named in the application settings. Before
' sending, it sets the TLS protocol and a certificate callback, and ValidateServerCertificate
' accepts a server certificate only when it has no SSL policy errors. The JSON reply is
' deserialized into AuthenticationToken. Any failure is logged through WriteError, and the caller
' gets Nothing.
Imports System.Net

Public Class AuthenticationService
    Implements IAuthenticationService
    ''' <summary>
    ''' These four fields become the grant_type, client_id, client_secret and scope form fields,
    ''' each escaped with Uri.EscapeDataString.
    ''' </summary>
    Private ReadOnly grantType As String = "client_credentials"
    Private ReadOnly clientId As String = "YOUR_CLIENT_ID"
    Private ReadOnly clientSecret As String = "YOUR_CLIENT_SECRET"
    Private ReadOnly scope As String = "api://YOUR_API_APP_ID/.default"

    Public Function GetToken() As AuthenticationToken Implements IAuthenticationService.GetToken
        ' Enable TLS 1.2
        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
        ' Both assignments change ServicePointManager for the whole process, not only this
        ' request, and they run again on every call.
        ServicePointManager.ServerCertificateValidationCallback =
            New System.Net.Security.RemoteCertificateValidationCallback(AddressOf ValidateServerCertificate)

        ' The URL comes from the settings, not from GlobalConstants.TOKEN_OCR_URL.
        Dim requestUrl As String = My.MySettings.Default.AuthenticationService_TokenUrl

        Dim request As HttpWebRequest = CType(WebRequest.Create(requestUrl), HttpWebRequest)
        request.Method = "POST"
        request.ContentType = "application/x-www-form-urlencoded"

        Dim postData As String = $"grant_type={Uri.EscapeDataString(grantType)}&client_id={Uri.EscapeDataString(clientId)}&client_secret={Uri.EscapeDataString(clientSecret)}&scope={Uri.EscapeDataString(scope)}"
        Dim byteArray As Byte() = System.Text.Encoding.UTF8.GetBytes(postData)
        ' ContentLength must be the UTF-8 byte count, so it comes from byteArray rather than from
        ' postData.Length.
        request.ContentLength = byteArray.Length

        ' On any failure the catch logs the exception and the function returns Nothing, so
        ' callers must check for a missing token.
        Try
            'Get Request Stream and write the POST data
            Using requestStream As IO.Stream = request.GetRequestStream()
                requestStream.Write(byteArray, 0, byteArray.Length)
            End Using

            'Get Response
            Using response As HttpWebResponse = CType(request.GetResponse(), HttpWebResponse)
                Using responseStream As IO.Stream = response.GetResponseStream()

                    Using reader As IO.StreamReader = New IO.StreamReader(responseStream)
                        ' Fields missing from the JSON keep their defaults: Nothing for the
                        ' strings and 0 for the integers.
                        Dim responseBody As String = reader.ReadToEnd()

                        ' Deserialize the response content into an object

                        Return Newtonsoft.Json.JsonConvert.DeserializeObject(Of AuthenticationToken)(responseBody)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            WriteError(ex, "AuthenticationService.GetToken")
        End Try

    End Function
    Public Shared Function ValidateServerCertificate(sender As Object, certificate As System.Security.Cryptography.X509Certificates.X509Certificate,
                                             chain As System.Security.Cryptography.X509Certificates.X509Chain, sslPolicyErrors As System.Net.Security.SslPolicyErrors) As Boolean
        ' Any policy error, such as a name mismatch or an untrusted chain, returns False. The
        ' request then fails with a WebException, which GetToken catches.
        Return sslPolicyErrors = System.Net.Security.SslPolicyErrors.None
    End Function
End Class
''' <summary>
''' Maps the token endpoint's snake_case JSON keys onto properties; expires_in and ext_expires_in
''' are lifetimes in seconds, as OAuth defines expires_in.
''' </summary>
Public Class AuthenticationToken
    <Newtonsoft.Json.JsonProperty("access_token")>
    Public Property AccessToken As String
    <Newtonsoft.Json.JsonProperty("token_type")>
    Public Property TokenType As String
    <Newtonsoft.Json.JsonProperty("expires_in")>
    Public Property ExpiresIn As Integer
    <Newtonsoft.Json.JsonProperty("ext_expires_in")>
    Public Property ExtExpiresIn As Integer
End Class
