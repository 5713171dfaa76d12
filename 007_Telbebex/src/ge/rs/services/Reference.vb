' Wraps a SOAP web service as typed calls. Each operation has a blocking function that passes its
' arguments to Invoke and casts the first returned object. It also has a pair of Async subs that
' start the same request through InvokeAsync. On the Async path, a cached callback receives the
' base class's InvokeCompletedEventArgs, copies results, error, cancel flag and user state into a
' completion-args class for that operation, and raises the matching Completed event. Those args
' classes hold back any failure until a property is read, so a handler must check Error or
' Cancelled first or be ready for an exception. For a call to serialize correctly, the operation
' name string, the attribute on the synchronous function and the order of the argument array must
' all agree.
Option Strict Off
Option Explicit On

Imports Telbebex
Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Global.ge.rs.services
    
    Partial Public Class WayBills
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Document/literal, wrapped: the arguments travel as child elements of one request element
        ''' named after the operation, and the reply is read from the matching response element. The
        ''' action string goes into the SOAPAction header. Invoke and InvokeAsync find this
        ''' attribute by looking up the method by name. So the Async overloads below, which carry no
        ''' attribute of their own, are serialized with the metadata of this synchronous function.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/get_payer_type_from_un_id", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function get_payer_type_from_un_id(ByVal su As String, ByVal sp As String, ByVal un_id As Integer) As Integer
            ' The object array must list the arguments in the function's declared order, because
            ' Invoke pairs values with parameter names by position. A SOAP fault from the server
            ' comes out of this call as a thrown SoapException, and an HTTP failure as a
            ' WebException, so in those cases nothing is returned.
            Dim results() As Object = Me.Invoke("get_payer_type_from_un_id", New Object() {su, sp, un_id})
            ' results(0) holds the deserialized return value, and any out parameters would follow
            ' from index 1. If the slot is Nothing, CType gives 0 rather than throwing, so a
            ' missing value looks like a real zero.
            Return CType(results(0),Integer)
        End Function
        
        ''' <summary>
        ''' Passes Nothing as userState, so handlers see Nothing in UserState and cannot tell apart
        ''' several calls started this way.
        ''' </summary>
        Public Overloads Sub get_payer_type_from_un_idAsync(ByVal su As String, ByVal sp As String, ByVal un_id As Integer)
            Me.get_payer_type_from_un_idAsync(su, sp, un_id, Nothing)
        End Sub
        
        ''' <summary>
        ''' Returns at once; the answer arrives later through the get_payer_type_from_un_idCompleted
        ''' event. userState is passed through unchanged to the event's UserState and is the key
        ''' CancelAsync uses. Two pending calls that share the same non-Nothing state object make
        ''' InvokeAsync throw, so concurrent calls need distinct objects.
        ''' </summary>
        Public Overloads Sub get_payer_type_from_un_idAsync(ByVal su As String, ByVal sp As String, ByVal un_id As Integer, ByVal userState As Object)
            ' The callback delegate is created on first use and reused afterwards, so all later
            ' calls for this operation share one delegate instance.
            If (Me.get_payer_type_from_un_idOperationCompleted Is Nothing) Then
                Me.get_payer_type_from_un_idOperationCompleted = AddressOf Me.Onget_payer_type_from_un_idOperationCompleted
            End If
            ' InvokeAsync captures the caller's synchronization context when the call starts and
            ' posts the callback through it. In a UI application, for example, the Completed event
            ' is therefore raised on the thread that started the call.
            Me.InvokeAsync("get_payer_type_from_un_id", New Object() {su, sp, un_id}, Me.get_payer_type_from_un_idOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs once for each finished async call of this operation, with arg being the
        ''' InvokeCompletedEventArgs that the base class builds.
        ''' </summary>
        Private Sub Onget_payer_type_from_un_idOperationCompleted(ByVal arg As Object)
            ' get_payer_type_from_un_idCompletedEvent is the event's backing delegate. When no
            ' handler is attached, the outcome is dropped, including any error or cancellation,
            ' and no args object is built.
            If (Not (Me.get_payer_type_from_un_idCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results may be Nothing when Error is set. That is why the typed Result property
                ' checks for an error before it indexes the array.
                RaiseEvent get_payer_type_from_un_idCompleted(Me, New get_payer_type_from_un_idCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same wrapped literal layout as get_payer_type_from_un_id with the same three arguments,
        ''' but the reply value is read as a Boolean.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/is_vat_payer", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function is_vat_payer(ByVal su As String, ByVal sp As String, ByVal un_id As Integer) As Boolean
            Dim results() As Object = Me.Invoke("is_vat_payer", New Object() {su, sp, un_id})
            ' A Nothing reply slot converts to False, which a caller cannot tell apart from a real
            ' negative answer.
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub is_vat_payerAsync(ByVal su As String, ByVal sp As String, ByVal un_id As Integer)
            Me.is_vat_payerAsync(su, sp, un_id, Nothing)
        End Sub
        
        ''' <summary>
        ''' Follows the same pattern as get_payer_type_from_un_idAsync: a lazily cached callback,
        ''' userState passed through, and the result delivered through is_vat_payerCompleted.
        ''' </summary>
        Public Overloads Sub is_vat_payerAsync(ByVal su As String, ByVal sp As String, ByVal un_id As Integer, ByVal userState As Object)
            If (Me.is_vat_payerOperationCompleted Is Nothing) Then
                Me.is_vat_payerOperationCompleted = AddressOf Me.Onis_vat_payerOperationCompleted
            End If
            Me.InvokeAsync("is_vat_payer", New Object() {su, sp, un_id}, Me.is_vat_payerOperationCompleted, userState)
        End Sub
        
        Private Sub Onis_vat_payerOperationCompleted(ByVal arg As Object)
            ' With no subscriber to is_vat_payerCompleted, the finished call is discarded here.
            If (Not (Me.is_vat_payerCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent is_vat_payerCompleted(Me, New is_vat_payerCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Differs from is_vat_payer only in its key, the string tin instead of the integer un_id.
        ''' A Nothing tin is left out of the request, since the parameter has no IsNullable marking,
        ''' rather than sent as an empty or nil element.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/is_vat_payer_tin", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function is_vat_payer_tin(ByVal su As String, ByVal sp As String, ByVal tin As String) As Boolean
            Dim results() As Object = Me.Invoke("is_vat_payer_tin", New Object() {su, sp, tin})
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub is_vat_payer_tinAsync(ByVal su As String, ByVal sp As String, ByVal tin As String)
            Me.is_vat_payer_tinAsync(su, sp, tin, Nothing)
        End Sub
        
        ''' <summary>
        ''' The callback cached here is specific to is_vat_payer_tin, so its completions never raise
        ''' the is_vat_payer event even though the two calls look alike.
        ''' </summary>
        Public Overloads Sub is_vat_payer_tinAsync(ByVal su As String, ByVal sp As String, ByVal tin As String, ByVal userState As Object)
            If (Me.is_vat_payer_tinOperationCompleted Is Nothing) Then
                Me.is_vat_payer_tinOperationCompleted = AddressOf Me.Onis_vat_payer_tinOperationCompleted
            End If
            Me.InvokeAsync("is_vat_payer_tin", New Object() {su, sp, tin}, Me.is_vat_payer_tinOperationCompleted, userState)
        End Sub
        
        Private Sub Onis_vat_payer_tinOperationCompleted(ByVal arg As Object)
            If (Not (Me.is_vat_payer_tinCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent is_vat_payer_tinCompleted(Me, New is_vat_payer_tinCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Returns the response element as a raw XmlNode, so callers walk the XML themselves;
        ''' nothing here checks its structure.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/get_adjusted_waybills", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function get_adjusted_waybills(ByVal su As String, ByVal sp As String, ByVal waybill_id As Integer) As System.Xml.XmlNode
            Dim results() As Object = Me.Invoke("get_adjusted_waybills", New Object() {su, sp, waybill_id})
            ' A Nothing reply slot passes through as Nothing, so callers should test the node
            ' before navigating it.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        Public Overloads Sub get_adjusted_waybillsAsync(ByVal su As String, ByVal sp As String, ByVal waybill_id As Integer)
            Me.get_adjusted_waybillsAsync(su, sp, waybill_id, Nothing)
        End Sub
        
        Public Overloads Sub get_adjusted_waybillsAsync(ByVal su As String, ByVal sp As String, ByVal waybill_id As Integer, ByVal userState As Object)
            If (Me.get_adjusted_waybillsOperationCompleted Is Nothing) Then
                Me.get_adjusted_waybillsOperationCompleted = AddressOf Me.Onget_adjusted_waybillsOperationCompleted
            End If
            Me.InvokeAsync("get_adjusted_waybills", New Object() {su, sp, waybill_id}, Me.get_adjusted_waybillsOperationCompleted, userState)
        End Sub
        
        Private Sub Onget_adjusted_waybillsOperationCompleted(ByVal arg As Object)
            If (Not (Me.get_adjusted_waybillsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent get_adjusted_waybillsCompleted(Me, New get_adjusted_waybillsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The parameter is named id rather than waybill_id, and in wrapped style the request
        ''' element takes the VB parameter's name. Renaming the parameter would therefore change the
        ''' XML sent to the service.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/get_adjusted_waybill", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function get_adjusted_waybill(ByVal su As String, ByVal sp As String, ByVal id As Integer) As System.Xml.XmlNode
            Dim results() As Object = Me.Invoke("get_adjusted_waybill", New Object() {su, sp, id})
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        Public Overloads Sub get_adjusted_waybillAsync(ByVal su As String, ByVal sp As String, ByVal id As Integer)
            Me.get_adjusted_waybillAsync(su, sp, id, Nothing)
        End Sub
        
        ''' <summary>
        ''' Completion is reported through get_adjusted_waybillCompleted, which is separate from the
        ''' plural get_adjusted_waybillsCompleted event.
        ''' </summary>
        Public Overloads Sub get_adjusted_waybillAsync(ByVal su As String, ByVal sp As String, ByVal id As Integer, ByVal userState As Object)
            If (Me.get_adjusted_waybillOperationCompleted Is Nothing) Then
                Me.get_adjusted_waybillOperationCompleted = AddressOf Me.Onget_adjusted_waybillOperationCompleted
            End If
            Me.InvokeAsync("get_adjusted_waybill", New Object() {su, sp, id}, Me.get_adjusted_waybillOperationCompleted, userState)
        End Sub
        
        Private Sub Onget_adjusted_waybillOperationCompleted(ByVal arg As Object)
            If (Not (Me.get_adjusted_waybillCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent get_adjusted_waybillCompleted(Me, New get_adjusted_waybillCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The return is marked base64Binary, so the serializer decodes the element's base64 text
        ''' into the byte array returned here. The bytes are passed back as received, with no check
        ''' of their content.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/get_print_pdf", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function get_print_pdf(ByVal su As String, ByVal sp As String, ByVal waybill_id As Integer) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            Dim results() As Object = Me.Invoke("get_print_pdf", New Object() {su, sp, waybill_id})
            ' Byte() is a reference type, so a Nothing slot returns Nothing rather than an empty
            ' array; callers should test for that before writing the bytes out.
            Return CType(results(0),Byte())
        End Function
        
        Public Overloads Sub get_print_pdfAsync(ByVal su As String, ByVal sp As String, ByVal waybill_id As Integer)
            Me.get_print_pdfAsync(su, sp, waybill_id, Nothing)
        End Sub
        
        ''' <summary>
        ''' The decoded bytes reach the handler through the completion args for get_print_pdf, once
        ''' the error and cancel checks in its Result pass.
        ''' </summary>
        Public Overloads Sub get_print_pdfAsync(ByVal su As String, ByVal sp As String, ByVal waybill_id As Integer, ByVal userState As Object)
            If (Me.get_print_pdfOperationCompleted Is Nothing) Then
                Me.get_print_pdfOperationCompleted = AddressOf Me.Onget_print_pdfOperationCompleted
            End If
            Me.InvokeAsync("get_print_pdf", New Object() {su, sp, waybill_id}, Me.get_print_pdfOperationCompleted, userState)
        End Sub
        
        Private Sub Onget_print_pdfOperationCompleted(ByVal arg As Object)
            If (Not (Me.get_print_pdfCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent get_print_pdfCompleted(Me, New get_print_pdfCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Every Nullable parameter marked IsNullable is written as an element with xsi:nil when it
        ''' has no value, instead of being left out. String parameters set to Nothing, such as
        ''' statuses or comment, are omitted entirely. Date values are written in XML dateTime form,
        ''' and full_amount as an XML decimal.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/get_waybill_goods_list", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function get_waybill_goods_list(ByVal su As String, ByVal sp As String, ByVal itypes As String, ByVal buyer_tin As String, ByVal statuses As String, _
                    ByVal car_number As String, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal begin_date_s As System.Nullable(Of Date), <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal begin_date_e As System.Nullable(Of Date), <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal create_date_s As System.Nullable(Of Date), <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal create_date_e As System.Nullable(Of Date), _
                    ByVal driver_tin As String, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal delivery_date_s As System.Nullable(Of Date), <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal delivery_date_e As System.Nullable(Of Date), <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal full_amount As System.Nullable(Of Decimal), ByVal waybill_number As String, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal close_date_s As System.Nullable(Of Date), <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal close_date_e As System.Nullable(Of Date), _
                    ByVal s_user_ids As String, ByVal comment As String) As System.Xml.XmlNode
            ' Nineteen values in declared order. Swapping two of the same type, such as
            ' begin_date_s and begin_date_e, would still compile but would send each value under
            ' the other's element name.
            Dim results() As Object = Me.Invoke("get_waybill_goods_list", New Object() {su, sp, itypes, buyer_tin, statuses, car_number, begin_date_s, begin_date_e, create_date_s, create_date_e, driver_tin, delivery_date_s, delivery_date_e, full_amount, waybill_number, close_date_s, close_date_e, s_user_ids, comment})
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        ''' <summary>
        ''' These parameters carry no XmlElement attributes. The nil handling still applies, because
        ''' InvokeAsync serializes with the synchronous get_waybill_goods_list metadata.
        ''' </summary>
        Public Overloads Sub get_waybill_goods_listAsync(ByVal su As String, ByVal sp As String, ByVal itypes As String, ByVal buyer_tin As String, ByVal statuses As String, ByVal car_number As String, ByVal begin_date_s As System.Nullable(Of Date), ByVal begin_date_e As System.Nullable(Of Date), ByVal create_date_s As System.Nullable(Of Date), ByVal create_date_e As System.Nullable(Of Date), ByVal driver_tin As String, ByVal delivery_date_s As System.Nullable(Of Date), ByVal delivery_date_e As System.Nullable(Of Date), ByVal full_amount As System.Nullable(Of Decimal), ByVal waybill_number As String, ByVal close_date_s As System.Nullable(Of Date), ByVal close_date_e As System.Nullable(Of Date), ByVal s_user_ids As String, ByVal comment As String)
            Me.get_waybill_goods_listAsync(su, sp, itypes, buyer_tin, statuses, car_number, begin_date_s, begin_date_e, create_date_s, create_date_e, driver_tin, delivery_date_s, delivery_date_e, full_amount, waybill_number, close_date_s, close_date_e, s_user_ids, comment, Nothing)
        End Sub
        
        Public Overloads Sub get_waybill_goods_listAsync(ByVal su As String, ByVal sp As String, ByVal itypes As String, ByVal buyer_tin As String, ByVal statuses As String, ByVal car_number As String, ByVal begin_date_s As System.Nullable(Of Date), ByVal begin_date_e As System.Nullable(Of Date), ByVal create_date_s As System.Nullable(Of Date), ByVal create_date_e As System.Nullable(Of Date), ByVal driver_tin As String, ByVal delivery_date_s As System.Nullable(Of Date), ByVal delivery_date_e As System.Nullable(Of Date), ByVal full_amount As System.Nullable(Of Decimal), ByVal waybill_number As String, ByVal close_date_s As System.Nullable(Of Date), ByVal close_date_e As System.Nullable(Of Date), ByVal s_user_ids As String, ByVal comment As String, ByVal userState As Object)
            If (Me.get_waybill_goods_listOperationCompleted Is Nothing) Then
                Me.get_waybill_goods_listOperationCompleted = AddressOf Me.Onget_waybill_goods_listOperationCompleted
            End If
            ' Must list the same nineteen values in the same order as the synchronous call, since
            ' both are serialized against that function's single parameter list.
            Me.InvokeAsync("get_waybill_goods_list", New Object() {su, sp, itypes, buyer_tin, statuses, car_number, begin_date_s, begin_date_e, create_date_s, create_date_e, driver_tin, delivery_date_s, delivery_date_e, full_amount, waybill_number, close_date_s, close_date_e, s_user_ids, comment}, Me.get_waybill_goods_listOperationCompleted, userState)
        End Sub
        
        Private Sub Onget_waybill_goods_listOperationCompleted(ByVal arg As Object)
            If (Not (Me.get_waybill_goods_listCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The XmlNode result for this call is read through the completion-args class whose
                ' name matches this operation.
                RaiseEvent get_waybill_goods_listCompleted(Me, New get_waybill_goods_listCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same nineteen-parameter layout as get_waybill_goods_list, except that the fourth
        ''' argument is seller_tin instead of buyer_tin, so the request carries a seller_tin element
        ''' in that position. The operation string must match this function's name exactly, because
        ''' Invoke finds the method by it.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/get_buyer_waybilll_goods_list", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function get_buyer_waybilll_goods_list(ByVal su As String, ByVal sp As String, ByVal itypes As String, ByVal seller_tin As String, ByVal statuses As String, _
                    ByVal car_number As String, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal begin_date_s As System.Nullable(Of Date), <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal begin_date_e As System.Nullable(Of Date), <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal create_date_s As System.Nullable(Of Date), <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal create_date_e As System.Nullable(Of Date), _
                    ByVal driver_tin As String, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal delivery_date_s As System.Nullable(Of Date), <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal delivery_date_e As System.Nullable(Of Date), <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal full_amount As System.Nullable(Of Decimal), ByVal waybill_number As String, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal close_date_s As System.Nullable(Of Date), <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal close_date_e As System.Nullable(Of Date), _
                    ByVal s_user_ids As String, ByVal comment As String) As System.Xml.XmlNode
            ' Positional order decides which element each value lands in, exactly as in the other
            ' goods-list call.
            Dim results() As Object = Me.Invoke("get_buyer_waybilll_goods_list", New Object() {su, sp, itypes, seller_tin, statuses, car_number, begin_date_s, begin_date_e, create_date_s, create_date_e, driver_tin, delivery_date_s, delivery_date_e, full_amount, waybill_number, close_date_s, close_date_e, s_user_ids, comment})
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        Public Overloads Sub get_buyer_waybilll_goods_listAsync(ByVal su As String, ByVal sp As String, ByVal itypes As String, ByVal seller_tin As String, ByVal statuses As String, ByVal car_number As String, ByVal begin_date_s As System.Nullable(Of Date), ByVal begin_date_e As System.Nullable(Of Date), ByVal create_date_s As System.Nullable(Of Date), ByVal create_date_e As System.Nullable(Of Date), ByVal driver_tin As String, ByVal delivery_date_s As System.Nullable(Of Date), ByVal delivery_date_e As System.Nullable(Of Date), ByVal full_amount As System.Nullable(Of Decimal), ByVal waybill_number As String, ByVal close_date_s As System.Nullable(Of Date), ByVal close_date_e As System.Nullable(Of Date), ByVal s_user_ids As String, ByVal comment As String)
            Me.get_buyer_waybilll_goods_listAsync(su, sp, itypes, seller_tin, statuses, car_number, begin_date_s, begin_date_e, create_date_s, create_date_e, driver_tin, delivery_date_s, delivery_date_e, full_amount, waybill_number, close_date_s, close_date_e, s_user_ids, comment, Nothing)
        End Sub
        
        Public Overloads Sub get_buyer_waybilll_goods_listAsync(ByVal su As String, ByVal sp As String, ByVal itypes As String, ByVal seller_tin As String, ByVal statuses As String, ByVal car_number As String, ByVal begin_date_s As System.Nullable(Of Date), ByVal begin_date_e As System.Nullable(Of Date), ByVal create_date_s As System.Nullable(Of Date), ByVal create_date_e As System.Nullable(Of Date), ByVal driver_tin As String, ByVal delivery_date_s As System.Nullable(Of Date), ByVal delivery_date_e As System.Nullable(Of Date), ByVal full_amount As System.Nullable(Of Decimal), ByVal waybill_number As String, ByVal close_date_s As System.Nullable(Of Date), ByVal close_date_e As System.Nullable(Of Date), ByVal s_user_ids As String, ByVal comment As String, ByVal userState As Object)
            If (Me.get_buyer_waybilll_goods_listOperationCompleted Is Nothing) Then
                Me.get_buyer_waybilll_goods_listOperationCompleted = AddressOf Me.Onget_buyer_waybilll_goods_listOperationCompleted
            End If
            ' Uses the callback and event tied to get_buyer_waybilll_goods_list, so its results
            ' never mix with those of the seller-side list.
            Me.InvokeAsync("get_buyer_waybilll_goods_list", New Object() {su, sp, itypes, seller_tin, statuses, car_number, begin_date_s, begin_date_e, create_date_s, create_date_e, driver_tin, delivery_date_s, delivery_date_e, full_amount, waybill_number, close_date_s, close_date_e, s_user_ids, comment}, Me.get_buyer_waybilll_goods_listOperationCompleted, userState)
        End Sub
        
        Private Sub Onget_buyer_waybilll_goods_listOperationCompleted(ByVal arg As Object)
            If (Not (Me.get_buyer_waybilll_goods_listCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent get_buyer_waybilll_goods_listCompleted(Me, New get_buyer_waybilll_goods_listCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows the base method only to expose it on this class and passes straight through.
        ''' userState must be the same object given to one of the Async overloads. The cancelled
        ''' call's Completed event then reports Cancelled, and reading Result on its args throws.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Returns True only for an absolute URL whose host is localhost, compared ignoring case,
        ''' on port 1024 or higher. For example, localhost with port 8080 gives True. Localhost over
        ''' http with no port uses 80 and gives False. Any other host gives False whatever the port.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Nothing is turned away with False before any parsing, so no Uri is built for it.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' The Uri constructor throws UriFormatException for a relative or malformed string, so
            ' such input raises an exception instead of returning False.
            Dim wsUri As System.Uri = New System.Uri(url)
            ' Port is the explicit port or the scheme's default, so an https URL without a port
            ' counts as 443 and fails the check. The host test is a string comparison, so a
            ' numeric loopback address is not treated as local.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    ''' <summary>
    ''' Completion args for what_is_my_ip. The base class keeps the error, the cancel flag and the
    ''' user state; this class adds only the raw results array and a String view of its first slot.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class what_is_my_ipCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Raw array from InvokeCompletedEventArgs.Results, stored by reference as passed. It may
        ''' be Nothing when the call failed.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend, so only code in the same assembly builds these args. The base constructor stores
        ''' exception, cancelled and userState, which back the Error, Cancelled and UserState
        ''' properties.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                ' RaiseExceptionIfNecessary throws a TargetInvocationException wrapping Error if
                ' the call failed, or an InvalidOperationException if it was cancelled. This keeps
                ' the line below from indexing a missing results array.
                Me.RaiseExceptionIfNecessary
                ' On success, slot 0 is the service's return value; a Nothing slot gives Nothing.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Same structure as what_is_my_ipCompletedEventArgs, for get_server_time, with Result read as
    ''' a String from slot 0.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class get_server_timeCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Boolean completion args for create_service_user. Once the error check passes, Result
    ''' converts slot 0, and a Nothing slot becomes False.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class create_service_userCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Same Boolean form as create_service_userCompletedEventArgs, for update_service_user, and
    ''' with the same False-on-Nothing conversion.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class update_service_userCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' XmlNode completion args for get_service_users. After the error and cancel check, Result
    ''' returns the response node as received, with no parsing.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class get_service_usersCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Xml.XmlNode
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Xml.XmlNode)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Unlike the other args classes here, this one exposes three values. The Boolean return value
    ''' is in slot 0, and two further values from the reply are in slots 1 and 2, where the base
    ''' protocol places out parameters after the return value.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class chek_service_userCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
        
        ''' <summary>
        ''' Each property repeats the error check, so reading un_id on a failed or cancelled call
        ''' throws just as Result does.
        ''' </summary>
        Public ReadOnly Property un_id() As Integer
            Get
                Me.RaiseExceptionIfNecessary
                ' Slot 1 is the first out value after the return; the index must match the order
                ' of the out parameters in the service method's signature.
                Return CType(Me.results(1),Integer)
            End Get
        End Property
        
        Public ReadOnly Property s_user_id() As Integer
            Get
                Me.RaiseExceptionIfNecessary
                ' Slot 2 holds the second out value, and a Nothing slot converts to 0.
                Return CType(Me.results(2),Integer)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' XmlNode completion args for get_akciz_codes, with the same layout and error rules as
    ''' get_service_usersCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class get_akciz_codesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Xml.XmlNode
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Xml.XmlNode)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' XmlNode completion args for get_waybill_types; Result throws on error or cancel and
    ''' otherwise returns slot 0 unchanged.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class get_waybill_typesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Xml.XmlNode
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Xml.XmlNode)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' XmlNode completion args for get_waybill_units, built the same way as the types variant above
    ''' it.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class get_waybill_unitsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Xml.XmlNode
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Xml.XmlNode)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' XmlNode completion args for get_trans_types, following the same single-result pattern.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class get_trans_typesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Xml.XmlNode
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Xml.XmlNode)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' XmlNode completion args for get_wood_types; as with the others, a Nothing slot is returned
    ''' as Nothing rather than an empty node.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class get_wood_typesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Xml.XmlNode
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Xml.XmlNode)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion args for save_waybill. Result returns the reply's XmlNode, and because the error
    ''' check runs first, a failed save throws when Result is read rather than returning Nothing.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class save_waybillCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Handlers that must keep running after a failed save should test Error and Cancelled
        ''' before reading this property.
        ''' </summary>
        Public ReadOnly Property Result() As System.Xml.XmlNode
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Xml.XmlNode)
            End Get
        End Property
    End Class
    
End Namespace
