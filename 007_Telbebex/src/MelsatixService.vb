' Wraps HTTP calls to the Melsatix service, whose base URL is read from the settings in the
' constructor. Email, password and EIK are fixed at construction. CompanyID must be set through
' IMelsatixService before GetLastFile runs. GET calls go through SendGetRequest; JSON posts go
' through SendPostRequest or SendBasicAuthPostRequest, and all of these rethrow any exception.
' Most public methods catch errors, log them with WriteError and return Nothing, while IsUserValid
' returns False without logging.
Imports System.Net
Imports System.Web
Imports Telbebex.Common

Public Class MelsatixService
    Implements IMelsatixService

    Private Const TESTBASE As String = "http://192.168.60.58"
    Private Const PRODUCTIONBASE As String = "https://melsatix.bg"
    ''' <summary>
    ''' This is only the default: the constructor always replaces it with the base the settings name
    ''' (My.Settings.MelsatixService_BaseUrl; PRODUCTIONBASE on a live site).
    ''' </summary>
    Dim baseUrl As String = TESTBASE

    ''' <summary>
    ''' The credentials are stored unchecked; an empty email or password only shows up later, when
    ''' IsUserValid returns False.
    ''' </summary>
    Public Sub New(email As String, password As String, eik As String)
        baseUrl = My.MySettings.Default.MelsatixService_BaseUrl

        _Email = email
        _Password = password
        _Eik = eik
    End Sub

    ''' <summary>
    ''' Fetches the latest file for Email and CompanyID, then posts fileStatus 1 for it to
    ''' updateFileStatus before returning it. If CompanyID is Nothing or not numeric, Integer.Parse
    ''' throws and the method returns Nothing even though the GET succeeded. The same happens if the
    ''' status post fails.
    ''' </summary>
    Public Function GetLastFile() As LastFileDto Implements IMelsatixService.GetLastFile
        Dim uri As String = $"{baseUrl}/exchange/api/files/getLastFileAsync"
        Dim url As String = uri
        Dim parameters = New Dictionary(Of String, String)() From {
            {"email", Email},
            {"companyId", CompanyID}
        }

        Try
            ' A JSON body of null deserializes to Nothing, which skips the status update.
            Dim result As LastFileDto = Newtonsoft.Json.JsonConvert.DeserializeObject(Of LastFileDto)(Me.SendGetRequest(url, parameters))

            If result IsNot Nothing Then
                Me.SendBasicAuthPostRequest($"{baseUrl}/exchange/api/files/updateFileStatus", Email, Newtonsoft.Json.JsonConvert.SerializeObject(New UpdateFileRequest With {
                    .companyId = Integer.Parse(CompanyID),
                    .fileId = result.id,
                    .fileStatus = 1
                }))
            End If

            Return result
        Catch ex As Exception
            WriteError(ex, "MelsatixService.GetLastFile")
            Return Nothing
        End Try
    End Function

    Private Function SendGetRequest(url As String, parameters As Dictionary(Of String, String)) As String
        Try
            ' Each key and value is form-encoded, so "a@b" becomes "a%40b". An empty dictionary
            ' yields an empty string, leaving the URL ending in a bare "?".
            Dim encodedParameters As String = String.Join("&", parameters.Select(Function(kv) $"{HttpUtility.UrlEncode(kv.Key)}={HttpUtility.UrlEncode(kv.Value)}"))

            Dim request As HttpWebRequest = CType(WebRequest.Create($"{url}?{encodedParameters}"), HttpWebRequest)

            request.Method = "GET"

            ' GetResponse throws a WebException for any non-success status, which lands in the
            ' catch below.
            Using response As HttpWebResponse = CType(request.GetResponse(), HttpWebResponse)

                Using reader As New IO.StreamReader(response.GetResponseStream())
                    Return reader.ReadToEnd()
                End Using
            End Using
        Catch ex As WebException
            ' When the server sent an error response, it is opened and disposed unread, and the
            ' original WebException reaches the caller either way.
            If ex.Response IsNot Nothing Then

                Using response As HttpWebResponse = CType(ex.Response, HttpWebResponse)

                    Using reader As New IO.StreamReader(response.GetResponseStream())
                        ' Log or handle the error response if needed
                        Throw ex ' Rethrow the original exception
                    End Using
                End Using
            End If

            Throw ex ' Rethrow the original exception
        Catch ex As Exception
            ' Handle other exceptions
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' The Basic header is built from the username alone: no colon and no password are added. For
    ''' example, "a@b" is sent as "Basic YUBi".
    ''' </summary>
    Private Function SendBasicAuthPostRequest(url As String, username As String, jsonData As String) As String
        Try
            Dim request As HttpWebRequest = CType(WebRequest.Create(url), HttpWebRequest)
            request.Method = "POST"
            request.ContentType = "application/json" ' Assuming JSON content

            ' Add the Basic Auth header
            Dim base64Credentials As String = Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(username))
            request.Headers("Authorization") = "Basic " & base64Credentials

            ' Write the request body
            Using sw As New IO.StreamWriter(request.GetRequestStream())
                ' Disposing the writer closes the request stream, which must happen before
                ' GetResponse sends the request; the body is written as UTF-8.
                sw.Write(jsonData)
                sw.Flush()
            End Using

            Using response As HttpWebResponse = CType(request.GetResponse(), HttpWebResponse)
                Using reader As New IO.StreamReader(response.GetResponseStream())
                    Return reader.ReadToEnd()
                End Using
            End Using
        Catch ex As WebException
            If ex.Response IsNot Nothing Then
                Using response As HttpWebResponse = CType(ex.Response, HttpWebResponse)
                    Using reader As New IO.StreamReader(response.GetResponseStream())
                        ' Log or handle the error response if needed
                        Throw ex ' Rethrow the original exception
                    End Using
                End Using
            End If

            Throw ex ' Rethrow the original exception
        Catch ex As Exception
            ' Handle other exceptions
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Same flow as SendBasicAuthPostRequest but with no Authorization header;
    ''' ReduceRemainingActionCountOfUser uses it.
    ''' </summary>
    Private Function SendPostRequest(url As String, jsonData As String) As String
        Try
            Dim request As HttpWebRequest = CType(WebRequest.Create(url), HttpWebRequest)
            request.Method = "POST"
            request.ContentType = "application/json" ' Assuming JSON content

            ' Write the request body
            Using sw As New IO.StreamWriter(request.GetRequestStream())
                sw.Write(jsonData)
                sw.Flush()
            End Using

            Using response As HttpWebResponse = CType(request.GetResponse(), HttpWebResponse)
                Using reader As New IO.StreamReader(response.GetResponseStream())
                    Return reader.ReadToEnd()
                End Using
            End Using
        Catch ex As WebException
            If ex.Response IsNot Nothing Then
                Using response As HttpWebResponse = CType(ex.Response, HttpWebResponse)
                    Using reader As New IO.StreamReader(response.GetResponseStream())
                        ' Log or handle the error response if needed
                        Throw ex ' Rethrow the original exception
                    End Using
                End Using
            End If

            Throw ex ' Rethrow the original exception
        Catch ex As Exception
            ' Handle other exceptions
            Throw ex
        End Try
    End Function

    Public ReadOnly Property Email As String

    Public ReadOnly Property Password As String

    Public ReadOnly Property Eik As String

    ''' <summary>
    ''' A plain stored flag; no method of this class reads or sets it.
    ''' </summary>
    Public Property IsValid As Boolean Implements IMelsatixService.IsValid
        Get
            Return Me._IsValid
        End Get
        Set(value As Boolean)
            Me._IsValid = value
        End Set
    End Property
    Private _IsValid As Boolean
    ''' <summary>
    ''' Returns False without any request when either credential is empty. Otherwise the result is
    ''' True only for a 200 reply, and any exception is swallowed without logging.
    ''' </summary>
    Public Function IsUserValid() As Boolean Implements IMelsatixService.IsUserValid
        Dim url = baseUrl & "/api/Users/isuservalid"
        If String.IsNullOrEmpty(Email) = True Or String.IsNullOrEmpty(Password) = True Then
            Return False
        End If
        Try
            Return SendBasicAuthGetRequest(url, Email, Password)
        Catch ex As Exception
            Return False
        End Try

    End Function

    Private Function SendBasicAuthGetRequest(url As String, username As String, password As String) As Boolean
        Try
            Dim request As HttpWebRequest = CType(WebRequest.Create(url), HttpWebRequest)
            request.Method = "GET"


            ' Standard Basic form "user:password"; for example, "a" and "b" are sent as "Basic
            ' YTpi".
            Dim base64Credentials As String = Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(username & ":" & password))
            request.Headers("Authorization") = "Basic " & base64Credentials

            Using response As HttpWebResponse = CType(request.GetResponse(), HttpWebResponse)
                ' Another success code such as 204 gives False, and error codes arrive as a
                ' WebException, which also returns False.
                Return response.StatusCode = HttpStatusCode.OK

            End Using
        Catch ex As WebException

            Return False
        End Try
    End Function

    Public Function GetCompanyID() As String Implements IMelsatixService.GetCompanyID
        Dim url = baseUrl & "/api/companies/GetCompanyId"

        Dim parameters = New Dictionary(Of String, String)() From {
                {"email", Email},
                {"companyEIK", Eik}
            }

        Try
            Dim result = Me.SendGetRequest(url, parameters)
            ' A body of exactly "0" becomes Nothing; any other body, including an empty one, is
            ' returned unchanged.
            Return If(result = "0",
                Nothing,
                result)
        Catch ex As Exception
            WriteError(ex, "MelsatixService.GetComapnyID")
            Return Nothing
        End Try

    End Function

    Public Function GetSubscriptionPlan() As String Implements IMelsatixService.GetSubscriptionPlan
        ' Email is appended to the path without encoding, unlike query values; the empty
        ' dictionary still makes SendGetRequest add a trailing "?".
        Dim url As String = baseUrl & $"/subscriptions/api/Subscriptions/subscriptionPlan/" & Email

        Dim parameters = New Dictionary(Of String, String)()


        Try
            Dim result As String = Me.SendGetRequest(url, parameters)
            If String.IsNullOrEmpty(result) Then
                Return Nothing
            End If
            ' Only the name key is read. A body of null deserializes to Nothing, so .name throws,
            ' and the catch logs it and returns Nothing.
            Return Newtonsoft.Json.JsonConvert.DeserializeObject(Of SubscriptionPlanDto)(result).name

        Catch ex As Exception
            WriteError(ex, "MelsatixService.GetSubscriptionPlan")
            Return Nothing
        End Try
    End Function

    Public Function GetUserID() As String Implements IMelsatixService.GetUserID
        Dim url As String = baseUrl & $"/subscriptions/api/Users/getUser/" & Email

        Dim parameters = New Dictionary(Of String, String)()


        Try
            Dim result As String = Me.SendGetRequest(url, parameters)
            If String.IsNullOrEmpty(result) Then
                Return Nothing
            End If
            ' Same pattern as GetSubscriptionPlan, but it reads only the identificator key.
            Return Newtonsoft.Json.JsonConvert.DeserializeObject(Of UserInfoDto)(result).identificator

        Catch ex As Exception
            WriteError(ex, "MelsatixService.GetUserID")
            Return Nothing
        End Try
    End Function

    Public Function GetRemainingActionCountOfUser() As Integer Implements IMelsatixService.GetRemainingActionCountOfUser
        Dim url As String = baseUrl & $"/subscriptions/api/Users/getRemainingActionCountOfUser/" & Email & "/1"

        Dim parameters = New Dictionary(Of String, String)()
        Try
            Dim result As String = Me.SendGetRequest(url, parameters)
            If String.IsNullOrEmpty(result) Then
                ' Return Nothing in an Integer function yields 0, so an empty body, an error and a
                ' real count of zero all look the same to the caller.
                Return Nothing
            End If
            ' CInt rounds numeric text to the nearest even integer, so "2.5" gives 2 and "3.5"
            ' gives 4. Non-numeric text throws, and the catch returns 0.
            Return CInt(result)
        Catch ex As Exception
            WriteError(ex, "MelsatixService.GetRemainingActionCountOfUser")
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Posts one action log entry carrying the count; the server's reply is ignored. Failures are
    ''' only logged, so the caller cannot tell whether the entry was recorded.
    ''' </summary>
    Public Sub ReduceRemainingActionCountOfUser(count As Integer) Implements IMelsatixService.ReduceRemainingActionCountOfUser
        Dim url As String = baseUrl & $"/subscriptions/api/ActionLogs/createActionLog/" & Email
        ' DateTime.Now has Local kind, so Newtonsoft writes it with the machine's UTC offset.
        Dim newActionLog As New SubscriptionActionLogDTO With {.Action = SubscriptionActionType.OCR, .ActionDate = DateTime.Now, .Count = count}

        Try
            Dim json As String = Newtonsoft.Json.JsonConvert.SerializeObject(newActionLog)

            Me.SendPostRequest(url, json)

        Catch ex As Exception
            WriteError(ex, "MelsatixService.ReduceCounter")
        End Try
    End Sub

    ''' <summary>
    ''' Although private, this property implements an interface member, so it can be set through
    ''' IMelsatixService. GetLastFile needs it set first.
    ''' </summary>
    Private Property CompanyID As String Implements IMelsatixService.CompanyID

    ''' <summary>
    ''' UID, SubscriptionPlan and RemainingActionCount are plain storage; the Get methods return
    ''' their values rather than filling these properties.
    ''' </summary>
    Public Property UID As String Implements IMelsatixService.UID

    Public Property SubscriptionPlan As String Implements IMelsatixService.SubscriptionPlan

    Public Property RemainingActionCount As Integer Implements IMelsatixService.RemainingActionCount

End Class

''' <summary>
''' Newtonsoft matches the name key to this property case-insensitively when reading.
''' </summary>
Friend Class SubscriptionPlanDto
    Public Property name As String

End Class
Friend Class UserInfoDto
    Public Property identificator As String
End Class

''' <summary>
''' Body of the createActionLog post; by default Newtonsoft writes Action as the enum's numeric
''' value.
''' </summary>
Friend Class SubscriptionActionLogDTO
    Public Property Action As SubscriptionActionType
    ''' <summary>
    ''' Sent under the JSON key "Date" instead of the property name.
    ''' </summary>
    <Newtonsoft.Json.JsonPropertyAttribute("Date")>
    Public Property ActionDate As DateTime
    Public Property Count As Integer

End Class
