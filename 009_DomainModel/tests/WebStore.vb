Imports System.Diagnostics
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Web

''' <summary>
''' The store served by its host (run.sh: mono-fastcgi-server4 behind nginx on 127.0.0.1), on ports
''' of its own, against the tests' database; stopped when the tests end.
''' </summary>
Public Class WebStore
    Inherits StoreDatabase

    ''' <summary>
    ''' Root of every URL a Visit requests; the same port is handed to run.sh as STORE_PORT, so the
    ''' host listens where the tests ask.
    ''' </summary>
    Public ReadOnly BaseUrl As String
    ''' <summary>The host's folder: its logs and the SMTP stand-in's smtp.log.</summary>
    Public ReadOnly RunFolder As String = Path.Combine(Path.GetTempPath(), "telbebex-store-tests-host")
    Private ReadOnly m_runScript As String
    ''' <summary>
    ''' Entries added to run.sh's environment on every Run, so start and stop see the same ports and
    ''' run folder.
    ''' </summary>
    Private ReadOnly m_environment As New Dictionary(Of String, String)

    Public Sub New()
        Dim folder As String = AppDomain.CurrentDomain.BaseDirectory
        ' Walks up from the test assembly's folder until one holds 009_DomainModel/run.sh,
        ' wherever the build puts the test output.
        While Not File.Exists(Path.Combine(folder, "009_DomainModel", "run.sh"))
            ' At the root GetPathRoot returns the folder itself, so the search ends there with an
            ' error naming the script.
            If Path.GetPathRoot(folder) = folder Then Throw New FileNotFoundException("009_DomainModel/run.sh")
            ' TrimEnd first, because GetDirectoryName of a path ending in a separator returns that
            ' same folder and the loop would not climb.
            folder = Path.GetDirectoryName(folder.TrimEnd(Path.DirectorySeparatorChar))
        End While
        m_runScript = Path.Combine(folder, "009_DomainModel", "run.sh")
        Dim port As String = Setting("STORE_TEST_PORT", "8091")
        BaseUrl = "http://127.0.0.1:" & port
        m_environment("STORE_PORT") = port
        m_environment("STORE_FASTCGI_PORT") = Setting("STORE_TEST_FASTCGI_PORT", "9091")
        m_environment("STORE_SMTP_PORT") = Setting("STORE_TEST_SMTP_PORT", "2526")
        m_environment("STORE_RUN_DIR") = RunFolder
        m_environment("STORE_SKIP_BUILD") = "1" ' the tests' build has built the site
        Run("start")
    End Sub

    ''' <summary>
    ''' Only start is checked: a stop that fails never keeps Dispose from closing the database.
    ''' </summary>
    Private Sub Run(ByVal command As String)
        Dim info As New ProcessStartInfo("bash", """" & m_runScript & """ " & command)
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        info.RedirectStandardError = True
        For Each pair As KeyValuePair(Of String, String) In m_environment
            info.EnvironmentVariables(pair.Key) = pair.Value
        Next
        Using process As Process = Process.Start(info)
            ' Both streams are read to the end before WaitForExit, so a failed start's exception
            ' carries all the script printed.
            Dim output As String = process.StandardOutput.ReadToEnd() & process.StandardError.ReadToEnd()
            process.WaitForExit()
            If process.ExitCode <> 0 AndAlso command = "start" Then
                Throw New InvalidOperationException("run.sh " & command & ": " & output)
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Stops the host before the base class closes the database, the reverse of the constructor's
    ''' order.
    ''' </summary>
    Public Overrides Sub Dispose()
        Run("stop")
        MyBase.Dispose()
    End Sub

End Class

''' <summary>A browser's visit: cookies, the last page, and its form posted back with changed fields.</summary>
Public Class Visit
    ''' <summary>
    ''' One container per Visit, handed to every request, so session and sign-in cookies carry over;
    ''' two Visits are two separate browsers.
    ''' </summary>
    Private ReadOnly m_cookies As New CookieContainer()
    Private ReadOnly m_baseUrl As String
    ''' <summary>
    ''' Body of the last response, error pages included; Post reads its form from here, so it must
    ''' follow a request for the page whose form it sends.
    ''' </summary>
    Public Html As String
    ''' <summary>
    ''' Redirects are not followed, so a 302 shows here as Found, with its target in Location.
    ''' </summary>
    Public Status As HttpStatusCode
    Public Location As String

    Public Sub New(ByVal baseUrl As String)
        m_baseUrl = baseUrl
    End Sub

    Public Function [Get](ByVal path As String) As String
        Return Send(path, Nothing)
    End Function

    ''' <summary>
    ''' Posts the last page's form (its hidden and text fields) with these fields changed; with a file,
    ''' as multipart/form-data with the file in the field fileField.
    ''' </summary>
    Public Function Post(ByVal path As String, ByVal fields As Dictionary(Of String, String), Optional ByVal fileField As String = Nothing,
                         Optional ByVal fileName As String = Nothing, Optional ByVal fileType As String = Nothing, Optional ByVal file As Byte() = Nothing) As String
        ' Starts from every hidden, text or untyped input of the last page; checkboxes and buttons
        ' are left out, so callers add the button or postback target that fires.
        Dim form As New Dictionary(Of String, String)
        For Each input As Match In Regex.Matches(Html, "<input[^>]*>")
            Dim type As Match = Regex.Match(input.Value, "type=""([^""]*)""")
            Dim name As Match = Regex.Match(input.Value, "name=""([^""]*)""")
            Dim value As Match = Regex.Match(input.Value, "value=""([^""]*)""")
            If name.Success AndAlso (Not type.Success OrElse type.Groups(1).Value = "hidden" OrElse type.Groups(1).Value = "text") Then
                form(HttpUtility.HtmlDecode(name.Groups(1).Value)) = If(value.Success, HttpUtility.HtmlDecode(value.Groups(1).Value), "")
            End If
        Next
        ' Caller's fields override scraped ones or add names, such as __EVENTTARGET.
        For Each pair As KeyValuePair(Of String, String) In fields
            form(pair.Key) = pair.Value
        Next
        Dim body As New StringBuilder()
        ' Multipart: each form field as its own part, the file part last, then the closing
        ' boundary.
        If fileField IsNot Nothing Then
            Dim boundary As String = "----" & Guid.NewGuid().ToString("N")
            For Each pair As KeyValuePair(Of String, String) In form
                body.Append("--" & boundary & vbCrLf & "Content-Disposition: form-data; name=""" & pair.Key & """" & vbCrLf & vbCrLf & pair.Value & vbCrLf)
            Next
            body.Append("--" & boundary & vbCrLf & "Content-Disposition: form-data; name=""" & fileField & """; filename=""" & fileName & """" & vbCrLf)
            body.Append("Content-Type: " & fileType & vbCrLf & vbCrLf)
            Dim head As Byte() = Encoding.UTF8.GetBytes(body.ToString())
            Dim tail As Byte() = Encoding.UTF8.GetBytes(vbCrLf & "--" & boundary & "--" & vbCrLf)
            Dim parts As New MemoryStream()
            parts.Write(head, 0, head.Length)
            parts.Write(file, 0, file.Length)
            parts.Write(tail, 0, tail.Length)
            Return Send(path, parts.ToArray(), "multipart/form-data; boundary=" & boundary)
        End If
        For Each pair As KeyValuePair(Of String, String) In form
            If body.Length > 0 Then body.Append("&")
            body.Append(HttpUtility.UrlEncode(pair.Key)).Append("=").Append(HttpUtility.UrlEncode(pair.Value))
        Next
        Return Send(path, Encoding.UTF8.GetBytes(body.ToString()), "application/x-www-form-urlencoded")
    End Function

    ''' <summary>
    ''' ASP.NET's generated prefixes vary by page, so controls are found by their name's ending; the
    ''' first match wins, and with none the result is an empty string.
    ''' </summary>
    Public Function FieldName(ByVal endsWith As String) As String
        Return HttpUtility.HtmlDecode(Regex.Match(Html, "name=""([^""]*" & Regex.Escape(endsWith) & ")""").Groups(1).Value)
    End Function

    Private Function Send(ByVal path As String, ByVal body As Byte(), Optional ByVal contentType As String = Nothing) As String
        Dim request As HttpWebRequest = CType(WebRequest.Create(m_baseUrl & path), HttpWebRequest)
        request.CookieContainer = m_cookies
        request.AllowAutoRedirect = False
        request.Timeout = 300000
        If body IsNot Nothing Then
            request.Method = "POST"
            request.ContentType = contentType
            request.ContentLength = body.Length
            Using stream As Stream = request.GetRequestStream()
                stream.Write(body, 0, body.Length)
            End Using
        End If
        Dim response As HttpWebResponse
        Try
            response = CType(request.GetResponse(), HttpWebResponse)
        Catch ex As WebException When ex.Response IsNot Nothing
            response = CType(ex.Response, HttpWebResponse)
        End Try
        Using response
            Status = response.StatusCode
            Location = response.Headers("Location")
            Using reader As New StreamReader(response.GetResponseStream(), Encoding.UTF8)
                Html = reader.ReadToEnd()
            End Using
        End Using
        Return Html
    End Function

End Class
