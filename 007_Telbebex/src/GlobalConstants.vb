Public Class OCRException
    Inherits Exception

    Public Sub New(message As String)
        MyBase.New(message)
    End Sub
End Class
Public Class GlobalConstants
    ''' <summary>
    ''' AuthenticationService builds the same URL inline, so changing this constant does not change
    ''' that request.
    ''' </summary>
    Public Const TOKEN_OCR_URL As String = "https://login.microsoftonline.com/YOUR_TENANT_ID/oauth2/v2.0/token"

End Class
