Public Class OCRException
    Inherits Exception

    Public Sub New(message As String)
        MyBase.New(message)
    End Sub
End Class
Public Class GlobalConstants
    ''' <summary>
    ''' The real token endpoint; AuthenticationService asks the one the settings name
    ''' (My.Settings.AuthenticationService_TokenUrl).
    ''' </summary>
    Public Const TOKEN_OCR_URL As String = "https://login.microsoftonline.com/YOUR_TENANT_ID/oauth2/v2.0/token"

End Class
