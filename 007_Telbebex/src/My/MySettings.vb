Imports System.Configuration

Namespace My

    ''' <summary>
    ''' The program's application settings (My.MySettings), read from the settings file beside the
    ''' program (section applicationSettings/Telbebex.My.MySettings) or, where it names none, the
    ''' defaults below.
    ''' </summary>
    Partial Friend NotInheritable Class MySettings
        Inherits ApplicationSettingsBase

        Private Shared ReadOnly s_default As MySettings = CType(Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return s_default
            End Get
        End Property

        ''' <summary>
        ''' The address of the RS.GE waybill service (ge.rs.services.WayBills). The default points
        ''' at the local machine; the settings file names the real service.
        ''' </summary>
        <ApplicationScopedSetting(),
         DefaultSettingValue("http://127.0.0.1:8731/WayBillService/WayBillService.asmx"),
         SpecialSetting(SpecialSetting.WebServiceUrl)>
        Public ReadOnly Property Operations_ge_rs_services_WayBills() As String
            Get
                Return CStr(Me("Operations_ge_rs_services_WayBills"))
            End Get
        End Property

        ''' <summary>
        ''' The base address of the Melsatix service (MelsatixService, MelsatixClient); the real one is
        ''' https://melsatix.bg. The default points at the local machine.
        ''' </summary>
        <ApplicationScopedSetting(),
         DefaultSettingValue("http://127.0.0.1:8731/melsatix")>
        Public ReadOnly Property MelsatixService_BaseUrl() As String
            Get
                Return CStr(Me("MelsatixService_BaseUrl"))
            End Get
        End Property

        ''' <summary>
        ''' The token endpoint AuthenticationService asks for the OCR API token (GlobalConstants.TOKEN_OCR_URL
        ''' names the real one). The default points at the local machine.
        ''' </summary>
        <ApplicationScopedSetting(),
         DefaultSettingValue("http://127.0.0.1:8731/aad/YOUR_TENANT_ID/oauth2/v2.0/token")>
        Public ReadOnly Property AuthenticationService_TokenUrl() As String
            Get
                Return CStr(Me("AuthenticationService_TokenUrl"))
            End Get
        End Property
    End Class

End Namespace
