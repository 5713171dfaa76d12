' Calls operations of a remote SOAP web service, named for waybills, invoices, waybill templates,
' bar codes, car numbers and identifier lookups, and offers each one in a blocking form and an
' event-based asynchronous form. A blocking function packs its arguments into an object array in
' declared order and sends it through the inherited Invoke. It then unpacks the returned array:
' element 0 is the function result and later elements fill the ByRef arguments. Each pair of Async
' overloads sends the same request through InvokeAsync, using a per-operation callback delegate
' that is stored in a field and created on first use. That callback turns the framework's
' completion data into an operation-specific Completed event, so async callers see results only by
' subscribing to that event.
Imports Telbebex
Namespace Global.ge.rs.services

    Partial Public Class WayBills
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        ''' <summary>
        ''' The SOAP action and both namespaces must match what the service expects, or it will
        ''' reject or misroute the request. Literal use with the Wrapped style puts each array
        ''' element as a child of one wrapper element named after the operation, so the argument
        ''' order in the array must follow the service's parameter order.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/close_waybill_transporter", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function close_waybill_transporter(ByVal su As String, ByVal sp As String, ByVal waybill_id As Integer, ByVal reception_info As String, ByVal receiver_info As String, ByVal delivery_date As Date) As Integer
            ' Invoke blocks until the reply arrives. A SOAP fault surfaces as a SoapException and
            ' a transport failure as a WebException, so callers of this function need their own
            ' handling for both.
            Dim results() As Object = Me.Invoke("close_waybill_transporter", New Object() {su, sp, waybill_id, reception_info, receiver_info, delivery_date})
            ' The reply carries no ByRef values here, so only element 0 is read. In Visual Basic,
            ' CType turns a missing (Nothing) element into 0, so an absent result reads the same
            ' as a real 0.
            Return CType(results(0), Integer)
        End Function

        ''' <summary>
        ''' Forwards with userState set to Nothing. The completion event then reports a Nothing
        ''' UserState, so a caller that starts several of these calls cannot tell their completions
        ''' apart, and CancelAsync cannot pick one out.
        ''' </summary>
        Public Overloads Sub close_waybill_transporterAsync(ByVal su As String, ByVal sp As String, ByVal waybill_id As Integer, ByVal reception_info As String, ByVal receiver_info As String, ByVal delivery_date As Date)
            Me.close_waybill_transporterAsync(su, sp, waybill_id, reception_info, receiver_info, delivery_date, Nothing)
        End Sub

        Public Overloads Sub close_waybill_transporterAsync(ByVal su As String, ByVal sp As String, ByVal waybill_id As Integer, ByVal reception_info As String, ByVal receiver_info As String, ByVal delivery_date As Date, ByVal userState As Object)
            ' The delegate is built once and then reused for every later async call of this
            ' operation on the same instance.
            If (Me.close_waybill_transporterOperationCompleted Is Nothing) Then
                Me.close_waybill_transporterOperationCompleted = AddressOf Me.Onclose_waybill_transporterOperationCompleted
            End If
            ' InvokeAsync returns at once. The stored delegate runs when the reply, a fault or a
            ' cancellation arrives, and userState travels with the request so the completion can
            ' be matched to this call.
            Me.InvokeAsync("close_waybill_transporter", New Object() {su, sp, waybill_id, reception_info, receiver_info, delivery_date}, Me.close_waybill_transporterOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Runs as the completion callback for each close_waybill_transporterAsync call; arg is the
        ''' framework's completion object for that call.
        ''' </summary>
        Private Sub Onclose_waybill_transporterOperationCompleted(ByVal arg As Object)
            ' close_waybill_transporterCompletedEvent is the backing delegate of the
            ' close_waybill_transporterCompleted event. With no subscriber, the completion is
            ' dropped here, including any error it carries, so nothing else ever reports it.
            If (Not (Me.close_waybill_transporterCompletedEvent) Is Nothing) Then
                ' InvokeAsync passes its completion callback an InvokeCompletedEventArgs, which is
                ' why this cast holds for callbacks started by the Async overload above.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The raw Results array, Error, Cancelled flag and UserState are all forwarded
                ' unchanged, and the operation-specific event args read the typed result out of
                ' that array.
                RaiseEvent close_waybill_transporterCompleted(Me, New close_waybill_transporterCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/save_invoice", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function save_invoice(ByVal su As String, ByVal sp As String, ByVal waybill_id As Integer, ByVal in_inv_id As Integer, ByRef out_inv_id As Integer) As Integer
            ' out_inv_id is not sent: the caller's incoming value is ignored and only the value
            ' from the reply is used. in_inv_id is sent as the fourth wrapped parameter.
            Dim results() As Object = Me.Invoke("save_invoice", New Object() {su, sp, waybill_id, in_inv_id})
            ' The reply array lists the return value first and then each ByRef output in order.
            ' For a reply {1, 42}, out_inv_id becomes 42 and the function returns 1. A missing
            ' element becomes 0 through CType.
            out_inv_id = CType(results(1), Integer)
            Return CType(results(0), Integer)
        End Function

        ''' <summary>
        ''' Forwards with a Nothing userState, so overlapping save_invoice calls started through
        ''' this overload cannot be told apart on completion.
        ''' </summary>
        Public Overloads Sub save_invoiceAsync(ByVal su As String, ByVal sp As String, ByVal waybill_id As Integer, ByVal in_inv_id As Integer)
            Me.save_invoiceAsync(su, sp, waybill_id, in_inv_id, Nothing)
        End Sub

        ''' <summary>
        ''' This form has no out_inv_id parameter. A subscriber reads that value from the event args
        ''' built in Onsave_invoiceOperationCompleted, which receive the whole Results array.
        ''' </summary>
        Public Overloads Sub save_invoiceAsync(ByVal su As String, ByVal sp As String, ByVal waybill_id As Integer, ByVal in_inv_id As Integer, ByVal userState As Object)
            If (Me.save_invoiceOperationCompleted Is Nothing) Then
                Me.save_invoiceOperationCompleted = AddressOf Me.Onsave_invoiceOperationCompleted
            End If
            ' The argument array matches the blocking form exactly, so both forms send the same
            ' request body.
            Me.InvokeAsync("save_invoice", New Object() {su, sp, waybill_id, in_inv_id}, Me.save_invoiceOperationCompleted, userState)
        End Sub

        Private Sub Onsave_invoiceOperationCompleted(ByVal arg As Object)
            ' The completion is discarded when nobody is subscribed to save_invoiceCompleted,
            ' including the output id and any error.
            If (Not (Me.save_invoiceCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results holds both the return value and the out_inv_id value, so
                ' save_invoiceCompletedEventArgs has access to both.
                RaiseEvent save_invoiceCompleted(Me, New save_invoiceCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/save_waybill_tamplate", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function save_waybill_tamplate(ByVal su As String, ByVal sp As String, ByVal v_name As String, ByVal waybill As System.Xml.XmlNode) As Integer
            ' The array order sets the element order in the request: su, sp, v_name, then the
            ' waybill XML.
            Dim results() As Object = Me.Invoke("save_waybill_tamplate", New Object() {su, sp, v_name, waybill})
            ' Only the Integer result comes back; no ByRef outputs exist for this operation.
            Return CType(results(0), Integer)
        End Function

        Public Overloads Sub save_waybill_tamplateAsync(ByVal su As String, ByVal sp As String, ByVal v_name As String, ByVal waybill As System.Xml.XmlNode)
            Me.save_waybill_tamplateAsync(su, sp, v_name, waybill, Nothing)
        End Sub

        ''' <summary>
        ''' Sends the same four values as the blocking form and reports through
        ''' save_waybill_tamplateCompleted.
        ''' </summary>
        Public Overloads Sub save_waybill_tamplateAsync(ByVal su As String, ByVal sp As String, ByVal v_name As String, ByVal waybill As System.Xml.XmlNode, ByVal userState As Object)
            If (Me.save_waybill_tamplateOperationCompleted Is Nothing) Then
                Me.save_waybill_tamplateOperationCompleted = AddressOf Me.Onsave_waybill_tamplateOperationCompleted
            End If
            Me.InvokeAsync("save_waybill_tamplate", New Object() {su, sp, v_name, waybill}, Me.save_waybill_tamplateOperationCompleted, userState)
        End Sub

        Private Sub Onsave_waybill_tamplateOperationCompleted(ByVal arg As Object)
            ' With no subscriber on save_waybill_tamplateCompleted, the result and any failure are
            ' silently dropped.
            If (Not (Me.save_waybill_tamplateCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent save_waybill_tamplateCompleted(Me, New save_waybill_tamplateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/get_waybill_tamplates", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function get_waybill_tamplates(ByVal su As String, ByVal sp As String, ByRef waybill_tamplates As System.Xml.XmlNode) As Integer
            Dim results() As Object = Me.Invoke("get_waybill_tamplates", New Object() {su, sp})
            ' The second reply element becomes the node. If the reply lacks it, the cast yields
            ' Nothing, so callers should check for Nothing before reading the node's children.
            waybill_tamplates = CType(results(1), System.Xml.XmlNode)
            Return CType(results(0), Integer)
        End Function

        Public Overloads Sub get_waybill_tamplatesAsync(ByVal su As String, ByVal sp As String)
            Me.get_waybill_tamplatesAsync(su, sp, Nothing)
        End Sub

        Public Overloads Sub get_waybill_tamplatesAsync(ByVal su As String, ByVal sp As String, ByVal userState As Object)
            If (Me.get_waybill_tamplatesOperationCompleted Is Nothing) Then
                Me.get_waybill_tamplatesOperationCompleted = AddressOf Me.Onget_waybill_tamplatesOperationCompleted
            End If
            ' Sends just su and sp. The returned node reaches subscribers through the Results
            ' array in get_waybill_tamplatesCompletedEventArgs.
            Me.InvokeAsync("get_waybill_tamplates", New Object() {su, sp}, Me.get_waybill_tamplatesOperationCompleted, userState)
        End Sub

        Private Sub Onget_waybill_tamplatesOperationCompleted(ByVal arg As Object)
            ' Nothing is reported when get_waybill_tamplatesCompleted has no handler attached.
            If (Not (Me.get_waybill_tamplatesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent get_waybill_tamplatesCompleted(Me, New get_waybill_tamplatesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/get_c_waybill", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function get_c_waybill(ByVal su As String, ByVal sp As String, ByVal s_dt As Date, ByVal e_dt As Date, ByRef waybill_tamplates As System.Xml.XmlNode) As Integer
            ' Both Date values are serialized in XML date-time form, so any time part and kind
            ' they carry are sent as well as the date.
            Dim results() As Object = Me.Invoke("get_c_waybill", New Object() {su, sp, s_dt, e_dt})
            ' The node comes from the second reply element and is Nothing when the reply omits it.
            waybill_tamplates = CType(results(1), System.Xml.XmlNode)
            Return CType(results(0), Integer)
        End Function

        Public Overloads Sub get_c_waybillAsync(ByVal su As String, ByVal sp As String, ByVal s_dt As Date, ByVal e_dt As Date)
            Me.get_c_waybillAsync(su, sp, s_dt, e_dt, Nothing)
        End Sub

        Public Overloads Sub get_c_waybillAsync(ByVal su As String, ByVal sp As String, ByVal s_dt As Date, ByVal e_dt As Date, ByVal userState As Object)
            If (Me.get_c_waybillOperationCompleted Is Nothing) Then
                Me.get_c_waybillOperationCompleted = AddressOf Me.Onget_c_waybillOperationCompleted
            End If
            ' Sends the same date range as the blocking form. The reply node reaches subscribers
            ' through get_c_waybillCompletedEventArgs.
            Me.InvokeAsync("get_c_waybill", New Object() {su, sp, s_dt, e_dt}, Me.get_c_waybillOperationCompleted, userState)
        End Sub

        Private Sub Onget_c_waybillOperationCompleted(ByVal arg As Object)
            ' The completion is discarded when get_c_waybillCompleted has no subscriber.
            If (Not (Me.get_c_waybillCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent get_c_waybillCompleted(Me, New get_c_waybillCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/get_waybill_tamplate", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function get_waybill_tamplate(ByVal su As String, ByVal sp As String, ByVal id As Integer, ByRef waybill_tamplate As System.Xml.XmlNode) As Integer
            Dim results() As Object = Me.Invoke("get_waybill_tamplate", New Object() {su, sp, id})
            ' The second reply element is cast to XmlNode; a missing element leaves
            ' waybill_tamplate as Nothing.
            waybill_tamplate = CType(results(1), System.Xml.XmlNode)
            Return CType(results(0), Integer)
        End Function

        Public Overloads Sub get_waybill_tamplateAsync(ByVal su As String, ByVal sp As String, ByVal id As Integer)
            Me.get_waybill_tamplateAsync(su, sp, id, Nothing)
        End Sub

        Public Overloads Sub get_waybill_tamplateAsync(ByVal su As String, ByVal sp As String, ByVal id As Integer, ByVal userState As Object)
            If (Me.get_waybill_tamplateOperationCompleted Is Nothing) Then
                Me.get_waybill_tamplateOperationCompleted = AddressOf Me.Onget_waybill_tamplateOperationCompleted
            End If
            ' The ByRef output is absent from the async form; subscribers read it from the Results
            ' array carried by the event args.
            Me.InvokeAsync("get_waybill_tamplate", New Object() {su, sp, id}, Me.get_waybill_tamplateOperationCompleted, userState)
        End Sub

        Private Sub Onget_waybill_tamplateOperationCompleted(ByVal arg As Object)
            ' Nothing is raised, and any error is lost, when get_waybill_tamplateCompleted has no
            ' handler.
            If (Not (Me.get_waybill_tamplateCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent get_waybill_tamplateCompleted(Me, New get_waybill_tamplateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/delete_waybill_tamplate", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function delete_waybill_tamplate(ByVal su As String, ByVal sp As String, ByVal id As Integer) As Integer
            Dim results() As Object = Me.Invoke("delete_waybill_tamplate", New Object() {su, sp, id})
            ' With no ByRef outputs, only element 0 is read; a missing element becomes 0.
            Return CType(results(0), Integer)
        End Function

        Public Overloads Sub delete_waybill_tamplateAsync(ByVal su As String, ByVal sp As String, ByVal id As Integer)
            Me.delete_waybill_tamplateAsync(su, sp, id, Nothing)
        End Sub

        Public Overloads Sub delete_waybill_tamplateAsync(ByVal su As String, ByVal sp As String, ByVal id As Integer, ByVal userState As Object)
            If (Me.delete_waybill_tamplateOperationCompleted Is Nothing) Then
                Me.delete_waybill_tamplateOperationCompleted = AddressOf Me.Ondelete_waybill_tamplateOperationCompleted
            End If
            ' Uses the same three-value array as the blocking delete_waybill_tamplate.
            Me.InvokeAsync("delete_waybill_tamplate", New Object() {su, sp, id}, Me.delete_waybill_tamplateOperationCompleted, userState)
        End Sub

        Private Sub Ondelete_waybill_tamplateOperationCompleted(ByVal arg As Object)
            ' The completion is dropped when delete_waybill_tamplateCompleted has no subscriber.
            If (Not (Me.delete_waybill_tamplateCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent delete_waybill_tamplateCompleted(Me, New delete_waybill_tamplateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/save_bar_code", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function save_bar_code(ByVal su As String, ByVal sp As String, ByVal bar_code As String, ByVal goods_name As String, ByVal unit_id As Integer, ByVal unit_txt As String, ByVal a_id As Integer) As Integer
            ' Argument order in the array fixes the element order on the wire. Swapping goods_name
            ' and unit_txt here would send each value under the other's element without any
            ' compile error.
            Dim results() As Object = Me.Invoke("save_bar_code", New Object() {su, sp, bar_code, goods_name, unit_id, unit_txt, a_id})
            Return CType(results(0), Integer)
        End Function

        Public Overloads Sub save_bar_codeAsync(ByVal su As String, ByVal sp As String, ByVal bar_code As String, ByVal goods_name As String, ByVal unit_id As Integer, ByVal unit_txt As String, ByVal a_id As Integer)
            Me.save_bar_codeAsync(su, sp, bar_code, goods_name, unit_id, unit_txt, a_id, Nothing)
        End Sub

        ''' <summary>
        ''' Carries the same seven values as the blocking form plus userState, which is not sent to
        ''' the service.
        ''' </summary>
        Public Overloads Sub save_bar_codeAsync(ByVal su As String, ByVal sp As String, ByVal bar_code As String, ByVal goods_name As String, ByVal unit_id As Integer, ByVal unit_txt As String, ByVal a_id As Integer, ByVal userState As Object)
            If (Me.save_bar_codeOperationCompleted Is Nothing) Then
                Me.save_bar_codeOperationCompleted = AddressOf Me.Onsave_bar_codeOperationCompleted
            End If
            ' userState only travels locally with the call and comes back in the event args.
            Me.InvokeAsync("save_bar_code", New Object() {su, sp, bar_code, goods_name, unit_id, unit_txt, a_id}, Me.save_bar_codeOperationCompleted, userState)
        End Sub

        Private Sub Onsave_bar_codeOperationCompleted(ByVal arg As Object)
            ' Nothing is reported when save_bar_codeCompleted has no subscriber.
            If (Not (Me.save_bar_codeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent save_bar_codeCompleted(Me, New save_bar_codeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/delete_bar_code", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function delete_bar_code(ByVal su As String, ByVal sp As String, ByVal bar_code As String) As Integer
            Dim results() As Object = Me.Invoke("delete_bar_code", New Object() {su, sp, bar_code})
            ' A missing result element reads as 0 after CType.
            Return CType(results(0), Integer)
        End Function

        Public Overloads Sub delete_bar_codeAsync(ByVal su As String, ByVal sp As String, ByVal bar_code As String)
            Me.delete_bar_codeAsync(su, sp, bar_code, Nothing)
        End Sub

        Public Overloads Sub delete_bar_codeAsync(ByVal su As String, ByVal sp As String, ByVal bar_code As String, ByVal userState As Object)
            If (Me.delete_bar_codeOperationCompleted Is Nothing) Then
                Me.delete_bar_codeOperationCompleted = AddressOf Me.Ondelete_bar_codeOperationCompleted
            End If
            ' The request carries the same three values as the blocking delete_bar_code.
            Me.InvokeAsync("delete_bar_code", New Object() {su, sp, bar_code}, Me.delete_bar_codeOperationCompleted, userState)
        End Sub

        Private Sub Ondelete_bar_codeOperationCompleted(ByVal arg As Object)
            ' The completion is discarded when delete_bar_codeCompleted has no handler.
            If (Not (Me.delete_bar_codeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent delete_bar_codeCompleted(Me, New delete_bar_codeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/get_bar_codes", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function get_bar_codes(ByVal su As String, ByVal sp As String, ByVal bar_code As String, ByRef bar_codes As System.Xml.XmlNode) As Integer
            Dim results() As Object = Me.Invoke("get_bar_codes", New Object() {su, sp, bar_code})
            ' The second reply element becomes bar_codes and is Nothing when absent.
            bar_codes = CType(results(1), System.Xml.XmlNode)
            Return CType(results(0), Integer)
        End Function

        Public Overloads Sub get_bar_codesAsync(ByVal su As String, ByVal sp As String, ByVal bar_code As String)
            Me.get_bar_codesAsync(su, sp, bar_code, Nothing)
        End Sub

        Public Overloads Sub get_bar_codesAsync(ByVal su As String, ByVal sp As String, ByVal bar_code As String, ByVal userState As Object)
            If (Me.get_bar_codesOperationCompleted Is Nothing) Then
                Me.get_bar_codesOperationCompleted = AddressOf Me.Onget_bar_codesOperationCompleted
            End If
            ' The output node reaches subscribers through the Results array in
            ' get_bar_codesCompletedEventArgs.
            Me.InvokeAsync("get_bar_codes", New Object() {su, sp, bar_code}, Me.get_bar_codesOperationCompleted, userState)
        End Sub

        Private Sub Onget_bar_codesOperationCompleted(ByVal arg As Object)
            ' No event, and no error report, when get_bar_codesCompleted has no subscriber.
            If (Not (Me.get_bar_codesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent get_bar_codesCompleted(Me, New get_bar_codesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/save_car_numbers", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function save_car_numbers(ByVal su As String, ByVal sp As String, ByVal car_number As String) As Integer
            Dim results() As Object = Me.Invoke("save_car_numbers", New Object() {su, sp, car_number})
            ' A missing result element reads as 0 after CType.
            Return CType(results(0), Integer)
        End Function

        Public Overloads Sub save_car_numbersAsync(ByVal su As String, ByVal sp As String, ByVal car_number As String)
            Me.save_car_numbersAsync(su, sp, car_number, Nothing)
        End Sub

        Public Overloads Sub save_car_numbersAsync(ByVal su As String, ByVal sp As String, ByVal car_number As String, ByVal userState As Object)
            If (Me.save_car_numbersOperationCompleted Is Nothing) Then
                Me.save_car_numbersOperationCompleted = AddressOf Me.Onsave_car_numbersOperationCompleted
            End If
            ' Sends the same values as the blocking save_car_numbers; userState stays local to the
            ' caller.
            Me.InvokeAsync("save_car_numbers", New Object() {su, sp, car_number}, Me.save_car_numbersOperationCompleted, userState)
        End Sub

        Private Sub Onsave_car_numbersOperationCompleted(ByVal arg As Object)
            ' The completion is dropped when save_car_numbersCompleted has no handler.
            If (Not (Me.save_car_numbersCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent save_car_numbersCompleted(Me, New save_car_numbersCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/delete_car_numbers", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function delete_car_numbers(ByVal su As String, ByVal sp As String, ByVal car_number As String) As Integer
            Dim results() As Object = Me.Invoke("delete_car_numbers", New Object() {su, sp, car_number})
            ' Only element 0 is read; no ByRef outputs exist.
            Return CType(results(0), Integer)
        End Function

        Public Overloads Sub delete_car_numbersAsync(ByVal su As String, ByVal sp As String, ByVal car_number As String)
            Me.delete_car_numbersAsync(su, sp, car_number, Nothing)
        End Sub

        Public Overloads Sub delete_car_numbersAsync(ByVal su As String, ByVal sp As String, ByVal car_number As String, ByVal userState As Object)
            If (Me.delete_car_numbersOperationCompleted Is Nothing) Then
                Me.delete_car_numbersOperationCompleted = AddressOf Me.Ondelete_car_numbersOperationCompleted
            End If
            ' The request carries su, sp and car_number in that order.
            Me.InvokeAsync("delete_car_numbers", New Object() {su, sp, car_number}, Me.delete_car_numbersOperationCompleted, userState)
        End Sub

        Private Sub Ondelete_car_numbersOperationCompleted(ByVal arg As Object)
            ' Nothing is raised when delete_car_numbersCompleted has no subscriber.
            If (Not (Me.delete_car_numbersCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent delete_car_numbersCompleted(Me, New delete_car_numbersCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/get_car_numbers", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function get_car_numbers(ByVal su As String, ByVal sp As String, ByRef car_numbers As System.Xml.XmlNode) As Integer
            Dim results() As Object = Me.Invoke("get_car_numbers", New Object() {su, sp})
            ' The second reply element becomes car_numbers and is Nothing when absent.
            car_numbers = CType(results(1), System.Xml.XmlNode)
            Return CType(results(0), Integer)
        End Function

        Public Overloads Sub get_car_numbersAsync(ByVal su As String, ByVal sp As String)
            Me.get_car_numbersAsync(su, sp, Nothing)
        End Sub

        Public Overloads Sub get_car_numbersAsync(ByVal su As String, ByVal sp As String, ByVal userState As Object)
            If (Me.get_car_numbersOperationCompleted Is Nothing) Then
                Me.get_car_numbersOperationCompleted = AddressOf Me.Onget_car_numbersOperationCompleted
            End If
            ' The output node reaches subscribers through the Results array in
            ' get_car_numbersCompletedEventArgs.
            Me.InvokeAsync("get_car_numbers", New Object() {su, sp}, Me.get_car_numbersOperationCompleted, userState)
        End Sub

        Private Sub Onget_car_numbersOperationCompleted(ByVal arg As Object)
            ' The completion, and any error it carries, is discarded when get_car_numbersCompleted
            ' has no handler.
            If (Not (Me.get_car_numbersCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent get_car_numbersCompleted(Me, New get_car_numbersCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/get_name_from_tin", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function get_name_from_tin(ByVal su As String, ByVal sp As String, ByVal tin As String) As String
            Dim results() As Object = Me.Invoke("get_name_from_tin", New Object() {su, sp, tin})
            ' CType of a missing element gives Nothing, not an empty string, so callers must
            ' handle Nothing separately from "".
            Return CType(results(0), String)
        End Function

        Public Overloads Sub get_name_from_tinAsync(ByVal su As String, ByVal sp As String, ByVal tin As String)
            Me.get_name_from_tinAsync(su, sp, tin, Nothing)
        End Sub

        Public Overloads Sub get_name_from_tinAsync(ByVal su As String, ByVal sp As String, ByVal tin As String, ByVal userState As Object)
            If (Me.get_name_from_tinOperationCompleted Is Nothing) Then
                Me.get_name_from_tinOperationCompleted = AddressOf Me.Onget_name_from_tinOperationCompleted
            End If
            ' Sends su, sp and tin. The String result comes back through
            ' get_name_from_tinCompletedEventArgs.
            Me.InvokeAsync("get_name_from_tin", New Object() {su, sp, tin}, Me.get_name_from_tinOperationCompleted, userState)
        End Sub

        Private Sub Onget_name_from_tinOperationCompleted(ByVal arg As Object)
            ' Nothing is reported when get_name_from_tinCompleted has no subscriber.
            If (Not (Me.get_name_from_tinCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent get_name_from_tinCompleted(Me, New get_name_from_tinCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/get_error_codes", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function get_error_codes(ByVal su As String, ByVal sp As String) As System.Xml.XmlNode
            Dim results() As Object = Me.Invoke("get_error_codes", New Object() {su, sp})
            ' A missing element is cast to Nothing, so the function can return Nothing instead of
            ' an empty node.
            Return CType(results(0), System.Xml.XmlNode)
        End Function

        Public Overloads Sub get_error_codesAsync(ByVal su As String, ByVal sp As String)
            Me.get_error_codesAsync(su, sp, Nothing)
        End Sub

        Public Overloads Sub get_error_codesAsync(ByVal su As String, ByVal sp As String, ByVal userState As Object)
            If (Me.get_error_codesOperationCompleted Is Nothing) Then
                Me.get_error_codesOperationCompleted = AddressOf Me.Onget_error_codesOperationCompleted
            End If
            ' Sends only su and sp. The node arrives as the first element of the Results array in
            ' the event args.
            Me.InvokeAsync("get_error_codes", New Object() {su, sp}, Me.get_error_codesOperationCompleted, userState)
        End Sub

        Private Sub Onget_error_codesOperationCompleted(ByVal arg As Object)
            ' The completion is dropped when get_error_codesCompleted has no handler.
            If (Not (Me.get_error_codesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent get_error_codesCompleted(Me, New get_error_codesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/get_tin_from_un_id", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function get_tin_from_un_id(ByVal su As String, ByVal sp As String, ByVal un_id As Integer, ByRef name As String) As String
            Dim results() As Object = Me.Invoke("get_tin_from_un_id", New Object() {su, sp, un_id})
            ' name comes from the second reply element, while the return value is the first. For a
            ' reply {"A", "B"}, name becomes "B" and "A" is returned.
            name = CType(results(1), String)
            ' Either string may be Nothing if the reply omits the matching element.
            Return CType(results(0), String)
        End Function

        Public Overloads Sub get_tin_from_un_idAsync(ByVal su As String, ByVal sp As String, ByVal un_id As Integer)
            Me.get_tin_from_un_idAsync(su, sp, un_id, Nothing)
        End Sub

        Public Overloads Sub get_tin_from_un_idAsync(ByVal su As String, ByVal sp As String, ByVal un_id As Integer, ByVal userState As Object)
            If (Me.get_tin_from_un_idOperationCompleted Is Nothing) Then
                Me.get_tin_from_un_idOperationCompleted = AddressOf Me.Onget_tin_from_un_idOperationCompleted
            End If
            ' The async form drops name; subscribers read both strings from the Results array in
            ' get_tin_from_un_idCompletedEventArgs.
            Me.InvokeAsync("get_tin_from_un_id", New Object() {su, sp, un_id}, Me.get_tin_from_un_idOperationCompleted, userState)
        End Sub

        Private Sub Onget_tin_from_un_idOperationCompleted(ByVal arg As Object)
            ' Nothing is raised, and both outputs are lost, when get_tin_from_un_idCompleted has
            ' no subscriber.
            If (Not (Me.get_tin_from_un_idCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent get_tin_from_un_idCompleted(Me, New get_tin_from_un_idCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

    End Class

End Namespace
