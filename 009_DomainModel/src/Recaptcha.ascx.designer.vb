Option Strict On
Option Explicit On


Partial Public Class Controls_Recaptcha
End Class
