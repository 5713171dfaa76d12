Option Strict Off
Option Explicit On

'''<summary>
'''Row, RowChangeEvent and RowChangeEventHandler types of the Invoice typed DataSet, as the DataSet designer writes them.
'''</summary>
Partial Public Class Invoice
    Inherits Global.System.Data.DataSet
    
    ''' <summary>
    ''' Handler shape for changes to an AddressRow: the sender plus an AddressRowChangeEvent, whose
    ''' Row and Action say which row changed and how.
    ''' </summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Public Delegate Sub AddressRowChangeEventHandler(ByVal sender As Object, ByVal e As AddressRowChangeEvent)
    
    ''' <summary>
    ''' Same shape for InvoiceHeaderRow changes. The argument passes the typed row, so a handler
    ''' needs no cast from DataRow before using its properties.
    ''' </summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Public Delegate Sub InvoiceHeaderRowChangeEventHandler(ByVal sender As Object, ByVal e As InvoiceHeaderRowChangeEvent)
    
    ''' <summary>
    ''' Handler type for DeliveryRow changes. Any method, or a lambda, with a sender Object and a
    ''' DeliveryRowChangeEvent parameter can be bound to it.
    ''' </summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Public Delegate Sub DeliveryRowChangeEventHandler(ByVal sender As Object, ByVal e As DeliveryRowChangeEvent)
    
    ''' <summary>
    ''' Handler type for BillerRow changes. BillerRowChangeEvent carries the BillerRow and the
    ''' DataRowAction that was applied to it.
    ''' </summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Public Delegate Sub BillerRowChangeEventHandler(ByVal sender As Object, ByVal e As BillerRowChangeEvent)
    
    ''' <summary>
    ''' RecipientRow counterpart of the other handler types: sender and RecipientRowChangeEvent,
    ''' with the row and its action inside the argument.
    ''' </summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Public Delegate Sub RecipientRowChangeEventHandler(ByVal sender As Object, ByVal e As RecipientRowChangeEvent)
    
    ''' <summary>
    ''' Handler type for DetailsRow changes. The DetailsRowChangeEvent argument exposes the
    ''' DetailsRow and the DataRowAction.
    ''' </summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Public Delegate Sub DetailsRowChangeEventHandler(ByVal sender As Object, ByVal e As DetailsRowChangeEvent)
    
    ''' <summary>
    ''' Handler type for ItemListRow changes, receiving an ItemListRowChangeEvent with the row and
    ''' the action.
    ''' </summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Public Delegate Sub ItemListRowChangeEventHandler(ByVal sender As Object, ByVal e As ItemListRowChangeEvent)
    
    ''' <summary>
    ''' Handler type for ListLineItemRow changes. The row type is reached only through
    ''' ListLineItemRowChangeEvent.Row.
    ''' </summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Public Delegate Sub ListLineItemRowChangeEventHandler(ByVal sender As Object, ByVal e As ListLineItemRowChangeEvent)
    
    ''' <summary>
    ''' Handler type for ListElementRow changes, whose argument is a ListElementRowChangeEvent.
    ''' </summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Public Delegate Sub ListElementRowChangeEventHandler(ByVal sender As Object, ByVal e As ListElementRowChangeEvent)
    
    ''' <summary>
    ''' Handler type for TaxRow changes. TaxRowChangeEvent gives the TaxRow and the DataRowAction.
    ''' </summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Public Delegate Sub TaxRowChangeEventHandler(ByVal sender As Object, ByVal e As TaxRowChangeEvent)
    
    ''' <summary>
    ''' Handler type for VATRow changes. It is kept apart from the TaxRow handler, so the two row
    ''' types cannot be mixed in one handler signature.
    ''' </summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Public Delegate Sub VATRowChangeEventHandler(ByVal sender As Object, ByVal e As VATRowChangeEvent)
    
    ''' <summary>
    ''' Handler type for _ItemRow changes, with an _ItemRowChangeEvent argument; the names are used
    ''' as they stand.
    ''' </summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Public Delegate Sub _ItemRowChangeEventHandler(ByVal sender As Object, ByVal e As _ItemRowChangeEvent)
    
    ''' <summary>
    ''' Handler type for TaxedAmountRow changes, taking a TaxedAmountRowChangeEvent.
    ''' </summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Public Delegate Sub TaxedAmountRowChangeEventHandler(ByVal sender As Object, ByVal e As TaxedAmountRowChangeEvent)
    
    ''' <summary>
    ''' Handler type for AmountRow changes. The AmountRowChangeEvent argument holds the AmountRow
    ''' and its action.
    ''' </summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Public Delegate Sub AmountRowChangeEventHandler(ByVal sender As Object, ByVal e As AmountRowChangeEvent)
    
    ''' <summary>
    ''' Handler type for TotalGrossAmountRow changes, taking a TotalGrossAmountRowChangeEvent.
    ''' </summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Public Delegate Sub TotalGrossAmountRowChangeEventHandler(ByVal sender As Object, ByVal e As TotalGrossAmountRowChangeEvent)
    
    ''' <summary>
    ''' Handler type for PaymentMethodRow changes, with PaymentMethodRowChangeEvent as its argument.
    ''' </summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Public Delegate Sub PaymentMethodRowChangeEventHandler(ByVal sender As Object, ByVal e As PaymentMethodRowChangeEvent)
    
    ''' <summary>
    ''' Handler type for BeneficiaryAccountRow changes, receiving BeneficiaryAccountRowChangeEvent.
    ''' </summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Public Delegate Sub BeneficiaryAccountRowChangeEventHandler(ByVal sender As Object, ByVal e As BeneficiaryAccountRowChangeEvent)
    
    ''' <summary>
    ''' Handler type for PaymentConditionsRow changes, receiving PaymentConditionsRowChangeEvent.
    ''' </summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Public Delegate Sub PaymentConditionsRowChangeEventHandler(ByVal sender As Object, ByVal e As PaymentConditionsRowChangeEvent)
    
    ''' <summary>
    ''' Handler type for PresentationDetailsRow changes, receiving
    ''' PresentationDetailsRowChangeEvent.
    ''' </summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Public Delegate Sub PresentationDetailsRowChangeEventHandler(ByVal sender As Object, ByVal e As PresentationDetailsRowChangeEvent)
    
    ''' <summary>
    ''' Handler type for CustomRow changes, receiving CustomRowChangeEvent.
    ''' </summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Public Delegate Sub CustomRowChangeEventHandler(ByVal sender As Object, ByVal e As CustomRowChangeEvent)
    
    ''' <summary>
    ''' Handler type for DescriptionRow changes, receiving DescriptionRowChangeEvent; it is the last
    ''' of the handler types.
    ''' </summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Public Delegate Sub DescriptionRowChangeEventHandler(ByVal sender As Object, ByVal e As DescriptionRowChangeEvent)
    
    Partial Public Class InvoiceHeaderRow
        
        ''' <summary>
        ''' InvoiceDate is stored and returned as text, not as a Date. No parsing or culture applies
        ''' here: callers get exactly the string that was written.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property InvoiceDate() As String
            Get
                ' The Try covers only the read and the conversion. A value that is already a
                ' String passes straight through.
                Try 
                    ' The lookup uses the table's DataColumn object rather than a column name, so
                    ' each read skips a name search.
                    Return CType(Me(Me.tableInvoiceHeader.InvoiceDateColumn),String)
                Catch e As Global.System.InvalidCastException
                    ' CType cannot turn DBNull into a String, so an unset InvoiceDate ends here.
                    ' The InvalidCastException is kept as the inner exception of the
                    ' StrongTypingException.
                    Throw New Global.System.Data.StrongTypingException("The value for column 'InvoiceDate' in table 'InvoiceHeader' is DBNull.", e)
                End Try
            End Get
            Set
                ' Writing through the DataRow indexer runs the table's column checks and change
                ' events. An Unchanged row becomes Modified.
                Me(Me.tableInvoiceHeader.InvoiceDateColumn) = value
            End Set
        End Property
        
        ''' <summary>
        ''' InvoiceTypeCode is text like the other header fields. Reading it while it holds DBNull
        ''' throws rather than returning Nothing.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property InvoiceTypeCode() As String
            Get
                Try 
                    ' The column object comes from tableInvoiceHeader, the typed table this row
                    ' belongs to.
                    Return CType(Me(Me.tableInvoiceHeader.InvoiceTypeCodeColumn),String)
                Catch e As Global.System.InvalidCastException
                    ' Only InvalidCastException is translated. Other errors, such as reading a
                    ' deleted row, reach the caller unchanged.
                    Throw New Global.System.Data.StrongTypingException("The value for column 'InvoiceTypeCode' in table 'InvoiceHeader' is DBNull.", e)
                End Try
            End Get
            Set
                ' Assigning a new code leaves InvoiceTypeText as it is; the two columns are set
                ' independently.
                Me(Me.tableInvoiceHeader.InvoiceTypeCodeColumn) = value
            End Set
        End Property
        
        ''' <summary>
        ''' InvoiceTypeText is a separate string column from InvoiceTypeCode, and nothing here keeps
        ''' the two in step.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property InvoiceTypeText() As String
            Get
                Try 
                    ' The value is returned as stored: no trimming and no lookup against the code.
                    Return CType(Me(Me.tableInvoiceHeader.InvoiceTypeTextColumn),String)
                Catch e As Global.System.InvalidCastException
                    ' The message names the column and table, so a caller can tell which of the
                    ' header's fields was empty.
                    Throw New Global.System.Data.StrongTypingException("The value for column 'InvoiceTypeText' in table 'InvoiceHeader' is DBNull.", e)
                End Try
            End Get
            Set
                ' The row holds the text only; no conversion is applied on the way in.
                Me(Me.tableInvoiceHeader.InvoiceTypeTextColumn) = value
            End Set
        End Property
        
        ''' <summary>
        ''' InvoiceOriginCode follows the same rule as the other header strings: readable once set,
        ''' StrongTypingException while DBNull.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property InvoiceOriginCode() As String
            Get
                Try 
                    ' The read goes through the row's current version, as for any DataRow indexer
                    ' without a version argument.
                    Return CType(Me(Me.tableInvoiceHeader.InvoiceOriginCodeColumn),String)
                Catch e As Global.System.InvalidCastException
                    ' A caller that wants to avoid this exception has to test the column for
                    ' DBNull first, for example through the row's IsNull with the column object.
                    Throw New Global.System.Data.StrongTypingException("The value for column 'InvoiceOriginCode' in table 'InvoiceHeader' is DBNull.", e)
                End Try
            End Get
            Set
                ' The setter accepts any String; length or format rules, if any, belong to the
                ' column and are not checked here.
                Me(Me.tableInvoiceHeader.InvoiceOriginCodeColumn) = value
            End Set
        End Property
        
        ''' <summary>
        ''' InvoiceOriginText pairs with InvoiceOriginCode, but each is read and written on its own.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property InvoiceOriginText() As String
            Get
                Try 
                    ' An empty string is returned as an empty string; only DBNull leads to the
                    ' Catch.
                    Return CType(Me(Me.tableInvoiceHeader.InvoiceOriginTextColumn),String)
                Catch e As Global.System.InvalidCastException
                    ' The inner InvalidCastException keeps the original conversion error for
                    ' diagnosis.
                    Throw New Global.System.Data.StrongTypingException("The value for column 'InvoiceOriginText' in table 'InvoiceHeader' is DBNull.", e)
                End Try
            End Get
            Set
                ' Setting the value marks the row changed even when the new text equals the old.
                Me(Me.tableInvoiceHeader.InvoiceOriginTextColumn) = value
            End Set
        End Property
        
        ''' <summary>
        ''' TaxPointDate is text too, so comparing or sorting dates needs parsing outside this row
        ''' class.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property TaxPointDate() As String
            Get
                Try 
                    ' CType applies Visual Basic string conversion, so a value stored as a String
                    ' comes back unchanged.
                    Return CType(Me(Me.tableInvoiceHeader.TaxPointDateColumn),String)
                Catch e As Global.System.InvalidCastException
                    ' DBNull in TaxPointDate surfaces as StrongTypingException, the same as for
                    ' every other header string.
                    Throw New Global.System.Data.StrongTypingException("The value for column 'TaxPointDate' in table 'InvoiceHeader' is DBNull.", e)
                End Try
            End Get
            Set
                ' Any string is stored as given; no date check runs here.
                Me(Me.tableInvoiceHeader.TaxPointDateColumn) = value
            End Set
        End Property
        
        ''' <summary>
        ''' InvoiceCreatedBy is the last header property; like the rest, it returns the stored text
        ''' or throws on DBNull.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property InvoiceCreatedBy() As String
            Get
                Try 
                    ' The row reads from the current version, so a value set but not yet accepted
                    ' is visible here.
                    Return CType(Me(Me.tableInvoiceHeader.InvoiceCreatedByColumn),String)
                Catch e As Global.System.InvalidCastException
                    ' The wrapping turns the library's generic cast failure into the DataSet
                    ' exception type, which says that typed access failed.
                    Throw New Global.System.Data.StrongTypingException("The value for column 'InvoiceCreatedBy' in table 'InvoiceHeader' is DBNull.", e)
                End Try
            End Get
            Set
                ' The assignment can raise the table's ColumnChanging and ColumnChanged events
                ' before it takes effect.
                Me(Me.tableInvoiceHeader.InvoiceCreatedByColumn) = value
            End Set
        End Property
    End Class
    
    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Partial Public Class DeliveryRow
        Inherits Global.System.Data.DataRow
        
        ''' <summary>
        ''' Cached typed table. Each property reaches its DataColumn through this field instead of
        ''' casting Me.Table on every access.
        ''' </summary>
        Private tableDelivery As DeliveryDataTable
        
        ''' <summary>
        ''' Friend keeps code outside this assembly from building rows directly. A DataRowBuilder
        ''' comes from the table when it creates a row, as through NewRow.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            ' The base constructor attaches the row to its table, so Me.Table is set before the
            ' cast below.
            MyBase.New(rb)
            ' If the owning table is not a DeliveryDataTable, this cast throws
            ' InvalidCastException and the row is never created.
            Me.tableDelivery = CType(Me.Table,DeliveryDataTable)
        End Sub
        
        ''' <summary>
        ''' _Date reads the column that the error message calls 'Date'; the property name is used as
        ''' it stands.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property _Date() As String
            Get
                Try 
                    ' The stored text is returned unchanged, with no date parsing.
                    Return CType(Me(Me.tableDelivery._DateColumn),String)
                Catch e As Global.System.InvalidCastException
                    ' Raised when the column holds DBNull, with the cast failure kept inside.
                    Throw New Global.System.Data.StrongTypingException("The value for column 'Date' in table 'Delivery' is DBNull.", e)
                End Try
            End Get
            Set
                ' A write marks the Delivery row as changed and goes through the column's checks.
                Me(Me.tableDelivery._DateColumn) = value
            End Set
        End Property
        
        ''' <summary>
        ''' Delivery_Id is read as Integer without a Try. A DBNull here throws InvalidCastException
        ''' itself, not StrongTypingException.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property Delivery_Id() As Integer
            Get
                ' CType uses Visual Basic numeric conversion, so a boxed Int32 returns as is, and
                ' a value of another numeric type would be converted by those rules.
                Return CType(Me(Me.tableDelivery.Delivery_IdColumn),Integer)
            End Get
            Set
                ' The Integer is boxed into the row; the column's own type and constraints decide
                ' whether it is accepted.
                Me(Me.tableDelivery.Delivery_IdColumn) = value
            End Set
        End Property
    End Class
    
    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Partial Public Class BillerRow
        Inherits Global.System.Data.DataRow
        
        ''' <summary>
        ''' Cached BillerDataTable, used by every Biller property to find its column.
        ''' </summary>
        Private tableBiller As BillerDataTable
        
        ''' <summary>
        ''' Only code that holds a DataRowBuilder, which the table supplies when making a row, can
        ''' create a BillerRow.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            ' The base DataRow constructor binds the row to its table before the typed cast.
            MyBase.New(rb)
            ' A row built for a table of any other type fails this cast.
            Me.tableBiller = CType(Me.Table,BillerDataTable)
        End Sub
        
        ''' <summary>
        ''' VATIdentificationNumber is held as a string, so leading zeros or letters in it are kept.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property VATIdentificationNumber() As String
            Get
                Try 
                    ' The string is returned without trimming or format checks.
                    Return CType(Me(Me.tableBiller.VATIdentificationNumberColumn),String)
                Catch e As Global.System.InvalidCastException
                    ' StrongTypingException names the Biller table, which tells it apart from the
                    ' Recipient column of the same name.
                    Throw New Global.System.Data.StrongTypingException("The value for column 'VATIdentificationNumber' in table 'Biller' is DBNull.", e)
                End Try
            End Get
            Set
                ' The value is written as given; no validation of the number runs here.
                Me(Me.tableBiller.VATIdentificationNumberColumn) = value
            End Set
        End Property
        
        ''' <summary>
        ''' IdentificationNumber is a separate string column from VATIdentificationNumber on the
        ''' same row.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property IdentificationNumber() As String
            Get
                Try 
                    ' A non-empty stored String passes straight back to the caller.
                    Return CType(Me(Me.tableBiller.IdentificationNumberColumn),String)
                Catch e As Global.System.InvalidCastException
                    ' Only DBNull, which CType cannot make a String, leads here.
                    Throw New Global.System.Data.StrongTypingException("The value for column 'IdentificationNumber' in table 'Biller' is DBNull.", e)
                End Try
            End Get
            Set
                ' Writing marks the row changed, whatever the previous value was.
                Me(Me.tableBiller.IdentificationNumberColumn) = value
            End Set
        End Property
        
        ''' <summary>
        ''' ConsolidatorsBillerID is stored as text like the other identifiers.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property ConsolidatorsBillerID() As String
            Get
                Try 
                    ' The typed table field supplies the DataColumn, so no name lookup happens.
                    Return CType(Me(Me.tableBiller.ConsolidatorsBillerIDColumn),String)
                Catch e As Global.System.InvalidCastException
                    ' The original InvalidCastException stays available as the inner exception.
                    Throw New Global.System.Data.StrongTypingException("The value for column 'ConsolidatorsBillerID' in table 'Biller' is DBNull.", e)
                End Try
            End Get
            Set
                ' Assignment runs through the DataRow indexer and its change events.
                Me(Me.tableBiller.ConsolidatorsBillerIDColumn) = value
            End Set
        End Property
        
        ''' <summary>
        ''' Biller_Id has no Try, so reading it while it is DBNull throws InvalidCastException
        ''' directly.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property Biller_Id() As Integer
            Get
                ' The returned value is the current version of the column, converted by CType.
                Return CType(Me(Me.tableBiller.Biller_IdColumn),Integer)
            End Get
            Set
                ' Setting the Integer can raise the table's constraint exceptions if the value is
                ' not accepted.
                Me(Me.tableBiller.Biller_IdColumn) = value
            End Set
        End Property
    End Class
    
    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Partial Public Class RecipientRow
        Inherits Global.System.Data.DataRow
        
        ''' <summary>
        ''' Cached RecipientDataTable for the column lookups below.
        ''' </summary>
        Private tableRecipient As RecipientDataTable
        
        ''' <summary>
        ''' RecipientRow is created only from a DataRowBuilder, which code outside the assembly
        ''' cannot pass in.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            ' The base constructor attaches the row to its table first.
            MyBase.New(rb)
            ' The cast fails with InvalidCastException if the table is of any other type.
            Me.tableRecipient = CType(Me.Table,RecipientDataTable)
        End Sub
        
        ''' <summary>
        ''' The Recipient table has its own VATIdentificationNumber column, distinct from the Biller
        ''' one.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property VATIdentificationNumber() As String
            Get
                Try 
                    ' The getter reads through tableRecipient, so it always addresses the
                    ' Recipient column.
                    Return CType(Me(Me.tableRecipient.VATIdentificationNumberColumn),String)
                Catch e As Global.System.InvalidCastException
                    ' The message names the Recipient table, which separates this failure from the
                    ' Biller equivalent.
                    Throw New Global.System.Data.StrongTypingException("The value for column 'VATIdentificationNumber' in table 'Recipient' is DBNull.", e)
                End Try
            End Get
            Set
                ' The text is stored exactly as assigned.
                Me(Me.tableRecipient.VATIdentificationNumberColumn) = value
            End Set
        End Property
        
        ''' <summary>
        ''' IdentificationNumber on the Recipient side behaves like its Biller namesake: text, with
        ''' DBNull turned into StrongTypingException.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property IdentificationNumber() As String
            Get
                Try 
                    ' The stored text is returned without change.
                    Return CType(Me(Me.tableRecipient.IdentificationNumberColumn),String)
                Catch e As Global.System.InvalidCastException
                    ' The cast error is wrapped so callers see the DataSet exception type.
                    Throw New Global.System.Data.StrongTypingException("The value for column 'IdentificationNumber' in table 'Recipient' is DBNull.", e)
                End Try
            End Get
            Set
                ' Writing marks the row changed and fires column events.
                Me(Me.tableRecipient.IdentificationNumberColumn) = value
            End Set
        End Property
        
        ''' <summary>
        ''' BillersRecipientID is a string column and is read and written like the other
        ''' identifiers.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property BillersRecipientID() As String
            Get
                Try 
                    ' CType leaves a String value as it is.
                    Return CType(Me(Me.tableRecipient.BillersRecipientIDColumn),String)
                Catch e As Global.System.InvalidCastException
                    ' Thrown only when the conversion fails, which for this String column means
                    ' the DBNull case.
                    Throw New Global.System.Data.StrongTypingException("The value for column 'BillersRecipientID' in table 'Recipient' is DBNull.", e)
                End Try
            End Get
            Set
                ' Any string, including an empty one, is stored.
                Me(Me.tableRecipient.BillersRecipientIDColumn) = value
            End Set
        End Property
        
        ''' <summary>
        ''' Recipient_Id is read without a Try, so DBNull gives InvalidCastException directly.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property Recipient_Id() As Integer
            Get
                ' The value is converted from the stored object with CType to Integer.
                Return CType(Me(Me.tableRecipient.Recipient_IdColumn),Integer)
            End Get
            Set
                ' The boxed Integer is stored under the table's column rules.
                Me(Me.tableRecipient.Recipient_IdColumn) = value
            End Set
        End Property
    End Class
    
    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Partial Public Class DetailsRow
        Inherits Global.System.Data.DataRow
        
        ''' <summary>
        ''' Cached DetailsDataTable for the two properties below.
        ''' </summary>
        Private tableDetails As DetailsDataTable
        
        ''' <summary>
        ''' The row is made from a DataRowBuilder handed out by the table.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            ' The row is bound to its table before the cast.
            MyBase.New(rb)
            ' A table of any other type makes this cast throw InvalidCastException.
            Me.tableDetails = CType(Me.Table,DetailsDataTable)
        End Sub
        
        ''' <summary>
        ''' TotalVATExcludedAmount is kept as a String, so any arithmetic needs a parse first, and
        ''' the text keeps whatever number format was written.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property TotalVATExcludedAmount() As String
            Get
                Try 
                    ' The amount text is returned exactly as stored.
                    Return CType(Me(Me.tableDetails.TotalVATExcludedAmountColumn),String)
                Catch e As Global.System.InvalidCastException
                    ' An amount never set (DBNull) ends up here as StrongTypingException.
                    Throw New Global.System.Data.StrongTypingException("The value for column 'TotalVATExcludedAmount' in table 'Details' is DBNull.", e)
                End Try
            End Get
            Set
                ' No numeric check is made on the text written.
                Me(Me.tableDetails.TotalVATExcludedAmountColumn) = value
            End Set
        End Property
        
        ''' <summary>
        ''' Details_Id has no Try; DBNull yields InvalidCastException itself.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property Details_Id() As Integer
            Get
                ' CType converts the stored object to Integer.
                Return CType(Me(Me.tableDetails.Details_IdColumn),Integer)
            End Get
            Set
                ' The Integer is stored under the column's own rules.
                Me(Me.tableDetails.Details_IdColumn) = value
            End Set
        End Property
    End Class
    
    Partial Public Class ItemListRow
        
        ''' <summary>
        ''' ItemListRow is built only from the table's DataRowBuilder, as the other row types are.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            ' The base constructor gives the row its Table before the cast.
            MyBase.New(rb)
            ' tableItemList takes the typed table here; the properties below depend on it.
            Me.tableItemList = CType(Me.Table,ItemListDataTable)
        End Sub
        
        ''' <summary>
        ''' ListType is a string column of ItemList.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property ListType() As String
            Get
                Try 
                    ' The value is returned as stored.
                    Return CType(Me(Me.tableItemList.ListTypeColumn),String)
                Catch e As Global.System.InvalidCastException
                    ' DBNull in ListType surfaces as StrongTypingException.
                    Throw New Global.System.Data.StrongTypingException("The value for column 'ListType' in table 'ItemList' is DBNull.", e)
                End Try
            End Get
            Set
                ' Writing marks the row changed.
                Me(Me.tableItemList.ListTypeColumn) = value
            End Set
        End Property
        
        ''' <summary>
        ''' ItemList_Id is read without a Try, so DBNull gives InvalidCastException.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property ItemList_Id() As Integer
            Get
                ' The stored object is converted with CType to Integer.
                Return CType(Me(Me.tableItemList.ItemList_IdColumn),Integer)
            End Get
            Set
                ' Setting it is subject to the column's constraints.
                Me(Me.tableItemList.ItemList_IdColumn) = value
            End Set
        End Property
    End Class
    
    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Partial Public Class TotalGrossAmountRow
        Inherits Global.System.Data.DataRow
        
        ''' <summary>
        ''' Cached TotalGrossAmountDataTable for both properties.
        ''' </summary>
        Private tableTotalGrossAmount As TotalGrossAmountDataTable
        
        ''' <summary>
        ''' The row is created only from a builder the table supplies.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            ' The base constructor attaches the row to its table.
            MyBase.New(rb)
            ' The cast throws if the table is of another type.
            Me.tableTotalGrossAmount = CType(Me.Table,TotalGrossAmountDataTable)
        End Sub
        
        ''' <summary>
        ''' Currency on TotalGrossAmount is its own column, apart from BeneficiaryAccount's
        ''' Currency.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property Currency() As String
            Get
                Try 
                    ' The stored currency text is returned as it is.
                    Return CType(Me(Me.tableTotalGrossAmount.CurrencyColumn),String)
                Catch e As Global.System.InvalidCastException
                    ' The message names TotalGrossAmount, so the failing Currency column can be
                    ' told apart.
                    Throw New Global.System.Data.StrongTypingException("The value for column 'Currency' in table 'TotalGrossAmount' is DBNull.", e)
                End Try
            End Get
            Set
                ' No check on the currency value runs here.
                Me(Me.tableTotalGrossAmount.CurrencyColumn) = value
            End Set
        End Property
        
        ''' <summary>
        ''' TotalGrossAmount_Text holds the amount as text; the property name keeps its underscore
        ''' as it stands.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property TotalGrossAmount_Text() As String
            Get
                Try 
                    ' The text is returned without parsing.
                    Return CType(Me(Me.tableTotalGrossAmount.TotalGrossAmount_TextColumn),String)
                Catch e As Global.System.InvalidCastException
                    ' An unset amount text gives StrongTypingException.
                    Throw New Global.System.Data.StrongTypingException("The value for column 'TotalGrossAmount_Text' in table 'TotalGrossAmount' is DBNull.", e)
                End Try
            End Get
            Set
                ' The text is stored as assigned.
                Me(Me.tableTotalGrossAmount.TotalGrossAmount_TextColumn) = value
            End Set
        End Property
    End Class
    
    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Partial Public Class PaymentMethodRow
        Inherits Global.System.Data.DataRow
        
        ''' <summary>
        ''' Cached PaymentMethodDataTable.
        ''' </summary>
        Private tablePaymentMethod As PaymentMethodDataTable
        
        ''' <summary>
        ''' The row is created from a DataRowBuilder from the table.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            ' The row is attached to its table first.
            MyBase.New(rb)
            ' Any table of another type makes the cast throw.
            Me.tablePaymentMethod = CType(Me.Table,PaymentMethodDataTable)
        End Sub
        
        ''' <summary>
        ''' Comment is a free-text string column.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property Comment() As String
            Get
                Try 
                    ' Any stored string, empty included, is returned.
                    Return CType(Me(Me.tablePaymentMethod.CommentColumn),String)
                Catch e As Global.System.InvalidCastException
                    ' Only DBNull leads here.
                    Throw New Global.System.Data.StrongTypingException("The value for column 'Comment' in table 'PaymentMethod' is DBNull.", e)
                End Try
            End Get
            Set
                ' The text is stored as given.
                Me(Me.tablePaymentMethod.CommentColumn) = value
            End Set
        End Property
        
        ''' <summary>
        ''' PaymentMethod_Id is read without a Try. Compare BeneficiaryAccountRow, where a column of
        ''' the same name is wrapped.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property PaymentMethod_Id() As Integer
            Get
                ' CType converts the stored value to Integer; DBNull throws InvalidCastException.
                Return CType(Me(Me.tablePaymentMethod.PaymentMethod_IdColumn),Integer)
            End Get
            Set
                ' The value is stored under the column's rules.
                Me(Me.tablePaymentMethod.PaymentMethod_IdColumn) = value
            End Set
        End Property
    End Class
    
    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Partial Public Class BeneficiaryAccountRow
        Inherits Global.System.Data.DataRow
        
        ''' <summary>
        ''' Cached BeneficiaryAccountDataTable.
        ''' </summary>
        Private tableBeneficiaryAccount As BeneficiaryAccountDataTable
        
        ''' <summary>
        ''' Only the table's DataRowBuilder can create this row.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            ' The base constructor binds the row to its table.
            MyBase.New(rb)
            ' The cast throws for a table of another type.
            Me.tableBeneficiaryAccount = CType(Me.Table,BeneficiaryAccountDataTable)
        End Sub
        
        ''' <summary>
        ''' BankName is text, returned as written.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property BankName() As String
            Get
                Try 
                    ' The string is returned as it is.
                    Return CType(Me(Me.tableBeneficiaryAccount.BankNameColumn),String)
                Catch e As Global.System.InvalidCastException
                    ' DBNull gives StrongTypingException.
                    Throw New Global.System.Data.StrongTypingException("The value for column 'BankName' in table 'BeneficiaryAccount' is DBNull.", e)
                End Try
            End Get
            Set
                ' Writing marks the row changed.
                Me(Me.tableBeneficiaryAccount.BankNameColumn) = value
            End Set
        End Property
        
        ''' <summary>
        ''' BIC is stored as text; no format check runs here.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property BIC() As String
            Get
                Try 
                    ' The column value is returned unchanged.
                    Return CType(Me(Me.tableBeneficiaryAccount.BICColumn),String)
                Catch e As Global.System.InvalidCastException
                    ' An unset BIC raises StrongTypingException.
                    Throw New Global.System.Data.StrongTypingException("The value for column 'BIC' in table 'BeneficiaryAccount' is DBNull.", e)
                End Try
            End Get
            Set
                ' Any string is accepted by this setter.
                Me(Me.tableBeneficiaryAccount.BICColumn) = value
            End Set
        End Property
        
        ''' <summary>
        ''' IBAN is a string, so spacing and letter case stay as they were stored.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property IBAN() As String
            Get
                Try 
                    ' The stored text is returned.
                    Return CType(Me(Me.tableBeneficiaryAccount.IBANColumn),String)
                Catch e As Global.System.InvalidCastException
                    ' A DBNull IBAN surfaces as StrongTypingException.
                    Throw New Global.System.Data.StrongTypingException("The value for column 'IBAN' in table 'BeneficiaryAccount' is DBNull.", e)
                End Try
            End Get
            Set
                ' No validation runs on assignment here.
                Me(Me.tableBeneficiaryAccount.IBANColumn) = value
            End Set
        End Property
        
        ''' <summary>
        ''' The account's Currency is independent of TotalGrossAmount's Currency.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property Currency() As String
            Get
                Try 
                    ' The stored text is returned.
                    Return CType(Me(Me.tableBeneficiaryAccount.CurrencyColumn),String)
                Catch e As Global.System.InvalidCastException
                    ' The message names BeneficiaryAccount, which tells the two Currency failures
                    ' apart.
                    Throw New Global.System.Data.StrongTypingException("The value for column 'Currency' in table 'BeneficiaryAccount' is DBNull.", e)
                End Try
            End Get
            Set
                ' The value is stored as given.
                Me(Me.tableBeneficiaryAccount.CurrencyColumn) = value
            End Set
        End Property
        
        ''' <summary>
        ''' Unlike the other _Id getters in this file, this Integer read is wrapped, so DBNull
        ''' becomes StrongTypingException.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property PaymentMethod_Id() As Integer
            Get
                Try 
                    ' CType turns the stored object into an Integer; a DBNull fails here and goes
                    ' to the Catch.
                    Return CType(Me(Me.tableBeneficiaryAccount.PaymentMethod_IdColumn),Integer)
                Catch e As Global.System.InvalidCastException
                    ' The original cast error is kept as the inner exception.
                    Throw New Global.System.Data.StrongTypingException("The value for column 'PaymentMethod_Id' in table 'BeneficiaryAccount' is DBNull.", e)
                End Try
            End Get
            Set
                ' The Integer is stored under the column's constraints.
                Me(Me.tableBeneficiaryAccount.PaymentMethod_IdColumn) = value
            End Set
        End Property
    End Class
    
    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Partial Public Class PaymentConditionsRow
        Inherits Global.System.Data.DataRow
        
        ''' <summary>
        ''' Cached PaymentConditionsDataTable.
        ''' </summary>
        Private tablePaymentConditions As PaymentConditionsDataTable
        
        ''' <summary>
        ''' The row is created from the table's DataRowBuilder only.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            ' The row is attached to its table first.
            MyBase.New(rb)
            ' The cast fails if the table is of another type.
            Me.tablePaymentConditions = CType(Me.Table,PaymentConditionsDataTable)
        End Sub
        
        ''' <summary>
        ''' DueDate is stored as text, not as a Date.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property DueDate() As String
            Get
                Try 
                    ' The date text is returned unparsed.
                    Return CType(Me(Me.tablePaymentConditions.DueDateColumn),String)
                Catch e As Global.System.InvalidCastException
                    ' An unset DueDate raises StrongTypingException.
                    Throw New Global.System.Data.StrongTypingException("The value for column 'DueDate' in table 'PaymentConditions' is DBNull.", e)
                End Try
            End Get
            Set
                ' The text is stored as assigned; no date check runs here.
                Me(Me.tablePaymentConditions.DueDateColumn) = value
            End Set
        End Property
    End Class
    
    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Partial Public Class PresentationDetailsRow
        Inherits Global.System.Data.DataRow
        
        ''' <summary>
        ''' Cached PresentationDetailsDataTable.
        ''' </summary>
        Private tablePresentationDetails As PresentationDetailsDataTable
        
        ''' <summary>
        ''' The row is built only from the table's builder.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            ' The row is bound to its table before the cast.
            MyBase.New(rb)
            ' The cast throws for a table of another type.
            Me.tablePresentationDetails = CType(Me.Table,PresentationDetailsDataTable)
        End Sub
        
        ''' <summary>
        ''' DeliveryDescription is free text.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property DeliveryDescription() As String
            Get
                Try 
                    ' The text is returned as stored.
                    Return CType(Me(Me.tablePresentationDetails.DeliveryDescriptionColumn),String)
                Catch e As Global.System.InvalidCastException
                    ' DBNull becomes StrongTypingException.
                    Throw New Global.System.Data.StrongTypingException("The value for column 'DeliveryDescription' in table 'PresentationDetails' is DBNull.", e)
                End Try
            End Get
            Set
                ' Writing marks the row changed.
                Me(Me.tablePresentationDetails.DeliveryDescriptionColumn) = value
            End Set
        End Property
    End Class
    
    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Partial Public Class CustomRow
        Inherits Global.System.Data.DataRow
        
        ''' <summary>
        ''' Cached CustomDataTable.
        ''' </summary>
        Private tableCustom As CustomDataTable
        
        ''' <summary>
        ''' The row is built only from a DataRowBuilder the table supplies.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            ' The base constructor gives the row its table.
            MyBase.New(rb)
            ' The cast throws if the table is of another type.
            Me.tableCustom = CType(Me.Table,CustomDataTable)
        End Sub
        
        ''' <summary>
        ''' Custom_Id is the one property of CustomRow and is read without a Try, so DBNull throws
        ''' InvalidCastException.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property Custom_Id() As Integer
            Get
                ' CType converts the stored value to Integer.
                Return CType(Me(Me.tableCustom.Custom_IdColumn),Integer)
            End Get
            Set
                ' The value is stored subject to the column's rules.
                Me(Me.tableCustom.Custom_IdColumn) = value
            End Set
        End Property
    End Class
    
    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Partial Public Class DescriptionRow
        Inherits Global.System.Data.DataRow
        
        ''' <summary>
        ''' Cached DescriptionDataTable.
        ''' </summary>
        Private tableDescription As DescriptionDataTable
        
        ''' <summary>
        ''' The row is created only from the table's DataRowBuilder.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            ' The row is attached to its table first.
            MyBase.New(rb)
            ' The cast throws for a table of another type.
            Me.tableDescription = CType(Me.Table,DescriptionDataTable)
        End Sub
        
        ''' <summary>
        ''' ID here is a String column, not a number.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property ID() As String
            Get
                Try 
                    ' The stored text is returned.
                    Return CType(Me(Me.tableDescription.IDColumn),String)
                Catch e As Global.System.InvalidCastException
                    ' DBNull in ID raises StrongTypingException.
                    Throw New Global.System.Data.StrongTypingException("The value for column 'ID' in table 'Description' is DBNull.", e)
                End Try
            End Get
            Set
                ' Any string is stored as given.
                Me(Me.tableDescription.IDColumn) = value
            End Set
        End Property
        
        ''' <summary>
        ''' Value holds the description text. Inside the setter the parameter is also called value,
        ''' and the property's own name does not clash with it.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property Value() As String
            Get
                Try 
                    ' The stored text is returned.
                    Return CType(Me(Me.tableDescription.ValueColumn),String)
                Catch e As Global.System.InvalidCastException
                    ' An unset Value raises StrongTypingException.
                    Throw New Global.System.Data.StrongTypingException("The value for column 'Value' in table 'Description' is DBNull.", e)
                End Try
            End Get
            Set
                ' Here value is the setter's parameter, written into the Value column.
                Me(Me.tableDescription.ValueColumn) = value
            End Set
        End Property
        
        ''' <summary>
        ''' Custom_Id in Description is wrapped, unlike CustomRow.Custom_Id, so DBNull gives
        ''' StrongTypingException here.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property Custom_Id() As Integer
            Get
                Try 
                    ' The Integer conversion fails on DBNull and lands in the Catch.
                    Return CType(Me(Me.tableDescription.Custom_IdColumn),Integer)
                Catch e As Global.System.InvalidCastException
                    ' The inner exception keeps the original cast failure.
                    Throw New Global.System.Data.StrongTypingException("The value for column 'Custom_Id' in table 'Description' is DBNull.", e)
                End Try
            End Get
            Set
                ' The Integer is stored under the column's constraints.
                Me(Me.tableDescription.Custom_IdColumn) = value
            End Set
        End Property
    End Class
    
    '''<summary>
    '''Row event argument class
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Public Class AddressRowChangeEvent
        Inherits Global.System.EventArgs
        
        ''' <summary>
        ''' The row the change applies to; it is set once, in the constructor.
        ''' </summary>
        Private eventRow As AddressRow
        
        ''' <summary>
        ''' The action the row went through, as a DataRowAction value such as Add, Change or Delete.
        ''' </summary>
        Private eventAction As Global.System.Data.DataRowAction
        
        ''' <summary>
        ''' The constructor stores both values without checks, so a Nothing row is accepted and
        ''' returned as Nothing.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub New(ByVal row As AddressRow, ByVal action As Global.System.Data.DataRowAction)
            ' EventArgs has no state to set up; the call only runs the base constructor.
            MyBase.New
            Me.eventRow = row
            Me.eventAction = action
        End Sub
        
        ''' <summary>
        ''' Read-only, with no setter anywhere in the class, so handlers cannot swap the row.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Row() As AddressRow
            Get
                Return Me.eventRow
            End Get
        End Property
        
        ''' <summary>
        ''' The action as given at construction.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class
    
    '''<summary>
    '''Row event argument class
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Public Class InvoiceHeaderRowChangeEvent
        Inherits Global.System.EventArgs
        
        ''' <summary>
        ''' The InvoiceHeaderRow the event reports.
        ''' </summary>
        Private eventRow As InvoiceHeaderRow
        
        ''' <summary>
        ''' The DataRowAction for that row.
        ''' </summary>
        Private eventAction As Global.System.Data.DataRowAction
        
        ''' <summary>
        ''' Stores the row and action unchecked.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub New(ByVal row As InvoiceHeaderRow, ByVal action As Global.System.Data.DataRowAction)
            ' The base EventArgs constructor does nothing more.
            MyBase.New
            Me.eventRow = row
            Me.eventAction = action
        End Sub
        
        ''' <summary>
        ''' Handlers get the typed InvoiceHeaderRow directly.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Row() As InvoiceHeaderRow
            Get
                Return Me.eventRow
            End Get
        End Property
        
        ''' <summary>
        ''' The action is fixed at construction.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class
    
    '''<summary>
    '''Row event argument class
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Public Class DeliveryRowChangeEvent
        Inherits Global.System.EventArgs
        
        ''' <summary>
        ''' The DeliveryRow the event concerns.
        ''' </summary>
        Private eventRow As DeliveryRow
        
        ''' <summary>
        ''' The action applied to it.
        ''' </summary>
        Private eventAction As Global.System.Data.DataRowAction
        
        ''' <summary>
        ''' Both values are kept exactly as passed.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub New(ByVal row As DeliveryRow, ByVal action As Global.System.Data.DataRowAction)
            ' The base constructor holds no state.
            MyBase.New
            Me.eventRow = row
            Me.eventAction = action
        End Sub
        
        ''' <summary>
        ''' Returns the stored DeliveryRow.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Row() As DeliveryRow
            Get
                Return Me.eventRow
            End Get
        End Property
        
        ''' <summary>
        ''' Returns the stored DataRowAction.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class
    
    '''<summary>
    '''Row event argument class
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Public Class BillerRowChangeEvent
        Inherits Global.System.EventArgs
        
        ''' <summary>
        ''' The BillerRow being reported.
        ''' </summary>
        Private eventRow As BillerRow
        
        ''' <summary>
        ''' The action on that row.
        ''' </summary>
        Private eventAction As Global.System.Data.DataRowAction
        
        ''' <summary>
        ''' No validation; Nothing is kept as Nothing.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub New(ByVal row As BillerRow, ByVal action As Global.System.Data.DataRowAction)
            ' Only the EventArgs base constructor runs here.
            MyBase.New
            Me.eventRow = row
            Me.eventAction = action
        End Sub
        
        ''' <summary>
        ''' Typed access to the changed BillerRow.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Row() As BillerRow
            Get
                Return Me.eventRow
            End Get
        End Property
        
        ''' <summary>
        ''' The action passed in.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class
    
    '''<summary>
    '''Row event argument class
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Public Class RecipientRowChangeEvent
        Inherits Global.System.EventArgs
        
        ''' <summary>
        ''' The RecipientRow being reported.
        ''' </summary>
        Private eventRow As RecipientRow
        
        ''' <summary>
        ''' The action on it.
        ''' </summary>
        Private eventAction As Global.System.Data.DataRowAction
        
        ''' <summary>
        ''' The row and action are stored as given.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub New(ByVal row As RecipientRow, ByVal action As Global.System.Data.DataRowAction)
            ' Base EventArgs construction only.
            MyBase.New
            Me.eventRow = row
            Me.eventAction = action
        End Sub
        
        ''' <summary>
        ''' Returns the RecipientRow.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Row() As RecipientRow
            Get
                Return Me.eventRow
            End Get
        End Property
        
        ''' <summary>
        ''' Returns the action.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class
    
    '''<summary>
    '''Row event argument class
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Public Class DetailsRowChangeEvent
        Inherits Global.System.EventArgs
        
        ''' <summary>
        ''' The DetailsRow being reported.
        ''' </summary>
        Private eventRow As DetailsRow
        
        ''' <summary>
        ''' The action applied to it.
        ''' </summary>
        Private eventAction As Global.System.Data.DataRowAction
        
        ''' <summary>
        ''' Both arguments are kept unchanged.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub New(ByVal row As DetailsRow, ByVal action As Global.System.Data.DataRowAction)
            ' The base constructor has no state.
            MyBase.New
            Me.eventRow = row
            Me.eventAction = action
        End Sub
        
        ''' <summary>
        ''' Returns the DetailsRow.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Row() As DetailsRow
            Get
                Return Me.eventRow
            End Get
        End Property
        
        ''' <summary>
        ''' Returns the DataRowAction.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class
    
    '''<summary>
    '''Row event argument class
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Public Class ItemListRowChangeEvent
        Inherits Global.System.EventArgs
        
        ''' <summary>
        ''' The ItemListRow being reported.
        ''' </summary>
        Private eventRow As ItemListRow
        
        ''' <summary>
        ''' The action applied.
        ''' </summary>
        Private eventAction As Global.System.Data.DataRowAction
        
        ''' <summary>
        ''' The values are stored without checks.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub New(ByVal row As ItemListRow, ByVal action As Global.System.Data.DataRowAction)
            ' Base construction only.
            MyBase.New
            Me.eventRow = row
            Me.eventAction = action
        End Sub
        
        ''' <summary>
        ''' Returns the ItemListRow.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Row() As ItemListRow
            Get
                Return Me.eventRow
            End Get
        End Property
        
        ''' <summary>
        ''' Returns the action.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class
    
    '''<summary>
    '''Row event argument class
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Public Class ListLineItemRowChangeEvent
        Inherits Global.System.EventArgs
        
        ''' <summary>
        ''' The ListLineItemRow being reported.
        ''' </summary>
        Private eventRow As ListLineItemRow
        
        ''' <summary>
        ''' Its action.
        ''' </summary>
        Private eventAction As Global.System.Data.DataRowAction
        
        ''' <summary>
        ''' Stores row and action.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub New(ByVal row As ListLineItemRow, ByVal action As Global.System.Data.DataRowAction)
            ' Base EventArgs construction.
            MyBase.New
            Me.eventRow = row
            Me.eventAction = action
        End Sub
        
        ''' <summary>
        ''' Returns the ListLineItemRow.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Row() As ListLineItemRow
            Get
                Return Me.eventRow
            End Get
        End Property
        
        ''' <summary>
        ''' Returns the action.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class
    
    '''<summary>
    '''Row event argument class
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Public Class ListElementRowChangeEvent
        Inherits Global.System.EventArgs
        
        ''' <summary>
        ''' The ListElementRow being reported.
        ''' </summary>
        Private eventRow As ListElementRow
        
        ''' <summary>
        ''' Its action.
        ''' </summary>
        Private eventAction As Global.System.Data.DataRowAction
        
        ''' <summary>
        ''' Row and action are stored unchanged.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub New(ByVal row As ListElementRow, ByVal action As Global.System.Data.DataRowAction)
            ' Base construction only.
            MyBase.New
            Me.eventRow = row
            Me.eventAction = action
        End Sub
        
        ''' <summary>
        ''' Returns the ListElementRow.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Row() As ListElementRow
            Get
                Return Me.eventRow
            End Get
        End Property
        
        ''' <summary>
        ''' Returns the action.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class
    
    '''<summary>
    '''Row event argument class
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Public Class TaxRowChangeEvent
        Inherits Global.System.EventArgs
        
        ''' <summary>
        ''' The TaxRow being reported.
        ''' </summary>
        Private eventRow As TaxRow
        
        ''' <summary>
        ''' Its action.
        ''' </summary>
        Private eventAction As Global.System.Data.DataRowAction
        
        ''' <summary>
        ''' Stores both values.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub New(ByVal row As TaxRow, ByVal action As Global.System.Data.DataRowAction)
            ' Base construction only.
            MyBase.New
            Me.eventRow = row
            Me.eventAction = action
        End Sub
        
        ''' <summary>
        ''' Returns the TaxRow.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Row() As TaxRow
            Get
                Return Me.eventRow
            End Get
        End Property
        
        ''' <summary>
        ''' Returns the action.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class
    
    '''<summary>
    '''Row event argument class
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Public Class VATRowChangeEvent
        Inherits Global.System.EventArgs
        
        ''' <summary>
        ''' The VATRow being reported.
        ''' </summary>
        Private eventRow As VATRow
        
        ''' <summary>
        ''' Its action.
        ''' </summary>
        Private eventAction As Global.System.Data.DataRowAction
        
        ''' <summary>
        ''' Stores both values as given.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub New(ByVal row As VATRow, ByVal action As Global.System.Data.DataRowAction)
            ' Base construction only.
            MyBase.New
            Me.eventRow = row
            Me.eventAction = action
        End Sub
        
        ''' <summary>
        ''' Returns the VATRow.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Row() As VATRow
            Get
                Return Me.eventRow
            End Get
        End Property
        
        ''' <summary>
        ''' Returns the action.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class
    
    '''<summary>
    '''Row event argument class
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Public Class _ItemRowChangeEvent
        Inherits Global.System.EventArgs
        
        ''' <summary>
        ''' The _ItemRow being reported.
        ''' </summary>
        Private eventRow As _ItemRow
        
        ''' <summary>
        ''' Its action.
        ''' </summary>
        Private eventAction As Global.System.Data.DataRowAction
        
        ''' <summary>
        ''' Stores row and action.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub New(ByVal row As _ItemRow, ByVal action As Global.System.Data.DataRowAction)
            ' Base construction only.
            MyBase.New
            Me.eventRow = row
            Me.eventAction = action
        End Sub
        
        ''' <summary>
        ''' Returns the _ItemRow.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Row() As _ItemRow
            Get
                Return Me.eventRow
            End Get
        End Property
        
        ''' <summary>
        ''' Returns the action.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class
    
    '''<summary>
    '''Row event argument class
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Public Class TaxedAmountRowChangeEvent
        Inherits Global.System.EventArgs
        
        ''' <summary>
        ''' The TaxedAmountRow being reported.
        ''' </summary>
        Private eventRow As TaxedAmountRow
        
        ''' <summary>
        ''' Its action.
        ''' </summary>
        Private eventAction As Global.System.Data.DataRowAction
        
        ''' <summary>
        ''' Stores both values unchecked.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub New(ByVal row As TaxedAmountRow, ByVal action As Global.System.Data.DataRowAction)
            ' Base construction only.
            MyBase.New
            Me.eventRow = row
            Me.eventAction = action
        End Sub
        
        ''' <summary>
        ''' Returns the TaxedAmountRow.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Row() As TaxedAmountRow
            Get
                Return Me.eventRow
            End Get
        End Property
        
        ''' <summary>
        ''' Returns the action.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class
    
    '''<summary>
    '''Row event argument class
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Public Class AmountRowChangeEvent
        Inherits Global.System.EventArgs
        
        ''' <summary>
        ''' The AmountRow being reported.
        ''' </summary>
        Private eventRow As AmountRow
        
        ''' <summary>
        ''' Its action.
        ''' </summary>
        Private eventAction As Global.System.Data.DataRowAction
        
        ''' <summary>
        ''' Stores both values.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub New(ByVal row As AmountRow, ByVal action As Global.System.Data.DataRowAction)
            ' Base construction only.
            MyBase.New
            Me.eventRow = row
            Me.eventAction = action
        End Sub
        
        ''' <summary>
        ''' Returns the AmountRow.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Row() As AmountRow
            Get
                Return Me.eventRow
            End Get
        End Property
        
        ''' <summary>
        ''' Returns the action.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class
    
    '''<summary>
    '''Row event argument class
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Public Class TotalGrossAmountRowChangeEvent
        Inherits Global.System.EventArgs
        
        ''' <summary>
        ''' The TotalGrossAmountRow being reported.
        ''' </summary>
        Private eventRow As TotalGrossAmountRow
        
        ''' <summary>
        ''' Its action.
        ''' </summary>
        Private eventAction As Global.System.Data.DataRowAction
        
        ''' <summary>
        ''' Stores both values.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub New(ByVal row As TotalGrossAmountRow, ByVal action As Global.System.Data.DataRowAction)
            ' Base construction only.
            MyBase.New
            Me.eventRow = row
            Me.eventAction = action
        End Sub
        
        ''' <summary>
        ''' Returns the TotalGrossAmountRow.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Row() As TotalGrossAmountRow
            Get
                Return Me.eventRow
            End Get
        End Property
        
        ''' <summary>
        ''' Returns the action.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class
    
    '''<summary>
    '''Row event argument class
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Public Class PaymentMethodRowChangeEvent
        Inherits Global.System.EventArgs
        
        ''' <summary>
        ''' The PaymentMethodRow being reported.
        ''' </summary>
        Private eventRow As PaymentMethodRow
        
        ''' <summary>
        ''' Its action.
        ''' </summary>
        Private eventAction As Global.System.Data.DataRowAction
        
        ''' <summary>
        ''' Stores both values.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub New(ByVal row As PaymentMethodRow, ByVal action As Global.System.Data.DataRowAction)
            ' Base construction only.
            MyBase.New
            Me.eventRow = row
            Me.eventAction = action
        End Sub
        
        ''' <summary>
        ''' Returns the PaymentMethodRow.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Row() As PaymentMethodRow
            Get
                Return Me.eventRow
            End Get
        End Property
        
        ''' <summary>
        ''' Returns the action.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class
    
    '''<summary>
    '''Row event argument class
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Public Class BeneficiaryAccountRowChangeEvent
        Inherits Global.System.EventArgs
        
        ''' <summary>
        ''' The BeneficiaryAccountRow being reported.
        ''' </summary>
        Private eventRow As BeneficiaryAccountRow
        
        ''' <summary>
        ''' Its action.
        ''' </summary>
        Private eventAction As Global.System.Data.DataRowAction
        
        ''' <summary>
        ''' Stores both values.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub New(ByVal row As BeneficiaryAccountRow, ByVal action As Global.System.Data.DataRowAction)
            ' Base construction only.
            MyBase.New
            Me.eventRow = row
            Me.eventAction = action
        End Sub
        
        ''' <summary>
        ''' Returns the BeneficiaryAccountRow.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Row() As BeneficiaryAccountRow
            Get
                Return Me.eventRow
            End Get
        End Property
        
        ''' <summary>
        ''' Returns the action.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class
    
    '''<summary>
    '''Row event argument class
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Public Class PaymentConditionsRowChangeEvent
        Inherits Global.System.EventArgs
        
        ''' <summary>
        ''' The PaymentConditionsRow being reported.
        ''' </summary>
        Private eventRow As PaymentConditionsRow
        
        ''' <summary>
        ''' Its action.
        ''' </summary>
        Private eventAction As Global.System.Data.DataRowAction
        
        ''' <summary>
        ''' Stores both values.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub New(ByVal row As PaymentConditionsRow, ByVal action As Global.System.Data.DataRowAction)
            ' Base construction only.
            MyBase.New
            Me.eventRow = row
            Me.eventAction = action
        End Sub
        
        ''' <summary>
        ''' Returns the PaymentConditionsRow.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Row() As PaymentConditionsRow
            Get
                Return Me.eventRow
            End Get
        End Property
        
        ''' <summary>
        ''' Returns the action.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class
    
    '''<summary>
    '''Row event argument class
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Public Class PresentationDetailsRowChangeEvent
        Inherits Global.System.EventArgs
        
        ''' <summary>
        ''' The PresentationDetailsRow being reported.
        ''' </summary>
        Private eventRow As PresentationDetailsRow
        
        ''' <summary>
        ''' Its action.
        ''' </summary>
        Private eventAction As Global.System.Data.DataRowAction
        
        ''' <summary>
        ''' Stores both values.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub New(ByVal row As PresentationDetailsRow, ByVal action As Global.System.Data.DataRowAction)
            ' Base construction only.
            MyBase.New
            Me.eventRow = row
            Me.eventAction = action
        End Sub
        
        ''' <summary>
        ''' Returns the PresentationDetailsRow.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Row() As PresentationDetailsRow
            Get
                Return Me.eventRow
            End Get
        End Property
        
        ''' <summary>
        ''' Returns the action.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class
    
    '''<summary>
    '''Row event argument class
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Public Class CustomRowChangeEvent
        Inherits Global.System.EventArgs
        
        ''' <summary>
        ''' The CustomRow being reported.
        ''' </summary>
        Private eventRow As CustomRow
        
        ''' <summary>
        ''' Its action.
        ''' </summary>
        Private eventAction As Global.System.Data.DataRowAction
        
        ''' <summary>
        ''' Stores both values.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub New(ByVal row As CustomRow, ByVal action As Global.System.Data.DataRowAction)
            ' Base construction only.
            MyBase.New
            Me.eventRow = row
            Me.eventAction = action
        End Sub
        
        ''' <summary>
        ''' Returns the CustomRow.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Row() As CustomRow
            Get
                Return Me.eventRow
            End Get
        End Property
        
        ''' <summary>
        ''' Returns the action.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class
    
    '''<summary>
    '''Row event argument class
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Public Class DescriptionRowChangeEvent
        Inherits Global.System.EventArgs
        
        ''' <summary>
        ''' The DescriptionRow being reported.
        ''' </summary>
        Private eventRow As DescriptionRow
        
        ''' <summary>
        ''' Its action.
        ''' </summary>
        Private eventAction As Global.System.Data.DataRowAction
        
        ''' <summary>
        ''' Stores both values, as every event class here does.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub New(ByVal row As DescriptionRow, ByVal action As Global.System.Data.DataRowAction)
            ' Base construction only.
            MyBase.New
            Me.eventRow = row
            Me.eventAction = action
        End Sub
        
        ''' <summary>
        ''' Returns the DescriptionRow.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Row() As DescriptionRow
            Get
                Return Me.eventRow
            End Get
        End Property
        
        ''' <summary>
        ''' Returns the action; with Row, it is all a DescriptionRow handler receives.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class
    
End Class
