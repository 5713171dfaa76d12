' Checks the code typed into tbCode against the value stored in session state under a configurable
' key, ignoring case.
Partial Public Class Controls_Captcha
    Inherits System.Web.UI.UserControl

    Private _errorMessage As String = ""
    Private _sessionKeyCaptchaCode As String = "CaptchaCode"

    Public Property SessionKeyCaptchaCode() As String
        Get
            SessionKeyCaptchaCode = _sessionKeyCaptchaCode
        End Get
        Set(ByVal value As String)
            _sessionKeyCaptchaCode = value
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = _errorMessage
        End Get
    End Property

    ''' <summary>
    ''' Reading this sets ErrorMessage on failure, so ErrorMessage stays empty until IsValid has
    ''' returned False; a missing session value counts as invalid.
    ''' </summary>
    Public ReadOnly Property IsValid() As Boolean
        Get
            If Session(_sessionKeyCaptchaCode) IsNot Nothing AndAlso tbCode.Text.ToUpper = Session(_sessionKeyCaptchaCode).ToString.ToUpper Then
                IsValid = True
            Else
                _errorMessage = Resources.Dictionary.strInvalidImageCode
                IsValid = False
            End If
        End Get
    End Property

End Class
