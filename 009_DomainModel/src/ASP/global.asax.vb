Imports System.Web
Imports System.Web.UI
Imports ECommerceProExceptions

Namespace ASP
Public Class global_asax
    Inherits System.Web.HttpApplication

    ''' <summary>
    ''' GetBaseException unwraps to the innermost exception, so a wrapped 404 HttpException is still
    ''' recognised below.
    ''' </summary>
    Sub Application_Error(ByVal sender As Object, ByVal e As EventArgs)
        ' Fires when an error occurs
        Dim err As Exception = Server.GetLastError.GetBaseException()
        ' do whatever you want with error
        If TypeOf err Is System.Web.HttpException Then
            Dim httpEx As System.Web.HttpException = CType(err, System.Web.HttpException)
            Dim httpCode As Integer = httpEx.GetHttpCode()
            ' Missing pages return before logging and before anything is written to the response.
            If httpCode = System.Net.HttpStatusCode.NotFound Then
                'PROPERLY HANDLED
                Exit Sub
            Else
                ErrorReport.LogErrorEx(err, "Global.asax")
            End If
        Else
            ErrorReport.LogErrorEx(err, "Global.asax")
        End If

        'PROPERLY HANDLED
        Response.Write(Server.HtmlEncode(err.Message))
    End Sub


    Sub Application_Start(ByVal sender As Object, ByVal e As EventArgs)
        ' Fires when the application is started
        Tools.Licence.rDom(Server.MapPath("~/Config/"))

    End Sub

    ''' <summary>
    ''' The request's databases give their connections back to the pool: a session holds none between requests.
    ''' </summary>
    Sub Application_EndRequest(ByVal sender As Object, ByVal e As EventArgs)
        For Each data As Object In Context.Items.Values
            If TypeOf data Is UserData AndAlso data.userDatabase IsNot Nothing Then data.userDatabase.Dispose()
        Next
    End Sub

End Class
End Namespace
