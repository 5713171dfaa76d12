' Calls operations of a remote SOAP waybill service through the SoapHttpClientProtocol base class,
' offering each operation as a blocking function and as a pair of asynchronous overloads. The
' blocking form hands the operation name and an argument array to Invoke and casts the first
' element of the returned array to the declared result type. The asynchronous form binds a
' per-operation callback delegate on first use and passes it to InvokeAsync along with the
' caller's userState. That callback then wraps the InvokeCompletedEventArgs in a typed argument
' object and raises the matching Completed event. Argument arrays must list values in the same
' order as the method's parameters, because the base class pairs them by position when building
' the request.
Option Strict Off
Option Explicit On

Imports Telbebex
Imports System
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Global.ge.rs.services
    
    Partial Public Class WayBills
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Each event declaration also makes Visual Basic create a hidden field named after the
        ''' event with an Event suffix, and the completion callbacks test that field for Nothing
        ''' before raising.
        ''' </summary>
        Public Event save_bar_codeCompleted As save_bar_codeCompletedEventHandler
        
        Public Event delete_bar_codeCompleted As delete_bar_codeCompletedEventHandler
        
        Public Event get_bar_codesCompleted As get_bar_codesCompletedEventHandler
        
        Public Event save_car_numbersCompleted As save_car_numbersCompletedEventHandler
        
        Public Event delete_car_numbersCompleted As delete_car_numbersCompletedEventHandler
        
        Public Event get_car_numbersCompleted As get_car_numbersCompletedEventHandler
        
        Public Event get_name_from_tinCompleted As get_name_from_tinCompletedEventHandler
        
        Public Event get_error_codesCompleted As get_error_codesCompletedEventHandler
        
        Public Event get_tin_from_un_idCompleted As get_tin_from_un_idCompletedEventHandler
        
        Public Event get_payer_type_from_un_idCompleted As get_payer_type_from_un_idCompletedEventHandler
        
        Public Event is_vat_payerCompleted As is_vat_payerCompletedEventHandler
        
        Public Event is_vat_payer_tinCompleted As is_vat_payer_tinCompletedEventHandler
        
        Public Event get_adjusted_waybillsCompleted As get_adjusted_waybillsCompletedEventHandler
        
        Public Event get_adjusted_waybillCompleted As get_adjusted_waybillCompletedEventHandler
        
        Public Event get_print_pdfCompleted As get_print_pdfCompletedEventHandler
        
        Public Event get_waybill_goods_listCompleted As get_waybill_goods_listCompletedEventHandler
        
        Public Event get_buyer_waybilll_goods_listCompleted As get_buyer_waybilll_goods_listCompletedEventHandler
        
        ''' <summary>
        ''' The SOAPAction value and the request and response namespaces here must agree with the
        ''' service description. Literal, wrapped style puts the parameters as child elements of an
        ''' element named after the operation.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/what_is_my_ip", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function what_is_my_ip() As String
            ' New Object(-1) {} is an empty array because an upper bound of -1 gives zero
            ' elements; this operation sends no parameters.
            Dim results() As Object = Me.Invoke("what_is_my_ip", New Object(-1) {})
            ' The service's return value is element 0 of the results array, and CType turns a
            ' missing value into Nothing rather than throwing.
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub what_is_my_ipAsync()
            ' Passing Nothing as userState means concurrent calls made through this overload
            ' cannot be told apart in the completion event.
            Me.what_is_my_ipAsync(Nothing)
        End Sub
        
        Public Overloads Sub what_is_my_ipAsync(ByVal userState As Object)
            ' The callback delegate is created only on the first asynchronous call and then reused
            ' by every later call to this operation.
            If (Me.what_is_my_ipOperationCompleted Is Nothing) Then
                Me.what_is_my_ipOperationCompleted = AddressOf Me.Onwhat_is_my_ipOperationCompleted
            End If
            ' InvokeAsync returns at once, and the result arrives later through
            ' Onwhat_is_my_ipOperationCompleted.
            Me.InvokeAsync("what_is_my_ip", New Object(-1) {}, Me.what_is_my_ipOperationCompleted, userState)
        End Sub
        
        Private Sub Onwhat_is_my_ipOperationCompleted(ByVal arg As Object)
            ' With no handler attached, the result is dropped without building an argument object.
            If (Not (Me.what_is_my_ipCompletedEvent) Is Nothing) Then
                ' The base class passes the completion data as an untyped Object, so it must be
                ' cast before Results, Error, Cancelled and UserState can be read.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error, Cancelled and UserState are forwarded unchanged, so handlers must check
                ' Error and Cancelled before relying on Results.
                RaiseEvent what_is_my_ipCompleted(Me, New what_is_my_ipCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/get_server_time", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function get_server_time() As String
            ' The server time comes back as a String and is not parsed here, so its format is
            ' whatever the service sends.
            Dim results() As Object = Me.Invoke("get_server_time", New Object(-1) {})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub get_server_timeAsync()
            ' Delegates to the stateful overload with a Nothing userState, the same way as
            ' what_is_my_ipAsync.
            Me.get_server_timeAsync(Nothing)
        End Sub
        
        Public Overloads Sub get_server_timeAsync(ByVal userState As Object)
            ' Same lazy, one-time binding of the completion delegate as for what_is_my_ip.
            If (Me.get_server_timeOperationCompleted Is Nothing) Then
                Me.get_server_timeOperationCompleted = AddressOf Me.Onget_server_timeOperationCompleted
            End If
            Me.InvokeAsync("get_server_time", New Object(-1) {}, Me.get_server_timeOperationCompleted, userState)
        End Sub
        
        Private Sub Onget_server_timeOperationCompleted(ByVal arg As Object)
            If (Not (Me.get_server_timeCompletedEvent) Is Nothing) Then
                ' The same cast and forwarding as the other callbacks, giving a
                ' get_server_time-specific argument type.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent get_server_timeCompleted(Me, New get_server_timeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/create_service_user", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function create_service_user(ByVal user_name As String, ByVal user_password As String, ByVal ip As String, ByVal name As String, ByVal su As String, ByVal sp As String) As Boolean
            ' The six values are sent in declaration order (user_name, user_password, ip, name,
            ' su, sp), and reordering this array would swap fields on the wire.
            Dim results() As Object = Me.Invoke("create_service_user", New Object() {user_name, user_password, ip, name, su, sp})
            ' The Boolean result is read from element 0; a missing value becomes False through
            ' CType.
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub create_service_userAsync(ByVal user_name As String, ByVal user_password As String, ByVal ip As String, ByVal name As String, ByVal su As String, ByVal sp As String)
            ' Forwards all six arguments plus a Nothing userState to the full overload.
            Me.create_service_userAsync(user_name, user_password, ip, name, su, sp, Nothing)
        End Sub
        
        Public Overloads Sub create_service_userAsync(ByVal user_name As String, ByVal user_password As String, ByVal ip As String, ByVal name As String, ByVal su As String, ByVal sp As String, ByVal userState As Object)
            If (Me.create_service_userOperationCompleted Is Nothing) Then
                Me.create_service_userOperationCompleted = AddressOf Me.Oncreate_service_userOperationCompleted
            End If
            ' Builds the same six-element argument array as the blocking call, so both paths send
            ' identical requests.
            Me.InvokeAsync("create_service_user", New Object() {user_name, user_password, ip, name, su, sp}, Me.create_service_userOperationCompleted, userState)
        End Sub
        
        Private Sub Oncreate_service_userOperationCompleted(ByVal arg As Object)
            ' Raises create_service_userCompleted only when at least one handler is attached.
            If (Not (Me.create_service_userCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent create_service_userCompleted(Me, New create_service_userCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/update_service_user", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function update_service_user(ByVal user_name As String, ByVal user_password As String, ByVal ip As String, ByVal name As String, ByVal su As String, ByVal sp As String) As Boolean
            ' Same parameter order and shape as create_service_user, sent under a different
            ' operation name and SOAPAction.
            Dim results() As Object = Me.Invoke("update_service_user", New Object() {user_name, user_password, ip, name, su, sp})
            ' The Boolean reply is taken from element 0, as in create_service_user.
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub update_service_userAsync(ByVal user_name As String, ByVal user_password As String, ByVal ip As String, ByVal name As String, ByVal su As String, ByVal sp As String)
            Me.update_service_userAsync(user_name, user_password, ip, name, su, sp, Nothing)
        End Sub
        
        Public Overloads Sub update_service_userAsync(ByVal user_name As String, ByVal user_password As String, ByVal ip As String, ByVal name As String, ByVal su As String, ByVal sp As String, ByVal userState As Object)
            ' The delegate for update_service_user is bound once and kept in its own field,
            ' separate from the create_service_user delegate.
            If (Me.update_service_userOperationCompleted Is Nothing) Then
                Me.update_service_userOperationCompleted = AddressOf Me.Onupdate_service_userOperationCompleted
            End If
            Me.InvokeAsync("update_service_user", New Object() {user_name, user_password, ip, name, su, sp}, Me.update_service_userOperationCompleted, userState)
        End Sub
        
        Private Sub Onupdate_service_userOperationCompleted(ByVal arg As Object)
            ' The same handler check and argument wrapping as the other callbacks, giving
            ' update_service_userCompletedEventArgs.
            If (Not (Me.update_service_userCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent update_service_userCompleted(Me, New update_service_userCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/get_service_users", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function get_service_users(ByVal user_name As String, ByVal user_password As String) As System.Xml.XmlNode
            ' Only the two credential values are sent for this query.
            Dim results() As Object = Me.Invoke("get_service_users", New Object() {user_name, user_password})
            ' The reply is returned as a raw XmlNode with no further mapping, so callers must walk
            ' the XML themselves.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        Public Overloads Sub get_service_usersAsync(ByVal user_name As String, ByVal user_password As String)
            ' Forwards to the stateful overload with a Nothing userState.
            Me.get_service_usersAsync(user_name, user_password, Nothing)
        End Sub
        
        Public Overloads Sub get_service_usersAsync(ByVal user_name As String, ByVal user_password As String, ByVal userState As Object)
            ' Binds Onget_service_usersOperationCompleted the first time this asynchronous query
            ' is made.
            If (Me.get_service_usersOperationCompleted Is Nothing) Then
                Me.get_service_usersOperationCompleted = AddressOf Me.Onget_service_usersOperationCompleted
            End If
            ' Sends the same two-element array as the blocking get_service_users, and completion
            ' is reported through the bound delegate.
            Me.InvokeAsync("get_service_users", New Object() {user_name, user_password}, Me.get_service_usersOperationCompleted, userState)
        End Sub
        
    End Class
    
End Namespace
