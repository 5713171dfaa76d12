Option Strict Off
Option Explicit On

'''<summary>
'''Row, RowChangeEvent and RowChangeEventHandler types of the SEPInvoiceDataSet typed DataSet, as the DataSet designer writes them.
'''</summary>
Partial Public Class SEPInvoiceDataSet
    Inherits Global.System.Data.DataSet
    
    ''' <summary>
    ''' Signature a handler of the top-level table's row events takes: sender is whoever raises the
    ''' event and e carries the SEPInvoiceDataSetRow together with the DataRowAction, as
    ''' SEPInvoiceDataSetRowChangeEvent below stores them.
    ''' </summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
    Public Delegate Sub SEPInvoiceDataSetRowChangeEventHandler(ByVal sender As Object, ByVal e As SEPInvoiceDataSetRowChangeEvent)
    
    ''' <summary>
    ''' Handler type for seller rows; a method attached with it receives a sellerRowChangeEvent, so
    ''' e.Row is already a sellerRow and needs no cast from DataRow.
    ''' </summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
    Public Delegate Sub sellerRowChangeEventHandler(ByVal sender As Object, ByVal e As sellerRowChangeEvent)
    
    ''' <summary>
    ''' Handler type for buyer rows, paired with buyerRowChangeEvent in the same way as the seller
    ''' handler above.
    ''' </summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
    Public Delegate Sub buyerRowChangeEventHandler(ByVal sender As Object, ByVal e As buyerRowChangeEvent)
    
    ''' <summary>
    ''' Handler type for goods rows; e.Row arrives as a goodsRow with its amount, vatAmount and
    ''' totalAmount properties reachable directly.
    ''' </summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
    Public Delegate Sub goodsRowChangeEventHandler(ByVal sender As Object, ByVal e As goodsRowChangeEvent)
    
    ''' <summary>
    ''' The table is named "row", so its row class is rowRow and its handler
    ''' rowRowChangeEventHandler; the doubled word is the table name followed by the Row suffix, not
    ''' two different things.
    ''' </summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
    Public Delegate Sub rowRowChangeEventHandler(ByVal sender As Object, ByVal e As rowRowChangeEvent)
    
    ''' <summary>
    ''' Handler type for customFields rows, paired with customFieldsRowChangeEvent.
    ''' </summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
    Public Delegate Sub customFieldsRowChangeEventHandler(ByVal sender As Object, ByVal e As customFieldsRowChangeEvent)
    
    ''' <summary>
    ''' Handler type for field rows; e.Row exposes the id and value pair of one field.
    ''' </summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
    Public Delegate Sub fieldRowChangeEventHandler(ByVal sender As Object, ByVal e As fieldRowChangeEvent)
    
    ''' <summary>
    ''' Handler type for details rows, paired with detailsRowChangeEvent.
    ''' </summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
    Public Delegate Sub detailsRowChangeEventHandler(ByVal sender As Object, ByVal e As detailsRowChangeEvent)
    
    ''' <summary>
    ''' Handler type for additional rows, whose contacts and presentation rows point back to them
    ''' through additional_Id.
    ''' </summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
    Public Delegate Sub additionalRowChangeEventHandler(ByVal sender As Object, ByVal e As additionalRowChangeEvent)
    
    ''' <summary>
    ''' Handler type for contacts rows, paired with contactsRowChangeEvent.
    ''' </summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
    Public Delegate Sub contactsRowChangeEventHandler(ByVal sender As Object, ByVal e As contactsRowChangeEvent)
    
    ''' <summary>
    ''' Handler type for presentation rows, the last of the eleven row tables listed here.
    ''' </summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
    Public Delegate Sub presentationRowChangeEventHandler(ByVal sender As Object, ByVal e As presentationRowChangeEvent)
    
    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Partial Public Class SEPInvoiceDataSetRow
        Inherits Global.System.Data.DataRow
        
        ''' <summary>
        ''' Typed reference to the owning table, cast once in the constructor so that every property
        ''' below reaches its DataColumn (formatVersionColumn, numberColumn and so on) without
        ''' casting Me.Table on each access.
        ''' </summary>
        Private tableSEPInvoiceDataSet As SEPInvoiceDataSetDataTable
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            ' The base constructor ties the row to the table the builder belongs to; Me.Table only
            ' has a value after this call, so the cast on the next line has to follow it.
            MyBase.New(rb)
            ' CType throws InvalidCastException if the builder's table is not a
            ' SEPInvoiceDataSetDataTable, so a row of this class can exist only inside that table.
            Me.tableSEPInvoiceDataSet = CType(Me.Table,SEPInvoiceDataSetDataTable)
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property formatVersion() As String
            Get
                ' This getter has no Try, so a DBNull cell fails with a plain InvalidCastException
                ' instead of the StrongTypingException the nullable columns give; a row must have
                ' formatVersion filled before it is read.
                Return CType(Me(Me.tableSEPInvoiceDataSet.formatVersionColumn),String)
            End Get
            Set
                ' Assigning through the column indexer raises the table's ColumnChanging and
                ' ColumnChanged events and makes the DataRow check the value against the column's
                ' type, so a change can be vetoed or rejected there.
                Me(Me.tableSEPInvoiceDataSet.formatVersionColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property number() As String
            Get
                ' Read through the indexer's default version: while the row is in an edit started
                ' with BeginEdit it returns the proposed value, otherwise the current one; a
                ' Deleted row throws DeletedRowInaccessibleException.
                Return CType(Me(Me.tableSEPInvoiceDataSet.numberColumn),String)
            End Get
            Set
                ' The number is kept as a String here, unlike rowRow.number, which the line table
                ' reads as an Integer.
                Me(Me.tableSEPInvoiceDataSet.numberColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property issueDate() As Date
            Get
                ' CType unboxes the stored date; the column is read with no DBNull translation, so
                ' an empty issueDate surfaces as InvalidCastException.
                Return CType(Me(Me.tableSEPInvoiceDataSet.issueDateColumn),Date)
            End Get
            Set
                ' The Date is boxed into the cell as passed; no part of it, such as the time of
                ' day, is trimmed here.
                Me(Me.tableSEPInvoiceDataSet.issueDateColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property type() As String
            Get
                ' Read without the Try wrapper, like the other required columns of this table
                ' (formatVersion, number, issueDate).
                Return CType(Me(Me.tableSEPInvoiceDataSet.typeColumn),String)
            End Get
            Set
                ' Any string is accepted here; whatever values the type column allows are not
                ' checked by this setter.
                Me(Me.tableSEPInvoiceDataSet.typeColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property toInvoiceNum() As String
            Get
                ' Nullable column: the Try turns the failed cast of an empty cell into a
                ' StrongTypingException that names the column.
                Try 
                    Return CType(Me(Me.tableSEPInvoiceDataSet.toInvoiceNumColumn),String)
                Catch e As Global.System.InvalidCastException
                    ' Example: a row whose toInvoiceNum cell is DBNull throws "The value for
                    ' column 'toInvoiceNum' in table 'SEPInvoiceDataSet' is DBNull." with the
                    ' original cast exception kept as InnerException; any other
                    ' InvalidCastException from the cast gets the same text.
                    Throw New Global.System.Data.StrongTypingException("The value for column 'toInvoiceNum' in table 'SEPInvoiceDataSet' is DBNull.", e)
                End Try
            End Get
            Set
                ' Assigning a string fills the optional column; reading an empty one goes through
                ' the exception path above, so callers that may meet DBNull have to test the cell
                ' first.
                Me(Me.tableSEPInvoiceDataSet.toInvoiceNumColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property toInvoiceDate() As Date
            Get
                Try 
                    ' The optional date is read the same way as toInvoiceNum: a successful cast
                    ' returns the Date, and only the cast failure is caught.
                    Return CType(Me(Me.tableSEPInvoiceDataSet.toInvoiceDateColumn),Date)
                Catch e As Global.System.InvalidCastException
                    ' The message names the column and the table, so a StrongTypingException
                    ' caught higher up still shows which date was missing.
                    Throw New Global.System.Data.StrongTypingException("The value for column 'toInvoiceDate' in table 'SEPInvoiceDataSet' is DBNull.", e)
                End Try
            End Get
            Set
                ' Stores the Date boxed; there is no typed way in this class to set the column
                ' back to DBNull, so that has to go through the indexer directly.
                Me(Me.tableSEPInvoiceDataSet.toInvoiceDateColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property eventDate() As Date
            Get
                Try 
                    ' eventDate is optional like toInvoiceDate and read through the same
                    ' cast-or-StrongTypingException path.
                    Return CType(Me(Me.tableSEPInvoiceDataSet.eventDateColumn),Date)
                Catch e As Global.System.InvalidCastException
                    ' InnerException keeps the InvalidCastException the cast raised, so the
                    ' original failure is still visible when this is logged.
                    Throw New Global.System.Data.StrongTypingException("The value for column 'eventDate' in table 'SEPInvoiceDataSet' is DBNull.", e)
                End Try
            End Get
            Set
                ' Each assignment passes through the DataRow indexer, so handlers of the table's
                ' column events see the new eventDate before it is stored.
                Me(Me.tableSEPInvoiceDataSet.eventDateColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property comment() As String
            Get
                Try 
                    ' The free-text comment is optional; its getter throws on DBNull instead of
                    ' returning an empty string.
                    Return CType(Me(Me.tableSEPInvoiceDataSet.commentColumn),String)
                Catch e As Global.System.InvalidCastException
                    ' Callers that print the comment must check for DBNull first, since this
                    ' exception replaces any default value.
                    Throw New Global.System.Data.StrongTypingException("The value for column 'comment' in table 'SEPInvoiceDataSet' is DBNull.", e)
                End Try
            End Get
            Set
                ' Any length of string is handed to the column; a MaxLength set on the column, if
                ' any, is enforced by the DataRow, not here.
                Me(Me.tableSEPInvoiceDataSet.commentColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property SEPInvoiceDataSet_Id() As Integer
            Get
                ' Integer key of the top-level row, read with no DBNull translation; the child
                ' tables' rows carry a column of the same name, read through their own
                ' SEPInvoiceDataSet_Id properties.
                Return CType(Me(Me.tableSEPInvoiceDataSet.SEPInvoiceDataSet_IdColumn),Integer)
            End Get
            Set
                ' Changing the key here changes only this row; child rows keep whatever value
                ' their own SEPInvoiceDataSet_Id cells hold unless that column is updated as well.
                Me(Me.tableSEPInvoiceDataSet.SEPInvoiceDataSet_IdColumn) = value
            End Set
        End Property
    End Class
    
    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Partial Public Class sellerRow
        Inherits Global.System.Data.DataRow
        
        ''' <summary>
        ''' Typed handle on the seller table, filled once by the constructor and read by every
        ''' property of the row.
        ''' </summary>
        Private tableseller As sellerDataTable
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            ' Attaches the row to its table through the builder; the table must exist before the
            ' cast that follows.
            MyBase.New(rb)
            ' The cast succeeds only when the builder belongs to a sellerDataTable; any other
            ' table raises InvalidCastException here.
            Me.tableseller = CType(Me.Table,sellerDataTable)
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property id() As String
            Get
                ' id is read as a String with no DBNull handling, so it is one of the seller
                ' columns that must be filled.
                Return CType(Me(Me.tableseller.idColumn),String)
            End Get
            Set
                ' Stores the identifier text as given; no format is checked by this setter.
                Me(Me.tableseller.idColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property vatUIC() As String
            Get
                Try 
                    ' vatUIC is optional: an empty cell reaches the Catch below instead of
                    ' returning an empty string.
                    Return CType(Me(Me.tableseller.vatUICColumn),String)
                Catch e As Global.System.InvalidCastException
                    ' Rethrows as StrongTypingException naming table 'seller', so the same column
                    ' name on the buyer side gives a different, distinguishable message.
                    Throw New Global.System.Data.StrongTypingException("The value for column 'vatUIC' in table 'seller' is DBNull.", e)
                End Try
            End Get
            Set
                ' The value is written through the DataRow indexer like every setter in this
                ' class.
                Me(Me.tableseller.vatUICColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property name() As String
            Get
                ' name has no Try, so an empty seller name throws InvalidCastException on read.
                Return CType(Me(Me.tableseller.nameColumn),String)
            End Get
            Set
                ' Stores the seller name as a String; the column's own constraints are checked by
                ' the DataRow when the value is set.
                Me(Me.tableseller.nameColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property country() As String
            Get
                ' country is required in the same way as name, read with a plain cast.
                Return CType(Me(Me.tableseller.countryColumn),String)
            End Get
            Set
                ' Stores the country text unchanged.
                Me(Me.tableseller.countryColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property city() As String
            Get
                ' city is read with a plain cast; DBNull here raises InvalidCastException.
                Return CType(Me(Me.tableseller.cityColumn),String)
            End Get
            Set
                ' Stores the city text unchanged.
                Me(Me.tableseller.cityColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property address() As String
            Get
                ' address is the last of the required seller text columns read without
                ' translation.
                Return CType(Me(Me.tableseller.addressColumn),String)
            End Get
            Set
                ' Stores the address text unchanged.
                Me(Me.tableseller.addressColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property responsible() As String
            Get
                Try 
                    ' responsible is optional; reading an empty one raises StrongTypingException
                    ' rather than yielding Nothing.
                    Return CType(Me(Me.tableseller.responsibleColumn),String)
                Catch e As Global.System.InvalidCastException
                    ' The message names 'responsible' in table 'seller', and the cast failure
                    ' travels as its InnerException.
                    Throw New Global.System.Data.StrongTypingException("The value for column 'responsible' in table 'seller' is DBNull.", e)
                End Try
            End Get
            Set
                ' Filling the column makes later reads succeed through the Try without reaching
                ' the Catch.
                Me(Me.tableseller.responsibleColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property iban() As String
            Get
                Try 
                    ' iban is optional and read through the same guarded cast; the value is
                    ' returned as stored, with no check of its layout.
                    Return CType(Me(Me.tableseller.ibanColumn),String)
                Catch e As Global.System.InvalidCastException
                    ' Raised for an empty iban, so code that prints bank details has to test the
                    ' cell before reading it.
                    Throw New Global.System.Data.StrongTypingException("The value for column 'iban' in table 'seller' is DBNull.", e)
                End Try
            End Get
            Set
                ' Stores the text as given; spacing or letter case is not normalised here.
                Me(Me.tableseller.ibanColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property bic() As String
            Get
                Try 
                    ' bic is optional, read like iban.
                    Return CType(Me(Me.tableseller.bicColumn),String)
                Catch e As Global.System.InvalidCastException
                    ' Names the bic column so a missing code can be told apart from a missing
                    ' iban.
                    Throw New Global.System.Data.StrongTypingException("The value for column 'bic' in table 'seller' is DBNull.", e)
                End Try
            End Get
            Set
                ' Stores the text as given.
                Me(Me.tableseller.bicColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property bank() As String
            Get
                Try 
                    ' bank, the last of the three optional bank fields, which only the seller
                    ' table carries; buyerRow has no counterpart.
                    Return CType(Me(Me.tableseller.bankColumn),String)
                Catch e As Global.System.InvalidCastException
                    ' Same translation of the failed cast as for iban and bic.
                    Throw New Global.System.Data.StrongTypingException("The value for column 'bank' in table 'seller' is DBNull.", e)
                End Try
            End Get
            Set
                ' Stores the bank name as given.
                Me(Me.tableseller.bankColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property SEPInvoiceDataSet_Id() As Integer
            Get
                Try 
                    ' Unlike the top-level row's own key, the seller's SEPInvoiceDataSet_Id is
                    ' optional: an empty cell gives StrongTypingException instead of a plain cast
                    ' failure.
                    Return CType(Me(Me.tableseller.SEPInvoiceDataSet_IdColumn),Integer)
                Catch e As Global.System.InvalidCastException
                    ' Message for the seller's copy of the key, naming table 'seller'.
                    Throw New Global.System.Data.StrongTypingException("The value for column 'SEPInvoiceDataSet_Id' in table 'seller' is DBNull.", e)
                End Try
            End Get
            Set
                ' Writing the Integer here sets the value that matches the top-level row's
                ' SEPInvoiceDataSet_Id of the same number.
                Me(Me.tableseller.SEPInvoiceDataSet_IdColumn) = value
            End Set
        End Property
    End Class
    
    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Partial Public Class buyerRow
        Inherits Global.System.Data.DataRow
        
        ''' <summary>
        ''' Typed handle on the buyer table, used by each property below.
        ''' </summary>
        Private tablebuyer As buyerDataTable
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            ' Base constructor attaches the row to the builder's table before the cast on the next
            ' line reads Me.Table.
            MyBase.New(rb)
            ' Fails with InvalidCastException unless that table is a buyerDataTable.
            Me.tablebuyer = CType(Me.Table,buyerDataTable)
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property id() As String
            Get
                ' The buyer id is required: no Try, so DBNull fails with InvalidCastException.
                Return CType(Me(Me.tablebuyer.idColumn),String)
            End Get
            Set
                ' Stores the id text as given.
                Me(Me.tablebuyer.idColumn) = value
            End Set
        End Property
        
        ''' <summary>
        ''' Buyer columns mirror the seller's text columns, without the iban, bic and bank fields.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property vatUIC() As String
            Get
                Try 
                    ' vatUIC is optional for the buyer as for the seller.
                    Return CType(Me(Me.tablebuyer.vatUICColumn),String)
                Catch e As Global.System.InvalidCastException
                    ' Names table 'buyer', which separates this failure from the seller's vatUIC.
                    Throw New Global.System.Data.StrongTypingException("The value for column 'vatUIC' in table 'buyer' is DBNull.", e)
                End Try
            End Get
            Set
                ' Stores the number as given; no checksum or format is checked here.
                Me(Me.tablebuyer.vatUICColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property name() As String
            Get
                ' Buyer name, required and read with a plain cast.
                Return CType(Me(Me.tablebuyer.nameColumn),String)
            End Get
            Set
                ' Stores the name as given.
                Me(Me.tablebuyer.nameColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property country() As String
            Get
                ' country, required.
                Return CType(Me(Me.tablebuyer.countryColumn),String)
            End Get
            Set
                ' Stores the country text unchanged.
                Me(Me.tablebuyer.countryColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property city() As String
            Get
                ' city, required.
                Return CType(Me(Me.tablebuyer.cityColumn),String)
            End Get
            Set
                ' Stores the city text unchanged.
                Me(Me.tablebuyer.cityColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property address() As String
            Get
                ' address, required; DBNull here raises InvalidCastException.
                Return CType(Me(Me.tablebuyer.addressColumn),String)
            End Get
            Set
                ' Stores the address text unchanged.
                Me(Me.tablebuyer.addressColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property responsible() As String
            Get
                Try 
                    ' responsible is optional for the buyer, read through the guarded cast.
                    Return CType(Me(Me.tablebuyer.responsibleColumn),String)
                Catch e As Global.System.InvalidCastException
                    ' The message carries both the column and the buyer table name.
                    Throw New Global.System.Data.StrongTypingException("The value for column 'responsible' in table 'buyer' is DBNull.", e)
                End Try
            End Get
            Set
                ' Filling the column lets later reads return the value without reaching the Catch.
                Me(Me.tablebuyer.responsibleColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property SEPInvoiceDataSet_Id() As Integer
            Get
                Try 
                    ' The buyer's link to its top-level row; optional, so a buyer row without it
                    ' still reads its other columns.
                    Return CType(Me(Me.tablebuyer.SEPInvoiceDataSet_IdColumn),Integer)
                Catch e As Global.System.InvalidCastException
                    ' Raised only when this getter itself is read on an empty cell; the other
                    ' properties of the row are unaffected.
                    Throw New Global.System.Data.StrongTypingException("The value for column 'SEPInvoiceDataSet_Id' in table 'buyer' is DBNull.", e)
                End Try
            End Get
            Set
                ' Sets the same key value the top-level row holds in its own SEPInvoiceDataSet_Id.
                Me(Me.tablebuyer.SEPInvoiceDataSet_IdColumn) = value
            End Set
        End Property
    End Class
    
    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Partial Public Class goodsRow
        Inherits Global.System.Data.DataRow
        
        ''' <summary>
        ''' Typed handle on the goods table, cast once in the constructor.
        ''' </summary>
        Private tablegoods As goodsDataTable
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            ' Attaches the row to the goods table through the builder.
            MyBase.New(rb)
            ' Fails with InvalidCastException unless the builder belongs to a goodsDataTable.
            Me.tablegoods = CType(Me.Table,goodsDataTable)
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property amount() As Decimal
            Get
                ' amount is a required Decimal; CType unboxes it, and DBNull throws
                ' InvalidCastException.
                Return CType(Me(Me.tablegoods.amountColumn),Decimal)
            End Get
            Set
                ' The setter stores each amount separately; nothing here recomputes the others, so
                ' totalAmount does not follow a change of amount or vatAmount.
                Me(Me.tablegoods.amountColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property vatAmount() As Decimal
            Get
                ' vatAmount, a required Decimal read like amount.
                Return CType(Me(Me.tablegoods.vatAmountColumn),Decimal)
            End Get
            Set
                ' Stores the VAT amount as passed, without rounding.
                Me(Me.tablegoods.vatAmountColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property totalAmount() As Decimal
            Get
                ' totalAmount, read as stored; the class does not check it against amount plus
                ' vatAmount.
                Return CType(Me(Me.tablegoods.totalAmountColumn),Decimal)
            End Get
            Set
                ' Stores the total as passed; keeping it consistent with the other two amounts is
                ' up to the caller.
                Me(Me.tablegoods.totalAmountColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property goods_Id() As Integer
            Get
                ' goods_Id is required and is the value line rows hold in their own goods_Id
                ' column.
                Return CType(Me(Me.tablegoods.goods_IdColumn),Integer)
            End Get
            Set
                ' Changing it does not update the goods_Id held by rowRow cells.
                Me(Me.tablegoods.goods_IdColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property SEPInvoiceDataSet_Id() As Integer
            Get
                Try 
                    ' The goods row's link to the top-level row is optional, read with the
                    ' StrongTypingException translation.
                    Return CType(Me(Me.tablegoods.SEPInvoiceDataSet_IdColumn),Integer)
                Catch e As Global.System.InvalidCastException
                    ' Names table 'goods' in the message.
                    Throw New Global.System.Data.StrongTypingException("The value for column 'SEPInvoiceDataSet_Id' in table 'goods' is DBNull.", e)
                End Try
            End Get
            Set
                ' Stores the key as an Integer in the goods row's own cell.
                Me(Me.tablegoods.SEPInvoiceDataSet_IdColumn) = value
            End Set
        End Property
    End Class
    
    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Partial Public Class rowRow
        Inherits Global.System.Data.DataRow
        
        ''' <summary>
        ''' Typed handle on the table named "row", used by every property of rowRow.
        ''' </summary>
        Private tablerow As rowDataTable
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            ' Attaches the line to its table through the builder.
            MyBase.New(rb)
            ' The cast fails with InvalidCastException unless the table is a rowDataTable.
            Me.tablerow = CType(Me.Table,rowDataTable)
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property description() As String
            Get
                ' description is required; an empty one throws InvalidCastException on read.
                Return CType(Me(Me.tablerow.descriptionColumn),String)
            End Get
            Set
                ' Stores the text as given.
                Me(Me.tablerow.descriptionColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property number() As Integer
            Get
                ' number here is an Integer, read with a plain CType that also fails on DBNull.
                Return CType(Me(Me.tablerow.numberColumn),Integer)
            End Get
            Set
                ' Stores the Integer; uniqueness is not checked by this setter, only by any
                ' constraint the table itself holds.
                Me(Me.tablerow.numberColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property code() As String
            Get
                Try 
                    ' code is optional, so a line without a code only fails when this getter is
                    ' read.
                    Return CType(Me(Me.tablerow.codeColumn),String)
                Catch e As Global.System.InvalidCastException
                    ' Message for a missing code, naming table 'row'.
                    Throw New Global.System.Data.StrongTypingException("The value for column 'code' in table 'row' is DBNull.", e)
                End Try
            End Get
            Set
                ' Stores the code text as given.
                Me(Me.tablerow.codeColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property quantity() As Decimal
            Get
                ' quantity is a required Decimal; fractional quantities pass through unchanged.
                Return CType(Me(Me.tablerow.quantityColumn),Decimal)
            End Get
            Set
                ' Stores the quantity; nothing here recomputes amount from it.
                Me(Me.tablerow.quantityColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property units() As String
            Get
                Try 
                    ' units is optional and read through the guarded cast.
                    Return CType(Me(Me.tablerow.unitsColumn),String)
                Catch e As Global.System.InvalidCastException
                    ' Raised when units is DBNull, with the cast failure as InnerException.
                    Throw New Global.System.Data.StrongTypingException("The value for column 'units' in table 'row' is DBNull.", e)
                End Try
            End Get
            Set
                ' Stores the unit text as given.
                Me(Me.tablerow.unitsColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property unitPrice() As Decimal
            Get
                ' unitPrice, a required Decimal.
                Return CType(Me(Me.tablerow.unitPriceColumn),Decimal)
            End Get
            Set
                ' Stores the price as passed; amount is a separate column that this setter leaves
                ' unchanged.
                Me(Me.tablerow.unitPriceColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property discount() As Decimal
            Get
                Try 
                    ' discount is optional; a line with no discount has DBNull here, which throws
                    ' instead of reading as zero.
                    Return CType(Me(Me.tablerow.discountColumn),Decimal)
                Catch e As Global.System.InvalidCastException
                    ' Callers that total discounts must test the cell first or catch this
                    ' exception.
                    Throw New Global.System.Data.StrongTypingException("The value for column 'discount' in table 'row' is DBNull.", e)
                End Try
            End Get
            Set
                ' Stores the value; discountPercent is left unchanged.
                Me(Me.tablerow.discountColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property discountPercent() As Decimal
            Get
                Try 
                    ' discountPercent is optional and independent of discount; the class keeps no
                    ' relation between the two.
                    Return CType(Me(Me.tablerow.discountPercentColumn),Decimal)
                Catch e As Global.System.InvalidCastException
                    ' Names discountPercent, so the two discount columns give different messages.
                    Throw New Global.System.Data.StrongTypingException("The value for column 'discountPercent' in table 'row' is DBNull.", e)
                End Try
            End Get
            Set
                ' Stores the percentage as passed.
                Me(Me.tablerow.discountPercentColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property amount() As Decimal
            Get
                ' amount is a required Decimal read as stored; no product of quantity and
                ' unitPrice is formed here.
                Return CType(Me(Me.tablerow.amountColumn),Decimal)
            End Get
            Set
                ' Stores the amount as passed, so it can differ from quantity times unitPrice
                ' minus any discount unless the caller keeps them in step.
                Me(Me.tablerow.amountColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property ccy() As String
            Get
                Try 
                    ' ccy is optional and read through the guarded cast.
                    Return CType(Me(Me.tablerow.ccyColumn),String)
                Catch e As Global.System.InvalidCastException
                    ' Message for a missing ccy in table 'row'.
                    Throw New Global.System.Data.StrongTypingException("The value for column 'ccy' in table 'row' is DBNull.", e)
                End Try
            End Get
            Set
                ' Stores the currency text as given.
                Me(Me.tablerow.ccyColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property row_Id() As Integer
            Get
                ' row_Id is required and is the value customFields rows hold in their own row_Id
                ' column.
                Return CType(Me(Me.tablerow.row_IdColumn),Integer)
            End Get
            Set
                ' Changing it does not update the customFields cells that hold the old value.
                Me(Me.tablerow.row_IdColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property goods_Id() As Integer
            Get
                Try 
                    ' goods_Id is optional here, so a line not tied to a goods row reads its other
                    ' columns normally.
                    Return CType(Me(Me.tablerow.goods_IdColumn),Integer)
                Catch e As Global.System.InvalidCastException
                    ' Names goods_Id in table 'row', separate from the goods table's own required
                    ' goods_Id.
                    Throw New Global.System.Data.StrongTypingException("The value for column 'goods_Id' in table 'row' is DBNull.", e)
                End Try
            End Get
            Set
                ' Setting the value that matches a goodsRow.goods_Id puts this line with that
                ' goods row.
                Me(Me.tablerow.goods_IdColumn) = value
            End Set
        End Property
    End Class
    
    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Partial Public Class customFieldsRow
        Inherits Global.System.Data.DataRow
        
        ''' <summary>
        ''' Typed handle on the customFields table.
        ''' </summary>
        Private tablecustomFields As customFieldsDataTable
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            ' Attaches the row to the builder's table.
            MyBase.New(rb)
            ' The cast fails with InvalidCastException unless that table is a
            ' customFieldsDataTable.
            Me.tablecustomFields = CType(Me.Table,customFieldsDataTable)
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property customFields_Id() As Integer
            Get
                ' customFields_Id is required and is the value field rows hold in their
                ' customFields_Id column.
                Return CType(Me(Me.tablecustomFields.customFields_IdColumn),Integer)
            End Get
            Set
                ' Changing it does not update the field rows that hold the old value.
                Me(Me.tablecustomFields.customFields_IdColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property row_Id() As Integer
            Get
                Try 
                    ' row_Id is optional; reading it on an empty cell gives StrongTypingException,
                    ' while SEPInvoiceDataSet_Id below is read on its own.
                    Return CType(Me(Me.tablecustomFields.row_IdColumn),Integer)
                Catch e As Global.System.InvalidCastException
                    ' Names row_Id in table 'customFields'.
                    Throw New Global.System.Data.StrongTypingException("The value for column 'row_Id' in table 'customFields' is DBNull.", e)
                End Try
            End Get
            Set
                ' Writing a rowRow.row_Id value here pairs this group with that line.
                Me(Me.tablecustomFields.row_IdColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property SEPInvoiceDataSet_Id() As Integer
            Get
                Try 
                    ' The second optional link, to the top-level row; each of the two getters
                    ' fails only for its own empty cell.
                    Return CType(Me(Me.tablecustomFields.SEPInvoiceDataSet_IdColumn),Integer)
                Catch e As Global.System.InvalidCastException
                    ' Names SEPInvoiceDataSet_Id in table 'customFields'.
                    Throw New Global.System.Data.StrongTypingException("The value for column 'SEPInvoiceDataSet_Id' in table 'customFields' is DBNull.", e)
                End Try
            End Get
            Set
                ' Stores the key as an Integer.
                Me(Me.tablecustomFields.SEPInvoiceDataSet_IdColumn) = value
            End Set
        End Property
    End Class
    
    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Partial Public Class fieldRow
        Inherits Global.System.Data.DataRow
        
        ''' <summary>
        ''' Typed handle on the field table.
        ''' </summary>
        Private tablefield As fieldDataTable
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            ' Attaches the row to the builder's table.
            MyBase.New(rb)
            ' The cast fails with InvalidCastException unless that table is a fieldDataTable.
            Me.tablefield = CType(Me.Table,fieldDataTable)
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property id() As String
            Get
                ' id, the field's name, is required and read with a plain cast.
                Return CType(Me(Me.tablefield.idColumn),String)
            End Get
            Set
                ' Stores the text as given; repeated ids within one group are not checked here.
                Me(Me.tablefield.idColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property value() As String
            Get
                ' The field's value is required; an empty one throws InvalidCastException.
                Return CType(Me(Me.tablefield.valueColumn),String)
            End Get
            Set
                ' Inside this setter the implicit parameter, also named value, shadows the
                ' property, so the assignment stores the passed string and does not read the
                ' property back.
                Me(Me.tablefield.valueColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property customFields_Id() As Integer
            Get
                Try 
                    ' customFields_Id is optional and read through the guarded cast.
                    Return CType(Me(Me.tablefield.customFields_IdColumn),Integer)
                Catch e As Global.System.InvalidCastException
                    ' Names customFields_Id in table 'field'.
                    Throw New Global.System.Data.StrongTypingException("The value for column 'customFields_Id' in table 'field' is DBNull.", e)
                End Try
            End Get
            Set
                ' Setting a customFieldsRow.customFields_Id value here places the field in that
                ' group.
                Me(Me.tablefield.customFields_IdColumn) = value
            End Set
        End Property
    End Class
    
    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Partial Public Class detailsRow
        Inherits Global.System.Data.DataRow
        
        ''' <summary>
        ''' Typed handle on the details table.
        ''' </summary>
        Private tabledetails As detailsDataTable
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            ' Attaches the row to the builder's table.
            MyBase.New(rb)
            ' The cast fails with InvalidCastException unless that table is a detailsDataTable.
            Me.tabledetails = CType(Me.Table,detailsDataTable)
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property issuerNames() As String
            Get
                ' issuerNames is required and read with a plain cast.
                Return CType(Me(Me.tabledetails.issuerNamesColumn),String)
            End Get
            Set
                ' Stores the text as given.
                Me(Me.tabledetails.issuerNamesColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property paymentType() As String
            Get
                Try 
                    ' paymentType is optional and held as text, unlike an Integer payment type ID.
                    Return CType(Me(Me.tabledetails.paymentTypeColumn),String)
                Catch e As Global.System.InvalidCastException
                    ' Names paymentType in table 'details'.
                    Throw New Global.System.Data.StrongTypingException("The value for column 'paymentType' in table 'details' is DBNull.", e)
                End Try
            End Get
            Set
                ' Stores the text as given.
                Me(Me.tabledetails.paymentTypeColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property vatStake() As Decimal
            Get
                ' vatStake is a required Decimal read as stored; whether it is a fraction or a
                ' percentage is not fixed by this code.
                Return CType(Me(Me.tabledetails.vatStakeColumn),Decimal)
            End Get
            Set
                ' Stores the rate as passed; goodsRow.vatAmount is not recomputed from it.
                Me(Me.tabledetails.vatStakeColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property reasonForTaxation() As String
            Get
                Try 
                    ' reasonForTaxation is optional text.
                    Return CType(Me(Me.tabledetails.reasonForTaxationColumn),String)
                Catch e As Global.System.InvalidCastException
                    ' Names reasonForTaxation in table 'details'.
                    Throw New Global.System.Data.StrongTypingException("The value for column 'reasonForTaxation' in table 'details' is DBNull.", e)
                End Try
            End Get
            Set
                ' Stores the text as given.
                Me(Me.tabledetails.reasonForTaxationColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property taxBuyer() As Boolean
            Get
                Try 
                    ' taxBuyer is an optional Boolean: an empty cell throws StrongTypingException
                    ' rather than reading as False.
                    Return CType(Me(Me.tabledetails.taxBuyerColumn),Boolean)
                Catch e As Global.System.InvalidCastException
                    ' Code that treats a missing flag as False has to test the cell before calling
                    ' this getter.
                    Throw New Global.System.Data.StrongTypingException("The value for column 'taxBuyer' in table 'details' is DBNull.", e)
                End Try
            End Get
            Set
                ' Stores True or False; once set, the column can no longer be read as DBNull
                ' unless it is cleared through the indexer.
                Me(Me.tabledetails.taxBuyerColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property reasonNewAuto() As String
            Get
                Try 
                    ' reasonNewAuto is optional text.
                    Return CType(Me(Me.tabledetails.reasonNewAutoColumn),String)
                Catch e As Global.System.InvalidCastException
                    ' Names reasonNewAuto in table 'details'.
                    Throw New Global.System.Data.StrongTypingException("The value for column 'reasonNewAuto' in table 'details' is DBNull.", e)
                End Try
            End Get
            Set
                ' Stores the text as given.
                Me(Me.tabledetails.reasonNewAutoColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property SEPInvoiceDataSet_Id() As Integer
            Get
                Try 
                    ' The details row's link to the top-level row, optional and read with the same
                    ' translation.
                    Return CType(Me(Me.tabledetails.SEPInvoiceDataSet_IdColumn),Integer)
                Catch e As Global.System.InvalidCastException
                    ' Names SEPInvoiceDataSet_Id in table 'details'.
                    Throw New Global.System.Data.StrongTypingException("The value for column 'SEPInvoiceDataSet_Id' in table 'details' is DBNull.", e)
                End Try
            End Get
            Set
                ' Stores the key as an Integer.
                Me(Me.tabledetails.SEPInvoiceDataSet_IdColumn) = value
            End Set
        End Property
    End Class
    
    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Partial Public Class additionalRow
        Inherits Global.System.Data.DataRow
        
        ''' <summary>
        ''' Typed handle on the additional table.
        ''' </summary>
        Private tableadditional As additionalDataTable
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            ' Attaches the row to the builder's table.
            MyBase.New(rb)
            ' The cast fails with InvalidCastException unless that table is an
            ' additionalDataTable.
            Me.tableadditional = CType(Me.Table,additionalDataTable)
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property buyerEmail() As String
            Get
                Try 
                    ' buyerEmail is optional and returned as stored, with no check of its form.
                    Return CType(Me(Me.tableadditional.buyerEmailColumn),String)
                Catch e As Global.System.InvalidCastException
                    ' Names buyerEmail in table 'additional'.
                    Throw New Global.System.Data.StrongTypingException("The value for column 'buyerEmail' in table 'additional' is DBNull.", e)
                End Try
            End Get
            Set
                ' Stores the text as given.
                Me(Me.tableadditional.buyerEmailColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property additional_Id() As Integer
            Get
                ' additional_Id is required and is the value contacts and presentation rows hold
                ' in their own additional_Id columns.
                Return CType(Me(Me.tableadditional.additional_IdColumn),Integer)
            End Get
            Set
                ' Changing it does not update the contacts or presentation rows that hold the old
                ' value.
                Me(Me.tableadditional.additional_IdColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property SEPInvoiceDataSet_Id() As Integer
            Get
                Try 
                    ' The additional row's optional link to the top-level row.
                    Return CType(Me(Me.tableadditional.SEPInvoiceDataSet_IdColumn),Integer)
                Catch e As Global.System.InvalidCastException
                    ' Names SEPInvoiceDataSet_Id in table 'additional'.
                    Throw New Global.System.Data.StrongTypingException("The value for column 'SEPInvoiceDataSet_Id' in table 'additional' is DBNull.", e)
                End Try
            End Get
            Set
                ' Stores the key as an Integer.
                Me(Me.tableadditional.SEPInvoiceDataSet_IdColumn) = value
            End Set
        End Property
    End Class
    
    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Partial Public Class contactsRow
        Inherits Global.System.Data.DataRow
        
        ''' <summary>
        ''' Typed handle on the contacts table.
        ''' </summary>
        Private tablecontacts As contactsDataTable
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            ' Attaches the row to the builder's table.
            MyBase.New(rb)
            ' The cast fails with InvalidCastException unless that table is a contactsDataTable.
            Me.tablecontacts = CType(Me.Table,contactsDataTable)
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property names() As String
            Get
                Try 
                    ' Every contacts column is optional, so each getter from names to
                    ' additional_Id throws StrongTypingException when its own cell is DBNull.
                    Return CType(Me(Me.tablecontacts.namesColumn),String)
                Catch e As Global.System.InvalidCastException
                    ' Names 'names' in table 'contacts'.
                    Throw New Global.System.Data.StrongTypingException("The value for column 'names' in table 'contacts' is DBNull.", e)
                End Try
            End Get
            Set
                ' Stores the text as given.
                Me(Me.tablecontacts.namesColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property position() As String
            Get
                Try 
                    ' position is optional text, read through the guarded cast.
                    Return CType(Me(Me.tablecontacts.positionColumn),String)
                Catch e As Global.System.InvalidCastException
                    ' Names position in table 'contacts'.
                    Throw New Global.System.Data.StrongTypingException("The value for column 'position' in table 'contacts' is DBNull.", e)
                End Try
            End Get
            Set
                ' Stores the text as given.
                Me(Me.tablecontacts.positionColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property phone() As String
            Get
                Try 
                    ' phone is held as text, so leading zeros and separators stay as entered.
                    Return CType(Me(Me.tablecontacts.phoneColumn),String)
                Catch e As Global.System.InvalidCastException
                    ' Names phone in table 'contacts'.
                    Throw New Global.System.Data.StrongTypingException("The value for column 'phone' in table 'contacts' is DBNull.", e)
                End Try
            End Get
            Set
                ' Stores the text as given.
                Me(Me.tablecontacts.phoneColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property mobile() As String
            Get
                Try 
                    ' mobile, optional text read like phone.
                    Return CType(Me(Me.tablecontacts.mobileColumn),String)
                Catch e As Global.System.InvalidCastException
                    ' Names mobile in table 'contacts'.
                    Throw New Global.System.Data.StrongTypingException("The value for column 'mobile' in table 'contacts' is DBNull.", e)
                End Try
            End Get
            Set
                ' Stores the text as given.
                Me(Me.tablecontacts.mobileColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property fax() As String
            Get
                Try 
                    ' fax, optional text read like phone.
                    Return CType(Me(Me.tablecontacts.faxColumn),String)
                Catch e As Global.System.InvalidCastException
                    ' Names fax in table 'contacts'.
                    Throw New Global.System.Data.StrongTypingException("The value for column 'fax' in table 'contacts' is DBNull.", e)
                End Try
            End Get
            Set
                ' Stores the text as given.
                Me(Me.tablecontacts.faxColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property _e_mail() As String
            Get
                Try 
                    ' The column is named e-mail; a hyphen is not allowed in a Visual Basic
                    ' identifier, so the property and its column member are spelled _e_mail.
                    Return CType(Me(Me.tablecontacts._e_mailColumn),String)
                Catch e As Global.System.InvalidCastException
                    ' The message keeps the column's real name, 'e-mail', not the property name.
                    Throw New Global.System.Data.StrongTypingException("The value for column 'e-mail' in table 'contacts' is DBNull.", e)
                End Try
            End Get
            Set
                ' Writes through the _e_mailColumn object, which refers to the e-mail column.
                Me(Me.tablecontacts._e_mailColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property website() As String
            Get
                Try 
                    ' website is optional and returned as stored.
                    Return CType(Me(Me.tablecontacts.websiteColumn),String)
                Catch e As Global.System.InvalidCastException
                    ' Names website in table 'contacts'.
                    Throw New Global.System.Data.StrongTypingException("The value for column 'website' in table 'contacts' is DBNull.", e)
                End Try
            End Get
            Set
                ' Stores the text as given.
                Me(Me.tablecontacts.websiteColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property additional_Id() As Integer
            Get
                Try 
                    ' The contact's optional link to its additional row, whose additional_Id holds
                    ' the same value.
                    Return CType(Me(Me.tablecontacts.additional_IdColumn),Integer)
                Catch e As Global.System.InvalidCastException
                    ' Names additional_Id in table 'contacts'.
                    Throw New Global.System.Data.StrongTypingException("The value for column 'additional_Id' in table 'contacts' is DBNull.", e)
                End Try
            End Get
            Set
                ' Stores the key as an Integer.
                Me(Me.tablecontacts.additional_IdColumn) = value
            End Set
        End Property
    End Class
    
    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Partial Public Class presentationRow
        Inherits Global.System.Data.DataRow
        
        ''' <summary>
        ''' Typed handle on the presentation table.
        ''' </summary>
        Private tablepresentation As presentationDataTable
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            ' Attaches the row to the builder's table.
            MyBase.New(rb)
            ' The cast fails with InvalidCastException unless that table is a
            ' presentationDataTable.
            Me.tablepresentation = CType(Me.Table,presentationDataTable)
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property transformation() As String
            Get
                Try 
                    ' transformation is optional text returned unchanged; this class does not read
                    ' or apply what it holds.
                    Return CType(Me(Me.tablepresentation.transformationColumn),String)
                Catch e As Global.System.InvalidCastException
                    ' Names transformation in table 'presentation'.
                    Throw New Global.System.Data.StrongTypingException("The value for column 'transformation' in table 'presentation' is DBNull.", e)
                End Try
            End Get
            Set
                ' Stores the text as given.
                Me(Me.tablepresentation.transformationColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property additional_Id() As Integer
            Get
                Try 
                    ' The presentation row's optional link to its additional row.
                    Return CType(Me(Me.tablepresentation.additional_IdColumn),Integer)
                Catch e As Global.System.InvalidCastException
                    ' Names additional_Id in table 'presentation'.
                    Throw New Global.System.Data.StrongTypingException("The value for column 'additional_Id' in table 'presentation' is DBNull.", e)
                End Try
            End Get
            Set
                ' Stores the key as an Integer.
                Me(Me.tablepresentation.additional_IdColumn) = value
            End Set
        End Property
    End Class
    
    '''<summary>
    '''Row event argument class
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
    Public Class SEPInvoiceDataSetRowChangeEvent
        Inherits Global.System.EventArgs
        
        ''' <summary>
        ''' The row the event is about, kept typed so handlers read SEPInvoiceDataSetRow members
        ''' without casting.
        ''' </summary>
        Private eventRow As SEPInvoiceDataSetRow
        
        ''' <summary>
        ''' What happened to the row, as a DataRowAction such as Add, Change or Delete.
        ''' </summary>
        Private eventAction As Global.System.Data.DataRowAction
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Sub New(ByVal row As SEPInvoiceDataSetRow, ByVal action As Global.System.Data.DataRowAction)
            ' EventArgs holds no data of its own; the row and action below carry everything a
            ' handler receives.
            MyBase.New
            ' Both fields are set only here and exposed read-only, so an event object cannot be
            ' changed after it is raised.
            Me.eventRow = row
            ' The action is stored as passed, with no check against the row's state.
            Me.eventAction = action
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property Row() As SEPInvoiceDataSetRow
            Get
                ' Returns the same row object that was passed in, not a copy, so a handler's
                ' changes reach the table.
                Return Me.eventRow
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                ' Lets a handler tell, for example, an added row from a deleted one before reading
                ' its columns.
                Return Me.eventAction
            End Get
        End Property
    End Class
    
    '''<summary>
    '''Row event argument class
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
    Public Class sellerRowChangeEvent
        Inherits Global.System.EventArgs
        
        ''' <summary>
        ''' The seller row the event concerns.
        ''' </summary>
        Private eventRow As sellerRow
        
        ''' <summary>
        ''' The DataRowAction reported for the seller row.
        ''' </summary>
        Private eventAction As Global.System.Data.DataRowAction
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Sub New(ByVal row As sellerRow, ByVal action As Global.System.Data.DataRowAction)
            ' Base EventArgs constructor; the data lives in the two fields.
            MyBase.New
            ' Set once here; the class exposes no setter.
            Me.eventRow = row
            ' Stored as given.
            Me.eventAction = action
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property Row() As sellerRow
            Get
                ' Returns the sellerRow passed to the constructor.
                Return Me.eventRow
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                ' Returns the action passed to the constructor.
                Return Me.eventAction
            End Get
        End Property
    End Class
    
    '''<summary>
    '''Row event argument class
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
    Public Class buyerRowChangeEvent
        Inherits Global.System.EventArgs
        
        ''' <summary>
        ''' The buyer row the event concerns.
        ''' </summary>
        Private eventRow As buyerRow
        
        ''' <summary>
        ''' The DataRowAction reported for the buyer row.
        ''' </summary>
        Private eventAction As Global.System.Data.DataRowAction
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Sub New(ByVal row As buyerRow, ByVal action As Global.System.Data.DataRowAction)
            ' Base EventArgs constructor.
            MyBase.New
            ' Set once; read through Row.
            Me.eventRow = row
            ' Stored as given; read through Action.
            Me.eventAction = action
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property Row() As buyerRow
            Get
                ' Returns the buyerRow passed to the constructor.
                Return Me.eventRow
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                ' Returns the action passed to the constructor.
                Return Me.eventAction
            End Get
        End Property
    End Class
    
    '''<summary>
    '''Row event argument class
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
    Public Class goodsRowChangeEvent
        Inherits Global.System.EventArgs
        
        ''' <summary>
        ''' The goods row the event concerns.
        ''' </summary>
        Private eventRow As goodsRow
        
        ''' <summary>
        ''' The DataRowAction reported for the goods row.
        ''' </summary>
        Private eventAction As Global.System.Data.DataRowAction
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Sub New(ByVal row As goodsRow, ByVal action As Global.System.Data.DataRowAction)
            ' Base EventArgs constructor.
            MyBase.New
            ' Set once; read through Row.
            Me.eventRow = row
            ' Stored as given; read through Action.
            Me.eventAction = action
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property Row() As goodsRow
            Get
                ' Returns the goodsRow passed to the constructor.
                Return Me.eventRow
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                ' Returns the action passed to the constructor.
                Return Me.eventAction
            End Get
        End Property
    End Class
    
    '''<summary>
    '''Row event argument class
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
    Public Class rowRowChangeEvent
        Inherits Global.System.EventArgs
        
        ''' <summary>
        ''' The line row the event concerns, typed as rowRow.
        ''' </summary>
        Private eventRow As rowRow
        
        ''' <summary>
        ''' The DataRowAction reported for the line.
        ''' </summary>
        Private eventAction As Global.System.Data.DataRowAction
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Sub New(ByVal row As rowRow, ByVal action As Global.System.Data.DataRowAction)
            ' Base EventArgs constructor.
            MyBase.New
            ' Set once; read through Row.
            Me.eventRow = row
            ' Stored as given; read through Action.
            Me.eventAction = action
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property Row() As rowRow
            Get
                ' Returns the rowRow passed to the constructor.
                Return Me.eventRow
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                ' Returns the action passed to the constructor.
                Return Me.eventAction
            End Get
        End Property
    End Class
    
    '''<summary>
    '''Row event argument class
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
    Public Class customFieldsRowChangeEvent
        Inherits Global.System.EventArgs
        
        ''' <summary>
        ''' The customFields row the event concerns.
        ''' </summary>
        Private eventRow As customFieldsRow
        
        ''' <summary>
        ''' The DataRowAction reported for the customFields row.
        ''' </summary>
        Private eventAction As Global.System.Data.DataRowAction
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Sub New(ByVal row As customFieldsRow, ByVal action As Global.System.Data.DataRowAction)
            ' Base EventArgs constructor.
            MyBase.New
            ' Set once; read through Row.
            Me.eventRow = row
            ' Stored as given; read through Action.
            Me.eventAction = action
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property Row() As customFieldsRow
            Get
                ' Returns the customFieldsRow passed to the constructor.
                Return Me.eventRow
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                ' Returns the action passed to the constructor.
                Return Me.eventAction
            End Get
        End Property
    End Class
    
    '''<summary>
    '''Row event argument class
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
    Public Class fieldRowChangeEvent
        Inherits Global.System.EventArgs
        
        ''' <summary>
        ''' The field row the event concerns.
        ''' </summary>
        Private eventRow As fieldRow
        
        ''' <summary>
        ''' The DataRowAction reported for the field row.
        ''' </summary>
        Private eventAction As Global.System.Data.DataRowAction
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Sub New(ByVal row As fieldRow, ByVal action As Global.System.Data.DataRowAction)
            ' Base EventArgs constructor.
            MyBase.New
            ' Set once; read through Row.
            Me.eventRow = row
            ' Stored as given; read through Action.
            Me.eventAction = action
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property Row() As fieldRow
            Get
                ' Returns the fieldRow passed to the constructor.
                Return Me.eventRow
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                ' Returns the action passed to the constructor.
                Return Me.eventAction
            End Get
        End Property
    End Class
    
    '''<summary>
    '''Row event argument class
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
    Public Class detailsRowChangeEvent
        Inherits Global.System.EventArgs
        
        ''' <summary>
        ''' The details row the event concerns.
        ''' </summary>
        Private eventRow As detailsRow
        
        ''' <summary>
        ''' The DataRowAction reported for the details row.
        ''' </summary>
        Private eventAction As Global.System.Data.DataRowAction
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Sub New(ByVal row As detailsRow, ByVal action As Global.System.Data.DataRowAction)
            ' Base EventArgs constructor.
            MyBase.New
            ' Set once; read through Row.
            Me.eventRow = row
            ' Stored as given; read through Action.
            Me.eventAction = action
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property Row() As detailsRow
            Get
                ' Returns the detailsRow passed to the constructor.
                Return Me.eventRow
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                ' Returns the action passed to the constructor.
                Return Me.eventAction
            End Get
        End Property
    End Class
    
    '''<summary>
    '''Row event argument class
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
    Public Class additionalRowChangeEvent
        Inherits Global.System.EventArgs
        
        ''' <summary>
        ''' The additional row the event concerns.
        ''' </summary>
        Private eventRow As additionalRow
        
        ''' <summary>
        ''' The DataRowAction reported for the additional row.
        ''' </summary>
        Private eventAction As Global.System.Data.DataRowAction
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Sub New(ByVal row As additionalRow, ByVal action As Global.System.Data.DataRowAction)
            ' Base EventArgs constructor.
            MyBase.New
            ' Set once; read through Row.
            Me.eventRow = row
            ' Stored as given; read through Action.
            Me.eventAction = action
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property Row() As additionalRow
            Get
                ' Returns the additionalRow passed to the constructor.
                Return Me.eventRow
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                ' Returns the action passed to the constructor.
                Return Me.eventAction
            End Get
        End Property
    End Class
    
    '''<summary>
    '''Row event argument class
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
    Public Class contactsRowChangeEvent
        Inherits Global.System.EventArgs
        
        ''' <summary>
        ''' The contacts row the event concerns.
        ''' </summary>
        Private eventRow As contactsRow
        
        ''' <summary>
        ''' The DataRowAction reported for the contacts row.
        ''' </summary>
        Private eventAction As Global.System.Data.DataRowAction
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Sub New(ByVal row As contactsRow, ByVal action As Global.System.Data.DataRowAction)
            ' Base EventArgs constructor.
            MyBase.New
            ' Set once; read through Row.
            Me.eventRow = row
            ' Stored as given; read through Action.
            Me.eventAction = action
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property Row() As contactsRow
            Get
                ' Returns the contactsRow passed to the constructor.
                Return Me.eventRow
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                ' Returns the action passed to the constructor.
                Return Me.eventAction
            End Get
        End Property
    End Class
    
    '''<summary>
    '''Row event argument class
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
    Public Class presentationRowChangeEvent
        Inherits Global.System.EventArgs
        
        ''' <summary>
        ''' The presentation row the event concerns.
        ''' </summary>
        Private eventRow As presentationRow
        
        ''' <summary>
        ''' The DataRowAction reported for the presentation row.
        ''' </summary>
        Private eventAction As Global.System.Data.DataRowAction
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Sub New(ByVal row As presentationRow, ByVal action As Global.System.Data.DataRowAction)
            ' Base EventArgs constructor.
            MyBase.New
            ' Set once; read through Row.
            Me.eventRow = row
            ' Stored as given; read through Action.
            Me.eventAction = action
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property Row() As presentationRow
            Get
                ' Returns the presentationRow passed to the constructor.
                Return Me.eventRow
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                ' Returns the action passed to the constructor, the last member of the last event
                ' class here.
                Return Me.eventAction
            End Get
        End Property
    End Class
    
End Class
