' Replaces the page's normal output with a stand-alone payment form for the current order. Render
' loads the payment data and throws if KIN is empty. It then writes the order code and total,
' followed by a form that posts hidden fields to the ePay gateway, and ends the response.
Imports System.Resources
Imports System.Globalization

Public Class Store_ePay
    Inherits PageBase
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Lookups use the current UI culture, so the labels and button text follow the visitor's
    ''' language.
    ''' </summary>
    Private res As New ResourceManager("Resources.Dictionary", GetType(Resources.Dictionary).Assembly)

#Region "Profiling Information"

    Protected ReadOnly Property Profile() As Web.Profile.DefaultProfile
        Get
            Return CType(Context.Profile, Web.Profile.DefaultProfile)
        End Get
    End Property

#End Region

#Region "Page Properties"
    Protected ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return CType(Context.ApplicationInstance(), ASP.global_asax)
        End Get
    End Property

#End Region

    ''' <summary>
    ''' The base Render is not called, so the markup written here is the whole response.
    ''' </summary>
    Protected Overrides Sub Render(ByVal writer As System.Web.UI.HtmlTextWriter)
        Dim formHtml As String = ""
        Dim paymentData As DomainModel.PaymentData = New DomainModel.PaymentData(True)
        ' The check comes before any HTML is built, so an empty KIN yields an exception rather
        ' than a partial form.
        If String.IsNullOrEmpty(paymentData.KIN) Then
            Throw New ECommerceProExceptions.PaymentDataInitializationExceptionException()
        End If
        ' Only the host is kept, so any port and path are dropped. DESCR, URL_OK and URL_CANCEL
        ' all use this root address.
        Dim siteUrl As String = "http://" & Request.Url.Host
        formHtml = "<center>"
        formHtml += "<fieldset style='width:300px'><legend>" & res.GetString("Payment") & "</legend>"
        formHtml += "<label>" & res.GetString("strOrderCode") & ": <b>" & paymentData.OrderCode & "</b></label><br />"
        ' This Format follows the current culture. In a comma-decimal culture, a total of 12.5
        ' shows as "12,50", while TOTAL below still posts "12.50".
        formHtml += "<label>" & res.GetString("Sum") & ": <b>" & Format(paymentData.Total, "0.00") & " " & paymentData.Currency & "</b></label><br />"
        formHtml += "<form action=""https://www.epay.bg/"" method=post>"
        formHtml += "<input type=hidden name=PAGE value=""paylogin"">"
        formHtml += "<input type=hidden name=MIN value=""" & paymentData.KIN & """>"
        formHtml += "<input type=hidden name=INVOICE value="""">"
        ' TOTAL uses the "0.00" format shown to the visitor above, in the invariant culture so the
        ' decimal separator is always a point.
        formHtml += "<input type=hidden name=TOTAL value=""" & String.Format(CultureInfo.InvariantCulture, "{0:0.00}", paymentData.Total) & """>"
        formHtml += "<input type=hidden name=DESCR value=""" & siteUrl & " | Order code: " & paymentData.OrderCode & """>"
        formHtml += "<input type=hidden name=URL_OK value=""" & siteUrl & """>"
        formHtml += "<input type=hidden name=URL_CANCEL value=""" & siteUrl & """>"
        formHtml += "<input class=epay-button type=submit name=BUTTON:PAY value=""" & res.GetString("Payment") & """>"
        formHtml += "</form>"
        formHtml += "</fieldset>"
        formHtml += "</center>"

        Response.Write(formHtml)
        ' Ends the request right after the form, so no further output is sent.
        Response.End()
    End Sub

End Class
