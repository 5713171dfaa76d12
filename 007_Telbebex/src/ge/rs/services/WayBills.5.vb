' Wraps a set of remote SOAP waybill operations as typed methods on a SoapHttpClientProtocol
' subclass. Each operation has a blocking function, two Async overloads and a private completion
' callback. The blocking function packs its arguments into an object array for Invoke, which
' serializes them using that function's own signature and attributes and returns the response
' values with the return value at index 0. The Async overloads hand the same array to InvokeAsync,
' together with a lazily created callback stored in a per-operation field. That callback rewraps
' the framework's InvokeCompletedEventArgs and raises the operation's Completed event. Every
' request starts with su and sp.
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
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/get_buyer_waybills_ex", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function get_buyer_waybills_ex(ByVal su As String, ByVal sp As String, ByVal itypes As String, ByVal seller_tin As String, ByVal statuses As String, ByVal car_number As String, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal begin_date_s As Nullable(Of Date), <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal begin_date_e As Nullable(Of Date), <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal create_date_s As Nullable(Of Date), <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal create_date_e As Nullable(Of Date), ByVal driver_tin As String, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal delivery_date_s As Nullable(Of Date), <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal delivery_date_e As Nullable(Of Date), <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal full_amount As Nullable(Of Decimal), ByVal waybill_number As String, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal close_date_s As Nullable(Of Date), <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal close_date_e As Nullable(Of Date), ByVal s_user_ids As String, ByVal comment As String, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal is_confirmed As Nullable(Of Integer)) As System.Xml.XmlNode
            ' Invoke finds the operation by the string name, so it must match this function's name
            ' exactly. It pairs array elements with the function's parameters by position, so the
            ' order here must follow the signature: 20 entries, su at index 0 and is_confirmed at
            ' index 19. A Nullable argument left as Nothing is sent as an element marked nil,
            ' because of IsNullable:=true, rather than being dropped. A SOAP fault or transport
            ' failure surfaces as an exception from Invoke, not as a return value.
            Dim results() As Object = Me.Invoke("get_buyer_waybills_ex", New Object() {su, sp, itypes, seller_tin, statuses, car_number, begin_date_s, begin_date_e, create_date_s, create_date_e, driver_tin, delivery_date_s, delivery_date_e, full_amount, waybill_number, close_date_s, close_date_e, s_user_ids, comment, is_confirmed})
            ' The response's single value arrives at index 0 and is cast to XmlNode, so callers
            ' get the raw result element and must read the waybill fields from it themselves.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        '''<remarks/>
        Public Overloads Sub get_buyer_waybills_exAsync(ByVal su As String, ByVal sp As String, ByVal itypes As String, ByVal seller_tin As String, ByVal statuses As String, ByVal car_number As String, ByVal begin_date_s As Nullable(Of Date), ByVal begin_date_e As Nullable(Of Date), ByVal create_date_s As Nullable(Of Date), ByVal create_date_e As Nullable(Of Date), ByVal driver_tin As String, ByVal delivery_date_s As Nullable(Of Date), ByVal delivery_date_e As Nullable(Of Date), ByVal full_amount As Nullable(Of Decimal), ByVal waybill_number As String, ByVal close_date_s As Nullable(Of Date), ByVal close_date_e As Nullable(Of Date), ByVal s_user_ids As String, ByVal comment As String, ByVal is_confirmed As Nullable(Of Integer))
            ' Forwards to the full overload with Nothing as userState. Two concurrent calls
            ' started this way therefore carry the same state object, and their Completed events
            ' cannot be told apart by UserState.
            Me.get_buyer_waybills_exAsync(su, sp, itypes, seller_tin, statuses, car_number, begin_date_s, begin_date_e, create_date_s, create_date_e, driver_tin, delivery_date_s, delivery_date_e, full_amount, waybill_number, close_date_s, close_date_e, s_user_ids, comment, is_confirmed, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub get_buyer_waybills_exAsync(ByVal su As String, ByVal sp As String, ByVal itypes As String, ByVal seller_tin As String, ByVal statuses As String, ByVal car_number As String, ByVal begin_date_s As Nullable(Of Date), ByVal begin_date_e As Nullable(Of Date), ByVal create_date_s As Nullable(Of Date), ByVal create_date_e As Nullable(Of Date), ByVal driver_tin As String, ByVal delivery_date_s As Nullable(Of Date), ByVal delivery_date_e As Nullable(Of Date), ByVal full_amount As Nullable(Of Decimal), ByVal waybill_number As String, ByVal close_date_s As Nullable(Of Date), ByVal close_date_e As Nullable(Of Date), ByVal s_user_ids As String, ByVal comment As String, ByVal is_confirmed As Nullable(Of Integer), ByVal userState As Object)
            ' Creates the completion delegate on the first async call only and keeps it in the
            ' field, so later calls reuse one delegate instead of allocating a new one each time.
            If (Me.get_buyer_waybills_exOperationCompleted Is Nothing) Then
                ' The delegate points at the private handler below. That handler is the only place
                ' the public Completed event is raised for this operation.
                Me.get_buyer_waybills_exOperationCompleted = AddressOf Me.Onget_buyer_waybills_exOperationCompleted
            End If
            ' The array must mirror the one in the blocking function, index for index. InvokeAsync
            ' serializes it with the metadata of the function named "get_buyer_waybills_ex",
            ' including its nullable-element attributes, which this overload does not carry
            ' itself. InvokeAsync returns at once. The callback runs later, with userState passed
            ' through untouched.
            Me.InvokeAsync("get_buyer_waybills_ex", New Object() {su, sp, itypes, seller_tin, statuses, car_number, begin_date_s, begin_date_e, create_date_s, create_date_e, driver_tin, delivery_date_s, delivery_date_e, full_amount, waybill_number, close_date_s, close_date_e, s_user_ids, comment, is_confirmed}, Me.get_buyer_waybills_exOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Receives the framework's completion object for both successful and failed calls. A
        ''' failed call arrives here with Error set rather than as a thrown exception.
        ''' </summary>
        Private Sub Onget_buyer_waybills_exOperationCompleted(ByVal arg As Object)
            ' The Event-suffixed field is the backing delegate that Visual Basic generates for the
            ' Completed event, and it is Nothing while no handler is attached. When nobody
            ' listens, the cast and the event args allocation are skipped entirely.
            If (Not (Me.get_buyer_waybills_exCompletedEvent) Is Nothing) Then
                ' The callback parameter is typed Object by the delegate signature. InvokeAsync
                ' passes an InvokeCompletedEventArgs, so this cast is expected to succeed.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Copies Results, Error, Cancelled and UserState into the operation-specific args
                ' type without inspecting them. Handlers therefore receive the raw result array
                ' and must check Error and Cancelled themselves before using it.
                RaiseEvent get_buyer_waybills_exCompleted(Me, New get_buyer_waybills_exCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/get_transporter_waybills", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function get_transporter_waybills(ByVal su As String, ByVal sp As String, ByVal buyer_tin As String, ByVal statuses As String, ByVal car_number As String, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal begin_date_s As Nullable(Of Date), <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal begin_date_e As Nullable(Of Date), <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal create_date_s As Nullable(Of Date), <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal create_date_e As Nullable(Of Date), ByVal driver_tin As String, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal delivery_date_s As Nullable(Of Date), <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal delivery_date_e As Nullable(Of Date), <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal full_amount As Nullable(Of Decimal), ByVal waybill_number As String, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal close_date_s As Nullable(Of Date), <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal close_date_e As Nullable(Of Date), ByVal s_user_ids As String, ByVal comment As String, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal is_confirmed As Nullable(Of Integer)) As System.Xml.XmlNode
            ' Same pattern as the buyer query, but with 19 entries: buyer_tin takes the third slot
            ' and there is no itypes. Because matching is positional, moving any parameter in the
            ' signature without moving it here would send the values under the wrong element
            ' names.
            Dim results() As Object = Me.Invoke("get_transporter_waybills", New Object() {su, sp, buyer_tin, statuses, car_number, begin_date_s, begin_date_e, create_date_s, create_date_e, driver_tin, delivery_date_s, delivery_date_e, full_amount, waybill_number, close_date_s, close_date_e, s_user_ids, comment, is_confirmed})
            ' Returns the response element as an XmlNode. When the service sends an empty result,
            ' the cast yields Nothing rather than an empty node.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        '''<remarks/>
        Public Overloads Sub get_transporter_waybillsAsync(ByVal su As String, ByVal sp As String, ByVal buyer_tin As String, ByVal statuses As String, ByVal car_number As String, ByVal begin_date_s As Nullable(Of Date), ByVal begin_date_e As Nullable(Of Date), ByVal create_date_s As Nullable(Of Date), ByVal create_date_e As Nullable(Of Date), ByVal driver_tin As String, ByVal delivery_date_s As Nullable(Of Date), ByVal delivery_date_e As Nullable(Of Date), ByVal full_amount As Nullable(Of Decimal), ByVal waybill_number As String, ByVal close_date_s As Nullable(Of Date), ByVal close_date_e As Nullable(Of Date), ByVal s_user_ids As String, ByVal comment As String, ByVal is_confirmed As Nullable(Of Integer))
            ' Convenience overload, identical to calling the full overload with userState set to
            ' Nothing.
            Me.get_transporter_waybillsAsync(su, sp, buyer_tin, statuses, car_number, begin_date_s, begin_date_e, create_date_s, create_date_e, driver_tin, delivery_date_s, delivery_date_e, full_amount, waybill_number, close_date_s, close_date_e, s_user_ids, comment, is_confirmed, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub get_transporter_waybillsAsync(ByVal su As String, ByVal sp As String, ByVal buyer_tin As String, ByVal statuses As String, ByVal car_number As String, ByVal begin_date_s As Nullable(Of Date), ByVal begin_date_e As Nullable(Of Date), ByVal create_date_s As Nullable(Of Date), ByVal create_date_e As Nullable(Of Date), ByVal driver_tin As String, ByVal delivery_date_s As Nullable(Of Date), ByVal delivery_date_e As Nullable(Of Date), ByVal full_amount As Nullable(Of Decimal), ByVal waybill_number As String, ByVal close_date_s As Nullable(Of Date), ByVal close_date_e As Nullable(Of Date), ByVal s_user_ids As String, ByVal comment As String, ByVal is_confirmed As Nullable(Of Integer), ByVal userState As Object)
            ' The delegate is created once per proxy instance. Async calls made on different
            ' instances each build their own.
            If (Me.get_transporter_waybillsOperationCompleted Is Nothing) Then
                Me.get_transporter_waybillsOperationCompleted = AddressOf Me.Onget_transporter_waybillsOperationCompleted
            End If
            ' The request array must stay in step with the blocking get_transporter_waybills
            ' signature, since serialization is driven by that function's metadata, looked up by
            ' the operation name string.
            Me.InvokeAsync("get_transporter_waybills", New Object() {su, sp, buyer_tin, statuses, car_number, begin_date_s, begin_date_e, create_date_s, create_date_e, driver_tin, delivery_date_s, delivery_date_e, full_amount, waybill_number, close_date_s, close_date_e, s_user_ids, comment, is_confirmed}, Me.get_transporter_waybillsOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs when the transporter query finishes, successfully or not, and forwards the outcome
        ''' only if the matching Completed event has subscribers.
        ''' </summary>
        Private Sub Onget_transporter_waybillsOperationCompleted(ByVal arg As Object)
            ' Skips all work when get_transporter_waybillsCompleted has no handlers attached.
            If (Not (Me.get_transporter_waybillsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Wraps the raw completion data so subscribers get a type tied to this operation,
                ' with the caller's userState preserved.
                RaiseEvent get_transporter_waybillsCompleted(Me, New get_transporter_waybillsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/send_waybill", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function send_waybill(ByVal su As String, ByVal sp As String, ByVal waybill_id As Integer) As String
            ' Sends only the three values su, sp and waybill_id. Unlike the query calls, there are
            ' no nullable filters here.
            Dim results() As Object = Me.Invoke("send_waybill", New Object() {su, sp, waybill_id})
            ' The operation's result comes back as a String at index 0. The cast is a plain
            ' conversion, so a missing value becomes Nothing.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub send_waybillAsync(ByVal su As String, ByVal sp As String, ByVal waybill_id As Integer)
            ' Delegates to the userState overload with Nothing.
            Me.send_waybillAsync(su, sp, waybill_id, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub send_waybillAsync(ByVal su As String, ByVal sp As String, ByVal waybill_id As Integer, ByVal userState As Object)
            ' Lazily creates the shared completion delegate, the same way as every other operation
            ' in the class.
            If (Me.send_waybillOperationCompleted Is Nothing) Then
                Me.send_waybillOperationCompleted = AddressOf Me.Onsend_waybillOperationCompleted
            End If
            ' The three-element array matches send_waybill's signature, and the callback receives
            ' the outcome through Onsend_waybillOperationCompleted.
            Me.InvokeAsync("send_waybill", New Object() {su, sp, waybill_id}, Me.send_waybillOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Turns the generic completion into the send_waybillCompleted event, provided a handler is
        ''' attached.
        ''' </summary>
        Private Sub Onsend_waybillOperationCompleted(ByVal arg As Object)
            If (Not (Me.send_waybillCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent send_waybillCompleted(Me, New send_waybillCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/send_waybil_vd", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function send_waybil_vd(ByVal su As String, ByVal sp As String, ByVal begin_date As Date, ByVal waybill_id As Integer) As String
            ' begin_date is a plain Date, not a Nullable, so it is always serialized. A caller
            ' passing Nothing sends Date.MinValue rather than omitting the element. The order su,
            ' sp, begin_date, waybill_id must match the signature.
            Dim results() As Object = Me.Invoke("send_waybil_vd", New Object() {su, sp, begin_date, waybill_id})
            ' Returns the String at index 0, the same way send_waybill does.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub send_waybil_vdAsync(ByVal su As String, ByVal sp As String, ByVal begin_date As Date, ByVal waybill_id As Integer)
            ' Forwards with a Nothing userState.
            Me.send_waybil_vdAsync(su, sp, begin_date, waybill_id, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub send_waybil_vdAsync(ByVal su As String, ByVal sp As String, ByVal begin_date As Date, ByVal waybill_id As Integer, ByVal userState As Object)
            ' First use of send_waybil_vdAsync on this instance creates the callback delegate, and
            ' later uses reuse it.
            If (Me.send_waybil_vdOperationCompleted Is Nothing) Then
                Me.send_waybil_vdOperationCompleted = AddressOf Me.Onsend_waybil_vdOperationCompleted
            End If
            ' The operation name string and the array layout must both match the blocking
            ' send_waybil_vd function, including its spelling, or the framework cannot locate the
            ' method metadata.
            Me.InvokeAsync("send_waybil_vd", New Object() {su, sp, begin_date, waybill_id}, Me.send_waybil_vdOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises send_waybil_vdCompleted with the rewrapped completion data when subscribers
        ''' exist.
        ''' </summary>
        Private Sub Onsend_waybil_vdOperationCompleted(ByVal arg As Object)
            If (Not (Me.send_waybil_vdCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent send_waybil_vdCompleted(Me, New send_waybil_vdCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/close_waybill", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function close_waybill(ByVal su As String, ByVal sp As String, ByVal waybill_id As Integer) As Integer
            ' Sends su, sp and waybill_id for the close operation.
            Dim results() As Object = Me.Invoke("close_waybill", New Object() {su, sp, waybill_id})
            ' Converts index 0 to Integer. Under Visual Basic conversion rules, a Nothing value
            ' would become 0 rather than throwing, so 0 cannot be told apart from an absent result
            ' here.
            Return CType(results(0),Integer)
        End Function
        
        '''<remarks/>
        Public Overloads Sub close_waybillAsync(ByVal su As String, ByVal sp As String, ByVal waybill_id As Integer)
            ' Delegates to the full overload with userState Nothing.
            Me.close_waybillAsync(su, sp, waybill_id, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub close_waybillAsync(ByVal su As String, ByVal sp As String, ByVal waybill_id As Integer, ByVal userState As Object)
            ' Ensures the close_waybill completion delegate exists before the asynchronous call is
            ' queued.
            If (Me.close_waybillOperationCompleted Is Nothing) Then
                Me.close_waybillOperationCompleted = AddressOf Me.Onclose_waybillOperationCompleted
            End If
            ' Begins the close asynchronously. The result reaches subscribers only through
            ' close_waybillCompleted.
            Me.InvokeAsync("close_waybill", New Object() {su, sp, waybill_id}, Me.close_waybillOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion handler for close_waybill, following the same check, cast and raise sequence
        ''' as the other handlers.
        ''' </summary>
        Private Sub Onclose_waybillOperationCompleted(ByVal arg As Object)
            If (Not (Me.close_waybillCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent close_waybillCompleted(Me, New close_waybillCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/close_waybill_vd", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function close_waybill_vd(ByVal su As String, ByVal sp As String, ByVal delivery_date As Date, ByVal waybill_id As Integer) As Integer
            ' Like close_waybill, but with a non-nullable delivery_date placed between sp and
            ' waybill_id. That position must agree with the signature.
            Dim results() As Object = Me.Invoke("close_waybill_vd", New Object() {su, sp, delivery_date, waybill_id})
            ' Integer result taken from index 0. A Nothing value converts to 0.
            Return CType(results(0),Integer)
        End Function
        
        '''<remarks/>
        Public Overloads Sub close_waybill_vdAsync(ByVal su As String, ByVal sp As String, ByVal delivery_date As Date, ByVal waybill_id As Integer)
            ' Forwards with Nothing as userState.
            Me.close_waybill_vdAsync(su, sp, delivery_date, waybill_id, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub close_waybill_vdAsync(ByVal su As String, ByVal sp As String, ByVal delivery_date As Date, ByVal waybill_id As Integer, ByVal userState As Object)
            ' Lazily creates the close_waybill_vd completion delegate.
            If (Me.close_waybill_vdOperationCompleted Is Nothing) Then
                Me.close_waybill_vdOperationCompleted = AddressOf Me.Onclose_waybill_vdOperationCompleted
            End If
            ' The four-element array mirrors close_waybill_vd's signature, with the date third and
            ' the id fourth.
            Me.InvokeAsync("close_waybill_vd", New Object() {su, sp, delivery_date, waybill_id}, Me.close_waybill_vdOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises close_waybill_vdCompleted when handlers are attached, passing Error and Cancelled
        ''' through untouched.
        ''' </summary>
        Private Sub Onclose_waybill_vdOperationCompleted(ByVal arg As Object)
            If (Not (Me.close_waybill_vdCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent close_waybill_vdCompleted(Me, New close_waybill_vdCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ref_waybill", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ref_waybill(ByVal su As String, ByVal sp As String, ByVal waybill_id As Integer) As Integer
            ' Three-value request for ref_waybill, keyed by waybill_id.
            Dim results() As Object = Me.Invoke("ref_waybill", New Object() {su, sp, waybill_id})
            ' Integer result from index 0.
            Return CType(results(0),Integer)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ref_waybillAsync(ByVal su As String, ByVal sp As String, ByVal waybill_id As Integer)
            ' Forwards with Nothing as userState.
            Me.ref_waybillAsync(su, sp, waybill_id, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ref_waybillAsync(ByVal su As String, ByVal sp As String, ByVal waybill_id As Integer, ByVal userState As Object)
            ' Creates the ref_waybill completion delegate once per instance.
            If (Me.ref_waybillOperationCompleted Is Nothing) Then
                Me.ref_waybillOperationCompleted = AddressOf Me.Onref_waybillOperationCompleted
            End If
            ' Queues ref_waybill asynchronously with the same argument order as the blocking call.
            Me.InvokeAsync("ref_waybill", New Object() {su, sp, waybill_id}, Me.ref_waybillOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Rewraps the completion into ref_waybillCompletedEventArgs for subscribers.
        ''' </summary>
        Private Sub Onref_waybillOperationCompleted(ByVal arg As Object)
            If (Not (Me.ref_waybillCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ref_waybillCompleted(Me, New ref_waybillCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ref_waybill_vd", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ref_waybill_vd(ByVal su As String, ByVal sp As String, ByVal waybill_id As Integer, ByVal comment As String) As Integer
            ' Here comment follows waybill_id, unlike in the query operations, where comment comes
            ' near the end. The array order follows this signature, not the queries'.
            Dim results() As Object = Me.Invoke("ref_waybill_vd", New Object() {su, sp, waybill_id, comment})
            ' Integer result from index 0.
            Return CType(results(0),Integer)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ref_waybill_vdAsync(ByVal su As String, ByVal sp As String, ByVal waybill_id As Integer, ByVal comment As String)
            ' Forwards with Nothing as userState.
            Me.ref_waybill_vdAsync(su, sp, waybill_id, comment, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ref_waybill_vdAsync(ByVal su As String, ByVal sp As String, ByVal waybill_id As Integer, ByVal comment As String, ByVal userState As Object)
            ' Lazily creates the ref_waybill_vd completion delegate.
            If (Me.ref_waybill_vdOperationCompleted Is Nothing) Then
                Me.ref_waybill_vdOperationCompleted = AddressOf Me.Onref_waybill_vdOperationCompleted
            End If
            ' The four-element array must keep comment last to match ref_waybill_vd.
            Me.InvokeAsync("ref_waybill_vd", New Object() {su, sp, waybill_id, comment}, Me.ref_waybill_vdOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises ref_waybill_vdCompleted when handlers exist.
        ''' </summary>
        Private Sub Onref_waybill_vdOperationCompleted(ByVal arg As Object)
            If (Not (Me.ref_waybill_vdCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ref_waybill_vdCompleted(Me, New ref_waybill_vdCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/del_waybill", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function del_waybill(ByVal su As String, ByVal sp As String, ByVal waybill_id As Integer) As Integer
            ' Sends su, sp and waybill_id for del_waybill.
            Dim results() As Object = Me.Invoke("del_waybill", New Object() {su, sp, waybill_id})
            ' Integer result from index 0. A Nothing value converts to 0.
            Return CType(results(0),Integer)
        End Function
        
        '''<remarks/>
        Public Overloads Sub del_waybillAsync(ByVal su As String, ByVal sp As String, ByVal waybill_id As Integer)
            ' Forwards with Nothing as userState.
            Me.del_waybillAsync(su, sp, waybill_id, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub del_waybillAsync(ByVal su As String, ByVal sp As String, ByVal waybill_id As Integer, ByVal userState As Object)
            ' Creates the del_waybill completion delegate on first use.
            If (Me.del_waybillOperationCompleted Is Nothing) Then
                Me.del_waybillOperationCompleted = AddressOf Me.Ondel_waybillOperationCompleted
            End If
            ' Queues del_waybill with the same three-value array as the blocking call.
            Me.InvokeAsync("del_waybill", New Object() {su, sp, waybill_id}, Me.del_waybillOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Forwards the del_waybill outcome to del_waybillCompleted subscribers.
        ''' </summary>
        Private Sub Ondel_waybillOperationCompleted(ByVal arg As Object)
            If (Not (Me.del_waybillCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent del_waybillCompleted(Me, New del_waybillCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/confirm_waybill", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function confirm_waybill(ByVal su As String, ByVal sp As String, ByVal waybill_id As Integer) As Boolean
            ' Sends su, sp and waybill_id for confirm_waybill.
            Dim results() As Object = Me.Invoke("confirm_waybill", New Object() {su, sp, waybill_id})
            ' The result is cast to Boolean. Under Visual Basic conversion rules, a Nothing value
            ' becomes False, so an absent result looks the same as a negative one.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub confirm_waybillAsync(ByVal su As String, ByVal sp As String, ByVal waybill_id As Integer)
            ' Forwards with Nothing as userState.
            Me.confirm_waybillAsync(su, sp, waybill_id, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub confirm_waybillAsync(ByVal su As String, ByVal sp As String, ByVal waybill_id As Integer, ByVal userState As Object)
            ' Creates the confirm_waybill completion delegate once per instance.
            If (Me.confirm_waybillOperationCompleted Is Nothing) Then
                Me.confirm_waybillOperationCompleted = AddressOf Me.Onconfirm_waybillOperationCompleted
            End If
            ' Queues confirm_waybill asynchronously with the three-value array.
            Me.InvokeAsync("confirm_waybill", New Object() {su, sp, waybill_id}, Me.confirm_waybillOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises confirm_waybillCompleted with the rewrapped completion data.
        ''' </summary>
        Private Sub Onconfirm_waybillOperationCompleted(ByVal arg As Object)
            If (Not (Me.confirm_waybillCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent confirm_waybillCompleted(Me, New confirm_waybillCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/reject_waybill", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function reject_waybill(ByVal su As String, ByVal sp As String, ByVal waybill_id As Integer) As Boolean
            ' Same shape as confirm_waybill, with the three values su, sp and waybill_id.
            Dim results() As Object = Me.Invoke("reject_waybill", New Object() {su, sp, waybill_id})
            ' Boolean result from index 0. A Nothing value becomes False.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub reject_waybillAsync(ByVal su As String, ByVal sp As String, ByVal waybill_id As Integer)
            ' Forwards with Nothing as userState.
            Me.reject_waybillAsync(su, sp, waybill_id, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub reject_waybillAsync(ByVal su As String, ByVal sp As String, ByVal waybill_id As Integer, ByVal userState As Object)
            ' Creates the reject_waybill completion delegate on first use.
            If (Me.reject_waybillOperationCompleted Is Nothing) Then
                Me.reject_waybillOperationCompleted = AddressOf Me.Onreject_waybillOperationCompleted
            End If
            ' Queues reject_waybill asynchronously.
            Me.InvokeAsync("reject_waybill", New Object() {su, sp, waybill_id}, Me.reject_waybillOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Forwards the reject_waybill outcome to reject_waybillCompleted subscribers.
        ''' </summary>
        Private Sub Onreject_waybillOperationCompleted(ByVal arg As Object)
            If (Not (Me.reject_waybillCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent reject_waybillCompleted(Me, New reject_waybillCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/save_waybill_transporter", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function save_waybill_transporter(ByVal su As String, ByVal sp As String, ByVal waybill_id As Integer, ByVal car_number As String, ByVal driver_tin As String, ByVal chek_driver_tin As Integer, ByVal driver_name As String, ByVal trans_id As Integer, ByVal trans_txt As String, ByVal reception_info As String, ByVal receiver_info As String) As Integer
            ' The largest write call, with 11 values. waybill_id and chek_driver_tin and trans_id
            ' are Integers, so they are always sent. String arguments left as Nothing are passed
            ' to the serializer as Nothing. Each position must match the signature, for example
            ' driver_tin at index 4 and chek_driver_tin at index 5.
            Dim results() As Object = Me.Invoke("save_waybill_transporter", New Object() {su, sp, waybill_id, car_number, driver_tin, chek_driver_tin, driver_name, trans_id, trans_txt, reception_info, receiver_info})
            ' Integer result from index 0.
            Return CType(results(0),Integer)
        End Function
        
        '''<remarks/>
        Public Overloads Sub save_waybill_transporterAsync(ByVal su As String, ByVal sp As String, ByVal waybill_id As Integer, ByVal car_number As String, ByVal driver_tin As String, ByVal chek_driver_tin As Integer, ByVal driver_name As String, ByVal trans_id As Integer, ByVal trans_txt As String, ByVal reception_info As String, ByVal receiver_info As String)
            ' Forwards all ten operation arguments plus a Nothing userState.
            Me.save_waybill_transporterAsync(su, sp, waybill_id, car_number, driver_tin, chek_driver_tin, driver_name, trans_id, trans_txt, reception_info, receiver_info, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub save_waybill_transporterAsync(ByVal su As String, ByVal sp As String, ByVal waybill_id As Integer, ByVal car_number As String, ByVal driver_tin As String, ByVal chek_driver_tin As Integer, ByVal driver_name As String, ByVal trans_id As Integer, ByVal trans_txt As String, ByVal reception_info As String, ByVal receiver_info As String, ByVal userState As Object)
            ' Creates the save_waybill_transporter completion delegate once per instance.
            If (Me.save_waybill_transporterOperationCompleted Is Nothing) Then
                Me.save_waybill_transporterOperationCompleted = AddressOf Me.Onsave_waybill_transporterOperationCompleted
            End If
            ' The 11-element array must match the blocking save_waybill_transporter signature
            ' exactly, since its metadata drives serialization.
            Me.InvokeAsync("save_waybill_transporter", New Object() {su, sp, waybill_id, car_number, driver_tin, chek_driver_tin, driver_name, trans_id, trans_txt, reception_info, receiver_info}, Me.save_waybill_transporterOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises save_waybill_transporterCompleted when handlers are attached.
        ''' </summary>
        Private Sub Onsave_waybill_transporterOperationCompleted(ByVal arg As Object)
            If (Not (Me.save_waybill_transporterCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent save_waybill_transporterCompleted(Me, New save_waybill_transporterCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/send_waybill_transporter", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function send_waybill_transporter(ByVal su As String, ByVal sp As String, ByVal waybill_id As Integer, ByVal begin_date As Date, ByRef waybill_number As String) As Integer
            ' waybill_number is ByRef and is left out of the request array. Invoke therefore
            ' treats it as a response-only value and sends just four inputs.
            Dim results() As Object = Me.Invoke("send_waybill_transporter", New Object() {su, sp, waybill_id, begin_date})
            ' Response values come after the return value, so waybill_number is read from index 1
            ' and written back to the caller's variable.
            waybill_number = CType(results(1),String)
            ' The Integer return value sits at index 0, ahead of the out value read above.
            Return CType(results(0),Integer)
        End Function
        
        '''<remarks/>
        Public Overloads Sub send_waybill_transporterAsync(ByVal su As String, ByVal sp As String, ByVal waybill_id As Integer, ByVal begin_date As Date)
            ' This overload has no waybill_number parameter, because the asynchronous form cannot
            ' write to a caller's variable. The value returns only inside the event's Results.
            Me.send_waybill_transporterAsync(su, sp, waybill_id, begin_date, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub send_waybill_transporterAsync(ByVal su As String, ByVal sp As String, ByVal waybill_id As Integer, ByVal begin_date As Date, ByVal userState As Object)
            ' Creates the send_waybill_transporter completion delegate on first use.
            If (Me.send_waybill_transporterOperationCompleted Is Nothing) Then
                Me.send_waybill_transporterOperationCompleted = AddressOf Me.Onsend_waybill_transporterOperationCompleted
            End If
            ' Sends the same four inputs as the blocking call. Both the return value and
            ' waybill_number come back together in the completion's Results array.
            Me.InvokeAsync("send_waybill_transporter", New Object() {su, sp, waybill_id, begin_date}, Me.send_waybill_transporterOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs when send_waybill_transporter finishes and forwards the outcome only if subscribers
        ''' exist.
        ''' </summary>
        Private Sub Onsend_waybill_transporterOperationCompleted(ByVal arg As Object)
            If (Not (Me.send_waybill_transporterCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The whole Results array, holding both the Integer at index 0 and waybill_number
                ' at index 1, is handed to the event args type, so subscribers can reach both
                ' values from it.
                RaiseEvent send_waybill_transporterCompleted(Me, New send_waybill_transporterCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
    End Class
    
End Namespace
