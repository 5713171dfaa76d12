Partial Class Controls_Recaptcha
    Inherits System.Web.UI.UserControl

End Class
