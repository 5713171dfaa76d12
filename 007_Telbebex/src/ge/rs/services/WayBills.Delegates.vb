Option Strict Off
Option Explicit On

Namespace Global.ge.rs.services

    ' The handler types of the proxy's asynchronous calls: each XCompleted event of WayBills hands its
    ' XCompletedEventArgs to a handler of this form.

    Public Delegate Sub chek_service_userCompletedEventHandler(ByVal sender As Object, ByVal e As chek_service_userCompletedEventArgs)
    ''' <summary>
    ''' A close_waybill handler receives args whose Result is an Integer. In every args class below,
    ''' reading Result after a failed or cancelled call throws, so a handler checks e.Error and
    ''' e.Cancelled before it reads Result.
    ''' </summary>
    Public Delegate Sub close_waybillCompletedEventHandler(ByVal sender As Object, ByVal e As close_waybillCompletedEventArgs)
    Public Delegate Sub close_waybill_transporterCompletedEventHandler(ByVal sender As Object, ByVal e As close_waybill_transporterCompletedEventArgs)
    Public Delegate Sub close_waybill_vdCompletedEventHandler(ByVal sender As Object, ByVal e As close_waybill_vdCompletedEventArgs)
    ''' <summary>
    ''' The confirm_waybill args carry a Boolean Result. The close_ handlers above get args whose
    ''' Result is an Integer, so the two groups of handlers read different types.
    ''' </summary>
    Public Delegate Sub confirm_waybillCompletedEventHandler(ByVal sender As Object, ByVal e As confirm_waybillCompletedEventArgs)
    Public Delegate Sub create_service_userCompletedEventHandler(ByVal sender As Object, ByVal e As create_service_userCompletedEventArgs)
    Public Delegate Sub del_waybillCompletedEventHandler(ByVal sender As Object, ByVal e As del_waybillCompletedEventArgs)
    Public Delegate Sub delete_bar_codeCompletedEventHandler(ByVal sender As Object, ByVal e As delete_bar_codeCompletedEventArgs)
    Public Delegate Sub delete_car_numbersCompletedEventHandler(ByVal sender As Object, ByVal e As delete_car_numbersCompletedEventArgs)
    Public Delegate Sub delete_waybill_tamplateCompletedEventHandler(ByVal sender As Object, ByVal e As delete_waybill_tamplateCompletedEventArgs)
    ''' <summary>
    ''' For get_adjusted_waybill and get_adjusted_waybills, the args deliver an XmlNode. The handler
    ''' walks the returned XML itself. A Nothing element passes through the cast as Nothing.
    ''' </summary>
    Public Delegate Sub get_adjusted_waybillCompletedEventHandler(ByVal sender As Object, ByVal e As get_adjusted_waybillCompletedEventArgs)
    Public Delegate Sub get_adjusted_waybillsCompletedEventHandler(ByVal sender As Object, ByVal e As get_adjusted_waybillsCompletedEventArgs)
    Public Delegate Sub get_akciz_codesCompletedEventHandler(ByVal sender As Object, ByVal e As get_akciz_codesCompletedEventArgs)
    ''' <summary>
    ''' get_bar_codes gives its handler an Integer Result. get_buyer_waybills, on the next lines,
    ''' gives an XmlNode, so handlers of neighbouring calls must not share reading code.
    ''' </summary>
    Public Delegate Sub get_bar_codesCompletedEventHandler(ByVal sender As Object, ByVal e As get_bar_codesCompletedEventArgs)
    Public Delegate Sub get_buyer_waybilll_goods_listCompletedEventHandler(ByVal sender As Object, ByVal e As get_buyer_waybilll_goods_listCompletedEventArgs)
    Public Delegate Sub get_buyer_waybillsCompletedEventHandler(ByVal sender As Object, ByVal e As get_buyer_waybillsCompletedEventArgs)
    Public Delegate Sub get_buyer_waybills_exCompletedEventHandler(ByVal sender As Object, ByVal e As get_buyer_waybills_exCompletedEventArgs)
    Public Delegate Sub get_c_waybillCompletedEventHandler(ByVal sender As Object, ByVal e As get_c_waybillCompletedEventArgs)
    Public Delegate Sub get_car_numbersCompletedEventHandler(ByVal sender As Object, ByVal e As get_car_numbersCompletedEventArgs)
    Public Delegate Sub get_error_codesCompletedEventHandler(ByVal sender As Object, ByVal e As get_error_codesCompletedEventArgs)
    ''' <summary>
    ''' get_name_from_tin and get_tin_from_un_id deliver a String Result. If element 0 holds
    ''' Nothing, the handler receives Nothing rather than any text.
    ''' </summary>
    Public Delegate Sub get_name_from_tinCompletedEventHandler(ByVal sender As Object, ByVal e As get_name_from_tinCompletedEventArgs)
    Public Delegate Sub get_payer_type_from_un_idCompletedEventHandler(ByVal sender As Object, ByVal e As get_payer_type_from_un_idCompletedEventArgs)
    Public Delegate Sub get_print_pdfCompletedEventHandler(ByVal sender As Object, ByVal e As get_print_pdfCompletedEventArgs)
    Public Delegate Sub get_server_timeCompletedEventHandler(ByVal sender As Object, ByVal e As get_server_timeCompletedEventArgs)
    Public Delegate Sub get_service_usersCompletedEventHandler(ByVal sender As Object, ByVal e As get_service_usersCompletedEventArgs)
    Public Delegate Sub get_tin_from_un_idCompletedEventHandler(ByVal sender As Object, ByVal e As get_tin_from_un_idCompletedEventArgs)
    Public Delegate Sub get_trans_typesCompletedEventHandler(ByVal sender As Object, ByVal e As get_trans_typesCompletedEventArgs)
    Public Delegate Sub get_transporter_waybillsCompletedEventHandler(ByVal sender As Object, ByVal e As get_transporter_waybillsCompletedEventArgs)
    Public Delegate Sub get_waybillCompletedEventHandler(ByVal sender As Object, ByVal e As get_waybillCompletedEventArgs)
    Public Delegate Sub get_waybill_by_numberCompletedEventHandler(ByVal sender As Object, ByVal e As get_waybill_by_numberCompletedEventArgs)
    Public Delegate Sub get_waybill_goods_listCompletedEventHandler(ByVal sender As Object, ByVal e As get_waybill_goods_listCompletedEventArgs)
    Public Delegate Sub get_waybill_tamplateCompletedEventHandler(ByVal sender As Object, ByVal e As get_waybill_tamplateCompletedEventArgs)
    Public Delegate Sub get_waybill_tamplatesCompletedEventHandler(ByVal sender As Object, ByVal e As get_waybill_tamplatesCompletedEventArgs)
    Public Delegate Sub get_waybill_typesCompletedEventHandler(ByVal sender As Object, ByVal e As get_waybill_typesCompletedEventArgs)
    Public Delegate Sub get_waybill_unitsCompletedEventHandler(ByVal sender As Object, ByVal e As get_waybill_unitsCompletedEventArgs)
    Public Delegate Sub get_waybillsCompletedEventHandler(ByVal sender As Object, ByVal e As get_waybillsCompletedEventArgs)
    Public Delegate Sub get_waybills_exCompletedEventHandler(ByVal sender As Object, ByVal e As get_waybills_exCompletedEventArgs)
    Public Delegate Sub get_wood_typesCompletedEventHandler(ByVal sender As Object, ByVal e As get_wood_typesCompletedEventArgs)
    ''' <summary>
    ''' is_vat_payer and is_vat_payer_tin hand over a Boolean Result. A handler sees False both when
    ''' element 0 holds False and when it holds Nothing, because CType turns Nothing into the type's
    ''' default value.
    ''' </summary>
    Public Delegate Sub is_vat_payerCompletedEventHandler(ByVal sender As Object, ByVal e As is_vat_payerCompletedEventArgs)
    Public Delegate Sub is_vat_payer_tinCompletedEventHandler(ByVal sender As Object, ByVal e As is_vat_payer_tinCompletedEventArgs)
    Public Delegate Sub ref_waybillCompletedEventHandler(ByVal sender As Object, ByVal e As ref_waybillCompletedEventArgs)
    Public Delegate Sub ref_waybill_vdCompletedEventHandler(ByVal sender As Object, ByVal e As ref_waybill_vdCompletedEventArgs)
    Public Delegate Sub reject_waybillCompletedEventHandler(ByVal sender As Object, ByVal e As reject_waybillCompletedEventArgs)
    Public Delegate Sub save_bar_codeCompletedEventHandler(ByVal sender As Object, ByVal e As save_bar_codeCompletedEventArgs)
    Public Delegate Sub save_car_numbersCompletedEventHandler(ByVal sender As Object, ByVal e As save_car_numbersCompletedEventArgs)
    ''' <summary>
    ''' The save_invoice args hold an Integer Result. So do the args of save_bar_code,
    ''' save_car_numbers, save_waybill_tamplate and save_waybill_transporter.
    ''' </summary>
    Public Delegate Sub save_invoiceCompletedEventHandler(ByVal sender As Object, ByVal e As save_invoiceCompletedEventArgs)
    Public Delegate Sub save_waybillCompletedEventHandler(ByVal sender As Object, ByVal e As save_waybillCompletedEventArgs)
    Public Delegate Sub save_waybill_tamplateCompletedEventHandler(ByVal sender As Object, ByVal e As save_waybill_tamplateCompletedEventArgs)
    Public Delegate Sub save_waybill_transporterCompletedEventHandler(ByVal sender As Object, ByVal e As save_waybill_transporterCompletedEventArgs)
    ''' <summary>
    ''' send_waybil_vd and send_waybill deliver a String Result, while send_waybill_transporter
    ''' delivers an Integer. Handlers of these three calls therefore read different types.
    ''' </summary>
    Public Delegate Sub send_waybil_vdCompletedEventHandler(ByVal sender As Object, ByVal e As send_waybil_vdCompletedEventArgs)
    Public Delegate Sub send_waybillCompletedEventHandler(ByVal sender As Object, ByVal e As send_waybillCompletedEventArgs)
    Public Delegate Sub send_waybill_transporterCompletedEventHandler(ByVal sender As Object, ByVal e As send_waybill_transporterCompletedEventArgs)
    Public Delegate Sub update_service_userCompletedEventHandler(ByVal sender As Object, ByVal e As update_service_userCompletedEventArgs)
    ''' <summary>
    ''' In each handler form, sender is the object that raises the event. e.UserState returns the
    ''' userState given to the args constructor, so one handler can tell overlapping calls apart
    ''' when each call carries its own state object.
    ''' </summary>
    Public Delegate Sub what_is_my_ipCompletedEventHandler(ByVal sender As Object, ByVal e As what_is_my_ipCompletedEventArgs)

    ''' <summary>
    ''' The outcome of an asynchronous close_waybill call; Result is element 0 of the call's results.
    ''' </summary>
    Public Class close_waybillCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Holds the array given to the constructor, by reference. Only element 0 is ever read, so
        ''' any further elements are carried but ignored.
        ''' </summary>
        Private results() As Object

        ''' <summary>
        ''' The constructor is Friend, so only code in this assembly can build these args. The base
        ''' constructor keeps exception, cancelled and userState, which back the inherited Error,
        ''' Cancelled and UserState properties.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As Integer
            Get
                ' Throws a TargetInvocationException wrapping Error when the call failed, and an
                ' InvalidOperationException when it was cancelled. So results is only indexed
                ' after a call that finished normally.
                Me.RaiseExceptionIfNecessary()
                ' Converts element 0 with VB runtime conversion rules. A boxed 42 yields 42, a
                ' Nothing element yields 0, and a value that cannot become a number throws
                ' InvalidCastException.
                Return CType(Me.results(0), Integer)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The outcome of an asynchronous close_waybill_transporter call; Result is element 0 of the call's results.
    ''' </summary>
    Public Class close_waybill_transporterCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' The array is stored by reference, not copied. Any later change to the caller's array
        ''' shows through Result, because Result reads element 0 only when it is asked.
        ''' </summary>
        Private results() As Object

        ''' <summary>
        ''' Nothing here checks results. A Nothing or empty array is accepted without complaint and
        ''' fails only later, when Result is read.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As Integer
            Get
                ' Because this check runs before the indexing, a failed call reports its own
                ' error. The caller does not get an IndexOutOfRangeException from an empty results
                ' array instead.
                Me.RaiseExceptionIfNecessary()
                ' If results has no element 0, the read throws IndexOutOfRangeException. If
                ' results itself is Nothing, it throws NullReferenceException.
                Return CType(Me.results(0), Integer)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The outcome of an asynchronous close_waybill_vd call; Result is element 0 of the call's results.
    ''' </summary>
    Public Class close_waybill_vdCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        ''' <summary>
        ''' No value is cached. Each read of Result repeats the error check and converts element 0
        ''' again, so two reads of a boxed 5 both return 5.
        ''' </summary>
        Public ReadOnly Property Result() As Integer
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), Integer)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The outcome of an asynchronous confirm_waybill call; Result is element 0 of the call's results.
    ''' </summary>
    Public Class confirm_waybillCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' The field is an Object array, which lets one storage shape serve every return type. The
        ''' typed Result property below restores the Boolean.
        ''' </summary>
        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary()
                ' Converts element 0 to Boolean by VB rules. A boxed True returns True and Nothing
                ' returns False. A numeric 0 returns False, and any other number, such as -1 or 7,
                ' returns True.
                Return CType(Me.results(0), Boolean)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The outcome of an asynchronous del_waybill call; Result is element 0 of the call's results.
    ''' </summary>
    Public Class del_waybillCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        ''' <summary>
        ''' The exception argument is Nothing for a call that succeeded. Passing cancelled as True
        ''' makes a later read of Result throw even when exception is Nothing.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As Integer
            Get
                ' Error is tested before Cancelled. When both are set, the wrapped error is what
                ' the caller of Result sees, not the cancellation.
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), Integer)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The outcome of an asynchronous delete_bar_code call; Result is element 0 of the call's results.
    ''' </summary>
    Public Class delete_bar_codeCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        ''' <summary>
        ''' The property has no setter, so a handler cannot replace the value. It can only read the
        ''' converted element 0 after the error and cancellation check passes.
        ''' </summary>
        Public ReadOnly Property Result() As Integer
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), Integer)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The outcome of an asynchronous delete_car_numbers call; Result is element 0 of the call's results.
    ''' </summary>
    Public Class delete_car_numbersCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        ''' <summary>
        ''' userState is passed to the base unchanged and never inspected here. Any object,
        ''' including Nothing, is accepted, and UserState later returns that same object.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As Integer
            Get
                ' A handler that wants to inspect a failure without an exception reads e.Error
                ' directly. Reaching this line with an error set always ends in a throw.
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), Integer)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The outcome of an asynchronous delete_waybill_tamplate call; Result is element 0 of the call's results.
    ''' </summary>
    Public Class delete_waybill_tamplateCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As Integer
            Get
                Me.RaiseExceptionIfNecessary()
                ' A boxed Long inside the Integer range, such as 300, converts to 300. A Long
                ' above Integer.MaxValue throws OverflowException instead of wrapping to a
                ' negative number.
                Return CType(Me.results(0), Integer)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The outcome of an asynchronous get_adjusted_waybill call; Result is element 0 of the call's results.
    ''' </summary>
    Public Class get_adjusted_waybillCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        ''' <summary>
        ''' Result is an XmlNode, so the caller gets the node object held in element 0, not a copy.
        ''' Edits made to that node also show in later reads of Result.
        ''' </summary>
        Public ReadOnly Property Result() As System.Xml.XmlNode
            Get
                Me.RaiseExceptionIfNecessary()
                ' A reference cast. An XmlNode, or a subtype such as XmlElement or XmlDocument,
                ' passes through unchanged, Nothing stays Nothing, and any other object type
                ' throws InvalidCastException.
                Return CType(Me.results(0), System.Xml.XmlNode)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The outcome of an asynchronous get_adjusted_waybills call; Result is element 0 of the call's results.
    ''' </summary>
    Public Class get_adjusted_waybillsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        ''' <summary>
        ''' Same XmlNode shape as get_adjusted_waybill. A handler that may get Nothing here must
        ''' check for it before walking child nodes, or it fails with NullReferenceException.
        ''' </summary>
        Public ReadOnly Property Result() As System.Xml.XmlNode
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), System.Xml.XmlNode)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The outcome of an asynchronous get_bar_codes call; Result is element 0 of the call's results.
    ''' </summary>
    Public Class get_bar_codesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        ''' <summary>
        ''' This Result is an Integer, unlike get_buyer_waybills and get_waybills, whose Result is
        ''' an XmlNode. Element 0 is converted as a number, not treated as XML.
        ''' </summary>
        Public ReadOnly Property Result() As Integer
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), Integer)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The outcome of an asynchronous get_buyer_waybills call; Result is element 0 of the call's results.
    ''' </summary>
    Public Class get_buyer_waybillsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As System.Xml.XmlNode
            Get
                Me.RaiseExceptionIfNecessary()
                ' The cast neither copies nor validates the XML. Whatever node sits in element 0
                ' is returned to the handler as is.
                Return CType(Me.results(0), System.Xml.XmlNode)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The outcome of an asynchronous get_buyer_waybills_ex call; Result is element 0 of the call's results.
    ''' </summary>
    Public Class get_buyer_waybills_exCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        ''' <summary>
        ''' The base constructor runs first, so Error, Cancelled and UserState are in place before
        ''' results is stored. Neither step depends on the other's values.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As System.Xml.XmlNode
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), System.Xml.XmlNode)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The outcome of an asynchronous get_c_waybill call; Result is element 0 of the call's results.
    ''' </summary>
    Public Class get_c_waybillCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        ''' <summary>
        ''' Integer result despite the get_ prefix. A boxed 0 and a Nothing element both read as 0,
        ''' so a handler cannot tell them apart from Result alone.
        ''' </summary>
        Public ReadOnly Property Result() As Integer
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), Integer)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The outcome of an asynchronous get_car_numbers call; Result is element 0 of the call's results.
    ''' </summary>
    Public Class get_car_numbersCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As Integer
            Get
                ' If a handler reads Result for a failed call, the throw happens inside the
                ' handler. The exception surfaces wherever that handler runs unless the handler
                ' catches it.
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), Integer)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The outcome of an asynchronous get_error_codes call; Result is element 0 of the call's results.
    ''' </summary>
    Public Class get_error_codesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        ''' <summary>
        ''' The node comes back exactly as stored. Reading e.Error first lets a handler report a
        ''' failure without catching the TargetInvocationException this getter raises.
        ''' </summary>
        Public ReadOnly Property Result() As System.Xml.XmlNode
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), System.Xml.XmlNode)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The outcome of an asynchronous get_name_from_tin call; Result is element 0 of the call's results.
    ''' </summary>
    Public Class get_name_from_tinCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary()
                ' A String element is returned unchanged, and Nothing stays Nothing. A boxed
                ' number such as 12 would be turned into the text "12" by the conversion rather
                ' than rejected.
                Return CType(Me.results(0), String)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The outcome of an asynchronous get_payer_type_from_un_id call; Result is element 0 of the call's results.
    ''' </summary>
    Public Class get_payer_type_from_un_idCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        ''' <summary>
        ''' Integer result. A String element such as "3" still converts to 3 under VB conversion
        ''' rules, while "x" throws InvalidCastException.
        ''' </summary>
        Public ReadOnly Property Result() As Integer
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), Integer)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The outcome of an asynchronous get_tin_from_un_id call; Result is element 0 of the call's results.
    ''' </summary>
    Public Class get_tin_from_un_idCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary()
                ' Same String conversion as get_name_from_tin. A Boolean True at element 0 would
                ' come back as the text "True".
                Return CType(Me.results(0), String)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The outcome of an asynchronous get_transporter_waybills call; Result is element 0 of the call's results.
    ''' </summary>
    Public Class get_transporter_waybillsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        ''' <summary>
        ''' Transporter lists come back as an XmlNode, the same shape as get_buyer_waybills and
        ''' get_waybills. One XML-walking routine can serve the handlers of all three.
        ''' </summary>
        Public ReadOnly Property Result() As System.Xml.XmlNode
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), System.Xml.XmlNode)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The outcome of an asynchronous get_waybill call; Result is element 0 of the call's results.
    ''' </summary>
    Public Class get_waybillCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        ''' <summary>
        ''' Each read returns the same node reference from element 0. Two handlers attached to the
        ''' same event therefore share one node, and a change made by one is seen by the other.
        ''' </summary>
        Public ReadOnly Property Result() As System.Xml.XmlNode
            Get
                Me.RaiseExceptionIfNecessary()
                ' Cancellation is checked before this cast can run. A cancelled get_waybill call
                ' never reaches it and throws InvalidOperationException instead.
                Return CType(Me.results(0), System.Xml.XmlNode)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The outcome of an asynchronous get_waybill_by_number call; Result is element 0 of the call's results.
    ''' </summary>
    Public Class get_waybill_by_numberCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        ''' <summary>
        ''' Same XmlNode contract as get_waybill. Only the lookup that produced element 0 differs,
        ''' which is not visible in this class.
        ''' </summary>
        Public ReadOnly Property Result() As System.Xml.XmlNode
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), System.Xml.XmlNode)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The outcome of an asynchronous get_waybill_tamplate call; Result is element 0 of the call's results.
    ''' </summary>
    Public Class get_waybill_tamplateCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        ''' <summary>
        ''' Integer result, here and in get_waybill_tamplates, while get_waybill returns an XmlNode.
        ''' Code that switches between the template and waybill calls must change the type it reads.
        ''' </summary>
        Public ReadOnly Property Result() As Integer
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), Integer)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The outcome of an asynchronous get_waybill_tamplates call; Result is element 0 of the call's results.
    ''' </summary>
    Public Class get_waybill_tamplatesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As Integer
            Get
                Me.RaiseExceptionIfNecessary()
                ' A boxed Double at element 0 converts with banker's rounding: 2.5 becomes 2 and
                ' 3.5 becomes 4. A Double outside the Integer range throws OverflowException.
                Return CType(Me.results(0), Integer)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The outcome of an asynchronous get_waybills call; Result is element 0 of the call's results.
    ''' </summary>
    Public Class get_waybillsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        ''' <summary>
        ''' XmlNode result. Because the field is typed Object, a wrong element type is caught only
        ''' here, at read time, as an InvalidCastException.
        ''' </summary>
        Public ReadOnly Property Result() As System.Xml.XmlNode
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), System.Xml.XmlNode)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The outcome of an asynchronous get_waybills_ex call; Result is element 0 of the call's results.
    ''' </summary>
    Public Class get_waybills_exCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As System.Xml.XmlNode
            Get
                Me.RaiseExceptionIfNecessary()
                ' The _ex variant uses the same conversion as get_waybills, so a handler written
                ' for one reads the other's Result the same way.
                Return CType(Me.results(0), System.Xml.XmlNode)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The outcome of an asynchronous is_vat_payer call; Result is element 0 of the call's results.
    ''' </summary>
    Public Class is_vat_payerCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary()
                ' A boxed True gives True. A String element "False" converts to False, and text
                ' that is neither a Boolean word nor a number throws InvalidCastException.
                Return CType(Me.results(0), Boolean)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The outcome of an asynchronous is_vat_payer_tin call; Result is element 0 of the call's results.
    ''' </summary>
    Public Class is_vat_payer_tinCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        ''' <summary>
        ''' Boolean result, as for is_vat_payer. The getter adds no handling of its own beyond the
        ''' base check and the conversion.
        ''' </summary>
        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), Boolean)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The outcome of an asynchronous ref_waybill call; Result is element 0 of the call's results.
    ''' </summary>
    Public Class ref_waybillCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        ''' <summary>
        ''' Integer result, converted from element 0 on every read. A Decimal 7 at element 0 would
        ''' read as 7.
        ''' </summary>
        Public ReadOnly Property Result() As Integer
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), Integer)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The outcome of an asynchronous ref_waybill_vd call; Result is element 0 of the call's results.
    ''' </summary>
    Public Class ref_waybill_vdCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        ''' <summary>
        ''' Same Integer contract as ref_waybill, so a shared handler body can read either e.Result
        ''' without a type change.
        ''' </summary>
        Public ReadOnly Property Result() As Integer
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), Integer)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The outcome of an asynchronous reject_waybill call; Result is element 0 of the call's results.
    ''' </summary>
    Public Class reject_waybillCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        ''' <summary>
        ''' Boolean result, unlike the Integer results of close_waybill and del_waybill. A Nothing
        ''' element reads as False.
        ''' </summary>
        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary()
                ' A String element such as "1" converts to True, because VB converts numeric text
                ' to a number first and then treats any nonzero value as True.
                Return CType(Me.results(0), Boolean)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The outcome of an asynchronous save_bar_code call; Result is element 0 of the call's results.
    ''' </summary>
    Public Class save_bar_codeCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        ''' <summary>
        ''' Integer result. A boxed Short or Byte widens to the same Integer value, so 200 stays
        ''' 200.
        ''' </summary>
        Public ReadOnly Property Result() As Integer
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), Integer)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The outcome of an asynchronous save_car_numbers call; Result is element 0 of the call's results.
    ''' </summary>
    Public Class save_car_numbersCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As Integer
            Get
                Me.RaiseExceptionIfNecessary()
                ' Element 0 is read at most once per Result access. Nothing else in results is
                ' consulted, whatever its length.
                Return CType(Me.results(0), Integer)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The outcome of an asynchronous save_invoice call; Result is element 0 of the call's results.
    ''' </summary>
    Public Class save_invoiceCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        ''' <summary>
        ''' Integer result, like the other save_ args listed above. The error check still runs
        ''' first, so a failed save never yields a default 0 through this getter.
        ''' </summary>
        Public ReadOnly Property Result() As Integer
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), Integer)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The outcome of an asynchronous save_waybill_tamplate call; Result is element 0 of the call's results.
    ''' </summary>
    Public Class save_waybill_tamplateCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        ''' <summary>
        ''' Integer result. Reading Result from a cancelled call throws InvalidOperationException
        ''' even if results holds a value.
        ''' </summary>
        Public ReadOnly Property Result() As Integer
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), Integer)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The outcome of an asynchronous save_waybill_transporter call; Result is element 0 of the call's results.
    ''' </summary>
    Public Class save_waybill_transporterCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As Integer
            Get
                Me.RaiseExceptionIfNecessary()
                ' A boxed Integer comes back unchanged. The wider conversions apply only when
                ' element 0 holds some other type.
                Return CType(Me.results(0), Integer)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The outcome of an asynchronous send_waybil_vd call; Result is element 0 of the call's results.
    ''' </summary>
    Public Class send_waybil_vdCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        ''' <summary>
        ''' String result, unlike the Integer result of send_waybill_transporter. A boxed Integer 15
        ''' at element 0 would read as the text "15".
        ''' </summary>
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), String)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The outcome of an asynchronous send_waybill call; Result is element 0 of the call's results.
    ''' </summary>
    Public Class send_waybillCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary()
                ' Same String conversion as send_waybil_vd. Nothing stays Nothing, so a handler
                ' must allow for a missing value before calling string methods on it.
                Return CType(Me.results(0), String)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The outcome of an asynchronous send_waybill_transporter call; Result is element 0 of the call's results.
    ''' </summary>
    Public Class send_waybill_transporterCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        ''' <summary>
        ''' Integer result, unlike the String results of send_waybill and send_waybil_vd. A handler
        ''' copied from either of those must change the type it reads.
        ''' </summary>
        Public ReadOnly Property Result() As Integer
            Get
                Me.RaiseExceptionIfNecessary()
                ' The last args class follows the same order: error and cancellation check first,
                ' then conversion of element 0, with no further state kept.
                Return CType(Me.results(0), Integer)
            End Get
        End Property
    End Class

End Namespace
