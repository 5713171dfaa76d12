Option Strict Off
Option Explicit On

'''<summary>
'''Row, RowChangeEvent and RowChangeEventHandler types of the eFakturaDataSet typed DataSet, as the DataSet designer writes them.
'''</summary>
Partial Public Class eFakturaDataSet
    Inherits Global.System.Data.DataSet
    
    ''' <summary>
    ''' Handlers of this signature receive the AddressRow that changed and the DataRowAction in e,
    ''' so one method can tell an added row from a changed, deleted or committed one by testing
    ''' e.Action. Each delegate that follows has the same two parameters; only the event-argument
    ''' type, and so the row type reached through e.Row, differs.
    ''' </summary>
    Public Delegate Sub AddressRowChangeEventHandler(ByVal sender As Object, ByVal e As AddressRowChangeEvent)
    
    Public Delegate Sub InvoiceHeaderRowChangeEventHandler(ByVal sender As Object, ByVal e As InvoiceHeaderRowChangeEvent)
    
    Public Delegate Sub DeliveryRowChangeEventHandler(ByVal sender As Object, ByVal e As DeliveryRowChangeEvent)
    
    ''' <summary>
    ''' Handlers for Biller rows receive a BillerRowChangeEvent; e.Row gives the BillerRow itself,
    ''' already typed, so the handler needs no cast from DataRow.
    ''' </summary>
    Public Delegate Sub BillerRowChangeEventHandler(ByVal sender As Object, ByVal e As BillerRowChangeEvent)
    
    Public Delegate Sub RecipientRowChangeEventHandler(ByVal sender As Object, ByVal e As RecipientRowChangeEvent)
    
    Public Delegate Sub DetailsRowChangeEventHandler(ByVal sender As Object, ByVal e As DetailsRowChangeEvent)
    
    Public Delegate Sub ItemListRowChangeEventHandler(ByVal sender As Object, ByVal e As ItemListRowChangeEvent)
    
    ''' <summary>
    ''' Handlers for ListLineItem rows; e.Row is typed as ListLineItemRow.
    ''' </summary>
    Public Delegate Sub ListLineItemRowChangeEventHandler(ByVal sender As Object, ByVal e As ListLineItemRowChangeEvent)
    
    Public Delegate Sub ListElementRowChangeEventHandler(ByVal sender As Object, ByVal e As ListElementRowChangeEvent)
    
    Public Delegate Sub TaxRowChangeEventHandler(ByVal sender As Object, ByVal e As TaxRowChangeEvent)
    
    Public Delegate Sub VATRowChangeEventHandler(ByVal sender As Object, ByVal e As VATRowChangeEvent)
    
    Public Delegate Sub ItemRowChangeEventHandler(ByVal sender As Object, ByVal e As ItemRowChangeEvent)
    
    ''' <summary>
    ''' Pairs with TaxedAmountRow and TaxedAmountRowChangeEvent below; a handler of this type reads
    ''' the row's Currency, TaxedAmount_Text and Item_Id through e.Row, under the same DBNull rules
    ''' those properties keep.
    ''' </summary>
    Public Delegate Sub TaxedAmountRowChangeEventHandler(ByVal sender As Object, ByVal e As TaxedAmountRowChangeEvent)
    
    ''' <summary>
    ''' Pairs with AmountRow and AmountRowChangeEvent below, whose columns match TaxedAmount's
    ''' except for the amount text column.
    ''' </summary>
    Public Delegate Sub AmountRowChangeEventHandler(ByVal sender As Object, ByVal e As AmountRowChangeEvent)
    
    ''' <summary>
    ''' Pairs with TotalGrossAmountRow below, which has no Item_Id, so a handler of this type sees
    ''' only the currency and the amount text.
    ''' </summary>
    Public Delegate Sub TotalGrossAmountRowChangeEventHandler(ByVal sender As Object, ByVal e As TotalGrossAmountRowChangeEvent)
    
    ''' <summary>
    ''' Pairs with PaymentMethodRow; note that reading e.Row.PaymentMethod_Id on a null value raises
    ''' InvalidCastException, not StrongTypingException, since that getter has no Try block.
    ''' </summary>
    Public Delegate Sub PaymentMethodRowChangeEventHandler(ByVal sender As Object, ByVal e As PaymentMethodRowChangeEvent)
    
    ''' <summary>
    ''' Pairs with BeneficiaryAccountRow, whose five properties all convert a DBNull read into
    ''' StrongTypingException.
    ''' </summary>
    Public Delegate Sub BeneficiaryAccountRowChangeEventHandler(ByVal sender As Object, ByVal e As BeneficiaryAccountRowChangeEvent)
    
    Public Delegate Sub PaymentConditionsRowChangeEventHandler(ByVal sender As Object, ByVal e As PaymentConditionsRowChangeEvent)
    
    Public Delegate Sub PresentationDetailsRowChangeEventHandler(ByVal sender As Object, ByVal e As PresentationDetailsRowChangeEvent)
    
    ''' <summary>
    ''' Pairs with CustomRow, whose only property, Custom_Id, reads without a DBNull check.
    ''' </summary>
    Public Delegate Sub CustomRowChangeEventHandler(ByVal sender As Object, ByVal e As CustomRowChangeEvent)
    
    ''' <summary>
    ''' Pairs with DescriptionRow below, the last row type in this class.
    ''' </summary>
    Public Delegate Sub DescriptionRowChangeEventHandler(ByVal sender As Object, ByVal e As DescriptionRowChangeEvent)
    
    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "2.0.0.0")>  _
    Partial Public Class TaxedAmountRow
        Inherits Global.System.Data.DataRow
        
        ''' <summary>
        ''' The typed table this row belongs to, cached once by the constructor so every property
        ''' addresses its column by the DataColumn object rather than looking it up by name on each
        ''' read and write.
        ''' </summary>
        Private tableTaxedAmount As TaxedAmountDataTable
        
        ''' <summary>
        ''' Rows are made only from the DataRowBuilder that the framework passes when the owning
        ''' table creates a row; the constructor is Friend, so code outside this assembly cannot
        ''' create a row directly.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            ' MyBase.New must run first: it attaches the row to its table, and only after that
            ' does Me.Table return the table the next line casts.
            MyBase.New(rb)
            ' The cast fails with InvalidCastException if the row's table is not a
            ' TaxedAmountDataTable, so a row of this class always has its typed table at hand.
            Me.tableTaxedAmount = CType(Me.Table,TaxedAmountDataTable)
        End Sub
        
        ''' <summary>
        ''' The getter reads through the row indexer, which yields DBNull.Value for a column never
        ''' set; converting DBNull to String raises InvalidCastException, which the Catch turns into
        ''' StrongTypingException naming column and table, keeping the first exception as inner
        ''' exception. Example: a new TaxedAmountRow with no Currency assigned throws on read
        ''' instead of returning Nothing, so callers test the column with IsNull on the row first.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property Currency() As String
            Get
                Try 
                    ' Only InvalidCastException is translated; any other failure from the indexer,
                    ' such as reading a row whose state is Deleted, passes up unchanged.
                    Return CType(Me(Me.tableTaxedAmount.CurrencyColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'Currency' in table 'TaxedAmount' is DBNull.", e)
                End Try
            End Get
            Set
                ' Writing through the indexer lets the DataTable check the value against the
                ' column and raise its column-change events, so a value the column cannot take
                ' fails here, at assignment, rather than later.
                Me(Me.tableTaxedAmount.CurrencyColumn) = value
            End Set
        End Property
        
        ''' <summary>
        ''' The amount is kept as text, so this getter does no numeric parsing; the string is
        ''' returned exactly as stored, and code that adds amounts must convert it itself.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property TaxedAmount_Text() As String
            Get
                Try 
                    Return CType(Me(Me.tableTaxedAmount.TaxedAmount_TextColumn),String)
                Catch e As Global.System.InvalidCastException
                    ' Same translation as Currency: a DBNull read becomes StrongTypingException
                    ' naming TaxedAmount_Text.
                    Throw New Global.System.Data.StrongTypingException("The value for column 'TaxedAmount_Text' in table 'TaxedAmount' is DBNull.", e)
                End Try
            End Get
            Set
                ' Any string is accepted here; no check is made that it holds a number.
                Me(Me.tableTaxedAmount.TaxedAmount_TextColumn) = value
            End Set
        End Property
        
        ''' <summary>
        ''' An Integer column read the same way: CType of DBNull.Value to Integer raises
        ''' InvalidCastException, caught and rethrown as StrongTypingException, so an unset Item_Id
        ''' never reads as 0.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property Item_Id() As Integer
            Get
                Try 
                    Return CType(Me(Me.tableTaxedAmount.Item_IdColumn),Integer)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'Item_Id' in table 'TaxedAmount' is DBNull.", e)
                End Try
            End Get
            Set
                ' An Integer cannot hold DBNull, so this setter cannot clear the column; assigning
                ' Nothing in VB stores 0. To make the column null again, write DBNull.Value
                ' through the row indexer.
                Me(Me.tableTaxedAmount.Item_IdColumn) = value
            End Set
        End Property
    End Class
    
    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "2.0.0.0")>  _
    Partial Public Class AmountRow
        Inherits Global.System.Data.DataRow
        
        ''' <summary>
        ''' The typed AmountDataTable this row belongs to, set by the constructor and used by every
        ''' property to reach its columns.
        ''' </summary>
        Private tableAmount As AmountDataTable
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            ' The base constructor attaches the row to its table before the cast below can read
            ' Me.Table.
            MyBase.New(rb)
            ' Throws InvalidCastException if the builder belongs to a table that is not an
            ' AmountDataTable.
            Me.tableAmount = CType(Me.Table,AmountDataTable)
        End Sub
        
        ''' <summary>
        ''' Reads the Currency column of this AmountRow's own table, not the same-named column of
        ''' TaxedAmount or TotalGrossAmount; a DBNull value raises StrongTypingException naming
        ''' table 'Amount'.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property Currency() As String
            Get
                Try 
                    Return CType(Me(Me.tableAmount.CurrencyColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'Currency' in table 'Amount' is DBNull.", e)
                End Try
            End Get
            Set
                ' Stored as given; nothing here checks the code against a list of currencies.
                Me(Me.tableAmount.CurrencyColumn) = value
            End Set
        End Property
        
        ''' <summary>
        ''' Text column read under the DBNull rule above; the getter returns the stored string
        ''' unchanged, with no conversion to a number.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property Amount_Text() As String
            Get
                Try 
                    Return CType(Me(Me.tableAmount.Amount_TextColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'Amount_Text' in table 'Amount' is DBNull.", e)
                End Try
            End Get
            Set
                ' Any string the column accepts is stored; the format of the amount is up to the
                ' caller.
                Me(Me.tableAmount.Amount_TextColumn) = value
            End Set
        End Property
        
        ''' <summary>
        ''' Same column name as in TaxedAmountRow, but read from this table's own Item_IdColumn; an
        ''' unset value raises StrongTypingException rather than reading as 0.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property Item_Id() As Integer
            Get
                Try 
                    Return CType(Me(Me.tableAmount.Item_IdColumn),Integer)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'Item_Id' in table 'Amount' is DBNull.", e)
                End Try
            End Get
            Set
                ' Assigning Nothing stores 0, since the parameter is an Integer; DBNull can be
                ' written only through the indexer.
                Me(Me.tableAmount.Item_IdColumn) = value
            End Set
        End Property
    End Class
    
    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "2.0.0.0")>  _
    Partial Public Class TotalGrossAmountRow
        Inherits Global.System.Data.DataRow
        
        ''' <summary>
        ''' The typed TotalGrossAmountDataTable, cached by the constructor; unlike TaxedAmountRow
        ''' and AmountRow, this row class has no Item_Id property.
        ''' </summary>
        Private tableTotalGrossAmount As TotalGrossAmountDataTable
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            ' The base constructor must run first so Me.Table is set before the cast below.
            MyBase.New(rb)
            ' Fails with InvalidCastException if the row was built for another table type.
            Me.tableTotalGrossAmount = CType(Me.Table,TotalGrossAmountDataTable)
        End Sub
        
        ''' <summary>
        ''' Reads this table's Currency column; on DBNull the getter raises StrongTypingException
        ''' naming table 'TotalGrossAmount'.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property Currency() As String
            Get
                Try 
                    Return CType(Me(Me.tableTotalGrossAmount.CurrencyColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'Currency' in table 'TotalGrossAmount' is DBNull.", e)
                End Try
            End Get
            Set
                ' Written through the indexer, so the column's own constraints apply at this
                ' point.
                Me(Me.tableTotalGrossAmount.CurrencyColumn) = value
            End Set
        End Property
        
        ''' <summary>
        ''' Returns the stored text as is; no numeric conversion or rounding is done here.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property TotalGrossAmount_Text() As String
            Get
                Try 
                    Return CType(Me(Me.tableTotalGrossAmount.TotalGrossAmount_TextColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'TotalGrossAmount_Text' in table 'TotalGrossAmount' is DBNull.", e)
                End Try
            End Get
            Set
                ' Stores the string unchanged; the caller decides its format.
                Me(Me.tableTotalGrossAmount.TotalGrossAmount_TextColumn) = value
            End Set
        End Property
    End Class
    
    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "2.0.0.0")>  _
    Partial Public Class PaymentMethodRow
        Inherits Global.System.Data.DataRow
        
        ''' <summary>
        ''' The typed PaymentMethodDataTable this row belongs to, used by both properties below.
        ''' </summary>
        Private tablePaymentMethod As PaymentMethodDataTable
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            ' Attaches the row to its table so the cast on the next line has a table to read.
            MyBase.New(rb)
            ' Throws InvalidCastException for a builder of any other table type.
            Me.tablePaymentMethod = CType(Me.Table,PaymentMethodDataTable)
        End Sub
        
        ''' <summary>
        ''' A DBNull comment raises StrongTypingException naming table 'PaymentMethod' instead of
        ''' returning an empty string.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property Comment() As String
            Get
                Try 
                    Return CType(Me(Me.tablePaymentMethod.CommentColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'Comment' in table 'PaymentMethod' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tablePaymentMethod.CommentColumn) = value
            End Set
        End Property
        
        ''' <summary>
        ''' Unlike every other getter in this row, this one has no Try block: a DBNull value
        ''' surfaces as a plain InvalidCastException, so code that catches StrongTypingException
        ''' around these properties will not catch a failure here.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property PaymentMethod_Id() As Integer
            Get
                ' CType converts the boxed column value to Integer; a value of another numeric
                ' type stored in the column is converted by VB's rules rather than rejected.
                Return CType(Me(Me.tablePaymentMethod.PaymentMethod_IdColumn),Integer)
            End Get
            Set
                ' Nothing assigned here stores 0, because the parameter is an Integer.
                Me(Me.tablePaymentMethod.PaymentMethod_IdColumn) = value
            End Set
        End Property
    End Class
    
    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "2.0.0.0")>  _
    Partial Public Class BeneficiaryAccountRow
        Inherits Global.System.Data.DataRow
        
        ''' <summary>
        ''' The typed BeneficiaryAccountDataTable this row belongs to, shared by the five properties
        ''' below.
        ''' </summary>
        Private tableBeneficiaryAccount As BeneficiaryAccountDataTable
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            ' The base constructor links the row to its table; it must precede the cast.
            MyBase.New(rb)
            ' Fails with InvalidCastException if the builder's table is not a
            ' BeneficiaryAccountDataTable.
            Me.tableBeneficiaryAccount = CType(Me.Table,BeneficiaryAccountDataTable)
        End Sub
        
        ''' <summary>
        ''' A DBNull bank name raises StrongTypingException naming 'BankName' and table
        ''' 'BeneficiaryAccount'.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property BankName() As String
            Get
                Try 
                    Return CType(Me(Me.tableBeneficiaryAccount.BankNameColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'BankName' in table 'BeneficiaryAccount' is DBNull.", e)
                End Try
            End Get
            Set
                ' Stored as given through the indexer.
                Me(Me.tableBeneficiaryAccount.BankNameColumn) = value
            End Set
        End Property
        
        ''' <summary>
        ''' Read as plain text; nothing here checks its length or characters.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property BIC() As String
            Get
                Try 
                    Return CType(Me(Me.tableBeneficiaryAccount.BICColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'BIC' in table 'BeneficiaryAccount' is DBNull.", e)
                End Try
            End Get
            Set
                ' Any string the column accepts is stored; format checks, if any, belong to the
                ' caller.
                Me(Me.tableBeneficiaryAccount.BICColumn) = value
            End Set
        End Property
        
        ''' <summary>
        ''' Returned exactly as stored; no spaces are removed and no checksum is tested.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property IBAN() As String
            Get
                Try 
                    Return CType(Me(Me.tableBeneficiaryAccount.IBANColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'IBAN' in table 'BeneficiaryAccount' is DBNull.", e)
                End Try
            End Get
            Set
                ' Stored unchanged, so a value with embedded spaces keeps them.
                Me(Me.tableBeneficiaryAccount.IBANColumn) = value
            End Set
        End Property
        
        ''' <summary>
        ''' This table's own Currency column; a DBNull value raises StrongTypingException rather
        ''' than returning Nothing.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property Currency() As String
            Get
                Try 
                    Return CType(Me(Me.tableBeneficiaryAccount.CurrencyColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'Currency' in table 'BeneficiaryAccount' is DBNull.", e)
                End Try
            End Get
            Set
                ' Written through the indexer; the column's type and constraints apply here.
                Me(Me.tableBeneficiaryAccount.CurrencyColumn) = value
            End Set
        End Property
        
        ''' <summary>
        ''' Same column name as PaymentMethodRow's PaymentMethod_Id, but this getter does wrap a
        ''' DBNull read in StrongTypingException, so the two same-named properties fail differently
        ''' on a null value.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property PaymentMethod_Id() As Integer
            Get
                Try 
                    Return CType(Me(Me.tableBeneficiaryAccount.PaymentMethod_IdColumn),Integer)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'PaymentMethod_Id' in table 'BeneficiaryAccount' is DBNull.", e)
                End Try
            End Get
            Set
                ' Integer parameter: Nothing stores 0, and DBNull must go through the indexer.
                Me(Me.tableBeneficiaryAccount.PaymentMethod_IdColumn) = value
            End Set
        End Property
    End Class
    
    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "2.0.0.0")>  _
    Partial Public Class PaymentConditionsRow
        Inherits Global.System.Data.DataRow
        
        ''' <summary>
        ''' The typed PaymentConditionsDataTable, cached once by the constructor.
        ''' </summary>
        Private tablePaymentConditions As PaymentConditionsDataTable
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            ' The row must be attached to its table before Me.Table can be cast below.
            MyBase.New(rb)
            ' InvalidCastException here means the builder came from another table type.
            Me.tablePaymentConditions = CType(Me.Table,PaymentConditionsDataTable)
        End Sub
        
        ''' <summary>
        ''' The due date is a String column, so no date parsing happens here; the text comes back as
        ''' stored, and ordering or comparing two due dates as strings follows character order, not
        ''' calendar order.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property DueDate() As String
            Get
                Try 
                    Return CType(Me(Me.tablePaymentConditions.DueDateColumn),String)
                Catch e As Global.System.InvalidCastException
                    ' A DBNull due date raises StrongTypingException instead of returning Nothing.
                    Throw New Global.System.Data.StrongTypingException("The value for column 'DueDate' in table 'PaymentConditions' is DBNull.", e)
                End Try
            End Get
            Set
                ' Any string is accepted; no check is made that it holds a valid date.
                Me(Me.tablePaymentConditions.DueDateColumn) = value
            End Set
        End Property
    End Class
    
    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "2.0.0.0")>  _
    Partial Public Class PresentationDetailsRow
        Inherits Global.System.Data.DataRow
        
        ''' <summary>
        ''' The typed PresentationDetailsDataTable this row belongs to.
        ''' </summary>
        Private tablePresentationDetails As PresentationDetailsDataTable
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            ' The base constructor sets the row's table, which the next line relies on.
            MyBase.New(rb)
            ' Throws InvalidCastException for a builder of any other table type.
            Me.tablePresentationDetails = CType(Me.Table,PresentationDetailsDataTable)
        End Sub
        
        ''' <summary>
        ''' A DBNull value raises StrongTypingException naming 'DeliveryDescription' and table
        ''' 'PresentationDetails'.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property DeliveryDescription() As String
            Get
                Try 
                    Return CType(Me(Me.tablePresentationDetails.DeliveryDescriptionColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'DeliveryDescription' in table 'PresentationDetails' is DBNull.", e)
                End Try
            End Get
            Set
                ' Stored unchanged through the indexer.
                Me(Me.tablePresentationDetails.DeliveryDescriptionColumn) = value
            End Set
        End Property
    End Class
    
    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "2.0.0.0")>  _
    Partial Public Class CustomRow
        Inherits Global.System.Data.DataRow
        
        ''' <summary>
        ''' The typed CustomDataTable this row belongs to; its only column exposed here is
        ''' Custom_Id.
        ''' </summary>
        Private tableCustom As CustomDataTable
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            ' Attaches the row to its table before the cast below reads Me.Table.
            MyBase.New(rb)
            ' Fails with InvalidCastException for a builder of another table type.
            Me.tableCustom = CType(Me.Table,CustomDataTable)
        End Sub
        
        ''' <summary>
        ''' No Try block here: reading a DBNull Custom_Id raises InvalidCastException directly, not
        ''' StrongTypingException.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property Custom_Id() As Integer
            Get
                Return CType(Me(Me.tableCustom.Custom_IdColumn),Integer)
            End Get
            Set
                ' Nothing stores 0 because the parameter is an Integer.
                Me(Me.tableCustom.Custom_IdColumn) = value
            End Set
        End Property
    End Class
    
    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "2.0.0.0")>  _
    Partial Public Class DescriptionRow
        Inherits Global.System.Data.DataRow
        
        ''' <summary>
        ''' The typed DescriptionDataTable this row belongs to, used by the three properties below.
        ''' </summary>
        Private tableDescription As DescriptionDataTable
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            ' The base constructor must link the row to its table before the cast.
            MyBase.New(rb)
            ' InvalidCastException here means the builder is not from a DescriptionDataTable.
            Me.tableDescription = CType(Me.Table,DescriptionDataTable)
        End Sub
        
        ''' <summary>
        ''' ID is a String column here, unlike the Integer Custom_Id below; a DBNull ID raises
        ''' StrongTypingException.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property ID() As String
            Get
                Try 
                    Return CType(Me(Me.tableDescription.IDColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'ID' in table 'Description' is DBNull.", e)
                End Try
            End Get
            Set
                ' Any string the column accepts is stored.
                Me(Me.tableDescription.IDColumn) = value
            End Set
        End Property
        
        ''' <summary>
        ''' A DBNull value raises StrongTypingException naming column 'Value' in table
        ''' 'Description'.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property Value() As String
            Get
                Try 
                    Return CType(Me(Me.tableDescription.ValueColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'Value' in table 'Description' is DBNull.", e)
                End Try
            End Get
            Set
                ' Inside this Set block, value is the setter's implicit parameter; being
                ' case-insensitive, VB lets it hide the property of the same name, so this line
                ' stores the incoming value rather than reading the property.
                Me(Me.tableDescription.ValueColumn) = value
            End Set
        End Property
        
        ''' <summary>
        ''' Same column name as CustomRow's Custom_Id, but this getter wraps a DBNull read in
        ''' StrongTypingException, while CustomRow's does not.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property Custom_Id() As Integer
            Get
                Try 
                    Return CType(Me(Me.tableDescription.Custom_IdColumn),Integer)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'Custom_Id' in table 'Description' is DBNull.", e)
                End Try
            End Get
            Set
                ' Integer parameter: Nothing stores 0; DBNull can be written only through the
                ' indexer.
                Me(Me.tableDescription.Custom_IdColumn) = value
            End Set
        End Property
    End Class
    
    '''<summary>
    '''Row event argument class
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "2.0.0.0")>  _
    Public Class AddressRowChangeEvent
        Inherits Global.System.EventArgs
        
        ''' <summary>
        ''' The row the event is about; DataRow is a class, so this holds a reference to the live
        ''' row, and a handler reading it later sees its current values, not a snapshot.
        ''' </summary>
        Private eventRow As AddressRow
        
        ''' <summary>
        ''' What happened to the row, as a DataRowAction value such as Add, Change, Delete or
        ''' Commit.
        ''' </summary>
        Private eventAction As Global.System.Data.DataRowAction
        
        ''' <summary>
        ''' Both values are set once here; the class has only read-only properties, so the argument
        ''' cannot be changed after it is built.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub New(ByVal row As AddressRow, ByVal action As Global.System.Data.DataRowAction)
            MyBase.New
            Me.eventRow = row
            Me.eventAction = action
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property Row() As AddressRow
            Get
                ' Returns the same row object the event was raised for; changes a handler makes
                ' through it change the row in its table.
                Return Me.eventRow
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                ' Handlers branch on this value to tell, for example, an added row from a deleted
                ' one.
                Return Me.eventAction
            End Get
        End Property
    End Class
    
    '''<summary>
    '''Row event argument class
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "2.0.0.0")>  _
    Public Class InvoiceHeaderRowChangeEvent
        Inherits Global.System.EventArgs
        
        ''' <summary>
        ''' Reference to the InvoiceHeaderRow the event concerns; not a copy.
        ''' </summary>
        Private eventRow As InvoiceHeaderRow
        
        ''' <summary>
        ''' The kind of change, as a DataRowAction value.
        ''' </summary>
        Private eventAction As Global.System.Data.DataRowAction
        
        ''' <summary>
        ''' Fields are set only here, so the event argument stays unchanged while handlers run.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub New(ByVal row As InvoiceHeaderRow, ByVal action As Global.System.Data.DataRowAction)
            MyBase.New
            Me.eventRow = row
            Me.eventAction = action
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property Row() As InvoiceHeaderRow
            Get
                ' If the row's state is Deleted when a handler reads it, its typed properties
                ' raise the framework's deleted-row exception, not StrongTypingException.
                Return Me.eventRow
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class
    
    '''<summary>
    '''Row event argument class
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "2.0.0.0")>  _
    Public Class DeliveryRowChangeEvent
        Inherits Global.System.EventArgs
        
        ''' <summary>
        ''' Reference to the DeliveryRow the event concerns.
        ''' </summary>
        Private eventRow As DeliveryRow
        
        ''' <summary>
        ''' The DataRowAction that describes the change.
        ''' </summary>
        Private eventAction As Global.System.Data.DataRowAction
        
        ''' <summary>
        ''' Stores both values once; later reads return exactly what was passed here.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub New(ByVal row As DeliveryRow, ByVal action As Global.System.Data.DataRowAction)
            MyBase.New
            Me.eventRow = row
            Me.eventAction = action
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property Row() As DeliveryRow
            Get
                Return Me.eventRow
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class
    
    '''<summary>
    '''Row event argument class
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "2.0.0.0")>  _
    Public Class BillerRowChangeEvent
        Inherits Global.System.EventArgs
        
        ''' <summary>
        ''' Reference to the BillerRow the event concerns.
        ''' </summary>
        Private eventRow As BillerRow
        
        Private eventAction As Global.System.Data.DataRowAction
        
        ''' <summary>
        ''' The row and action are fixed at construction; no setter exists for either.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub New(ByVal row As BillerRow, ByVal action As Global.System.Data.DataRowAction)
            MyBase.New
            Me.eventRow = row
            Me.eventAction = action
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property Row() As BillerRow
            Get
                Return Me.eventRow
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class
    
    '''<summary>
    '''Row event argument class
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "2.0.0.0")>  _
    Public Class RecipientRowChangeEvent
        Inherits Global.System.EventArgs
        
        ''' <summary>
        ''' Reference to the RecipientRow the event concerns.
        ''' </summary>
        Private eventRow As RecipientRow
        
        Private eventAction As Global.System.Data.DataRowAction
        
        ''' <summary>
        ''' The event argument keeps the row and action passed here and exposes them read-only.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub New(ByVal row As RecipientRow, ByVal action As Global.System.Data.DataRowAction)
            MyBase.New
            Me.eventRow = row
            Me.eventAction = action
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property Row() As RecipientRow
            Get
                Return Me.eventRow
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class
    
    '''<summary>
    '''Row event argument class
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "2.0.0.0")>  _
    Public Class DetailsRowChangeEvent
        Inherits Global.System.EventArgs
        
        ''' <summary>
        ''' Reference to the DetailsRow the event concerns.
        ''' </summary>
        Private eventRow As DetailsRow
        
        Private eventAction As Global.System.Data.DataRowAction
        
        ''' <summary>
        ''' Stores the row and action once; handlers cannot replace either.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub New(ByVal row As DetailsRow, ByVal action As Global.System.Data.DataRowAction)
            MyBase.New
            Me.eventRow = row
            Me.eventAction = action
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property Row() As DetailsRow
            Get
                Return Me.eventRow
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class
    
    '''<summary>
    '''Row event argument class
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "2.0.0.0")>  _
    Public Class ItemListRowChangeEvent
        Inherits Global.System.EventArgs
        
        ''' <summary>
        ''' Reference to the ItemListRow the event concerns.
        ''' </summary>
        Private eventRow As ItemListRow
        
        Private eventAction As Global.System.Data.DataRowAction
        
        ''' <summary>
        ''' Both fields are set here and nowhere else.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub New(ByVal row As ItemListRow, ByVal action As Global.System.Data.DataRowAction)
            MyBase.New
            Me.eventRow = row
            Me.eventAction = action
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property Row() As ItemListRow
            Get
                Return Me.eventRow
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class
    
    '''<summary>
    '''Row event argument class
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "2.0.0.0")>  _
    Public Class ListLineItemRowChangeEvent
        Inherits Global.System.EventArgs
        
        ''' <summary>
        ''' Reference to the ListLineItemRow the event concerns.
        ''' </summary>
        Private eventRow As ListLineItemRow
        
        Private eventAction As Global.System.Data.DataRowAction
        
        ''' <summary>
        ''' Row and action are fixed for the life of this argument.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub New(ByVal row As ListLineItemRow, ByVal action As Global.System.Data.DataRowAction)
            MyBase.New
            Me.eventRow = row
            Me.eventAction = action
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property Row() As ListLineItemRow
            Get
                Return Me.eventRow
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class
    
    '''<summary>
    '''Row event argument class
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "2.0.0.0")>  _
    Public Class ListElementRowChangeEvent
        Inherits Global.System.EventArgs
        
        ''' <summary>
        ''' Reference to the ListElementRow the event concerns.
        ''' </summary>
        Private eventRow As ListElementRow
        
        Private eventAction As Global.System.Data.DataRowAction
        
        ''' <summary>
        ''' Stores the row and action passed in; nothing here checks the row for Nothing.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub New(ByVal row As ListElementRow, ByVal action As Global.System.Data.DataRowAction)
            MyBase.New
            Me.eventRow = row
            Me.eventAction = action
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property Row() As ListElementRow
            Get
                Return Me.eventRow
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class
    
    '''<summary>
    '''Row event argument class
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "2.0.0.0")>  _
    Public Class TaxRowChangeEvent
        Inherits Global.System.EventArgs
        
        ''' <summary>
        ''' Reference to the TaxRow the event concerns.
        ''' </summary>
        Private eventRow As TaxRow
        
        Private eventAction As Global.System.Data.DataRowAction
        
        ''' <summary>
        ''' The argument keeps the row and action unchanged after this constructor.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub New(ByVal row As TaxRow, ByVal action As Global.System.Data.DataRowAction)
            MyBase.New
            Me.eventRow = row
            Me.eventAction = action
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property Row() As TaxRow
            Get
                Return Me.eventRow
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class
    
    '''<summary>
    '''Row event argument class
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "2.0.0.0")>  _
    Public Class VATRowChangeEvent
        Inherits Global.System.EventArgs
        
        ''' <summary>
        ''' Reference to the VATRow the event concerns.
        ''' </summary>
        Private eventRow As VATRow
        
        Private eventAction As Global.System.Data.DataRowAction
        
        ''' <summary>
        ''' Row and action are set once and exposed read-only.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub New(ByVal row As VATRow, ByVal action As Global.System.Data.DataRowAction)
            MyBase.New
            Me.eventRow = row
            Me.eventAction = action
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property Row() As VATRow
            Get
                Return Me.eventRow
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class
    
    '''<summary>
    '''Row event argument class
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "2.0.0.0")>  _
    Public Class ItemRowChangeEvent
        Inherits Global.System.EventArgs
        
        ''' <summary>
        ''' Reference to the ItemRow the event concerns.
        ''' </summary>
        Private eventRow As ItemRow
        
        Private eventAction As Global.System.Data.DataRowAction
        
        ''' <summary>
        ''' Both values are stored here only; the properties below just return them.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub New(ByVal row As ItemRow, ByVal action As Global.System.Data.DataRowAction)
            MyBase.New
            Me.eventRow = row
            Me.eventAction = action
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property Row() As ItemRow
            Get
                Return Me.eventRow
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class
    
    '''<summary>
    '''Row event argument class
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "2.0.0.0")>  _
    Public Class TaxedAmountRowChangeEvent
        Inherits Global.System.EventArgs
        
        ''' <summary>
        ''' Reference to the TaxedAmountRow the event concerns, so a handler can read its Currency,
        ''' TaxedAmount_Text and Item_Id directly.
        ''' </summary>
        Private eventRow As TaxedAmountRow
        
        Private eventAction As Global.System.Data.DataRowAction
        
        ''' <summary>
        ''' Row and action are fixed here for all handlers of the event.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub New(ByVal row As TaxedAmountRow, ByVal action As Global.System.Data.DataRowAction)
            MyBase.New
            Me.eventRow = row
            Me.eventAction = action
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property Row() As TaxedAmountRow
            Get
                ' Reading this row's Currency or amount text in a handler follows the DBNull rule
                ' of TaxedAmountRow: an unset column raises StrongTypingException.
                Return Me.eventRow
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class
    
    '''<summary>
    '''Row event argument class
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "2.0.0.0")>  _
    Public Class AmountRowChangeEvent
        Inherits Global.System.EventArgs
        
        ''' <summary>
        ''' Reference to the AmountRow the event concerns.
        ''' </summary>
        Private eventRow As AmountRow
        
        Private eventAction As Global.System.Data.DataRowAction
        
        ''' <summary>
        ''' Stores the row and action once; there are no setters.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub New(ByVal row As AmountRow, ByVal action As Global.System.Data.DataRowAction)
            MyBase.New
            Me.eventRow = row
            Me.eventAction = action
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property Row() As AmountRow
            Get
                ' A handler reading Item_Id from this row gets StrongTypingException if the column
                ' is null, not 0.
                Return Me.eventRow
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class
    
    '''<summary>
    '''Row event argument class
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "2.0.0.0")>  _
    Public Class TotalGrossAmountRowChangeEvent
        Inherits Global.System.EventArgs
        
        ''' <summary>
        ''' Reference to the TotalGrossAmountRow the event concerns; that row has no Item_Id.
        ''' </summary>
        Private eventRow As TotalGrossAmountRow
        
        Private eventAction As Global.System.Data.DataRowAction
        
        ''' <summary>
        ''' Both values are set here and kept unchanged.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub New(ByVal row As TotalGrossAmountRow, ByVal action As Global.System.Data.DataRowAction)
            MyBase.New
            Me.eventRow = row
            Me.eventAction = action
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property Row() As TotalGrossAmountRow
            Get
                Return Me.eventRow
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class
    
    '''<summary>
    '''Row event argument class
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "2.0.0.0")>  _
    Public Class PaymentMethodRowChangeEvent
        Inherits Global.System.EventArgs
        
        ''' <summary>
        ''' Reference to the PaymentMethodRow the event concerns.
        ''' </summary>
        Private eventRow As PaymentMethodRow
        
        Private eventAction As Global.System.Data.DataRowAction
        
        ''' <summary>
        ''' Row and action are stored once and exposed read-only.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub New(ByVal row As PaymentMethodRow, ByVal action As Global.System.Data.DataRowAction)
            MyBase.New
            Me.eventRow = row
            Me.eventAction = action
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property Row() As PaymentMethodRow
            Get
                ' Handlers reading PaymentMethod_Id from this row should expect
                ' InvalidCastException on a null value, since that getter does not translate it.
                Return Me.eventRow
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class
    
    '''<summary>
    '''Row event argument class
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "2.0.0.0")>  _
    Public Class BeneficiaryAccountRowChangeEvent
        Inherits Global.System.EventArgs
        
        ''' <summary>
        ''' Reference to the BeneficiaryAccountRow the event concerns.
        ''' </summary>
        Private eventRow As BeneficiaryAccountRow
        
        Private eventAction As Global.System.Data.DataRowAction
        
        ''' <summary>
        ''' The row and action passed here are what every handler sees.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub New(ByVal row As BeneficiaryAccountRow, ByVal action As Global.System.Data.DataRowAction)
            MyBase.New
            Me.eventRow = row
            Me.eventAction = action
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property Row() As BeneficiaryAccountRow
            Get
                Return Me.eventRow
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class
    
    '''<summary>
    '''Row event argument class
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "2.0.0.0")>  _
    Public Class PaymentConditionsRowChangeEvent
        Inherits Global.System.EventArgs
        
        ''' <summary>
        ''' Reference to the PaymentConditionsRow the event concerns; its DueDate is text.
        ''' </summary>
        Private eventRow As PaymentConditionsRow
        
        Private eventAction As Global.System.Data.DataRowAction
        
        ''' <summary>
        ''' Stores row and action once; neither can be replaced later.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub New(ByVal row As PaymentConditionsRow, ByVal action As Global.System.Data.DataRowAction)
            MyBase.New
            Me.eventRow = row
            Me.eventAction = action
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property Row() As PaymentConditionsRow
            Get
                Return Me.eventRow
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class
    
    '''<summary>
    '''Row event argument class
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "2.0.0.0")>  _
    Public Class PresentationDetailsRowChangeEvent
        Inherits Global.System.EventArgs
        
        ''' <summary>
        ''' Reference to the PresentationDetailsRow the event concerns.
        ''' </summary>
        Private eventRow As PresentationDetailsRow
        
        Private eventAction As Global.System.Data.DataRowAction
        
        ''' <summary>
        ''' Row and action are fixed at construction.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub New(ByVal row As PresentationDetailsRow, ByVal action As Global.System.Data.DataRowAction)
            MyBase.New
            Me.eventRow = row
            Me.eventAction = action
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property Row() As PresentationDetailsRow
            Get
                Return Me.eventRow
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class
    
    '''<summary>
    '''Row event argument class
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "2.0.0.0")>  _
    Public Class CustomRowChangeEvent
        Inherits Global.System.EventArgs
        
        ''' <summary>
        ''' Reference to the CustomRow the event concerns.
        ''' </summary>
        Private eventRow As CustomRow
        
        Private eventAction As Global.System.Data.DataRowAction
        
        ''' <summary>
        ''' Stores both values once; the properties below only return them.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub New(ByVal row As CustomRow, ByVal action As Global.System.Data.DataRowAction)
            MyBase.New
            Me.eventRow = row
            Me.eventAction = action
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property Row() As CustomRow
            Get
                ' Reading Custom_Id from this row raises InvalidCastException if the column is
                ' null, since CustomRow's getter has no Try block.
                Return Me.eventRow
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class
    
    '''<summary>
    '''Row event argument class
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "2.0.0.0")>  _
    Public Class DescriptionRowChangeEvent
        Inherits Global.System.EventArgs
        
        ''' <summary>
        ''' Reference to the DescriptionRow the event concerns.
        ''' </summary>
        Private eventRow As DescriptionRow
        
        Private eventAction As Global.System.Data.DataRowAction
        
        ''' <summary>
        ''' Row and action are set here and exposed only through read-only properties.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub New(ByVal row As DescriptionRow, ByVal action As Global.System.Data.DataRowAction)
            MyBase.New
            Me.eventRow = row
            Me.eventAction = action
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property Row() As DescriptionRow
            Get
                ' Unlike CustomRow's, this row's Custom_Id getter turns a null value into
                ' StrongTypingException.
                Return Me.eventRow
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class
    
End Class
