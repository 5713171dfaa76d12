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
         DefaultSettingValue("http://127.0.0.1/WayBillService/WayBillService.asmx"),
         SpecialSetting(SpecialSetting.WebServiceUrl)>
        Public ReadOnly Property Operations_ge_rs_services_WayBills() As String
            Get
                Return CStr(Me("Operations_ge_rs_services_WayBills"))
            End Get
        End Property
    End Class

End Namespace
