' Base page that sets the request's thread culture from the user's language, picks the page theme
' from the store configuration and prepares a resource manager for "Resources.Dictionary". ASP.NET
' calls InitializeCulture before OnPreInit, and OnPreInit uses the m_usrData created there.
' Unhandled page errors are logged through ErrorReport, with the page's physical path as the
' location.
Imports System.Globalization
Imports System.Threading
Imports Telbebex.Common.CommonModule


Public Class PageBase
    Inherits System.Web.UI.Page

    Protected m_usrData As UserData
    Protected dsConf As DataSet
    Protected m_configuration As Configurations.ECommerceConfiguration
    Protected m_locator As System.Resources.ResourceManager

    Public Sub New()

    End Sub

    Protected Overrides Sub InitializeCulture()

        m_usrData = New UserData
        ' Only the default, Bulgarian and English languages change the culture; any other value
        ' leaves the thread culture as it was.
        Select Case (m_usrData.userConfiguration.Language)
            Case TLanguage.langDefault, TLanguage.Bulgarian, TLanguage.English
                Dim sCulture As String = GetCultureName(m_usrData.userConfiguration.Language, False)
                Dim culture As New CultureInfo(sCulture)
                ' Dot separators and 24-hour times give one fixed format whatever the base
                ' culture's defaults, so the fraction 2.5 prints as "2.5".
                culture.NumberFormat.NumberDecimalSeparator = "."
                culture.NumberFormat.CurrencyDecimalSeparator = "."
                culture.DateTimeFormat.DateSeparator = "."
                culture.DateTimeFormat.ShortDatePattern = "dd.MM.yyyy"
                culture.DateTimeFormat.LongDatePattern = "dd.MM.yyyy"
                culture.DateTimeFormat.TimeSeparator = ":"
                culture.DateTimeFormat.ShortTimePattern = "HH:mm:ss"
                culture.DateTimeFormat.LongTimePattern = "HH:mm:ss"
                Thread.CurrentThread.CurrentCulture = culture
                Thread.CurrentThread.CurrentUICulture = culture
                Exit Select
        End Select

        ' Mono names no charset in Content-Type unless the response's is set: the response encoding
        ' of Web.config's globalization section, which the page is written in.
        Response.Charset = Response.ContentEncoding.WebName

        MyBase.InitializeCulture()
    End Sub

    Protected Overrides Sub OnPreInit(ByVal e As EventArgs)
        MyBase.OnPreInit(e)

        m_configuration = New Configurations.ECommerceConfiguration(m_usrData.userDatabase)
        ' Theme can only be assigned during PreInit, which is why the configuration is loaded
        ' here.
        Me.Theme = m_configuration.PageTheme

        m_locator = New System.Resources.ResourceManager("Resources.Dictionary", GetType(Resources.Dictionary).Assembly)
    End Sub

    Protected Sub Page_Error(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Error
        ErrorReport.LogErrorEx(Server.GetLastError(), Me.Page.Request.PhysicalPath)
    End Sub

End Class
Namespace ECommerceProExceptions
''' <summary>
''' Signals that the store configuration has not been initialized, with a fixed default message or a
''' custom one.
''' </summary>
Public Class EcommerceProConfigurationInitializationException
    Inherits ApplicationException

    Public Sub New()
        MyBase.New("EcommercePro configuration is not initialized!")
    End Sub
    Public Sub New(ByVal new_message As String)
        MyBase.New(new_message)
    End Sub
End Class
End Namespace
