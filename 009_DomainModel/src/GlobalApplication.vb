''' <summary>
''' The application class that Global.asax names. The page compiler generates its own class named
''' ASP.global_asax from Global.asax, so it cannot inherit the class of that name directly; this
''' class stands between them and adds nothing.
''' </summary>
Public Class GlobalApplication
    Inherits ASP.global_asax
End Class
