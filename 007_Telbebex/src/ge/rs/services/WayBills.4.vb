' Turns calls to a remote SOAP service into ordinary method calls. Each operation has a blocking
' function that packs its arguments into an object array, passes it to the base class Invoke, and
' casts the returned array back to typed values. Each operation also has two Async subs. The
' shorter one passes Nothing as userState to the longer one, which creates and caches a callback
' delegate and then starts InvokeAsync. When the reply arrives, the private
' On...OperationCompleted sub copies the InvokeCompletedEventArgs into the operation's own event
' arguments and raises its Completed event. All three members of an operation share one name
' string and one argument order, and both must stay aligned with the blocking function's signature
' and SOAP attributes.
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
        ''' Runs when an asynchronous get_service_users call finishes. The argument arrives typed as
        ''' Object because it comes through a SendOrPostCallback, so it is cast back to
        ''' InvokeCompletedEventArgs before its parts are copied into the operation's own event
        ''' arguments.
        ''' </summary>
        Private Sub Onget_service_usersOperationCompleted(ByVal arg As Object)
            ' get_service_usersCompletedEvent is the hidden backing field VB creates for the
            ' event. If no handler is attached, the reply is dropped and nothing is raised, and
            ' that includes any error it carries.
            If (Not (Me.get_service_usersCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error, Cancelled and UserState are passed on unchanged. A handler must
                ' therefore check Error and Cancelled before reading the result, and it can use
                ' UserState to match this reply to one of several pending calls.
                RaiseEvent get_service_usersCompleted(Me, New get_service_usersCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/chek_service_user", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function chek_service_user(ByVal su As String, ByVal sp As String, ByRef un_id As Integer, ByRef s_user_id As Integer) As Boolean
            ' The request carries only su and sp. un_id and s_user_id are filled from the reply,
            ' so whatever the caller put in them is not sent and is overwritten. Invoke blocks
            ' until the response arrives and throws on a fault, in which case the assignments
            ' below never run.
            Dim results() As Object = Me.Invoke("chek_service_user", New Object() {su, sp})
            ' Invoke returns the service's return value at index 0, followed by the output values
            ' in declaration order. Index 1 is therefore un_id and index 2 is s_user_id.
            ' Reordering the ByRef parameters without changing these indexes would swap the two
            ' values.
            un_id = CType(results(1),Integer)
            s_user_id = CType(results(2),Integer)
            ' In VB, CType of Nothing to Boolean gives False, and the integer casts above give 0
            ' for Nothing. A reply with no values therefore reads as a failed check with both ids
            ' set to zero.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub chek_service_userAsync(ByVal su As String, ByVal sp As String)
            ' Passes Nothing as userState. Such a call cannot be singled out later by CancelAsync,
            ' which finds pending calls by their state object.
            Me.chek_service_userAsync(su, sp, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub chek_service_userAsync(ByVal su As String, ByVal sp As String, ByVal userState As Object)
            ' The delegate is created on first use and kept in the field, so later calls reuse the
            ' same SendOrPostCallback instead of allocating a new one each time.
            If (Me.chek_service_userOperationCompleted Is Nothing) Then
                Me.chek_service_userOperationCompleted = AddressOf Me.Onchek_service_userOperationCompleted
            End If
            ' Only su and sp are sent, as in the blocking version. The two integer outputs come
            ' back inside the Results array of the completion arguments. InvokeAsync returns at
            ' once and posts the callback through the synchronization context captured at this
            ' point, so in a UI application the event is raised on the calling thread.
            Me.InvokeAsync("chek_service_user", New Object() {su, sp}, Me.chek_service_userOperationCompleted, userState)
        End Sub
        
        Private Sub Onchek_service_userOperationCompleted(ByVal arg As Object)
            ' Same rule as the other callbacks: with no handler on chek_service_userCompleted, the
            ' reply, its two integer outputs and any error are all discarded.
            If (Not (Me.chek_service_userCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The whole Results array goes into the event arguments. The integers travel at
                ' indexes 1 and 2, behind the Boolean at index 0, just as in the blocking call.
                RaiseEvent chek_service_userCompleted(Me, New chek_service_userCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/get_akciz_codes", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function get_akciz_codes(ByVal su As String, ByVal sp As String, ByVal s_text As String) As System.Xml.XmlNode
            ' s_text is sent as the third value after su and sp. This array must follow the
            ' parameter order of this function, because the values are serialized position by
            ' position against its signature. A plain String parameter has no IsNullable setting,
            ' so a Nothing s_text is left out of the request rather than sent as an empty element.
            Dim results() As Object = Me.Invoke("get_akciz_codes", New Object() {su, sp, s_text})
            ' The reply is returned as an untyped XmlNode, and interpreting it is left to the
            ' caller. Casting a missing result gives Nothing rather than an error, so callers
            ' should test for Nothing before walking the node.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        '''<remarks/>
        Public Overloads Sub get_akciz_codesAsync(ByVal su As String, ByVal sp As String, ByVal s_text As String)
            ' Forwards with a Nothing userState. Use the four-argument overload when several
            ' lookups may be pending at once and their replies must be told apart.
            Me.get_akciz_codesAsync(su, sp, s_text, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub get_akciz_codesAsync(ByVal su As String, ByVal sp As String, ByVal s_text As String, ByVal userState As Object)
            ' Checked on every call, so the delegate field is filled once per client instance and
            ' then stays set.
            If (Me.get_akciz_codesOperationCompleted Is Nothing) Then
                Me.get_akciz_codesOperationCompleted = AddressOf Me.Onget_akciz_codesOperationCompleted
            End If
            ' The name string must match the blocking function's name exactly, because InvokeAsync
            ' looks up that method's SOAP and serialization settings by this name. A misspelling
            ' fails at run time, not at compile time.
            Me.InvokeAsync("get_akciz_codes", New Object() {su, sp, s_text}, Me.get_akciz_codesOperationCompleted, userState)
        End Sub
        
        Private Sub Onget_akciz_codesOperationCompleted(ByVal arg As Object)
            ' If no handler is attached to get_akciz_codesCompleted, the reply is lost. Subscribe
            ' before calling get_akciz_codesAsync, not after.
            If (Not (Me.get_akciz_codesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The XmlNode result stays inside the Results array of the new event arguments. No
                ' conversion happens on this path.
                RaiseEvent get_akciz_codesCompleted(Me, New get_akciz_codesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/get_waybill_types", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function get_waybill_types(ByVal su As String, ByVal sp As String) As System.Xml.XmlNode
            ' Like the other argument-free lookups below, this sends only su and sp. The request
            ' body holds just those two wrapped elements under the operation name.
            Dim results() As Object = Me.Invoke("get_waybill_types", New Object() {su, sp})
            ' A fault is thrown by Invoke before this line, so reaching here means a reply
            ' arrived. Its first element may still be Nothing.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        '''<remarks/>
        Public Overloads Sub get_waybill_typesAsync(ByVal su As String, ByVal sp As String)
            ' The three-argument overload is the one that does the work; this one only fills in a
            ' Nothing userState.
            Me.get_waybill_typesAsync(su, sp, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub get_waybill_typesAsync(ByVal su As String, ByVal sp As String, ByVal userState As Object)
            ' Shares the lazy-creation pattern with the other operations, but each operation keeps
            ' its own field and callback, so completions are never routed to another operation's
            ' event.
            If (Me.get_waybill_typesOperationCompleted Is Nothing) Then
                Me.get_waybill_typesOperationCompleted = AddressOf Me.Onget_waybill_typesOperationCompleted
            End If
            ' The array order su, sp must match get_waybill_types's parameters. Adding a parameter
            ' there without adding it here, or the other way round, breaks serialization of the
            ' asynchronous request.
            Me.InvokeAsync("get_waybill_types", New Object() {su, sp}, Me.get_waybill_typesOperationCompleted, userState)
        End Sub
        
        Private Sub Onget_waybill_typesOperationCompleted(ByVal arg As Object)
            ' When no one subscribes to get_waybill_typesCompleted, the finished call has no
            ' visible effect.
            If (Not (Me.get_waybill_typesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Cancelled is copied as reported. A call stopped through CancelAsync arrives here
                ' with Cancelled set, and its result should not be read.
                RaiseEvent get_waybill_typesCompleted(Me, New get_waybill_typesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/get_waybill_units", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function get_waybill_units(ByVal su As String, ByVal sp As String) As System.Xml.XmlNode
            ' Sends su and sp, and returns whatever node the service puts at index 0 of the reply.
            Dim results() As Object = Me.Invoke("get_waybill_units", New Object() {su, sp})
            ' The cast is explicit, so if the reply's first value is not an XmlNode the error
            ' surfaces here as an invalid cast.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        '''<remarks/>
        Public Overloads Sub get_waybill_unitsAsync(ByVal su As String, ByVal sp As String)
            ' Nothing is used as userState, so this call is anonymous among pending requests.
            Me.get_waybill_unitsAsync(su, sp, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub get_waybill_unitsAsync(ByVal su As String, ByVal sp As String, ByVal userState As Object)
            ' The field stays Nothing until the first asynchronous call on this instance. After
            ' that the same delegate serves every get_waybill_units call.
            If (Me.get_waybill_unitsOperationCompleted Is Nothing) Then
                Me.get_waybill_unitsOperationCompleted = AddressOf Me.Onget_waybill_unitsOperationCompleted
            End If
            ' Returns immediately. The outcome, including any fault, arrives only through
            ' get_waybill_unitsCompleted and never as an exception from this sub.
            Me.InvokeAsync("get_waybill_units", New Object() {su, sp}, Me.get_waybill_unitsOperationCompleted, userState)
        End Sub
        
        Private Sub Onget_waybill_unitsOperationCompleted(ByVal arg As Object)
            ' Errors from the asynchronous path are reported only through this event. Without a
            ' subscriber they are not thrown anywhere.
            If (Not (Me.get_waybill_unitsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error is handed to the event arguments as is, rather than being thrown, so the
                ' handler decides what to do with a failed call.
                RaiseEvent get_waybill_unitsCompleted(Me, New get_waybill_unitsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/get_trans_types", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function get_trans_types(ByVal su As String, ByVal sp As String) As System.Xml.XmlNode
            ' Argument-free lookup: only su and sp are sent.
            Dim results() As Object = Me.Invoke("get_trans_types", New Object() {su, sp})
            ' The returned node is passed through raw. Any structure the caller expects inside it
            ' is not checked here.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        '''<remarks/>
        Public Overloads Sub get_trans_typesAsync(ByVal su As String, ByVal sp As String)
            ' Delegates to the overload below with a Nothing userState.
            Me.get_trans_typesAsync(su, sp, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub get_trans_typesAsync(ByVal su As String, ByVal sp As String, ByVal userState As Object)
            ' Same one-time delegate creation as elsewhere, kept per operation in its own field.
            If (Me.get_trans_typesOperationCompleted Is Nothing) Then
                Me.get_trans_typesOperationCompleted = AddressOf Me.Onget_trans_typesOperationCompleted
            End If
            ' The same two values as the blocking call, in the same order, plus the cached
            ' callback and the caller's state object.
            Me.InvokeAsync("get_trans_types", New Object() {su, sp}, Me.get_trans_typesOperationCompleted, userState)
        End Sub
        
        Private Sub Onget_trans_typesOperationCompleted(ByVal arg As Object)
            ' The Completed event fires only when at least one handler is attached at the moment
            ' the reply is processed.
            If (Not (Me.get_trans_typesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' UserState is the object given to get_trans_typesAsync, returned so the handler
                ' can match reply to request.
                RaiseEvent get_trans_typesCompleted(Me, New get_trans_typesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/get_wood_types", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function get_wood_types(ByVal su As String, ByVal sp As String) As System.Xml.XmlNode
            ' Sends su and sp only, like the other type lookups.
            Dim results() As Object = Me.Invoke("get_wood_types", New Object() {su, sp})
            ' Nothing comes back as Nothing when the service returns no value at index 0.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        '''<remarks/>
        Public Overloads Sub get_wood_typesAsync(ByVal su As String, ByVal sp As String)
            ' Forwards with Nothing as userState.
            Me.get_wood_typesAsync(su, sp, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub get_wood_typesAsync(ByVal su As String, ByVal sp As String, ByVal userState As Object)
            ' Fills the callback field only once; later calls skip this branch.
            If (Me.get_wood_typesOperationCompleted Is Nothing) Then
                Me.get_wood_typesOperationCompleted = AddressOf Me.Onget_wood_typesOperationCompleted
            End If
            ' The name string and argument array mirror get_wood_types exactly. The callback is
            ' the cached delegate created above.
            Me.InvokeAsync("get_wood_types", New Object() {su, sp}, Me.get_wood_typesOperationCompleted, userState)
        End Sub
        
        Private Sub Onget_wood_typesOperationCompleted(ByVal arg As Object)
            ' With no subscriber on get_wood_typesCompleted, the reply is dropped.
            If (Not (Me.get_wood_typesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' All four completion values are forwarded unchanged to the handler.
                RaiseEvent get_wood_typesCompleted(Me, New get_wood_typesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/save_waybill", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function save_waybill(ByVal su As String, ByVal sp As String, ByVal waybill As System.Xml.XmlNode) As System.Xml.XmlNode
            ' The waybill node is placed in the request as a third element after su and sp. The
            ' caller must build the XML the service expects, because nothing here validates it.
            ' Whatever the service returns, accepted or rejected, comes back as a node and is not
            ' interpreted.
            Dim results() As Object = Me.Invoke("save_waybill", New Object() {su, sp, waybill})
            ' Success or failure of the save is carried in the returned node, not in an exception.
            ' Only transport and SOAP faults throw from Invoke above.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        '''<remarks/>
        Public Overloads Sub save_waybillAsync(ByVal su As String, ByVal sp As String, ByVal waybill As System.Xml.XmlNode)
            ' Passes Nothing as userState. If several saves may be pending, use the overload below
            ' with a distinct state object for each, so replies can be matched.
            Me.save_waybillAsync(su, sp, waybill, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub save_waybillAsync(ByVal su As String, ByVal sp As String, ByVal waybill As System.Xml.XmlNode, ByVal userState As Object)
            ' Creates the callback on the first asynchronous save and reuses it afterwards.
            If (Me.save_waybillOperationCompleted Is Nothing) Then
                Me.save_waybillOperationCompleted = AddressOf Me.Onsave_waybillOperationCompleted
            End If
            ' The waybill node is captured in the array now and serialized when the request is
            ' sent. Changing the node before the call completes could affect what is sent.
            Me.InvokeAsync("save_waybill", New Object() {su, sp, waybill}, Me.save_waybillOperationCompleted, userState)
        End Sub
        
        Private Sub Onsave_waybillOperationCompleted(ByVal arg As Object)
            ' If nothing is subscribed to save_waybillCompleted, the caller never learns whether
            ' the save succeeded.
            If (Not (Me.save_waybillCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The returned node, including any rejection the service reports inside it,
                ' reaches the handler through Results.
                RaiseEvent save_waybillCompleted(Me, New save_waybillCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/get_waybill", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function get_waybill(ByVal su As String, ByVal sp As String, ByVal waybill_id As Integer) As System.Xml.XmlNode
            ' waybill_id is an Integer, boxed into the array. Being a value type it is always
            ' sent, so 0 goes to the service as 0 rather than being left out.
            Dim results() As Object = Me.Invoke("get_waybill", New Object() {su, sp, waybill_id})
            ' Returns the service's node for that id unchanged. An unknown id is reported inside
            ' the node or as Nothing, depending on the service.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        '''<remarks/>
        Public Overloads Sub get_waybillAsync(ByVal su As String, ByVal sp As String, ByVal waybill_id As Integer)
            ' Forwards the id with a Nothing userState.
            Me.get_waybillAsync(su, sp, waybill_id, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub get_waybillAsync(ByVal su As String, ByVal sp As String, ByVal waybill_id As Integer, ByVal userState As Object)
            ' Lazily sets the callback field for get_waybill, as in every other operation.
            If (Me.get_waybillOperationCompleted Is Nothing) Then
                Me.get_waybillOperationCompleted = AddressOf Me.Onget_waybillOperationCompleted
            End If
            ' Sends the same three values as the blocking call, the id still boxed as an Integer.
            Me.InvokeAsync("get_waybill", New Object() {su, sp, waybill_id}, Me.get_waybillOperationCompleted, userState)
        End Sub
        
        Private Sub Onget_waybillOperationCompleted(ByVal arg As Object)
            ' No handler on get_waybillCompleted means the fetched node is discarded.
            If (Not (Me.get_waybillCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results holds the node at index 0, exactly as the blocking call returns it.
                RaiseEvent get_waybillCompleted(Me, New get_waybillCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/get_waybill_by_number", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function get_waybill_by_number(ByVal su As String, ByVal sp As String, ByVal waybill_number As String) As System.Xml.XmlNode
            ' waybill_number is a String. Unlike the Integer id of get_waybill, a Nothing value is
            ' left out of the request instead of being sent.
            Dim results() As Object = Me.Invoke("get_waybill_by_number", New Object() {su, sp, waybill_number})
            ' Same raw-node return as the other lookups.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        '''<remarks/>
        Public Overloads Sub get_waybill_by_numberAsync(ByVal su As String, ByVal sp As String, ByVal waybill_number As String)
            ' Supplies Nothing as userState and forwards the number.
            Me.get_waybill_by_numberAsync(su, sp, waybill_number, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub get_waybill_by_numberAsync(ByVal su As String, ByVal sp As String, ByVal waybill_number As String, ByVal userState As Object)
            ' The callback field for this operation is set on first use only.
            If (Me.get_waybill_by_numberOperationCompleted Is Nothing) Then
                Me.get_waybill_by_numberOperationCompleted = AddressOf Me.Onget_waybill_by_numberOperationCompleted
            End If
            ' The name string here must stay identical to the blocking function's name for
            ' InvokeAsync to find its settings.
            Me.InvokeAsync("get_waybill_by_number", New Object() {su, sp, waybill_number}, Me.get_waybill_by_numberOperationCompleted, userState)
        End Sub
        
        Private Sub Onget_waybill_by_numberOperationCompleted(ByVal arg As Object)
            ' Without a subscriber to get_waybill_by_numberCompleted, the reply is ignored.
            If (Not (Me.get_waybill_by_numberCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Passes the four completion values through unchanged.
                RaiseEvent get_waybill_by_numberCompleted(Me, New get_waybill_by_numberCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/get_waybills", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function get_waybills(ByVal su As String, ByVal sp As String, ByVal itypes As String, ByVal buyer_tin As String, ByVal statuses As String, ByVal car_number As String, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal begin_date_s As System.Nullable(Of Date), <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal begin_date_e As System.Nullable(Of Date), <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal create_date_s As System.Nullable(Of Date), <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal create_date_e As System.Nullable(Of Date), ByVal driver_tin As String, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal delivery_date_s As System.Nullable(Of Date), <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal delivery_date_e As System.Nullable(Of Date), <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal full_amount As System.Nullable(Of Decimal), ByVal waybill_number As String, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal close_date_s As System.Nullable(Of Date), <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal close_date_e As System.Nullable(Of Date), ByVal s_user_ids As String, ByVal comment As String) As System.Xml.XmlNode
            ' Nineteen values are sent, from su at index 0 to comment at index 18, in parameter
            ' order. The Nullable dates and full_amount carry IsNullable true, so a Nothing among
            ' them is sent as an element marked xsi:nil. Nothing Strings such as car_number are
            ' omitted entirely. For example, Nothing for begin_date_s sends a nil begin_date_s
            ' element, while Nothing for driver_tin sends no driver_tin element.
            Dim results() As Object = Me.Invoke("get_waybills", New Object() {su, sp, itypes, buyer_tin, statuses, car_number, begin_date_s, begin_date_e, create_date_s, create_date_e, driver_tin, delivery_date_s, delivery_date_e, full_amount, waybill_number, close_date_s, close_date_e, s_user_ids, comment})
            ' The matching waybills come back as one node, and any list structure inside it is for
            ' the caller to read.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        '''<remarks/>
        Public Overloads Sub get_waybillsAsync(ByVal su As String, ByVal sp As String, ByVal itypes As String, ByVal buyer_tin As String, ByVal statuses As String, ByVal car_number As String, ByVal begin_date_s As System.Nullable(Of Date), ByVal begin_date_e As System.Nullable(Of Date), ByVal create_date_s As System.Nullable(Of Date), ByVal create_date_e As System.Nullable(Of Date), ByVal driver_tin As String, ByVal delivery_date_s As System.Nullable(Of Date), ByVal delivery_date_e As System.Nullable(Of Date), ByVal full_amount As System.Nullable(Of Decimal), ByVal waybill_number As String, ByVal close_date_s As System.Nullable(Of Date), ByVal close_date_e As System.Nullable(Of Date), ByVal s_user_ids As String, ByVal comment As String)
            ' Forwards all nineteen filters unchanged with Nothing as userState. Its signature
            ' must stay in step with the overload below and with the blocking function.
            Me.get_waybillsAsync(su, sp, itypes, buyer_tin, statuses, car_number, begin_date_s, begin_date_e, create_date_s, create_date_e, driver_tin, delivery_date_s, delivery_date_e, full_amount, waybill_number, close_date_s, close_date_e, s_user_ids, comment, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub get_waybillsAsync(ByVal su As String, ByVal sp As String, ByVal itypes As String, ByVal buyer_tin As String, ByVal statuses As String, ByVal car_number As String, ByVal begin_date_s As System.Nullable(Of Date), ByVal begin_date_e As System.Nullable(Of Date), ByVal create_date_s As System.Nullable(Of Date), ByVal create_date_e As System.Nullable(Of Date), ByVal driver_tin As String, ByVal delivery_date_s As System.Nullable(Of Date), ByVal delivery_date_e As System.Nullable(Of Date), ByVal full_amount As System.Nullable(Of Decimal), ByVal waybill_number As String, ByVal close_date_s As System.Nullable(Of Date), ByVal close_date_e As System.Nullable(Of Date), ByVal s_user_ids As String, ByVal comment As String, ByVal userState As Object)
            ' One cached callback serves every get_waybillsAsync call on this instance.
            If (Me.get_waybillsOperationCompleted Is Nothing) Then
                Me.get_waybillsOperationCompleted = AddressOf Me.Onget_waybillsOperationCompleted
            End If
            ' These parameters have no XmlElement attributes, but InvokeAsync uses the settings of
            ' the blocking get_waybills found by name. A Nothing date is therefore sent as nil
            ' here too. The array must list the same nineteen values in the same order.
            Me.InvokeAsync("get_waybills", New Object() {su, sp, itypes, buyer_tin, statuses, car_number, begin_date_s, begin_date_e, create_date_s, create_date_e, driver_tin, delivery_date_s, delivery_date_e, full_amount, waybill_number, close_date_s, close_date_e, s_user_ids, comment}, Me.get_waybillsOperationCompleted, userState)
        End Sub
        
        Private Sub Onget_waybillsOperationCompleted(ByVal arg As Object)
            ' If no handler is attached to get_waybillsCompleted, the search result is thrown
            ' away.
            If (Not (Me.get_waybillsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results carries the node at index 0 and nothing else for this operation, since
                ' it has no ByRef outputs.
                RaiseEvent get_waybillsCompleted(Me, New get_waybillsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/get_buyer_waybills", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function get_buyer_waybills(ByVal su As String, ByVal sp As String, ByVal itypes As String, ByVal seller_tin As String, ByVal statuses As String, ByVal car_number As String, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal begin_date_s As System.Nullable(Of Date), <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal begin_date_e As System.Nullable(Of Date), <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal create_date_s As System.Nullable(Of Date), <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal create_date_e As System.Nullable(Of Date), ByVal driver_tin As String, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal delivery_date_s As System.Nullable(Of Date), <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal delivery_date_e As System.Nullable(Of Date), <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal full_amount As System.Nullable(Of Decimal), ByVal waybill_number As String, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal close_date_s As System.Nullable(Of Date), <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal close_date_e As System.Nullable(Of Date), ByVal s_user_ids As String, ByVal comment As String) As System.Xml.XmlNode
            ' Same nineteen-value layout and nil handling as get_waybills, except that index 3
            ' holds seller_tin instead of buyer_tin. Copying an argument array between the two
            ' operations without swapping that value would filter on the wrong party.
            Dim results() As Object = Me.Invoke("get_buyer_waybills", New Object() {su, sp, itypes, seller_tin, statuses, car_number, begin_date_s, begin_date_e, create_date_s, create_date_e, driver_tin, delivery_date_s, delivery_date_e, full_amount, waybill_number, close_date_s, close_date_e, s_user_ids, comment})
            ' Returns the matching waybills as a single raw node.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        '''<remarks/>
        Public Overloads Sub get_buyer_waybillsAsync(ByVal su As String, ByVal sp As String, ByVal itypes As String, ByVal seller_tin As String, ByVal statuses As String, ByVal car_number As String, ByVal begin_date_s As System.Nullable(Of Date), ByVal begin_date_e As System.Nullable(Of Date), ByVal create_date_s As System.Nullable(Of Date), ByVal create_date_e As System.Nullable(Of Date), ByVal driver_tin As String, ByVal delivery_date_s As System.Nullable(Of Date), ByVal delivery_date_e As System.Nullable(Of Date), ByVal full_amount As System.Nullable(Of Decimal), ByVal waybill_number As String, ByVal close_date_s As System.Nullable(Of Date), ByVal close_date_e As System.Nullable(Of Date), ByVal s_user_ids As String, ByVal comment As String)
            ' Forwards with a Nothing userState, keeping seller_tin in fourth place.
            Me.get_buyer_waybillsAsync(su, sp, itypes, seller_tin, statuses, car_number, begin_date_s, begin_date_e, create_date_s, create_date_e, driver_tin, delivery_date_s, delivery_date_e, full_amount, waybill_number, close_date_s, close_date_e, s_user_ids, comment, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub get_buyer_waybillsAsync(ByVal su As String, ByVal sp As String, ByVal itypes As String, ByVal seller_tin As String, ByVal statuses As String, ByVal car_number As String, ByVal begin_date_s As System.Nullable(Of Date), ByVal begin_date_e As System.Nullable(Of Date), ByVal create_date_s As System.Nullable(Of Date), ByVal create_date_e As System.Nullable(Of Date), ByVal driver_tin As String, ByVal delivery_date_s As System.Nullable(Of Date), ByVal delivery_date_e As System.Nullable(Of Date), ByVal full_amount As System.Nullable(Of Decimal), ByVal waybill_number As String, ByVal close_date_s As System.Nullable(Of Date), ByVal close_date_e As System.Nullable(Of Date), ByVal s_user_ids As String, ByVal comment As String, ByVal userState As Object)
            ' Lazily creates this operation's own callback delegate, separate from the one used by
            ' get_waybills.
            If (Me.get_buyer_waybillsOperationCompleted Is Nothing) Then
                Me.get_buyer_waybillsOperationCompleted = AddressOf Me.Onget_buyer_waybillsOperationCompleted
            End If
            ' The nineteen values must appear in exactly the blocking function's order, seller_tin
            ' at index 3. The Nullable values still go out as nil through that function's
            ' settings.
            Me.InvokeAsync("get_buyer_waybills", New Object() {su, sp, itypes, seller_tin, statuses, car_number, begin_date_s, begin_date_e, create_date_s, create_date_e, driver_tin, delivery_date_s, delivery_date_e, full_amount, waybill_number, close_date_s, close_date_e, s_user_ids, comment}, Me.get_buyer_waybillsOperationCompleted, userState)
        End Sub
        
        Private Sub Onget_buyer_waybillsOperationCompleted(ByVal arg As Object)
            ' With no subscriber on get_buyer_waybillsCompleted, the reply is discarded.
            If (Not (Me.get_buyer_waybillsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The four completion values pass through unchanged to the handler.
                RaiseEvent get_buyer_waybillsCompleted(Me, New get_buyer_waybillsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/get_waybills_ex", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function get_waybills_ex(ByVal su As String, ByVal sp As String, ByVal itypes As String, ByVal buyer_tin As String, ByVal statuses As String, ByVal car_number As String, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal begin_date_s As System.Nullable(Of Date), <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal begin_date_e As System.Nullable(Of Date), <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal create_date_s As System.Nullable(Of Date), <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal create_date_e As System.Nullable(Of Date), ByVal driver_tin As String, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal delivery_date_s As System.Nullable(Of Date), <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal delivery_date_e As System.Nullable(Of Date), <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal full_amount As System.Nullable(Of Decimal), ByVal waybill_number As String, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal close_date_s As System.Nullable(Of Date), <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal close_date_e As System.Nullable(Of Date), ByVal s_user_ids As String, ByVal comment As String, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal is_confirmed As System.Nullable(Of Integer)) As System.Xml.XmlNode
            ' Twenty values are sent: the nineteen of get_waybills in the same order, then
            ' is_confirmed at index 19. is_confirmed is a Nullable Integer with IsNullable true,
            ' so Nothing is sent as a nil element while 0 is sent as 0.
            Dim results() As Object = Me.Invoke("get_waybills_ex", New Object() {su, sp, itypes, buyer_tin, statuses, car_number, begin_date_s, begin_date_e, create_date_s, create_date_e, driver_tin, delivery_date_s, delivery_date_e, full_amount, waybill_number, close_date_s, close_date_e, s_user_ids, comment, is_confirmed})
            ' Returns the raw result node, as the other waybill searches do.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        '''<remarks/>
        Public Overloads Sub get_waybills_exAsync(ByVal su As String, ByVal sp As String, ByVal itypes As String, ByVal buyer_tin As String, ByVal statuses As String, ByVal car_number As String, ByVal begin_date_s As System.Nullable(Of Date), ByVal begin_date_e As System.Nullable(Of Date), ByVal create_date_s As System.Nullable(Of Date), ByVal create_date_e As System.Nullable(Of Date), ByVal driver_tin As String, ByVal delivery_date_s As System.Nullable(Of Date), ByVal delivery_date_e As System.Nullable(Of Date), ByVal full_amount As System.Nullable(Of Decimal), ByVal waybill_number As String, ByVal close_date_s As System.Nullable(Of Date), ByVal close_date_e As System.Nullable(Of Date), ByVal s_user_ids As String, ByVal comment As String, ByVal is_confirmed As System.Nullable(Of Integer))
            ' Forwards all twenty filters with a Nothing userState.
            Me.get_waybills_exAsync(su, sp, itypes, buyer_tin, statuses, car_number, begin_date_s, begin_date_e, create_date_s, create_date_e, driver_tin, delivery_date_s, delivery_date_e, full_amount, waybill_number, close_date_s, close_date_e, s_user_ids, comment, is_confirmed, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub get_waybills_exAsync(ByVal su As String, ByVal sp As String, ByVal itypes As String, ByVal buyer_tin As String, ByVal statuses As String, ByVal car_number As String, ByVal begin_date_s As System.Nullable(Of Date), ByVal begin_date_e As System.Nullable(Of Date), ByVal create_date_s As System.Nullable(Of Date), ByVal create_date_e As System.Nullable(Of Date), ByVal driver_tin As String, ByVal delivery_date_s As System.Nullable(Of Date), ByVal delivery_date_e As System.Nullable(Of Date), ByVal full_amount As System.Nullable(Of Decimal), ByVal waybill_number As String, ByVal close_date_s As System.Nullable(Of Date), ByVal close_date_e As System.Nullable(Of Date), ByVal s_user_ids As String, ByVal comment As String, ByVal is_confirmed As System.Nullable(Of Integer), ByVal userState As Object)
            ' This operation keeps its own cached callback, created on the first asynchronous
            ' call.
            If (Me.get_waybills_exOperationCompleted Is Nothing) Then
                Me.get_waybills_exOperationCompleted = AddressOf Me.Onget_waybills_exOperationCompleted
            End If
            ' is_confirmed must remain last in this array, matching its place in the blocking
            ' function, or serialization will pair values with the wrong elements.
            Me.InvokeAsync("get_waybills_ex", New Object() {su, sp, itypes, buyer_tin, statuses, car_number, begin_date_s, begin_date_e, create_date_s, create_date_e, driver_tin, delivery_date_s, delivery_date_e, full_amount, waybill_number, close_date_s, close_date_e, s_user_ids, comment, is_confirmed}, Me.get_waybills_exOperationCompleted, userState)
        End Sub
        
        Private Sub Onget_waybills_exOperationCompleted(ByVal arg As Object)
            ' If no handler is attached to get_waybills_exCompleted, the reply and any error are
            ' dropped.
            If (Not (Me.get_waybills_exCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Like every other callback, this hands Results, Error, Cancelled and UserState to
                ' the operation's own event arguments without examining them.
                RaiseEvent get_waybills_exCompleted(Me, New get_waybills_exCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
    End Class
    
End Namespace
