' Declares the completion events of a SOAP client class. Its HTTP transport and SOAP message
' handling come from SoapHttpClientProtocol. Each event is typed by its own handler delegate, so
' subscribers get arguments specific to that event. Option Strict Off lets late binding and
' implicit narrowing conversions compile in this file, while Option Explicit On still requires
' every variable to be declared.
Option Strict Off
Option Explicit On

Imports Telbebex
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Global.ge.rs.services
    
    Partial Public Class WayBills
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' A handler attached with AddHandler, or through a WithEvents field and Handles, must
        ''' match the signature of its delegate type. Raising an event that has no handlers attached
        ''' does nothing.
        ''' </summary>
        Public Event get_waybillsCompleted As get_waybillsCompletedEventHandler
        
        Public Event get_buyer_waybillsCompleted As get_buyer_waybillsCompletedEventHandler
        
        Public Event get_waybills_exCompleted As get_waybills_exCompletedEventHandler
        
        Public Event get_buyer_waybills_exCompleted As get_buyer_waybills_exCompletedEventHandler
        
        Public Event get_transporter_waybillsCompleted As get_transporter_waybillsCompletedEventHandler
        
        Public Event send_waybillCompleted As send_waybillCompletedEventHandler
        
        Public Event send_waybil_vdCompleted As send_waybil_vdCompletedEventHandler
        
        Public Event close_waybillCompleted As close_waybillCompletedEventHandler
        
        Public Event close_waybill_vdCompleted As close_waybill_vdCompletedEventHandler
        
        Public Event ref_waybillCompleted As ref_waybillCompletedEventHandler
        
        Public Event ref_waybill_vdCompleted As ref_waybill_vdCompletedEventHandler
        
        Public Event del_waybillCompleted As del_waybillCompletedEventHandler
        
        Public Event confirm_waybillCompleted As confirm_waybillCompletedEventHandler
        
        Public Event reject_waybillCompleted As reject_waybillCompletedEventHandler
        
        Public Event save_waybill_transporterCompleted As save_waybill_transporterCompletedEventHandler
        
        Public Event send_waybill_transporterCompleted As send_waybill_transporterCompletedEventHandler
        
        Public Event close_waybill_transporterCompleted As close_waybill_transporterCompletedEventHandler
        
        Public Event save_invoiceCompleted As save_invoiceCompletedEventHandler
        
        Public Event save_waybill_tamplateCompleted As save_waybill_tamplateCompletedEventHandler
        
        Public Event get_waybill_tamplatesCompleted As get_waybill_tamplatesCompletedEventHandler
        
        Public Event get_c_waybillCompleted As get_c_waybillCompletedEventHandler
        
        Public Event get_waybill_tamplateCompleted As get_waybill_tamplateCompletedEventHandler
        
        ''' <summary>
        ''' Every event here is Public, so any code holding a WayBills instance can subscribe or
        ''' unsubscribe. Handlers run in the order they were added.
        ''' </summary>
        Public Event delete_waybill_tamplateCompleted As delete_waybill_tamplateCompletedEventHandler
        
    End Class
    
End Namespace
