' Defines a SOAP web-service client for waybill operations, derived from SoapHttpClientProtocol,
' whose endpoint URL comes from the application settings. The constructor and the shadowed Url and
' UseDefaultCredentials properties share one private flag. The flag records whether the caller has
' chosen a credential mode. Default Windows credentials are switched on for a local file-system
' endpoint and switched off again when the URL later moves to a remote one, unless the caller set
' them. Each remote operation has a completion event and a SendOrPostCallback field for the
' asynchronous call pattern.
Imports Telbebex
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Global.ge.rs.services
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="WayBillsSoap", [Namespace]:="http://tempuri.org/")>  _
    Partial Public Class WayBills
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Each of these SendOrPostCallback fields matches one service operation by name. A
        ''' SendOrPostCallback is the delegate type that a synchronization context runs, so a
        ''' completion can be raised on the caller's context.
        ''' </summary>
        Private what_is_my_ipOperationCompleted As System.Threading.SendOrPostCallback
        
        Private get_server_timeOperationCompleted As System.Threading.SendOrPostCallback
        
        Private create_service_userOperationCompleted As System.Threading.SendOrPostCallback
        
        Private update_service_userOperationCompleted As System.Threading.SendOrPostCallback
        
        Private get_service_usersOperationCompleted As System.Threading.SendOrPostCallback
        
        Private chek_service_userOperationCompleted As System.Threading.SendOrPostCallback
        
        Private get_akciz_codesOperationCompleted As System.Threading.SendOrPostCallback
        
        Private get_waybill_typesOperationCompleted As System.Threading.SendOrPostCallback
        
        Private get_waybill_unitsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private get_trans_typesOperationCompleted As System.Threading.SendOrPostCallback
        
        Private get_wood_typesOperationCompleted As System.Threading.SendOrPostCallback
        
        Private save_waybillOperationCompleted As System.Threading.SendOrPostCallback
        
        Private get_waybillOperationCompleted As System.Threading.SendOrPostCallback
        
        Private get_waybill_by_numberOperationCompleted As System.Threading.SendOrPostCallback
        
        Private get_waybillsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private get_buyer_waybillsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private get_waybills_exOperationCompleted As System.Threading.SendOrPostCallback
        
        Private get_buyer_waybills_exOperationCompleted As System.Threading.SendOrPostCallback
        
        Private get_transporter_waybillsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private send_waybillOperationCompleted As System.Threading.SendOrPostCallback
        
        Private send_waybil_vdOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' The close, ref and del fields follow the same one-per-operation pattern. Some operations
        ''' come in a plain form and a _vd form, and each form keeps its own callback.
        ''' </summary>
        Private close_waybillOperationCompleted As System.Threading.SendOrPostCallback
        
        Private close_waybill_vdOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ref_waybillOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ref_waybill_vdOperationCompleted As System.Threading.SendOrPostCallback
        
        Private del_waybillOperationCompleted As System.Threading.SendOrPostCallback
        
        Private confirm_waybillOperationCompleted As System.Threading.SendOrPostCallback
        
        Private reject_waybillOperationCompleted As System.Threading.SendOrPostCallback
        
        Private save_waybill_transporterOperationCompleted As System.Threading.SendOrPostCallback
        
        Private send_waybill_transporterOperationCompleted As System.Threading.SendOrPostCallback
        
        Private close_waybill_transporterOperationCompleted As System.Threading.SendOrPostCallback
        
        Private save_invoiceOperationCompleted As System.Threading.SendOrPostCallback
        
        Private save_waybill_tamplateOperationCompleted As System.Threading.SendOrPostCallback
        
        Private get_waybill_tamplatesOperationCompleted As System.Threading.SendOrPostCallback
        
        Private get_c_waybillOperationCompleted As System.Threading.SendOrPostCallback
        
        Private get_waybill_tamplateOperationCompleted As System.Threading.SendOrPostCallback
        
        Private delete_waybill_tamplateOperationCompleted As System.Threading.SendOrPostCallback
        
        Private save_bar_codeOperationCompleted As System.Threading.SendOrPostCallback
        
        Private delete_bar_codeOperationCompleted As System.Threading.SendOrPostCallback
        
        Private get_bar_codesOperationCompleted As System.Threading.SendOrPostCallback
        
        Private save_car_numbersOperationCompleted As System.Threading.SendOrPostCallback
        
        Private delete_car_numbersOperationCompleted As System.Threading.SendOrPostCallback
        
        Private get_car_numbersOperationCompleted As System.Threading.SendOrPostCallback
        
        Private get_name_from_tinOperationCompleted As System.Threading.SendOrPostCallback
        
        Private get_error_codesOperationCompleted As System.Threading.SendOrPostCallback
        
        Private get_tin_from_un_idOperationCompleted As System.Threading.SendOrPostCallback
        
        Private get_payer_type_from_un_idOperationCompleted As System.Threading.SendOrPostCallback
        
        Private is_vat_payerOperationCompleted As System.Threading.SendOrPostCallback
        
        Private is_vat_payer_tinOperationCompleted As System.Threading.SendOrPostCallback
        
        Private get_adjusted_waybillsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private get_adjusted_waybillOperationCompleted As System.Threading.SendOrPostCallback
        
        Private get_print_pdfOperationCompleted As System.Threading.SendOrPostCallback
        
        Private get_waybill_goods_listOperationCompleted As System.Threading.SendOrPostCallback
        
        Private get_buyer_waybilll_goods_listOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' This is true once a credential mode counts as the caller's choice. While it is false,
        ''' the Url setter may clear default credentials by itself.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        '''<remarks/>
        Public Sub New()
            ' The base constructor runs first, so base defaults are in place before the URL and
            ' credential mode are set here.
            MyBase.New
            ' The endpoint comes from the generated application settings, so it can be changed in
            ' configuration without rebuilding.
            Me.Url = Global.Telbebex.My.MySettings.Default.Operations_ge_rs_services_WayBills
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' This assignment goes through the shadowed setter below, which also sets the flag
                ' to true. The next line must therefore follow it to reset the flag to false,
                ' marking the choice as automatic.
                Me.UseDefaultCredentials = true
                ' For example, with a local endpoint the object ends up with UseDefaultCredentials
                ' = True and the flag False. A later move to a remote URL will then clear the
                ' credentials.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' A remote endpoint leaves the base default credential setting alone. It counts as
                ' already decided, so later Url changes never touch credentials.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows hides the base Url only for code that calls through a WayBills reference. A call
        ''' made through a base-class reference skips this credential logic.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' All three conditions must hold. The current URL must be local, the credentials
                ' must not have been set by the caller, and the new URL must not be local. With a
                ' local current URL, flag False and a new remote URL, the result is True, so
                ' default credentials are turned off. If the caller had set UseDefaultCredentials,
                ' the flag would be True and nothing would change.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' MyBase is used here rather than Me so the flag stays false. The automatic
                    ' choice is undone without being recorded as the caller's choice.
                    MyBase.UseDefaultCredentials = false
                End If
                ' The base URL is replaced only after the check. The test above has to see the old
                ' URL in MyBase.Url while value holds the new one.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' This is shadowed so that every assignment made through this class is tracked. That
        ''' includes the one made in the constructor.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                ' Once this is set, the Url setter no longer overrides the caller's credential
                ' choice. The constructor resets it for the local-endpoint case.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        '''<remarks/>
        Public Event what_is_my_ipCompleted As what_is_my_ipCompletedEventHandler
        
        '''<remarks/>
        Public Event get_server_timeCompleted As get_server_timeCompletedEventHandler
        
        '''<remarks/>
        Public Event create_service_userCompleted As create_service_userCompletedEventHandler
        
        '''<remarks/>
        Public Event update_service_userCompleted As update_service_userCompletedEventHandler
        
        '''<remarks/>
        Public Event get_service_usersCompleted As get_service_usersCompletedEventHandler
        
        '''<remarks/>
        Public Event chek_service_userCompleted As chek_service_userCompletedEventHandler
        
        '''<remarks/>
        Public Event get_akciz_codesCompleted As get_akciz_codesCompletedEventHandler
        
        '''<remarks/>
        Public Event get_waybill_typesCompleted As get_waybill_typesCompletedEventHandler
        
        '''<remarks/>
        Public Event get_waybill_unitsCompleted As get_waybill_unitsCompletedEventHandler
        
        '''<remarks/>
        Public Event get_trans_typesCompleted As get_trans_typesCompletedEventHandler
        
        '''<remarks/>
        Public Event get_wood_typesCompleted As get_wood_typesCompletedEventHandler
        
        '''<remarks/>
        Public Event save_waybillCompleted As save_waybillCompletedEventHandler
        
        '''<remarks/>
        Public Event get_waybillCompleted As get_waybillCompletedEventHandler
        
        '''<remarks/>
        Public Event get_waybill_by_numberCompleted As get_waybill_by_numberCompletedEventHandler
        
    End Class
    
End Namespace
