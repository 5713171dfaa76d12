Option Strict Off
Option Explicit On

'''<summary>
'''DataTable members of the SEPInvoiceDataSet typed DataSet that its pieces lack, as the DataSet designer writes them.
'''</summary>
Partial Public Class SEPInvoiceDataSet
    Inherits Global.System.Data.DataSet
    
    Partial Public Class SEPInvoiceDataSetDataTable
        
        ''' <summary>
        ''' Typed deleted notification for invoice rows. OnRowDeleted raises it only after the base
        ''' table has finished its own deleted handling, passing the row already cast to
        ''' SEPInvoiceDataSetRow together with the action that caused it.
        ''' </summary>
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Event SEPInvoiceDataSetRowDeleted As SEPInvoiceDataSetRowChangeEventHandler
        
        ''' <summary>
        ''' Adds an invoice row the caller has already built, usually one obtained from
        ''' NewSEPInvoiceDataSetRow and then filled in. Rows.Add applies the not-null and length
        ''' rules set in InitClass and the primary key on SEPInvoiceDataSet_Id, so a row breaking
        ''' any of them is rejected here rather than when it was filled.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Overloads Sub AddSEPInvoiceDataSetRow(ByVal row As SEPInvoiceDataSetRow)
            ' Adding raises RowChanging and RowChanged with the Add action, which reach the typed
            ' events through OnRowChanging and OnRowChanged below.
            Me.Rows.Add(row)
        End Sub
        
        ''' <summary>
        ''' Creates, fills and adds an invoice row in one call and returns it, so the caller can
        ''' pass it on as the parent argument of the child tables' Add methods. Parameters are
        ''' matched to columns purely by position, so their order has to follow the column order
        ''' InitClass creates.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Overloads Function AddSEPInvoiceDataSetRow(ByVal formatVersion As String, ByVal number As String, ByVal issueDate As Date, ByVal type As String, ByVal toInvoiceNum As String, ByVal toInvoiceDate As Date, ByVal eventDate As Date, ByVal comment As String) As SEPInvoiceDataSetRow
            ' NewRow goes through NewRowFromBuilder, which is why this cast to the typed row
            ' succeeds.
            Dim rowSEPInvoiceDataSetRow As SEPInvoiceDataSetRow = CType(Me.NewRow,SEPInvoiceDataSetRow)
            ' Nine entries for nine columns. The last is Nothing so that SEPInvoiceDataSet_Id, the
            ' auto-increment key, takes its next generated number instead of a caller value. With
            ' the default seed of 0 and step of 1, the first three rows added to an empty table
            ' get keys 0, 1 and 2.
            Dim columnValuesArray() As Object = New Object() {formatVersion, number, issueDate, type, toInvoiceNum, toInvoiceDate, eventDate, comment, Nothing}
            ' ItemArray writes all columns in one step. A Nothing string passed for formatVersion,
            ' number or type leaves a not-null column empty and the row is then refused. A
            ' 12-character number is too long for the 11-character limit and is refused as well.
            rowSEPInvoiceDataSetRow.ItemArray = columnValuesArray
            ' The row joins Rows only here, so Count and the indexer see it from this point on and
            ' the Add-action change events fire now.
            Me.Rows.Add(rowSEPInvoiceDataSetRow)
            ' Returning the row lets the caller use its generated key, which seller, buyer, goods,
            ' details, additional and customFields rows copy from index 8.
            Return rowSEPInvoiceDataSetRow
        End Function
        
        ''' <summary>
        ''' Base Clone copies the table structure into an instance made by CreateInstance. InitVars
        ''' then rebinds the column fields by name to the clone's own columns. Without it the
        ''' clone's fields would not refer to the clone's columns.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Overrides Function Clone() As Global.System.Data.DataTable
            ' The cast holds because CreateInstance returns this typed class rather than a plain
            ' DataTable.
            Dim cln As SEPInvoiceDataSetDataTable = CType(MyBase.Clone,SEPInvoiceDataSetDataTable)
            cln.InitVars
            Return cln
        End Function
        
        ''' <summary>
        ''' Base copy operations call this factory to obtain a new table of the right typed class. A
        ''' plain DataTable returned here would make the casts in Clone fail.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
            Return New SEPInvoiceDataSetDataTable()
        End Function
        
        ''' <summary>
        ''' Binds each column field to the existing column of the same name. It is used when the
        ''' columns were made by something other than InitClass, namely a clone or deserialization.
        ''' A name that is not present leaves its field Nothing.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Friend Sub InitVars()
            ' Names looked up here must match the names InitClass gives the columns exactly,
            ' character for character.
            Me.columnformatVersion = MyBase.Columns("formatVersion")
            Me.columnnumber = MyBase.Columns("number")
            Me.columnissueDate = MyBase.Columns("issueDate")
            Me.columntype = MyBase.Columns("type")
            Me.columntoInvoiceNum = MyBase.Columns("toInvoiceNum")
            Me.columntoInvoiceDate = MyBase.Columns("toInvoiceDate")
            Me.columneventDate = MyBase.Columns("eventDate")
            Me.columncomment = MyBase.Columns("comment")
            ' The hidden key is rebound like the data columns, because the positional reads in
            ' child tables (index 8) depend on it.
            Me.columnSEPInvoiceDataSet_Id = MyBase.Columns("SEPInvoiceDataSet_Id")
        End Sub
        
        ''' <summary>
        ''' Creates the invoice schema from nothing: nine columns in a fixed order, a primary key on
        ''' the hidden id, and the value rules. The order counts, because AddSEPInvoiceDataSetRow
        ''' and the child tables read this table's columns by position, and index 8 must stay
        ''' SEPInvoiceDataSet_Id.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Private Sub InitClass()
            ' Attribute mapping writes formatVersion as an XML attribute of the table's element
            ' rather than as a child element. The next six columns follow the same pattern.
            Me.columnformatVersion = New Global.System.Data.DataColumn("formatVersion", GetType(String), Nothing, Global.System.Data.MappingType.Attribute)
            MyBase.Columns.Add(Me.columnformatVersion)
            Me.columnnumber = New Global.System.Data.DataColumn("number", GetType(String), Nothing, Global.System.Data.MappingType.Attribute)
            MyBase.Columns.Add(Me.columnnumber)
            ' issueDate, toInvoiceDate and eventDate are typed Date, so the string columns'
            ' MaxLength settings do not apply to them.
            Me.columnissueDate = New Global.System.Data.DataColumn("issueDate", GetType(Date), Nothing, Global.System.Data.MappingType.Attribute)
            MyBase.Columns.Add(Me.columnissueDate)
            Me.columntype = New Global.System.Data.DataColumn("type", GetType(String), Nothing, Global.System.Data.MappingType.Attribute)
            MyBase.Columns.Add(Me.columntype)
            Me.columntoInvoiceNum = New Global.System.Data.DataColumn("toInvoiceNum", GetType(String), Nothing, Global.System.Data.MappingType.Attribute)
            MyBase.Columns.Add(Me.columntoInvoiceNum)
            Me.columntoInvoiceDate = New Global.System.Data.DataColumn("toInvoiceDate", GetType(Date), Nothing, Global.System.Data.MappingType.Attribute)
            MyBase.Columns.Add(Me.columntoInvoiceDate)
            Me.columneventDate = New Global.System.Data.DataColumn("eventDate", GetType(Date), Nothing, Global.System.Data.MappingType.Attribute)
            MyBase.Columns.Add(Me.columneventDate)
            ' comment is the only Element-mapped column in this table, so in XML it appears as a
            ' child element while the other data columns appear as attributes.
            Me.columncomment = New Global.System.Data.DataColumn("comment", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columncomment)
            ' Hidden mapping keeps this key out of the written XML. It exists to tie child rows to
            ' their invoice, and the child tables' Add methods copy its value from position 8.
            Me.columnSEPInvoiceDataSet_Id = New Global.System.Data.DataColumn("SEPInvoiceDataSet_Id", GetType(Integer), Nothing, Global.System.Data.MappingType.Hidden)
            MyBase.Columns.Add(Me.columnSEPInvoiceDataSet_Id)
            ' The final argument True makes this unique constraint the primary key, so duplicate
            ' or missing SEPInvoiceDataSet_Id values are rejected when a row is added.
            Me.Constraints.Add(New Global.System.Data.UniqueConstraint("Constraint1", New Global.System.Data.DataColumn() {Me.columnSEPInvoiceDataSet_Id}, true))
            ' formatVersion may not be null and is capped at 512 characters. The empty Namespace
            ' keeps it, like the other attribute columns, unqualified in XML.
            Me.columnformatVersion.AllowDBNull = false
            Me.columnformatVersion.Namespace = ""
            Me.columnformatVersion.MaxLength = 512
            ' number is required and limited to 11 characters; for example "12345678901" fits and
            ' "123456789012" does not.
            Me.columnnumber.AllowDBNull = false
            Me.columnnumber.Namespace = ""
            Me.columnnumber.MaxLength = 11
            ' issueDate and type are required as well, but unlike the string columns above, type
            ' gets no length limit.
            Me.columnissueDate.AllowDBNull = false
            Me.columnissueDate.Namespace = ""
            Me.columntype.AllowDBNull = false
            Me.columntype.Namespace = ""
            ' toInvoiceNum, toInvoiceDate and eventDate stay nullable. toInvoiceNum shares the
            ' 11-character limit of number.
            Me.columntoInvoiceNum.Namespace = ""
            Me.columntoInvoiceNum.MaxLength = 11
            Me.columntoInvoiceDate.Namespace = ""
            Me.columneventDate.Namespace = ""
            ' Auto-increment lets the table hand out keys itself. AllowDBNull and Unique repeat
            ' what the primary-key constraint added above already requires.
            Me.columnSEPInvoiceDataSet_Id.AutoIncrement = true
            Me.columnSEPInvoiceDataSet_Id.AllowDBNull = false
            Me.columnSEPInvoiceDataSet_Id.Unique = true
        End Sub
        
        ''' <summary>
        ''' Returns a detached row carrying column defaults. It is not in Rows and not counted until
        ''' it is passed to AddSEPInvoiceDataSetRow or Rows.Add.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Function NewSEPInvoiceDataSetRow() As SEPInvoiceDataSetRow
            Return CType(Me.NewRow,SEPInvoiceDataSetRow)
        End Function
        
        ''' <summary>
        ''' The base NewRow calls this factory, and returning the typed row here is what lets the
        ''' casts elsewhere in this class treat this table's rows as SEPInvoiceDataSetRow.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
            Return New SEPInvoiceDataSetRow(builder)
        End Function
        
        ''' <summary>
        ''' Reports the row class to the base table so that it can create and check rows of the
        ''' typed kind.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Function GetRowType() As Global.System.Type
            Return GetType(SEPInvoiceDataSetRow)
        End Function
        
        ''' <summary>
        ''' Runs the base handling first, so plain RowChanged subscribers hear of the change before
        ''' the typed ones. SEPInvoiceDataSetRowChangedEvent is the hidden delegate field behind the
        ''' event, and checking it skips building the event object when nobody is listening.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            If (Not (Me.SEPInvoiceDataSetRowChangedEvent) Is Nothing) Then
                RaiseEvent SEPInvoiceDataSetRowChanged(Me, New SEPInvoiceDataSetRowChangeEvent(CType(e.Row,SEPInvoiceDataSetRow), e.Action))
            End If
        End Sub
        
        ''' <summary>
        ''' Fires before an add or edit is committed. An exception thrown by a typed handler
        ''' propagates out of the operation that triggered it.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            If (Not (Me.SEPInvoiceDataSetRowChangingEvent) Is Nothing) Then
                RaiseEvent SEPInvoiceDataSetRowChanging(Me, New SEPInvoiceDataSetRowChangeEvent(CType(e.Row,SEPInvoiceDataSetRow), e.Action))
            End If
        End Sub
        
        ''' <summary>
        ''' Fires after a delete has been applied. The row has been deleted by then, so handlers
        ''' should not expect its current values to be readable.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            If (Not (Me.SEPInvoiceDataSetRowDeletedEvent) Is Nothing) Then
                RaiseEvent SEPInvoiceDataSetRowDeleted(Me, New SEPInvoiceDataSetRowChangeEvent(CType(e.Row,SEPInvoiceDataSetRow), e.Action))
            End If
        End Sub
        
        ''' <summary>
        ''' Fires before the delete is applied, while the row still holds readable current values.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            If (Not (Me.SEPInvoiceDataSetRowDeletingEvent) Is Nothing) Then
                RaiseEvent SEPInvoiceDataSetRowDeleting(Me, New SEPInvoiceDataSetRowChangeEvent(CType(e.Row,SEPInvoiceDataSetRow), e.Action))
            End If
        End Sub
        
        ''' <summary>
        ''' Rows.Remove takes the row out of the table at once instead of marking it deleted, so no
        ''' pending deletion is left behind for AcceptChanges or a later update to act on.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Sub RemoveSEPInvoiceDataSetRow(ByVal row As SEPInvoiceDataSetRow)
            Me.Rows.Remove(row)
        End Sub
        
        ''' <summary>
        ''' Returns the XML schema type that stands for this table and, as a side effect, makes sure
        ''' xs holds the whole DataSet's schema exactly once. The type is a sequence of two
        ''' wildcards plus two fixed attributes that identify the DataSet namespace and this table
        ''' class.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Shared Function GetTypedTableSchema(ByVal xs As Global.System.Xml.Schema.XmlSchemaSet) As Global.System.Xml.Schema.XmlSchemaComplexType
            Dim type As Global.System.Xml.Schema.XmlSchemaComplexType = New Global.System.Xml.Schema.XmlSchemaComplexType()
            Dim sequence As Global.System.Xml.Schema.XmlSchemaSequence = New Global.System.Xml.Schema.XmlSchemaSequence()
            ' A fresh DataSet is built only to read its Namespace and its serializable schema; no
            ' data from it is used.
            Dim ds As SEPInvoiceDataSet = New SEPInvoiceDataSet()
            ' The first wildcard accepts zero or more elements from the XML Schema namespace,
            ' which leaves room for an inline schema. Decimal.MaxValue is how unbounded occurrence
            ' is expressed, and Lax validates only the elements a schema is known for.
            Dim any1 As Global.System.Xml.Schema.XmlSchemaAny = New Global.System.Xml.Schema.XmlSchemaAny()
            any1.Namespace = "http://www.w3.org/2001/XMLSchema"
            any1.MinOccurs = New Decimal(0)
            any1.MaxOccurs = Decimal.MaxValue
            any1.ProcessContents = Global.System.Xml.Schema.XmlSchemaContentProcessing.Lax
            sequence.Items.Add(any1)
            ' The second wildcard requires one element from the diffgram namespace, the part that
            ' carries the table data. MaxOccurs is left at its default of one.
            Dim any2 As Global.System.Xml.Schema.XmlSchemaAny = New Global.System.Xml.Schema.XmlSchemaAny()
            any2.Namespace = "urn:schemas-microsoft-com:xml-diffgram-v1"
            any2.MinOccurs = New Decimal(1)
            any2.ProcessContents = Global.System.Xml.Schema.XmlSchemaContentProcessing.Lax
            sequence.Items.Add(any2)
            ' Both attributes carry fixed values, so a reader of the schema can tell which DataSet
            ' namespace and which typed table class the content belongs to.
            Dim attribute1 As Global.System.Xml.Schema.XmlSchemaAttribute = New Global.System.Xml.Schema.XmlSchemaAttribute()
            attribute1.Name = "namespace"
            attribute1.FixedValue = ds.Namespace
            type.Attributes.Add(attribute1)
            Dim attribute2 As Global.System.Xml.Schema.XmlSchemaAttribute = New Global.System.Xml.Schema.XmlSchemaAttribute()
            attribute2.Name = "tableTypeName"
            attribute2.FixedValue = "SEPInvoiceDataSetDataTable"
            type.Attributes.Add(attribute2)
            type.Particle = sequence
            ' The rest of the method decides whether this schema must be added to xs or is already
            ' present there.
            Dim dsSchema As Global.System.Xml.Schema.XmlSchema = ds.GetSchemaSerializable
            ' When xs holds nothing for the target namespace, the comparison is skipped entirely
            ' and the schema is added at the end.
            If xs.Contains(dsSchema.TargetNamespace) Then
                Dim s1 As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
                Dim s2 As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
                Try 
                    Dim schema As Global.System.Xml.Schema.XmlSchema = Nothing
                    ' The DataSet schema is serialized once into s1. Each candidate from xs is
                    ' serialized into s2 for comparison with it.
                    dsSchema.Write(s1)
                    ' Only the schemas xs holds for the same target namespace are candidates.
                    Dim schemas As Global.System.Collections.IEnumerator = xs.Schemas(dsSchema.TargetNamespace).GetEnumerator
                    Do While schemas.MoveNext
                        schema = CType(schemas.Current,Global.System.Xml.Schema.XmlSchema)
                        ' Truncating s2 first discards the previous candidate's bytes, so the
                        ' streams only ever compare two whole schemas.
                        s2.SetLength(0)
                        schema.Write(s2)
                        ' Texts of different length cannot match, so the byte-by-byte pass runs
                        ' only for candidates of equal length.
                        If (s1.Length = s2.Length) Then
                            s1.Position = 0
                            s2.Position = 0
                            
                            ' Reads both streams in step and stops at the end of s1 or at the
                            ' first pair of bytes that differ. The loop body is empty because the
                            ' condition does all the work.
                            Do While ((s1.Position <> s1.Length)  _
                                        AndAlso (s1.ReadByte = s2.ReadByte))
                                
                                
                            Loop
                            ' Reaching the end of s1 is taken as a match, and the method returns
                            ' without adding, so xs does not receive the same schema twice.
                            If (s1.Position = s1.Length) Then
                                Return type
                            End If
                        End If
                        
                    Loop
                Finally
                    ' The Finally block closes both streams on every exit, including the early
                    ' Return inside the loop.
                    If (Not (s1) Is Nothing) Then
                        s1.Close
                    End If
                    If (Not (s2) Is Nothing) Then
                        s2.Close
                    End If
                End Try
            End If
            ' Reached when the namespace was absent or no candidate matched. In the latter case xs
            ' ends up with two schemas for one namespace.
            xs.Add(dsSchema)
            Return type
        End Function
    End Class
    
    '''<summary>
    '''Represents the strongly named DataTable class.
    '''</summary>
    <Global.System.Serializable(),  _
     Global.System.Xml.Serialization.XmlSchemaProviderAttribute("GetTypedTableSchema")>  _
    Partial Public Class sellerDataTable
        Inherits Global.System.Data.TypedTableBase(Of sellerRow)
        
        ''' <summary>
        ''' Column fields of the seller table. InitClass fills them when the table builds its own
        ''' columns, and InitVars fills them when the columns already exist. The Column properties
        ''' below hand them out.
        ''' </summary>
        Private columnid As Global.System.Data.DataColumn
        
        Private columnvatUIC As Global.System.Data.DataColumn
        
        Private columnname As Global.System.Data.DataColumn
        
        Private columncountry As Global.System.Data.DataColumn
        
        Private columncity As Global.System.Data.DataColumn
        
        Private columnaddress As Global.System.Data.DataColumn
        
        Private columnresponsible As Global.System.Data.DataColumn
        
        Private columniban As Global.System.Data.DataColumn
        
        Private columnbic As Global.System.Data.DataColumn
        
        Private columnbank As Global.System.Data.DataColumn
        
        ''' <summary>
        ''' Hidden link column holding the key of the invoice row this seller belongs to.
        ''' AddsellerRow fills it from that invoice row's column at index 8.
        ''' </summary>
        Private columnSEPInvoiceDataSet_Id As Global.System.Data.DataColumn
        
        ''' <summary>
        ''' Creates an empty seller table with its full schema. The name "seller" is set before
        ''' InitClass runs. BeginInit and EndInit bracket the column setup so that the table's
        ''' initialization work is done once, after every column and constraint is in place.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Sub New()
            MyBase.New
            Me.TableName = "seller"
            Me.BeginInit
            Me.InitClass
            Me.EndInit
        End Sub
        
        ''' <summary>
        ''' Builds a seller table that takes its naming and culture settings from an existing table.
        ''' It creates no columns, so the column fields stay Nothing until InitVars runs. The table
        ''' passed in must belong to a DataSet, because each comparison reads table.DataSet.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Friend Sub New(ByVal table As Global.System.Data.DataTable)
            MyBase.New
            Me.TableName = table.TableName
            ' Each setting is copied only when it differs from the owning DataSet's value, so a
            ' setting the source table inherited stays inherited here.
            If (table.CaseSensitive <> table.DataSet.CaseSensitive) Then
                Me.CaseSensitive = table.CaseSensitive
            End If
            ' Locales are compared by culture name; for example a table set to "bg-BG" inside an
            ' "en-US" DataSet has its locale copied.
            If (table.Locale.ToString <> table.DataSet.Locale.ToString) Then
                Me.Locale = table.Locale
            End If
            If (table.Namespace <> table.DataSet.Namespace) Then
                Me.Namespace = table.Namespace
            End If
            ' Prefix and MinimumCapacity are copied whatever their value.
            Me.Prefix = table.Prefix
            Me.MinimumCapacity = table.MinimumCapacity
        End Sub
        
        ''' <summary>
        ''' Deserialization path. The base constructor restores columns and rows from info, and
        ''' InitVars only binds the fields to them, because running InitClass here would try to add
        ''' a second set of columns.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
            Me.InitVars
        End Sub
        
        ''' <summary>
        ''' Returns the id column, or Nothing if neither InitClass nor InitVars has run, as after
        ''' the Friend constructor.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property idColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnid
            End Get
        End Property
        
        ''' <summary>
        ''' Gives the vatUIC column, which is nullable and has no length limit set.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property vatUICColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnvatUIC
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property nameColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnname
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property countryColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columncountry
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property cityColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columncity
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property addressColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnaddress
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property responsibleColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnresponsible
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property ibanColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columniban
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property bicColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnbic
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property bankColumn() As Global.System.Data.DataColumn
            Get
                ' Gives the bank column, which is nullable and capped at 255 characters.
                Return Me.columnbank
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property SEPInvoiceDataSet_IdColumn() As Global.System.Data.DataColumn
            Get
                ' Gives the hidden link column that ties each seller row to its invoice.
                Return Me.columnSEPInvoiceDataSet_Id
            End Get
        End Property
        
        ''' <summary>
        ''' Current number of rows in the table, including rows marked deleted that have not been
        ''' accepted yet. Browsable(False) keeps it out of designer property lists.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0"),  _
         Global.System.ComponentModel.Browsable(false)>  _
        Public ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property
        
        ''' <summary>
        ''' Indexed access that casts to sellerRow. An index outside 0 to Count minus 1 throws from
        ''' the underlying row collection.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Default ReadOnly Property Item(ByVal index As Integer) As sellerRow
            Get
                Return CType(Me.Rows(index),sellerRow)
            End Get
        End Property
        
        ''' <summary>
        ''' Typed seller notifications. The OnRow overrides raise them only when at least one
        ''' handler is attached, and only after the base events have run.
        ''' </summary>
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Event sellerRowChanging As sellerRowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Event sellerRowChanged As sellerRowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Event sellerRowDeleting As sellerRowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Event sellerRowDeleted As sellerRowChangeEventHandler
        
        ''' <summary>
        ''' Adds a seller row the caller built with NewsellerRow. Its link column must already hold
        ''' the invoice key, or be left null, before this call.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Overloads Sub AddsellerRow(ByVal row As sellerRow)
            Me.Rows.Add(row)
        End Sub
        
        ''' <summary>
        ''' Creates and adds a seller row from ten values plus an optional parent invoice row. The
        ''' parent's key is copied into the hidden link column; with Nothing as the parent, the link
        ''' stays null, which this column allows.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Overloads Function AddsellerRow(ByVal id As String, ByVal vatUIC As String, ByVal name As String, ByVal country As String, ByVal city As String, ByVal address As String, ByVal responsible As String, ByVal iban As String, ByVal bic As String, ByVal bank As String, ByVal parentSEPInvoiceDataSetRowBySEPInvoiceDataSet_seller As SEPInvoiceDataSetRow) As sellerRow
            Dim rowsellerRow As sellerRow = CType(Me.NewRow,sellerRow)
            ' The order matches InitClass: id, vatUIC, name, country, city, address, responsible,
            ' iban, bic, bank, then the link at index 10.
            Dim columnValuesArray() As Object = New Object() {id, vatUIC, name, country, city, address, responsible, iban, bic, bank, Nothing}
            If (Not (parentSEPInvoiceDataSetRowBySEPInvoiceDataSet_seller) Is Nothing) Then
                ' Index 8 of the invoice row is its SEPInvoiceDataSet_Id, so an invoice whose key
                ' is 3 yields a seller whose link is 3. Reordering the invoice table's columns
                ' would make this read copy a different value.
                columnValuesArray(10) = parentSEPInvoiceDataSetRowBySEPInvoiceDataSet_seller(8)
            End If
            ' A Nothing string for id, name, country, city or address leaves a required column
            ' empty, and the row is refused when it is added on the next line.
            rowsellerRow.ItemArray = columnValuesArray
            Me.Rows.Add(rowsellerRow)
            Return rowsellerRow
        End Function
        
        ''' <summary>
        ''' Copies the seller structure, then rebinds the field-backed Column properties to the
        ''' copy's own columns.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Overrides Function Clone() As Global.System.Data.DataTable
            Dim cln As sellerDataTable = CType(MyBase.Clone,sellerDataTable)
            cln.InitVars
            Return cln
        End Function
        
        ''' <summary>
        ''' Lets base copy operations create a seller table of this typed class.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
            Return New sellerDataTable()
        End Function
        
        ''' <summary>
        ''' Binds fields to the existing columns by name. It must name the same eleven columns that
        ''' InitClass creates.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Friend Sub InitVars()
            Me.columnid = MyBase.Columns("id")
            Me.columnvatUIC = MyBase.Columns("vatUIC")
            Me.columnname = MyBase.Columns("name")
            Me.columncountry = MyBase.Columns("country")
            Me.columncity = MyBase.Columns("city")
            Me.columnaddress = MyBase.Columns("address")
            Me.columnresponsible = MyBase.Columns("responsible")
            Me.columniban = MyBase.Columns("iban")
            Me.columnbic = MyBase.Columns("bic")
            Me.columnbank = MyBase.Columns("bank")
            Me.columnSEPInvoiceDataSet_Id = MyBase.Columns("SEPInvoiceDataSet_Id")
        End Sub
        
        ''' <summary>
        ''' Creates the seller schema: ten string data columns, the hidden link, and the value
        ''' rules. No primary key is defined, so two identical seller rows can coexist.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Private Sub InitClass()
            ' Every data column here is Element-mapped, so each value is written as a child
            ' element of the seller element.
            Me.columnid = New Global.System.Data.DataColumn("id", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnid)
            Me.columnvatUIC = New Global.System.Data.DataColumn("vatUIC", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnvatUIC)
            Me.columnname = New Global.System.Data.DataColumn("name", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnname)
            Me.columncountry = New Global.System.Data.DataColumn("country", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columncountry)
            Me.columncity = New Global.System.Data.DataColumn("city", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columncity)
            Me.columnaddress = New Global.System.Data.DataColumn("address", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnaddress)
            Me.columnresponsible = New Global.System.Data.DataColumn("responsible", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnresponsible)
            Me.columniban = New Global.System.Data.DataColumn("iban", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columniban)
            Me.columnbic = New Global.System.Data.DataColumn("bic", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnbic)
            Me.columnbank = New Global.System.Data.DataColumn("bank", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnbank)
            ' The link column is hidden from XML and has no auto-increment or constraint of its
            ' own; its value comes only from the parent invoice.
            Me.columnSEPInvoiceDataSet_Id = New Global.System.Data.DataColumn("SEPInvoiceDataSet_Id", GetType(Integer), Nothing, Global.System.Data.MappingType.Hidden)
            MyBase.Columns.Add(Me.columnSEPInvoiceDataSet_Id)
            ' id, name, country, city and address are required and limited to 255 characters.
            ' responsible and bank are limited but optional. vatUIC, iban and bic get no limit at
            ' all.
            Me.columnid.AllowDBNull = false
            Me.columnid.MaxLength = 255
            Me.columnname.AllowDBNull = false
            Me.columnname.MaxLength = 255
            Me.columncountry.AllowDBNull = false
            Me.columncountry.MaxLength = 255
            Me.columncity.AllowDBNull = false
            Me.columncity.MaxLength = 255
            Me.columnaddress.AllowDBNull = false
            Me.columnaddress.MaxLength = 255
            Me.columnresponsible.MaxLength = 255
            Me.columnbank.MaxLength = 255
        End Sub
        
        ''' <summary>
        ''' Returns a detached seller row for the caller to fill. It is not counted until it is
        ''' added.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Function NewsellerRow() As sellerRow
            Return CType(Me.NewRow,sellerRow)
        End Function
        
        ''' <summary>
        ''' Returning sellerRow here is what makes NewRow produce the typed row that the casts in
        ''' this class rely on.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
            Return New sellerRow(builder)
        End Function
        
        ''' <summary>
        ''' Names sellerRow as the row class the base table works with.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Function GetRowType() As Global.System.Type
            Return GetType(sellerRow)
        End Function
        
        ''' <summary>
        ''' Base handling first, then the typed changed event, and only when sellerRowChangedEvent,
        ''' the hidden delegate field, is set.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            If (Not (Me.sellerRowChangedEvent) Is Nothing) Then
                RaiseEvent sellerRowChanged(Me, New sellerRowChangeEvent(CType(e.Row,sellerRow), e.Action))
            End If
        End Sub
        
        ''' <summary>
        ''' Typed changing notification, raised before an add or edit takes effect. A handler that
        ''' throws aborts that operation.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            If (Not (Me.sellerRowChangingEvent) Is Nothing) Then
                RaiseEvent sellerRowChanging(Me, New sellerRowChangeEvent(CType(e.Row,sellerRow), e.Action))
            End If
        End Sub
        
        ''' <summary>
        ''' Typed deleted notification, raised once the row's deletion has been applied.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            If (Not (Me.sellerRowDeletedEvent) Is Nothing) Then
                RaiseEvent sellerRowDeleted(Me, New sellerRowChangeEvent(CType(e.Row,sellerRow), e.Action))
            End If
        End Sub
        
        ''' <summary>
        ''' Typed deleting notification, raised while the row is still intact.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            If (Not (Me.sellerRowDeletingEvent) Is Nothing) Then
                RaiseEvent sellerRowDeleting(Me, New sellerRowChangeEvent(CType(e.Row,sellerRow), e.Action))
            End If
        End Sub
        
        ''' <summary>
        ''' Removes the row outright rather than marking it deleted, so the removal leaves nothing
        ''' behind for AcceptChanges to act on.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Sub RemovesellerRow(ByVal row As sellerRow)
            Me.Rows.Remove(row)
        End Sub
        
        ''' <summary>
        ''' Gives XML serialization the schema type for seller data. It registers the invoice
        ''' DataSet's schema in xs unless an identical copy is already there. The wildcards and
        ''' fixed attributes match those of the other tables apart from the tableTypeName value.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Shared Function GetTypedTableSchema(ByVal xs As Global.System.Xml.Schema.XmlSchemaSet) As Global.System.Xml.Schema.XmlSchemaComplexType
            Dim type As Global.System.Xml.Schema.XmlSchemaComplexType = New Global.System.Xml.Schema.XmlSchemaComplexType()
            Dim sequence As Global.System.Xml.Schema.XmlSchemaSequence = New Global.System.Xml.Schema.XmlSchemaSequence()
            ' The DataSet is created only to supply its namespace and schema.
            Dim ds As SEPInvoiceDataSet = New SEPInvoiceDataSet()
            ' Wildcard for an optional, repeatable inline schema from the XML Schema namespace,
            ' validated lax.
            Dim any1 As Global.System.Xml.Schema.XmlSchemaAny = New Global.System.Xml.Schema.XmlSchemaAny()
            any1.Namespace = "http://www.w3.org/2001/XMLSchema"
            any1.MinOccurs = New Decimal(0)
            any1.MaxOccurs = Decimal.MaxValue
            any1.ProcessContents = Global.System.Xml.Schema.XmlSchemaContentProcessing.Lax
            sequence.Items.Add(any1)
            ' Wildcard for the one mandatory diffgram element that holds the seller data.
            Dim any2 As Global.System.Xml.Schema.XmlSchemaAny = New Global.System.Xml.Schema.XmlSchemaAny()
            any2.Namespace = "urn:schemas-microsoft-com:xml-diffgram-v1"
            any2.MinOccurs = New Decimal(1)
            any2.ProcessContents = Global.System.Xml.Schema.XmlSchemaContentProcessing.Lax
            sequence.Items.Add(any2)
            Dim attribute1 As Global.System.Xml.Schema.XmlSchemaAttribute = New Global.System.Xml.Schema.XmlSchemaAttribute()
            attribute1.Name = "namespace"
            attribute1.FixedValue = ds.Namespace
            type.Attributes.Add(attribute1)
            Dim attribute2 As Global.System.Xml.Schema.XmlSchemaAttribute = New Global.System.Xml.Schema.XmlSchemaAttribute()
            attribute2.Name = "tableTypeName"
            ' Fixes tableTypeName to this class's name, which is what separates this schema type
            ' from those of the other tables in the DataSet.
            attribute2.FixedValue = "sellerDataTable"
            type.Attributes.Add(attribute2)
            type.Particle = sequence
            Dim dsSchema As Global.System.Xml.Schema.XmlSchema = ds.GetSchemaSerializable
            ' Comparison is only needed when xs already knows the DataSet's target namespace.
            If xs.Contains(dsSchema.TargetNamespace) Then
                Dim s1 As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
                Dim s2 As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
                Try 
                    Dim schema As Global.System.Xml.Schema.XmlSchema = Nothing
                    dsSchema.Write(s1)
                    Dim schemas As Global.System.Collections.IEnumerator = xs.Schemas(dsSchema.TargetNamespace).GetEnumerator
                    Do While schemas.MoveNext
                        schema = CType(schemas.Current,Global.System.Xml.Schema.XmlSchema)
                        ' s2 is emptied before each candidate is written, so leftover bytes from a
                        ' longer earlier candidate cannot mix into the comparison.
                        s2.SetLength(0)
                        schema.Write(s2)
                        ' Equal length is checked before any byte is compared.
                        If (s1.Length = s2.Length) Then
                            s1.Position = 0
                            s2.Position = 0
                            
                            ' Byte-wise walk that stops at the first difference or at the end of
                            ' s1.
                            Do While ((s1.Position <> s1.Length)  _
                                        AndAlso (s1.ReadByte = s2.ReadByte))
                                
                                
                            Loop
                            ' A walk that reached the end of s1 counts as identical, so xs is left
                            ' unchanged.
                            If (s1.Position = s1.Length) Then
                                Return type
                            End If
                        End If
                        
                    Loop
                Finally
                    ' Both streams are closed here whether the method returns early or falls
                    ' through.
                    If (Not (s1) Is Nothing) Then
                        s1.Close
                    End If
                    If (Not (s2) Is Nothing) Then
                        s2.Close
                    End If
                End Try
            End If
            ' No identical schema was found, so the DataSet schema is added to xs.
            xs.Add(dsSchema)
            Return type
        End Function
    End Class
    
    '''<summary>
    '''Represents the strongly named DataTable class.
    '''</summary>
    <Global.System.Serializable(),  _
     Global.System.Xml.Serialization.XmlSchemaProviderAttribute("GetTypedTableSchema")>  _
    Partial Public Class buyerDataTable
        Inherits Global.System.Data.TypedTableBase(Of buyerRow)
        
        ''' <summary>
        ''' Column fields of the buyer table, bound by InitClass or InitVars and exposed through the
        ''' Column properties.
        ''' </summary>
        Private columnid As Global.System.Data.DataColumn
        
        Private columnvatUIC As Global.System.Data.DataColumn
        
        Private columnname As Global.System.Data.DataColumn
        
        Private columncountry As Global.System.Data.DataColumn
        
        Private columncity As Global.System.Data.DataColumn
        
        Private columnaddress As Global.System.Data.DataColumn
        
        Private columnresponsible As Global.System.Data.DataColumn
        
        ''' <summary>
        ''' Hidden link to the parent invoice's SEPInvoiceDataSet_Id, filled by AddbuyerRow from the
        ''' invoice row's index 8.
        ''' </summary>
        Private columnSEPInvoiceDataSet_Id As Global.System.Data.DataColumn
        
        ''' <summary>
        ''' Creates an empty table named "buyer" and builds its schema between BeginInit and
        ''' EndInit, so initialization work runs once, after every column exists.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Sub New()
            MyBase.New
            Me.TableName = "buyer"
            Me.BeginInit
            Me.InitClass
            Me.EndInit
        End Sub
        
        ''' <summary>
        ''' Copies name, case sensitivity, locale, namespace, prefix and capacity from an existing
        ''' table without creating columns. The source table must have a DataSet.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Friend Sub New(ByVal table As Global.System.Data.DataTable)
            MyBase.New
            Me.TableName = table.TableName
            ' Case sensitivity is copied only when the source table overrides its DataSet's
            ' setting.
            If (table.CaseSensitive <> table.DataSet.CaseSensitive) Then
                Me.CaseSensitive = table.CaseSensitive
            End If
            If (table.Locale.ToString <> table.DataSet.Locale.ToString) Then
                Me.Locale = table.Locale
            End If
            ' Namespace follows the same rule: inherited values are left to be inherited.
            If (table.Namespace <> table.DataSet.Namespace) Then
                Me.Namespace = table.Namespace
            End If
            Me.Prefix = table.Prefix
            Me.MinimumCapacity = table.MinimumCapacity
        End Sub
        
        ''' <summary>
        ''' Restores a serialized buyer table. The base constructor brings back the columns, and
        ''' InitVars only rebinds the fields to them.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
            Me.InitVars
        End Sub
        
        ''' <summary>
        ''' Gives the buyer id column, which is required and capped at 255 characters.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property idColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnid
            End Get
        End Property
        
        ''' <summary>
        ''' Gives the vatUIC column, which is nullable and has no length limit.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property vatUICColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnvatUIC
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property nameColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnname
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property countryColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columncountry
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property cityColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columncity
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property addressColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnaddress
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property responsibleColumn() As Global.System.Data.DataColumn
            Get
                ' Gives the responsible column, which is nullable and capped at 255 characters.
                Return Me.columnresponsible
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property SEPInvoiceDataSet_IdColumn() As Global.System.Data.DataColumn
            Get
                ' Gives the hidden column that ties a buyer to its invoice.
                Return Me.columnSEPInvoiceDataSet_Id
            End Get
        End Property
        
        ''' <summary>
        ''' Row count, including rows marked deleted but not yet accepted. It is hidden from
        ''' designer property lists.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0"),  _
         Global.System.ComponentModel.Browsable(false)>  _
        Public ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property
        
        ''' <summary>
        ''' Typed indexer over Rows. An out-of-range index throws.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Default ReadOnly Property Item(ByVal index As Integer) As buyerRow
            Get
                Return CType(Me.Rows(index),buyerRow)
            End Get
        End Property
        
        ''' <summary>
        ''' Typed buyer notifications, raised by the OnRow overrides after the base events, and only
        ''' when a handler is attached.
        ''' </summary>
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Event buyerRowChanging As buyerRowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Event buyerRowChanged As buyerRowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Event buyerRowDeleting As buyerRowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Event buyerRowDeleted As buyerRowChangeEventHandler
        
        ''' <summary>
        ''' Adds a buyer row built through NewbuyerRow, and checks the required columns at this
        ''' point.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Overloads Sub AddbuyerRow(ByVal row As buyerRow)
            Me.Rows.Add(row)
        End Sub
        
        ''' <summary>
        ''' Creates and adds a buyer row from seven values plus an optional parent invoice,
        ''' returning the new row. Unlike the seller table, buyer has no bank columns, so the link
        ''' sits at index 7.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Overloads Function AddbuyerRow(ByVal id As String, ByVal vatUIC As String, ByVal name As String, ByVal country As String, ByVal city As String, ByVal address As String, ByVal responsible As String, ByVal parentSEPInvoiceDataSetRowBySEPInvoiceDataSet_buyer As SEPInvoiceDataSetRow) As buyerRow
            Dim rowbuyerRow As buyerRow = CType(Me.NewRow,buyerRow)
            ' Values follow InitClass order: id, vatUIC, name, country, city, address,
            ' responsible, then the link.
            Dim columnValuesArray() As Object = New Object() {id, vatUIC, name, country, city, address, responsible, Nothing}
            If (Not (parentSEPInvoiceDataSetRowBySEPInvoiceDataSet_buyer) Is Nothing) Then
                ' The parent's index 8 is its SEPInvoiceDataSet_Id; for example an invoice keyed 5
                ' gives the buyer a link of 5. Without a parent the link stays null.
                columnValuesArray(7) = parentSEPInvoiceDataSetRowBySEPInvoiceDataSet_buyer(8)
            End If
            rowbuyerRow.ItemArray = columnValuesArray
            ' Adding raises the change events with the Add action and enforces the not-null rules
            ' on id, name, country, city and address.
            Me.Rows.Add(rowbuyerRow)
            Return rowbuyerRow
        End Function
        
        ''' <summary>
        ''' Copies the buyer table's structure and rebinds its fields to the copy's columns.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Overrides Function Clone() As Global.System.Data.DataTable
            Dim cln As buyerDataTable = CType(MyBase.Clone,buyerDataTable)
            cln.InitVars
            Return cln
        End Function
        
        ''' <summary>
        ''' Factory that base copy operations use to get a typed buyer table.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
            Return New buyerDataTable()
        End Function
        
        ''' <summary>
        ''' Binds fields to existing columns by name; a name missing from Columns leaves its field
        ''' Nothing.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Friend Sub InitVars()
            Me.columnid = MyBase.Columns("id")
            Me.columnvatUIC = MyBase.Columns("vatUIC")
            Me.columnname = MyBase.Columns("name")
            Me.columncountry = MyBase.Columns("country")
            Me.columncity = MyBase.Columns("city")
            Me.columnaddress = MyBase.Columns("address")
            Me.columnresponsible = MyBase.Columns("responsible")
            Me.columnSEPInvoiceDataSet_Id = MyBase.Columns("SEPInvoiceDataSet_Id")
        End Sub
        
        ''' <summary>
        ''' Creates seven string data columns and the hidden link. There is no primary key, so
        ''' identical buyer rows are not rejected.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Private Sub InitClass()
            ' Element mapping writes each buyer value as a child element.
            Me.columnid = New Global.System.Data.DataColumn("id", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnid)
            Me.columnvatUIC = New Global.System.Data.DataColumn("vatUIC", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnvatUIC)
            Me.columnname = New Global.System.Data.DataColumn("name", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnname)
            Me.columncountry = New Global.System.Data.DataColumn("country", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columncountry)
            Me.columncity = New Global.System.Data.DataColumn("city", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columncity)
            Me.columnaddress = New Global.System.Data.DataColumn("address", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnaddress)
            Me.columnresponsible = New Global.System.Data.DataColumn("responsible", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnresponsible)
            ' Hidden, so the link is not written to XML; its value comes only from the parent
            ' invoice.
            Me.columnSEPInvoiceDataSet_Id = New Global.System.Data.DataColumn("SEPInvoiceDataSet_Id", GetType(Integer), Nothing, Global.System.Data.MappingType.Hidden)
            MyBase.Columns.Add(Me.columnSEPInvoiceDataSet_Id)
            ' The first five data columns are required and capped at 255 characters. vatUIC stays
            ' unlimited and optional, and responsible is optional with the same cap.
            Me.columnid.AllowDBNull = false
            Me.columnid.MaxLength = 255
            Me.columnname.AllowDBNull = false
            Me.columnname.MaxLength = 255
            Me.columncountry.AllowDBNull = false
            Me.columncountry.MaxLength = 255
            Me.columncity.AllowDBNull = false
            Me.columncity.MaxLength = 255
            Me.columnaddress.AllowDBNull = false
            Me.columnaddress.MaxLength = 255
            Me.columnresponsible.MaxLength = 255
        End Sub
        
        ''' <summary>
        ''' Returns a detached buyer row that is not yet counted.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Function NewbuyerRow() As buyerRow
            Return CType(Me.NewRow,buyerRow)
        End Function
        
        ''' <summary>
        ''' Factory that makes NewRow return buyerRow instances.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
            Return New buyerRow(builder)
        End Function
        
        ''' <summary>
        ''' Declares buyerRow as the row class of this table.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Function GetRowType() As Global.System.Type
            Return GetType(buyerRow)
        End Function
        
        ''' <summary>
        ''' Raises the typed changed event after the base event, and skips building the event object
        ''' when buyerRowChangedEvent is Nothing.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            If (Not (Me.buyerRowChangedEvent) Is Nothing) Then
                RaiseEvent buyerRowChanged(Me, New buyerRowChangeEvent(CType(e.Row,buyerRow), e.Action))
            End If
        End Sub
        
        ''' <summary>
        ''' Raises the typed changing event before the change takes effect. An exception from a
        ''' handler propagates to the caller of the add or edit.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            If (Not (Me.buyerRowChangingEvent) Is Nothing) Then
                RaiseEvent buyerRowChanging(Me, New buyerRowChangeEvent(CType(e.Row,buyerRow), e.Action))
            End If
        End Sub
        
        ''' <summary>
        ''' Raises the typed deleted event after the deletion.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            If (Not (Me.buyerRowDeletedEvent) Is Nothing) Then
                RaiseEvent buyerRowDeleted(Me, New buyerRowChangeEvent(CType(e.Row,buyerRow), e.Action))
            End If
        End Sub
        
        ''' <summary>
        ''' Raises the typed deleting event before the deletion, while the row's values are still
        ''' readable.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            If (Not (Me.buyerRowDeletingEvent) Is Nothing) Then
                RaiseEvent buyerRowDeleting(Me, New buyerRowChangeEvent(CType(e.Row,buyerRow), e.Action))
            End If
        End Sub
        
        ''' <summary>
        ''' Detaches the buyer row from the table at once instead of marking it deleted.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Sub RemovebuyerRow(ByVal row As buyerRow)
            Me.Rows.Remove(row)
        End Sub
        
        ''' <summary>
        ''' Schema-provider method for buyer data. It returns the wildcard-based type and adds the
        ''' DataSet schema to xs unless an identical one is present.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Shared Function GetTypedTableSchema(ByVal xs As Global.System.Xml.Schema.XmlSchemaSet) As Global.System.Xml.Schema.XmlSchemaComplexType
            Dim type As Global.System.Xml.Schema.XmlSchemaComplexType = New Global.System.Xml.Schema.XmlSchemaComplexType()
            Dim sequence As Global.System.Xml.Schema.XmlSchemaSequence = New Global.System.Xml.Schema.XmlSchemaSequence()
            ' Source of the namespace and schema only.
            Dim ds As SEPInvoiceDataSet = New SEPInvoiceDataSet()
            ' Optional inline-schema wildcard with unbounded occurrence.
            Dim any1 As Global.System.Xml.Schema.XmlSchemaAny = New Global.System.Xml.Schema.XmlSchemaAny()
            any1.Namespace = "http://www.w3.org/2001/XMLSchema"
            any1.MinOccurs = New Decimal(0)
            any1.MaxOccurs = Decimal.MaxValue
            any1.ProcessContents = Global.System.Xml.Schema.XmlSchemaContentProcessing.Lax
            sequence.Items.Add(any1)
            ' Mandatory single diffgram wildcard that carries the data.
            Dim any2 As Global.System.Xml.Schema.XmlSchemaAny = New Global.System.Xml.Schema.XmlSchemaAny()
            any2.Namespace = "urn:schemas-microsoft-com:xml-diffgram-v1"
            any2.MinOccurs = New Decimal(1)
            any2.ProcessContents = Global.System.Xml.Schema.XmlSchemaContentProcessing.Lax
            sequence.Items.Add(any2)
            Dim attribute1 As Global.System.Xml.Schema.XmlSchemaAttribute = New Global.System.Xml.Schema.XmlSchemaAttribute()
            attribute1.Name = "namespace"
            attribute1.FixedValue = ds.Namespace
            type.Attributes.Add(attribute1)
            Dim attribute2 As Global.System.Xml.Schema.XmlSchemaAttribute = New Global.System.Xml.Schema.XmlSchemaAttribute()
            attribute2.Name = "tableTypeName"
            ' Ties the schema type to this buyer table class through the fixed tableTypeName
            ' value.
            attribute2.FixedValue = "buyerDataTable"
            type.Attributes.Add(attribute2)
            type.Particle = sequence
            Dim dsSchema As Global.System.Xml.Schema.XmlSchema = ds.GetSchemaSerializable
            ' Without a schema for this namespace in xs there is nothing to compare, so the code
            ' goes straight to adding.
            If xs.Contains(dsSchema.TargetNamespace) Then
                Dim s1 As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
                Dim s2 As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
                Try 
                    Dim schema As Global.System.Xml.Schema.XmlSchema = Nothing
                    ' Serialized once, then compared against every same-namespace candidate that
                    ' xs holds.
                    dsSchema.Write(s1)
                    Dim schemas As Global.System.Collections.IEnumerator = xs.Schemas(dsSchema.TargetNamespace).GetEnumerator
                    Do While schemas.MoveNext
                        schema = CType(schemas.Current,Global.System.Xml.Schema.XmlSchema)
                        s2.SetLength(0)
                        schema.Write(s2)
                        ' Candidates of a different length are passed over without reading any
                        ' bytes.
                        If (s1.Length = s2.Length) Then
                            s1.Position = 0
                            s2.Position = 0
                            
                            ' Advances through both streams until the bytes differ or s1 runs out.
                            Do While ((s1.Position <> s1.Length)  _
                                        AndAlso (s1.ReadByte = s2.ReadByte))
                                
                                
                            Loop
                            ' Running out of s1 means a match, so the method returns before any
                            ' Add.
                            If (s1.Position = s1.Length) Then
                                Return type
                            End If
                        End If
                        
                    Loop
                Finally
                    ' Cleanup that runs on both the early-return path and the normal path.
                    If (Not (s1) Is Nothing) Then
                        s1.Close
                    End If
                    If (Not (s2) Is Nothing) Then
                        s2.Close
                    End If
                End Try
            End If
            ' Adds the schema when it is new to xs or differs from every candidate.
            xs.Add(dsSchema)
            Return type
        End Function
    End Class
    
    '''<summary>
    '''Represents the strongly named DataTable class.
    '''</summary>
    <Global.System.Serializable(),  _
     Global.System.Xml.Serialization.XmlSchemaProviderAttribute("GetTypedTableSchema")>  _
    Partial Public Class goodsDataTable
        Inherits Global.System.Data.TypedTableBase(Of goodsRow)
        
        ''' <summary>
        ''' Column fields of the goods table, bound by InitClass or InitVars.
        ''' </summary>
        Private columnamount As Global.System.Data.DataColumn
        
        Private columnvatAmount As Global.System.Data.DataColumn
        
        Private columntotalAmount As Global.System.Data.DataColumn
        
        ''' <summary>
        ''' goods_Id is this table's own auto-increment primary key. The row table copies it from
        ''' index 3 to tie line items to their goods block.
        ''' </summary>
        Private columngoods_Id As Global.System.Data.DataColumn
        
        ''' <summary>
        ''' Hidden link to the parent invoice, filled from the invoice row's index 8.
        ''' </summary>
        Private columnSEPInvoiceDataSet_Id As Global.System.Data.DataColumn
        
        ''' <summary>
        ''' Creates an empty table named "goods" and builds its schema inside BeginInit and EndInit.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Sub New()
            MyBase.New
            Me.TableName = "goods"
            Me.BeginInit
            Me.InitClass
            Me.EndInit
        End Sub
        
        ''' <summary>
        ''' Takes name, culture and capacity settings from an existing table without creating
        ''' columns. table.DataSet must not be Nothing.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Friend Sub New(ByVal table As Global.System.Data.DataTable)
            MyBase.New
            Me.TableName = table.TableName
            If (table.CaseSensitive <> table.DataSet.CaseSensitive) Then
                Me.CaseSensitive = table.CaseSensitive
            End If
            ' Locale is copied only when its culture name differs from the DataSet's.
            If (table.Locale.ToString <> table.DataSet.Locale.ToString) Then
                Me.Locale = table.Locale
            End If
            If (table.Namespace <> table.DataSet.Namespace) Then
                Me.Namespace = table.Namespace
            End If
            Me.Prefix = table.Prefix
            Me.MinimumCapacity = table.MinimumCapacity
        End Sub
        
        ''' <summary>
        ''' Restores a serialized goods table and rebinds the fields through InitVars instead of
        ''' recreating the columns.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
            Me.InitVars
        End Sub
        
        ''' <summary>
        ''' Gives the amount column, a required Decimal written as an XML attribute.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property amountColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnamount
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property vatAmountColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnvatAmount
            End Get
        End Property
        
        ''' <summary>
        ''' Gives the totalAmount column, which is also required and attribute-mapped.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property totalAmountColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columntotalAmount
            End Get
        End Property
        
        ''' <summary>
        ''' Gives the goods table's own key column, which is what line items point to.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property goods_IdColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columngoods_Id
            End Get
        End Property
        
        ''' <summary>
        ''' Gives the hidden link column to the parent invoice.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property SEPInvoiceDataSet_IdColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnSEPInvoiceDataSet_Id
            End Get
        End Property
        
        ''' <summary>
        ''' Number of goods rows, including deleted ones that have not been accepted yet.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0"),  _
         Global.System.ComponentModel.Browsable(false)>  _
        Public ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property
        
        ''' <summary>
        ''' Typed indexer over the goods rows. An out-of-range index throws.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Default ReadOnly Property Item(ByVal index As Integer) As goodsRow
            Get
                Return CType(Me.Rows(index),goodsRow)
            End Get
        End Property
        
        ''' <summary>
        ''' Typed goods notifications raised by the OnRow overrides.
        ''' </summary>
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Event goodsRowChanging As goodsRowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Event goodsRowChanged As goodsRowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Event goodsRowDeleting As goodsRowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Event goodsRowDeleted As goodsRowChangeEventHandler
        
        ''' <summary>
        ''' Adds a prepared goods row. Its goods_Id is already set by NewgoodsRow through
        ''' auto-increment.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Overloads Sub AddgoodsRow(ByVal row As goodsRow)
            Me.Rows.Add(row)
        End Sub
        
        ''' <summary>
        ''' Creates and adds a goods row from three amounts and an optional parent invoice. The
        ''' amounts are Decimal values and cannot be Nothing, so the three required columns always
        ''' receive a value through this overload.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Overloads Function AddgoodsRow(ByVal amount As Decimal, ByVal vatAmount As Decimal, ByVal totalAmount As Decimal, ByVal parentSEPInvoiceDataSetRowBySEPInvoiceDataSet_goods As SEPInvoiceDataSetRow) As goodsRow
            Dim rowgoodsRow As goodsRow = CType(Me.NewRow,goodsRow)
            ' Five entries: the three amounts, Nothing for goods_Id so it is generated, and
            ' Nothing for the link unless a parent is given.
            Dim columnValuesArray() As Object = New Object() {amount, vatAmount, totalAmount, Nothing, Nothing}
            If (Not (parentSEPInvoiceDataSetRowBySEPInvoiceDataSet_goods) Is Nothing) Then
                ' Copies the invoice's SEPInvoiceDataSet_Id from index 8 into the link at index 4;
                ' for example a parent keyed 0 gives a goods row whose link is 0.
                columnValuesArray(4) = parentSEPInvoiceDataSetRowBySEPInvoiceDataSet_goods(8)
            End If
            rowgoodsRow.ItemArray = columnValuesArray
            ' The returned row's generated goods_Id is what AddrowRow later reads from index 3.
            Me.Rows.Add(rowgoodsRow)
            Return rowgoodsRow
        End Function
        
        ''' <summary>
        ''' Copies the goods structure and rebinds the five column fields to the copy.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Overrides Function Clone() As Global.System.Data.DataTable
            Dim cln As goodsDataTable = CType(MyBase.Clone,goodsDataTable)
            cln.InitVars
            Return cln
        End Function
        
        ''' <summary>
        ''' Lets base copy operations create a goods table of this typed class.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
            Return New goodsDataTable()
        End Function
        
        ''' <summary>
        ''' Binds fields by name to existing columns, and must list the same five names InitClass
        ''' uses.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Friend Sub InitVars()
            Me.columnamount = MyBase.Columns("amount")
            Me.columnvatAmount = MyBase.Columns("vatAmount")
            Me.columntotalAmount = MyBase.Columns("totalAmount")
            Me.columngoods_Id = MyBase.Columns("goods_Id")
            Me.columnSEPInvoiceDataSet_Id = MyBase.Columns("SEPInvoiceDataSet_Id")
        End Sub
        
        ''' <summary>
        ''' Creates three Decimal amount columns, the goods key and the invoice link, then makes
        ''' goods_Id the primary key.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Private Sub InitClass()
            ' The amount columns are attribute-mapped, so amount, vatAmount and totalAmount are
            ' written as attributes of the goods element.
            Me.columnamount = New Global.System.Data.DataColumn("amount", GetType(Decimal), Nothing, Global.System.Data.MappingType.Attribute)
            MyBase.Columns.Add(Me.columnamount)
            Me.columnvatAmount = New Global.System.Data.DataColumn("vatAmount", GetType(Decimal), Nothing, Global.System.Data.MappingType.Attribute)
            MyBase.Columns.Add(Me.columnvatAmount)
            Me.columntotalAmount = New Global.System.Data.DataColumn("totalAmount", GetType(Decimal), Nothing, Global.System.Data.MappingType.Attribute)
            MyBase.Columns.Add(Me.columntotalAmount)
            ' The goods key is hidden from XML. It exists only for linking rows.
            Me.columngoods_Id = New Global.System.Data.DataColumn("goods_Id", GetType(Integer), Nothing, Global.System.Data.MappingType.Hidden)
            MyBase.Columns.Add(Me.columngoods_Id)
            ' The invoice link gets no constraint and stays nullable.
            Me.columnSEPInvoiceDataSet_Id = New Global.System.Data.DataColumn("SEPInvoiceDataSet_Id", GetType(Integer), Nothing, Global.System.Data.MappingType.Hidden)
            MyBase.Columns.Add(Me.columnSEPInvoiceDataSet_Id)
            ' True makes the constraint on goods_Id the primary key, so duplicate keys are
            ' refused.
            Me.Constraints.Add(New Global.System.Data.UniqueConstraint("Constraint1", New Global.System.Data.DataColumn() {Me.columngoods_Id}, true))
            ' Each amount is required, and the empty namespace keeps each attribute unqualified.
            Me.columnamount.AllowDBNull = false
            Me.columnamount.Namespace = ""
            Me.columnvatAmount.AllowDBNull = false
            Me.columnvatAmount.Namespace = ""
            Me.columntotalAmount.AllowDBNull = false
            Me.columntotalAmount.Namespace = ""
            ' goods_Id numbers itself on add. The two following settings duplicate what the
            ' primary key already requires.
            Me.columngoods_Id.AutoIncrement = true
            Me.columngoods_Id.AllowDBNull = false
            Me.columngoods_Id.Unique = true
        End Sub
        
        ''' <summary>
        ''' Returns a detached goods row whose goods_Id has already been generated.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Function NewgoodsRow() As goodsRow
            Return CType(Me.NewRow,goodsRow)
        End Function
        
        ''' <summary>
        ''' Factory behind NewRow for goodsRow.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
            Return New goodsRow(builder)
        End Function
        
        ''' <summary>
        ''' Declares goodsRow as this table's row class.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Function GetRowType() As Global.System.Type
            Return GetType(goodsRow)
        End Function
        
        ''' <summary>
        ''' Base changed handling runs first; the typed event is raised only when
        ''' goodsRowChangedEvent holds handlers.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            If (Not (Me.goodsRowChangedEvent) Is Nothing) Then
                RaiseEvent goodsRowChanged(Me, New goodsRowChangeEvent(CType(e.Row,goodsRow), e.Action))
            End If
        End Sub
        
        ''' <summary>
        ''' Typed changing notification, raised before the change is committed.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            If (Not (Me.goodsRowChangingEvent) Is Nothing) Then
                RaiseEvent goodsRowChanging(Me, New goodsRowChangeEvent(CType(e.Row,goodsRow), e.Action))
            End If
        End Sub
        
        ''' <summary>
        ''' Typed deleted notification, raised once deletion is done.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            If (Not (Me.goodsRowDeletedEvent) Is Nothing) Then
                RaiseEvent goodsRowDeleted(Me, New goodsRowChangeEvent(CType(e.Row,goodsRow), e.Action))
            End If
        End Sub
        
        ''' <summary>
        ''' Typed deleting notification, raised while the goods row is still readable.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            If (Not (Me.goodsRowDeletingEvent) Is Nothing) Then
                RaiseEvent goodsRowDeleting(Me, New goodsRowChangeEvent(CType(e.Row,goodsRow), e.Action))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes the goods row out of the table immediately rather than marking it deleted.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Sub RemovegoodsRow(ByVal row As goodsRow)
            Me.Rows.Remove(row)
        End Sub
        
        ''' <summary>
        ''' Schema provider for goods data. It builds the same two-wildcard type with this table's
        ''' name and puts the DataSet schema into xs at most once per identical copy.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Shared Function GetTypedTableSchema(ByVal xs As Global.System.Xml.Schema.XmlSchemaSet) As Global.System.Xml.Schema.XmlSchemaComplexType
            Dim type As Global.System.Xml.Schema.XmlSchemaComplexType = New Global.System.Xml.Schema.XmlSchemaComplexType()
            Dim sequence As Global.System.Xml.Schema.XmlSchemaSequence = New Global.System.Xml.Schema.XmlSchemaSequence()
            ' Supplies the namespace and the schema to register.
            Dim ds As SEPInvoiceDataSet = New SEPInvoiceDataSet()
            ' Inline-schema wildcard: zero or more occurrences, lax validation.
            Dim any1 As Global.System.Xml.Schema.XmlSchemaAny = New Global.System.Xml.Schema.XmlSchemaAny()
            any1.Namespace = "http://www.w3.org/2001/XMLSchema"
            any1.MinOccurs = New Decimal(0)
            any1.MaxOccurs = Decimal.MaxValue
            any1.ProcessContents = Global.System.Xml.Schema.XmlSchemaContentProcessing.Lax
            sequence.Items.Add(any1)
            ' Diffgram wildcard: at least one occurrence, lax validation.
            Dim any2 As Global.System.Xml.Schema.XmlSchemaAny = New Global.System.Xml.Schema.XmlSchemaAny()
            any2.Namespace = "urn:schemas-microsoft-com:xml-diffgram-v1"
            any2.MinOccurs = New Decimal(1)
            any2.ProcessContents = Global.System.Xml.Schema.XmlSchemaContentProcessing.Lax
            sequence.Items.Add(any2)
            Dim attribute1 As Global.System.Xml.Schema.XmlSchemaAttribute = New Global.System.Xml.Schema.XmlSchemaAttribute()
            attribute1.Name = "namespace"
            attribute1.FixedValue = ds.Namespace
            type.Attributes.Add(attribute1)
            Dim attribute2 As Global.System.Xml.Schema.XmlSchemaAttribute = New Global.System.Xml.Schema.XmlSchemaAttribute()
            attribute2.Name = "tableTypeName"
            ' Identifies the goods table class in the returned type.
            attribute2.FixedValue = "goodsDataTable"
            type.Attributes.Add(attribute2)
            type.Particle = sequence
            Dim dsSchema As Global.System.Xml.Schema.XmlSchema = ds.GetSchemaSerializable
            ' The search for an identical schema runs only when the namespace is already
            ' registered.
            If xs.Contains(dsSchema.TargetNamespace) Then
                Dim s1 As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
                Dim s2 As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
                Try 
                    Dim schema As Global.System.Xml.Schema.XmlSchema = Nothing
                    dsSchema.Write(s1)
                    Dim schemas As Global.System.Collections.IEnumerator = xs.Schemas(dsSchema.TargetNamespace).GetEnumerator
                    Do While schemas.MoveNext
                        schema = CType(schemas.Current,Global.System.Xml.Schema.XmlSchema)
                        ' Clears the comparison buffer before writing the next candidate.
                        s2.SetLength(0)
                        schema.Write(s2)
                        ' Length mismatch rules a candidate out without reading its bytes.
                        If (s1.Length = s2.Length) Then
                            s1.Position = 0
                            s2.Position = 0
                            
                            ' Step-by-step byte comparison with an empty loop body.
                            Do While ((s1.Position <> s1.Length)  _
                                        AndAlso (s1.ReadByte = s2.ReadByte))
                                
                                
                            Loop
                            ' A completed walk means a match, so the method returns without
                            ' changing xs.
                            If (s1.Position = s1.Length) Then
                                Return type
                            End If
                        End If
                        
                    Loop
                Finally
                    ' Releases both buffers on every exit path.
                    If (Not (s1) Is Nothing) Then
                        s1.Close
                    End If
                    If (Not (s2) Is Nothing) Then
                        s2.Close
                    End If
                End Try
            End If
            ' Adds the schema when no identical copy exists.
            xs.Add(dsSchema)
            Return type
        End Function
    End Class
    
    '''<summary>
    '''Represents the strongly named DataTable class.
    '''</summary>
    <Global.System.Serializable(),  _
     Global.System.Xml.Serialization.XmlSchemaProviderAttribute("GetTypedTableSchema")>  _
    Partial Public Class rowDataTable
        Inherits Global.System.Data.TypedTableBase(Of rowRow)
        
        ''' <summary>
        ''' Column fields of the line-item table, bound by InitClass or InitVars.
        ''' </summary>
        Private columndescription As Global.System.Data.DataColumn
        
        Private columnnumber As Global.System.Data.DataColumn
        
        Private columncode As Global.System.Data.DataColumn
        
        Private columnquantity As Global.System.Data.DataColumn
        
        Private columnunits As Global.System.Data.DataColumn
        
        Private columnunitPrice As Global.System.Data.DataColumn
        
        Private columndiscount As Global.System.Data.DataColumn
        
        Private columndiscountPercent As Global.System.Data.DataColumn
        
        Private columnamount As Global.System.Data.DataColumn
        
        Private columnccy As Global.System.Data.DataColumn
        
        ''' <summary>
        ''' row_Id is the line item's own auto-increment key. customFields rows copy it from index
        ''' 10.
        ''' </summary>
        Private columnrow_Id As Global.System.Data.DataColumn
        
        ''' <summary>
        ''' Hidden link to the parent goods row, filled from that row's goods_Id at index 3.
        ''' </summary>
        Private columngoods_Id As Global.System.Data.DataColumn
        
        ''' <summary>
        ''' Creates an empty table named "row" and builds its schema inside BeginInit and EndInit.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Sub New()
            MyBase.New
            Me.TableName = "row"
            Me.BeginInit
            Me.InitClass
            Me.EndInit
        End Sub
        
        ''' <summary>
        ''' Adopts another table's name and settings without creating columns. The source table must
        ''' belong to a DataSet.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Friend Sub New(ByVal table As Global.System.Data.DataTable)
            MyBase.New
            Me.TableName = table.TableName
            ' Case sensitivity is copied only when it departs from the DataSet's setting.
            If (table.CaseSensitive <> table.DataSet.CaseSensitive) Then
                Me.CaseSensitive = table.CaseSensitive
            End If
            If (table.Locale.ToString <> table.DataSet.Locale.ToString) Then
                Me.Locale = table.Locale
            End If
            If (table.Namespace <> table.DataSet.Namespace) Then
                Me.Namespace = table.Namespace
            End If
            Me.Prefix = table.Prefix
            Me.MinimumCapacity = table.MinimumCapacity
        End Sub
        
        ''' <summary>
        ''' Serialization constructor. The base restores columns and rows, and InitVars rebinds the
        ''' twelve fields to them.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
            Me.InitVars
        End Sub
        
        ''' <summary>
        ''' Gives the description column, which is required and has no length limit.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property descriptionColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columndescription
            End Get
        End Property
        
        ''' <summary>
        ''' Gives the integer line number column, which is required.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property numberColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnnumber
            End Get
        End Property
        
        ''' <summary>
        ''' Gives the code column, which is optional and capped at 255 characters.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property codeColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columncode
            End Get
        End Property
        
        ''' <summary>
        ''' Gives the quantity column, a required Decimal.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property quantityColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnquantity
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property unitsColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnunits
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property unitPriceColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnunitPrice
            End Get
        End Property
        
        ''' <summary>
        ''' Gives the discount column, an optional Decimal.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property discountColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columndiscount
            End Get
        End Property
        
        ''' <summary>
        ''' Gives the discountPercent column, also an optional Decimal.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property discountPercentColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columndiscountPercent
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property amountColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnamount
            End Get
        End Property
        
        ''' <summary>
        ''' Gives the ccy column, an optional string with no length limit.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property ccyColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnccy
            End Get
        End Property
        
        ''' <summary>
        ''' Gives the line item's own key column.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property row_IdColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnrow_Id
            End Get
        End Property
        
        ''' <summary>
        ''' Gives the hidden link to the parent goods row.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property goods_IdColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columngoods_Id
            End Get
        End Property
        
        ''' <summary>
        ''' Number of line items in the table, including deleted ones that have not been accepted.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0"),  _
         Global.System.ComponentModel.Browsable(false)>  _
        Public ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property
        
        ''' <summary>
        ''' Typed indexer over the line items. An index outside the row range throws.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Default ReadOnly Property Item(ByVal index As Integer) As rowRow
            Get
                Return CType(Me.Rows(index),rowRow)
            End Get
        End Property
        
        ''' <summary>
        ''' Typed line-item notifications raised by the OnRow overrides below.
        ''' </summary>
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Event rowRowChanging As rowRowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Event rowRowChanged As rowRowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Event rowRowDeleting As rowRowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Event rowRowDeleted As rowRowChangeEventHandler
        
        ''' <summary>
        ''' Adds a line item built through NewrowRow.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Overloads Sub AddrowRow(ByVal row As rowRow)
            Me.Rows.Add(row)
        End Sub
        
        ''' <summary>
        ''' Creates and adds a line item from ten values plus an optional parent goods row. The
        ''' numeric parameters are value types, so only description, code, units and ccy can arrive
        ''' as Nothing, and only a Nothing description is refused, because it is required.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Overloads Function AddrowRow(ByVal description As String, ByVal number As Integer, ByVal code As String, ByVal quantity As Decimal, ByVal units As String, ByVal unitPrice As Decimal, ByVal discount As Decimal, ByVal discountPercent As Decimal, ByVal amount As Decimal, ByVal ccy As String, ByVal parentgoodsRowBygoods_row As goodsRow) As rowRow
            Dim rowrowRow As rowRow = CType(Me.NewRow,rowRow)
            ' Twelve entries in InitClass order. Index 10 stays Nothing so row_Id is generated,
            ' and index 11 receives the goods link.
            Dim columnValuesArray() As Object = New Object() {description, number, code, quantity, units, unitPrice, discount, discountPercent, amount, ccy, Nothing, Nothing}
            If (Not (parentgoodsRowBygoods_row) Is Nothing) Then
                ' Index 3 of a goods row is its goods_Id; for example a goods row keyed 2 gives
                ' the new line item a goods_Id of 2.
                columnValuesArray(11) = parentgoodsRowBygoods_row(3)
            End If
            rowrowRow.ItemArray = columnValuesArray
            ' Adding checks the required columns and the row_Id primary key.
            Me.Rows.Add(rowrowRow)
            Return rowrowRow
        End Function
        
        ''' <summary>
        ''' Copies the line-item structure and rebinds the twelve column fields to the copy.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Overrides Function Clone() As Global.System.Data.DataTable
            Dim cln As rowDataTable = CType(MyBase.Clone,rowDataTable)
            cln.InitVars
            Return cln
        End Function
        
        ''' <summary>
        ''' Lets base copy operations produce a typed line-item table.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
            Return New rowDataTable()
        End Function
        
        ''' <summary>
        ''' Binds each field to the existing column of the same name.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Friend Sub InitVars()
            Me.columndescription = MyBase.Columns("description")
            Me.columnnumber = MyBase.Columns("number")
            Me.columncode = MyBase.Columns("code")
            Me.columnquantity = MyBase.Columns("quantity")
            Me.columnunits = MyBase.Columns("units")
            Me.columnunitPrice = MyBase.Columns("unitPrice")
            Me.columndiscount = MyBase.Columns("discount")
            Me.columndiscountPercent = MyBase.Columns("discountPercent")
            Me.columnamount = MyBase.Columns("amount")
            Me.columnccy = MyBase.Columns("ccy")
            Me.columnrow_Id = MyBase.Columns("row_Id")
            Me.columngoods_Id = MyBase.Columns("goods_Id")
        End Sub
        
        ''' <summary>
        ''' Creates ten data columns, the line-item key and the goods link, then makes row_Id the
        ''' primary key. Reordering columns would break the positional reads of index 10 in
        ''' customFields and of index 3 here.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Private Sub InitClass()
            ' Element mapping writes each line-item value as a child element of the row element.
            Me.columndescription = New Global.System.Data.DataColumn("description", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columndescription)
            ' number here is an Integer, unlike the string number of the invoice table.
            Me.columnnumber = New Global.System.Data.DataColumn("number", GetType(Integer), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnnumber)
            Me.columncode = New Global.System.Data.DataColumn("code", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columncode)
            Me.columnquantity = New Global.System.Data.DataColumn("quantity", GetType(Decimal), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnquantity)
            Me.columnunits = New Global.System.Data.DataColumn("units", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnunits)
            Me.columnunitPrice = New Global.System.Data.DataColumn("unitPrice", GetType(Decimal), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnunitPrice)
            Me.columndiscount = New Global.System.Data.DataColumn("discount", GetType(Decimal), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columndiscount)
            Me.columndiscountPercent = New Global.System.Data.DataColumn("discountPercent", GetType(Decimal), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columndiscountPercent)
            Me.columnamount = New Global.System.Data.DataColumn("amount", GetType(Decimal), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnamount)
            Me.columnccy = New Global.System.Data.DataColumn("ccy", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnccy)
            ' The own key is hidden from XML and serves only for linking.
            Me.columnrow_Id = New Global.System.Data.DataColumn("row_Id", GetType(Integer), Nothing, Global.System.Data.MappingType.Hidden)
            MyBase.Columns.Add(Me.columnrow_Id)
            ' The goods link is hidden and has no constraint, so a line item may exist without a
            ' goods parent.
            Me.columngoods_Id = New Global.System.Data.DataColumn("goods_Id", GetType(Integer), Nothing, Global.System.Data.MappingType.Hidden)
            MyBase.Columns.Add(Me.columngoods_Id)
            ' True makes the unique constraint on row_Id the primary key.
            Me.Constraints.Add(New Global.System.Data.UniqueConstraint("Constraint1", New Global.System.Data.DataColumn() {Me.columnrow_Id}, true))
            ' description, number, quantity, unitPrice and amount are required. Only code has a
            ' length cap, 255 characters.
            Me.columndescription.AllowDBNull = false
            Me.columnnumber.AllowDBNull = false
            Me.columncode.MaxLength = 255
            Me.columnquantity.AllowDBNull = false
            Me.columnunitPrice.AllowDBNull = false
            Me.columnamount.AllowDBNull = false
            ' row_Id is generated on add. The following settings repeat the primary key's own
            ' requirements.
            Me.columnrow_Id.AutoIncrement = true
            Me.columnrow_Id.AllowDBNull = false
            Me.columnrow_Id.Unique = true
        End Sub
        
        ''' <summary>
        ''' Returns a detached line item whose row_Id has already been generated.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Function NewrowRow() As rowRow
            Return CType(Me.NewRow,rowRow)
        End Function
        
        ''' <summary>
        ''' Factory that makes NewRow return rowRow instances.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
            Return New rowRow(builder)
        End Function
        
        ''' <summary>
        ''' Declares rowRow as the row class of this table.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Function GetRowType() As Global.System.Type
            Return GetType(rowRow)
        End Function
        
        ''' <summary>
        ''' Typed changed event, raised after the base event when rowRowChangedEvent is set.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            If (Not (Me.rowRowChangedEvent) Is Nothing) Then
                RaiseEvent rowRowChanged(Me, New rowRowChangeEvent(CType(e.Row,rowRow), e.Action))
            End If
        End Sub
        
        ''' <summary>
        ''' Typed changing event, raised before the edit or add is committed.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            If (Not (Me.rowRowChangingEvent) Is Nothing) Then
                RaiseEvent rowRowChanging(Me, New rowRowChangeEvent(CType(e.Row,rowRow), e.Action))
            End If
        End Sub
        
        ''' <summary>
        ''' Typed deleted event, raised after the delete has gone through.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            If (Not (Me.rowRowDeletedEvent) Is Nothing) Then
                RaiseEvent rowRowDeleted(Me, New rowRowChangeEvent(CType(e.Row,rowRow), e.Action))
            End If
        End Sub
        
        ''' <summary>
        ''' Typed deleting event, raised before the delete while the values are intact.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            If (Not (Me.rowRowDeletingEvent) Is Nothing) Then
                RaiseEvent rowRowDeleting(Me, New rowRowChangeEvent(CType(e.Row,rowRow), e.Action))
            End If
        End Sub
        
        ''' <summary>
        ''' Detaches the line item at once, leaving no deleted row behind.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Sub RemoverowRow(ByVal row As rowRow)
            Me.Rows.Remove(row)
        End Sub
        
        ''' <summary>
        ''' Schema provider for line-item data. It returns the two-wildcard type named after this
        ''' table and registers the DataSet schema in xs only if no identical copy is there.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Shared Function GetTypedTableSchema(ByVal xs As Global.System.Xml.Schema.XmlSchemaSet) As Global.System.Xml.Schema.XmlSchemaComplexType
            Dim type As Global.System.Xml.Schema.XmlSchemaComplexType = New Global.System.Xml.Schema.XmlSchemaComplexType()
            Dim sequence As Global.System.Xml.Schema.XmlSchemaSequence = New Global.System.Xml.Schema.XmlSchemaSequence()
            ' Used for its namespace and serializable schema only.
            Dim ds As SEPInvoiceDataSet = New SEPInvoiceDataSet()
            ' Optional, unbounded wildcard for an inline schema.
            Dim any1 As Global.System.Xml.Schema.XmlSchemaAny = New Global.System.Xml.Schema.XmlSchemaAny()
            any1.Namespace = "http://www.w3.org/2001/XMLSchema"
            any1.MinOccurs = New Decimal(0)
            any1.MaxOccurs = Decimal.MaxValue
            any1.ProcessContents = Global.System.Xml.Schema.XmlSchemaContentProcessing.Lax
            sequence.Items.Add(any1)
            ' Required wildcard for the diffgram element.
            Dim any2 As Global.System.Xml.Schema.XmlSchemaAny = New Global.System.Xml.Schema.XmlSchemaAny()
            any2.Namespace = "urn:schemas-microsoft-com:xml-diffgram-v1"
            any2.MinOccurs = New Decimal(1)
            any2.ProcessContents = Global.System.Xml.Schema.XmlSchemaContentProcessing.Lax
            sequence.Items.Add(any2)
            Dim attribute1 As Global.System.Xml.Schema.XmlSchemaAttribute = New Global.System.Xml.Schema.XmlSchemaAttribute()
            attribute1.Name = "namespace"
            attribute1.FixedValue = ds.Namespace
            type.Attributes.Add(attribute1)
            Dim attribute2 As Global.System.Xml.Schema.XmlSchemaAttribute = New Global.System.Xml.Schema.XmlSchemaAttribute()
            attribute2.Name = "tableTypeName"
            ' Fixed tableTypeName identifying this line-item table class.
            attribute2.FixedValue = "rowDataTable"
            type.Attributes.Add(attribute2)
            type.Particle = sequence
            Dim dsSchema As Global.System.Xml.Schema.XmlSchema = ds.GetSchemaSerializable
            ' When xs already has schemas in this namespace, they are compared with this one
            ' first.
            If xs.Contains(dsSchema.TargetNamespace) Then
                Dim s1 As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
                Dim s2 As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
                Try 
                    Dim schema As Global.System.Xml.Schema.XmlSchema = Nothing
                    dsSchema.Write(s1)
                    Dim schemas As Global.System.Collections.IEnumerator = xs.Schemas(dsSchema.TargetNamespace).GetEnumerator
                    Do While schemas.MoveNext
                        schema = CType(schemas.Current,Global.System.Xml.Schema.XmlSchema)
                        ' Resets the candidate buffer so that only the current schema's bytes are
                        ' compared.
                        s2.SetLength(0)
                        schema.Write(s2)
                        ' Lengths must agree before the contents are compared.
                        If (s1.Length = s2.Length) Then
                            s1.Position = 0
                            s2.Position = 0
                            
                            ' Compares byte pairs until the first difference or until s1 is
                            ' exhausted.
                            Do While ((s1.Position <> s1.Length)  _
                                        AndAlso (s1.ReadByte = s2.ReadByte))
                                
                                
                            Loop
                            ' An exhausted s1 means the candidate matched, so the method returns
                            ' the type and xs is unchanged.
                            If (s1.Position = s1.Length) Then
                                Return type
                            End If
                        End If
                        
                    Loop
                Finally
                    ' Closes both streams whichever way the Try block is left.
                    If (Not (s1) Is Nothing) Then
                        s1.Close
                    End If
                    If (Not (s2) Is Nothing) Then
                        s2.Close
                    End If
                End Try
            End If
            ' Registers the schema because no identical one was found.
            xs.Add(dsSchema)
            Return type
        End Function
    End Class
    
    '''<summary>
    '''Represents the strongly named DataTable class.
    '''</summary>
    <Global.System.Serializable(),  _
     Global.System.Xml.Serialization.XmlSchemaProviderAttribute("GetTypedTableSchema")>  _
    Partial Public Class customFieldsDataTable
        Inherits Global.System.Data.TypedTableBase(Of customFieldsRow)
        
        ''' <summary>
        ''' customFields_Id is this table's own auto-increment key. field rows copy it from index 0.
        ''' </summary>
        Private columncustomFields_Id As Global.System.Data.DataColumn
        
        ''' <summary>
        ''' Link to a parent line item's row_Id. It is nullable, so it is optional.
        ''' </summary>
        Private columnrow_Id As Global.System.Data.DataColumn
        
        ''' <summary>
        ''' Link to a parent invoice's SEPInvoiceDataSet_Id. It is also optional.
        ''' </summary>
        Private columnSEPInvoiceDataSet_Id As Global.System.Data.DataColumn
        
        ''' <summary>
        ''' Creates an empty table named "customFields" and builds its schema inside BeginInit and
        ''' EndInit.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Sub New()
            MyBase.New
            Me.TableName = "customFields"
            Me.BeginInit
            Me.InitClass
            Me.EndInit
        End Sub
        
        ''' <summary>
        ''' Adopts another table's name and settings without building columns. The source table must
        ''' belong to a DataSet.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Friend Sub New(ByVal table As Global.System.Data.DataTable)
            MyBase.New
            Me.TableName = table.TableName
            If (table.CaseSensitive <> table.DataSet.CaseSensitive) Then
                Me.CaseSensitive = table.CaseSensitive
            End If
            ' Locale is copied only when the culture name differs from the DataSet's.
            If (table.Locale.ToString <> table.DataSet.Locale.ToString) Then
                Me.Locale = table.Locale
            End If
            If (table.Namespace <> table.DataSet.Namespace) Then
                Me.Namespace = table.Namespace
            End If
            Me.Prefix = table.Prefix
            Me.MinimumCapacity = table.MinimumCapacity
        End Sub
        
        ''' <summary>
        ''' Restores a serialized customFields table and rebinds the three fields.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
            Me.InitVars
        End Sub
        
        ''' <summary>
        ''' Gives the table's own key column.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property customFields_IdColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columncustomFields_Id
            End Get
        End Property
        
        ''' <summary>
        ''' Gives the link column pointing at a line item.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property row_IdColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnrow_Id
            End Get
        End Property
        
        ''' <summary>
        ''' Gives the link column pointing at an invoice.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property SEPInvoiceDataSet_IdColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnSEPInvoiceDataSet_Id
            End Get
        End Property
        
        ''' <summary>
        ''' Number of customFields rows, including deleted ones that have not been accepted.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0"),  _
         Global.System.ComponentModel.Browsable(false)>  _
        Public ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property
        
        ''' <summary>
        ''' Typed indexer over the customFields rows.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Default ReadOnly Property Item(ByVal index As Integer) As customFieldsRow
            Get
                Return CType(Me.Rows(index),customFieldsRow)
            End Get
        End Property
        
        ''' <summary>
        ''' Typed customFields notifications raised by the OnRow overrides.
        ''' </summary>
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Event customFieldsRowChanging As customFieldsRowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Event customFieldsRowChanged As customFieldsRowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Event customFieldsRowDeleting As customFieldsRowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Event customFieldsRowDeleted As customFieldsRowChangeEventHandler
        
        ''' <summary>
        ''' Adds a customFields row built through NewcustomFieldsRow.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Overloads Sub AddcustomFieldsRow(ByVal row As customFieldsRow)
            Me.Rows.Add(row)
        End Sub
        
        ''' <summary>
        ''' Creates and adds a customFields row that can hang under a line item, an invoice, both or
        ''' neither, depending on which parent arguments are Nothing.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Overloads Function AddcustomFieldsRow(ByVal parentrowRowByrow_customFields As rowRow, ByVal parentSEPInvoiceDataSetRowBySEPInvoiceDataSet_customFields As SEPInvoiceDataSetRow) As customFieldsRow
            Dim rowcustomFieldsRow As customFieldsRow = CType(Me.NewRow,customFieldsRow)
            ' All three entries start as Nothing, so customFields_Id is generated and both links
            ' stay null unless a parent is supplied.
            Dim columnValuesArray() As Object = New Object() {Nothing, Nothing, Nothing}
            If (Not (parentrowRowByrow_customFields) Is Nothing) Then
                ' Index 10 of a line item is its row_Id; for example a line item keyed 4 gives
                ' row_Id 4 here.
                columnValuesArray(1) = parentrowRowByrow_customFields(10)
            End If
            If (Not (parentSEPInvoiceDataSetRowBySEPInvoiceDataSet_customFields) Is Nothing) Then
                ' Index 8 of an invoice is its SEPInvoiceDataSet_Id, which is copied into the
                ' invoice link.
                columnValuesArray(2) = parentSEPInvoiceDataSetRowBySEPInvoiceDataSet_customFields(8)
            End If
            rowcustomFieldsRow.ItemArray = columnValuesArray
            ' Adding enforces the primary key on customFields_Id and raises the Add-action events.
            Me.Rows.Add(rowcustomFieldsRow)
            Return rowcustomFieldsRow
        End Function
        
        ''' <summary>
        ''' Copies the structure and rebinds the three fields to the copy's columns.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Overrides Function Clone() As Global.System.Data.DataTable
            Dim cln As customFieldsDataTable = CType(MyBase.Clone,customFieldsDataTable)
            cln.InitVars
            Return cln
        End Function
        
        ''' <summary>
        ''' Factory that base copy operations use to create a typed customFields table.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
            Return New customFieldsDataTable()
        End Function
        
        ''' <summary>
        ''' Binds the three fields by name to existing columns.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Friend Sub InitVars()
            Me.columncustomFields_Id = MyBase.Columns("customFields_Id")
            Me.columnrow_Id = MyBase.Columns("row_Id")
            Me.columnSEPInvoiceDataSet_Id = MyBase.Columns("SEPInvoiceDataSet_Id")
        End Sub
        
        ''' <summary>
        ''' Creates only hidden key and link columns, so a customFields row writes no values of its
        ''' own to XML. It makes customFields_Id the primary key.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Private Sub InitClass()
            ' The own key is hidden and generated on add.
            Me.columncustomFields_Id = New Global.System.Data.DataColumn("customFields_Id", GetType(Integer), Nothing, Global.System.Data.MappingType.Hidden)
            MyBase.Columns.Add(Me.columncustomFields_Id)
            Me.columnrow_Id = New Global.System.Data.DataColumn("row_Id", GetType(Integer), Nothing, Global.System.Data.MappingType.Hidden)
            MyBase.Columns.Add(Me.columnrow_Id)
            Me.columnSEPInvoiceDataSet_Id = New Global.System.Data.DataColumn("SEPInvoiceDataSet_Id", GetType(Integer), Nothing, Global.System.Data.MappingType.Hidden)
            MyBase.Columns.Add(Me.columnSEPInvoiceDataSet_Id)
            ' True makes the constraint on customFields_Id the primary key.
            Me.Constraints.Add(New Global.System.Data.UniqueConstraint("Constraint1", New Global.System.Data.DataColumn() {Me.columncustomFields_Id}, true))
            ' The key numbers itself. Both link columns are left nullable and unconstrained.
            Me.columncustomFields_Id.AutoIncrement = true
            Me.columncustomFields_Id.AllowDBNull = false
            Me.columncustomFields_Id.Unique = true
        End Sub
        
        ''' <summary>
        ''' Returns a detached customFields row with its key already generated.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Function NewcustomFieldsRow() As customFieldsRow
            Return CType(Me.NewRow,customFieldsRow)
        End Function
        
        ''' <summary>
        ''' Factory that makes NewRow return customFieldsRow instances.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
            Return New customFieldsRow(builder)
        End Function
        
        ''' <summary>
        ''' Declares customFieldsRow as the row class of this table.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Function GetRowType() As Global.System.Type
            Return GetType(customFieldsRow)
        End Function
        
        ''' <summary>
        ''' Typed changed event, raised after the base event and only when it has handlers.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            If (Not (Me.customFieldsRowChangedEvent) Is Nothing) Then
                RaiseEvent customFieldsRowChanged(Me, New customFieldsRowChangeEvent(CType(e.Row,customFieldsRow), e.Action))
            End If
        End Sub
        
        ''' <summary>
        ''' Typed changing event, raised before the change is committed.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            If (Not (Me.customFieldsRowChangingEvent) Is Nothing) Then
                RaiseEvent customFieldsRowChanging(Me, New customFieldsRowChangeEvent(CType(e.Row,customFieldsRow), e.Action))
            End If
        End Sub
        
        ''' <summary>
        ''' Typed deleted event, raised after the deletion.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            If (Not (Me.customFieldsRowDeletedEvent) Is Nothing) Then
                RaiseEvent customFieldsRowDeleted(Me, New customFieldsRowChangeEvent(CType(e.Row,customFieldsRow), e.Action))
            End If
        End Sub
        
        ''' <summary>
        ''' Typed deleting event, raised before the deletion.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            If (Not (Me.customFieldsRowDeletingEvent) Is Nothing) Then
                RaiseEvent customFieldsRowDeleting(Me, New customFieldsRowChangeEvent(CType(e.Row,customFieldsRow), e.Action))
            End If
        End Sub
        
        ''' <summary>
        ''' Removes the row from the table at once rather than marking it deleted.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Sub RemovecustomFieldsRow(ByVal row As customFieldsRow)
            Me.Rows.Remove(row)
        End Sub
        
        ''' <summary>
        ''' Schema provider for customFields data. It returns the two-wildcard type named after this
        ''' table and adds the DataSet schema to xs unless an identical copy exists.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Shared Function GetTypedTableSchema(ByVal xs As Global.System.Xml.Schema.XmlSchemaSet) As Global.System.Xml.Schema.XmlSchemaComplexType
            Dim type As Global.System.Xml.Schema.XmlSchemaComplexType = New Global.System.Xml.Schema.XmlSchemaComplexType()
            Dim sequence As Global.System.Xml.Schema.XmlSchemaSequence = New Global.System.Xml.Schema.XmlSchemaSequence()
            ' Gives the namespace and schema to register.
            Dim ds As SEPInvoiceDataSet = New SEPInvoiceDataSet()
            ' Wildcard for an optional inline schema.
            Dim any1 As Global.System.Xml.Schema.XmlSchemaAny = New Global.System.Xml.Schema.XmlSchemaAny()
            any1.Namespace = "http://www.w3.org/2001/XMLSchema"
            any1.MinOccurs = New Decimal(0)
            any1.MaxOccurs = Decimal.MaxValue
            any1.ProcessContents = Global.System.Xml.Schema.XmlSchemaContentProcessing.Lax
            sequence.Items.Add(any1)
            ' Wildcard for the required diffgram content.
            Dim any2 As Global.System.Xml.Schema.XmlSchemaAny = New Global.System.Xml.Schema.XmlSchemaAny()
            any2.Namespace = "urn:schemas-microsoft-com:xml-diffgram-v1"
            any2.MinOccurs = New Decimal(1)
            any2.ProcessContents = Global.System.Xml.Schema.XmlSchemaContentProcessing.Lax
            sequence.Items.Add(any2)
            Dim attribute1 As Global.System.Xml.Schema.XmlSchemaAttribute = New Global.System.Xml.Schema.XmlSchemaAttribute()
            attribute1.Name = "namespace"
            attribute1.FixedValue = ds.Namespace
            type.Attributes.Add(attribute1)
            Dim attribute2 As Global.System.Xml.Schema.XmlSchemaAttribute = New Global.System.Xml.Schema.XmlSchemaAttribute()
            attribute2.Name = "tableTypeName"
            ' Names this table class in the fixed tableTypeName attribute.
            attribute2.FixedValue = "customFieldsDataTable"
            type.Attributes.Add(attribute2)
            type.Particle = sequence
            Dim dsSchema As Global.System.Xml.Schema.XmlSchema = ds.GetSchemaSerializable
            ' Compares only when the target namespace is already in xs.
            If xs.Contains(dsSchema.TargetNamespace) Then
                Dim s1 As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
                Dim s2 As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
                Try 
                    Dim schema As Global.System.Xml.Schema.XmlSchema = Nothing
                    dsSchema.Write(s1)
                    Dim schemas As Global.System.Collections.IEnumerator = xs.Schemas(dsSchema.TargetNamespace).GetEnumerator
                    Do While schemas.MoveNext
                        schema = CType(schemas.Current,Global.System.Xml.Schema.XmlSchema)
                        ' Empties s2 before each candidate is serialized into it.
                        s2.SetLength(0)
                        schema.Write(s2)
                        ' Skips candidates whose serialized length differs.
                        If (s1.Length = s2.Length) Then
                            s1.Position = 0
                            s2.Position = 0
                            
                            ' Walks both byte streams together until they diverge or s1 ends.
                            Do While ((s1.Position <> s1.Length)  _
                                        AndAlso (s1.ReadByte = s2.ReadByte))
                                
                                
                            Loop
                            ' Ending s1 counts as a match, and the method returns without adding.
                            If (s1.Position = s1.Length) Then
                                Return type
                            End If
                        End If
                        
                    Loop
                Finally
                    ' Closes both streams on every exit.
                    If (Not (s1) Is Nothing) Then
                        s1.Close
                    End If
                    If (Not (s2) Is Nothing) Then
                        s2.Close
                    End If
                End Try
            End If
            ' Adds the schema when it is new or differs from every candidate.
            xs.Add(dsSchema)
            Return type
        End Function
    End Class
    
    '''<summary>
    '''Represents the strongly named DataTable class.
    '''</summary>
    <Global.System.Serializable(),  _
     Global.System.Xml.Serialization.XmlSchemaProviderAttribute("GetTypedTableSchema")>  _
    Partial Public Class fieldDataTable
        Inherits Global.System.Data.TypedTableBase(Of fieldRow)
        
        ''' <summary>
        ''' Field id column: a required string capped at 255 characters.
        ''' </summary>
        Private columnid As Global.System.Data.DataColumn
        
        ''' <summary>
        ''' Field value column: a required string capped at 512 characters.
        ''' </summary>
        Private columnvalue As Global.System.Data.DataColumn
        
        ''' <summary>
        ''' Hidden link to the parent customFields row, copied from its index 0.
        ''' </summary>
        Private columncustomFields_Id As Global.System.Data.DataColumn
        
        ''' <summary>
        ''' Creates an empty table named "field" and builds its schema inside BeginInit and EndInit.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Sub New()
            MyBase.New
            Me.TableName = "field"
            Me.BeginInit
            Me.InitClass
            Me.EndInit
        End Sub
        
        ''' <summary>
        ''' Takes another table's name and settings without creating columns. The table passed in
        ''' must belong to a DataSet.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Friend Sub New(ByVal table As Global.System.Data.DataTable)
            MyBase.New
            Me.TableName = table.TableName
            If (table.CaseSensitive <> table.DataSet.CaseSensitive) Then
                Me.CaseSensitive = table.CaseSensitive
            End If
            If (table.Locale.ToString <> table.DataSet.Locale.ToString) Then
                Me.Locale = table.Locale
            End If
            ' Namespace is copied only when it differs from the DataSet's.
            If (table.Namespace <> table.DataSet.Namespace) Then
                Me.Namespace = table.Namespace
            End If
            Me.Prefix = table.Prefix
            Me.MinimumCapacity = table.MinimumCapacity
        End Sub
        
        ''' <summary>
        ''' Restores a serialized field table and rebinds its three fields.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
            Me.InitVars
        End Sub
        
        ''' <summary>
        ''' Gives the id column of a field entry.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property idColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnid
            End Get
        End Property
        
        ''' <summary>
        ''' Gives the value column of a field entry.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property valueColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnvalue
            End Get
        End Property
        
        ''' <summary>
        ''' Gives the link to the owning customFields row.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property customFields_IdColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columncustomFields_Id
            End Get
        End Property
        
        ''' <summary>
        ''' Number of field entries, including deleted ones that have not been accepted.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0"),  _
         Global.System.ComponentModel.Browsable(false)>  _
        Public ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property
        
        ''' <summary>
        ''' Typed indexer over the field entries.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Default ReadOnly Property Item(ByVal index As Integer) As fieldRow
            Get
                Return CType(Me.Rows(index),fieldRow)
            End Get
        End Property
        
        ''' <summary>
        ''' Typed field notifications raised by the OnRow overrides.
        ''' </summary>
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Event fieldRowChanging As fieldRowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Event fieldRowChanged As fieldRowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Event fieldRowDeleting As fieldRowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Event fieldRowDeleted As fieldRowChangeEventHandler
        
        ''' <summary>
        ''' Adds a prepared field row, and checks that id and value are present at this point.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Overloads Sub AddfieldRow(ByVal row As fieldRow)
            Me.Rows.Add(row)
        End Sub
        
        ''' <summary>
        ''' Creates and adds a field entry from an id, a value and an optional parent customFields
        ''' row.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Overloads Function AddfieldRow(ByVal id As String, ByVal value As String, ByVal parentcustomFieldsRowBycustomFields_field As customFieldsRow) As fieldRow
            Dim rowfieldRow As fieldRow = CType(Me.NewRow,fieldRow)
            ' Three entries in InitClass order; the link at index 2 stays Nothing without a
            ' parent.
            Dim columnValuesArray() As Object = New Object() {id, value, Nothing}
            If (Not (parentcustomFieldsRowBycustomFields_field) Is Nothing) Then
                ' Index 0 of a customFields row is its customFields_Id; for example a parent keyed
                ' 1 gives this field a link of 1.
                columnValuesArray(2) = parentcustomFieldsRowBycustomFields_field(0)
            End If
            rowfieldRow.ItemArray = columnValuesArray
            ' A Nothing id or value is refused here, because both columns are required.
            Me.Rows.Add(rowfieldRow)
            Return rowfieldRow
        End Function
        
        ''' <summary>
        ''' Copies the field structure and rebinds the fields.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Overrides Function Clone() As Global.System.Data.DataTable
            Dim cln As fieldDataTable = CType(MyBase.Clone,fieldDataTable)
            cln.InitVars
            Return cln
        End Function
        
        ''' <summary>
        ''' Factory for typed field tables used by base copy operations.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
            Return New fieldDataTable()
        End Function
        
        ''' <summary>
        ''' Binds the three fields by name to existing columns.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Friend Sub InitVars()
            Me.columnid = MyBase.Columns("id")
            Me.columnvalue = MyBase.Columns("value")
            Me.columncustomFields_Id = MyBase.Columns("customFields_Id")
        End Sub
        
        ''' <summary>
        ''' Creates two string columns and the hidden link. There is no key, so duplicate field
        ''' entries are accepted.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Private Sub InitClass()
            ' Element mapping writes id and value as child elements.
            Me.columnid = New Global.System.Data.DataColumn("id", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnid)
            Me.columnvalue = New Global.System.Data.DataColumn("value", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnvalue)
            Me.columncustomFields_Id = New Global.System.Data.DataColumn("customFields_Id", GetType(Integer), Nothing, Global.System.Data.MappingType.Hidden)
            MyBase.Columns.Add(Me.columncustomFields_Id)
            ' id is required with a 255-character limit and value is required with a 512-character
            ' limit; a 513-character value is refused.
            Me.columnid.AllowDBNull = false
            Me.columnid.MaxLength = 255
            Me.columnvalue.AllowDBNull = false
            Me.columnvalue.MaxLength = 512
        End Sub
        
        ''' <summary>
        ''' Returns a detached field row for the caller to fill.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Function NewfieldRow() As fieldRow
            Return CType(Me.NewRow,fieldRow)
        End Function
        
        ''' <summary>
        ''' Factory that makes NewRow return fieldRow instances.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
            Return New fieldRow(builder)
        End Function
        
        ''' <summary>
        ''' Declares fieldRow as the row class of this table.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Function GetRowType() As Global.System.Type
            Return GetType(fieldRow)
        End Function
        
        ''' <summary>
        ''' Typed changed event, raised after the base event when handlers exist.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            If (Not (Me.fieldRowChangedEvent) Is Nothing) Then
                RaiseEvent fieldRowChanged(Me, New fieldRowChangeEvent(CType(e.Row,fieldRow), e.Action))
            End If
        End Sub
        
        ''' <summary>
        ''' Typed changing event, raised before an add or edit is committed.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            If (Not (Me.fieldRowChangingEvent) Is Nothing) Then
                RaiseEvent fieldRowChanging(Me, New fieldRowChangeEvent(CType(e.Row,fieldRow), e.Action))
            End If
        End Sub
        
        ''' <summary>
        ''' Typed deleted event, raised after the deletion.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            If (Not (Me.fieldRowDeletedEvent) Is Nothing) Then
                RaiseEvent fieldRowDeleted(Me, New fieldRowChangeEvent(CType(e.Row,fieldRow), e.Action))
            End If
        End Sub
        
        ''' <summary>
        ''' Typed deleting event, raised before the deletion.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            If (Not (Me.fieldRowDeletingEvent) Is Nothing) Then
                RaiseEvent fieldRowDeleting(Me, New fieldRowChangeEvent(CType(e.Row,fieldRow), e.Action))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes the field row out of the table immediately.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Sub RemovefieldRow(ByVal row As fieldRow)
            Me.Rows.Remove(row)
        End Sub
        
        ''' <summary>
        ''' Schema provider for field data. It returns the two-wildcard type named after this table
        ''' and registers the DataSet schema in xs unless an identical one is present.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Shared Function GetTypedTableSchema(ByVal xs As Global.System.Xml.Schema.XmlSchemaSet) As Global.System.Xml.Schema.XmlSchemaComplexType
            Dim type As Global.System.Xml.Schema.XmlSchemaComplexType = New Global.System.Xml.Schema.XmlSchemaComplexType()
            Dim sequence As Global.System.Xml.Schema.XmlSchemaSequence = New Global.System.Xml.Schema.XmlSchemaSequence()
            ' Used only to get the namespace and schema.
            Dim ds As SEPInvoiceDataSet = New SEPInvoiceDataSet()
            ' Inline-schema wildcard, optional and repeatable.
            Dim any1 As Global.System.Xml.Schema.XmlSchemaAny = New Global.System.Xml.Schema.XmlSchemaAny()
            any1.Namespace = "http://www.w3.org/2001/XMLSchema"
            any1.MinOccurs = New Decimal(0)
            any1.MaxOccurs = Decimal.MaxValue
            any1.ProcessContents = Global.System.Xml.Schema.XmlSchemaContentProcessing.Lax
            sequence.Items.Add(any1)
            ' Diffgram wildcard, required.
            Dim any2 As Global.System.Xml.Schema.XmlSchemaAny = New Global.System.Xml.Schema.XmlSchemaAny()
            any2.Namespace = "urn:schemas-microsoft-com:xml-diffgram-v1"
            any2.MinOccurs = New Decimal(1)
            any2.ProcessContents = Global.System.Xml.Schema.XmlSchemaContentProcessing.Lax
            sequence.Items.Add(any2)
            Dim attribute1 As Global.System.Xml.Schema.XmlSchemaAttribute = New Global.System.Xml.Schema.XmlSchemaAttribute()
            attribute1.Name = "namespace"
            attribute1.FixedValue = ds.Namespace
            type.Attributes.Add(attribute1)
            Dim attribute2 As Global.System.Xml.Schema.XmlSchemaAttribute = New Global.System.Xml.Schema.XmlSchemaAttribute()
            attribute2.Name = "tableTypeName"
            ' Fixed tableTypeName for this field table class.
            attribute2.FixedValue = "fieldDataTable"
            type.Attributes.Add(attribute2)
            type.Particle = sequence
            Dim dsSchema As Global.System.Xml.Schema.XmlSchema = ds.GetSchemaSerializable
            ' Starts the duplicate check only when the namespace is known to xs.
            If xs.Contains(dsSchema.TargetNamespace) Then
                Dim s1 As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
                Dim s2 As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
                Try 
                    Dim schema As Global.System.Xml.Schema.XmlSchema = Nothing
                    dsSchema.Write(s1)
                    Dim schemas As Global.System.Collections.IEnumerator = xs.Schemas(dsSchema.TargetNamespace).GetEnumerator
                    Do While schemas.MoveNext
                        schema = CType(schemas.Current,Global.System.Xml.Schema.XmlSchema)
                        ' Resets the comparison buffer for the next candidate.
                        s2.SetLength(0)
                        schema.Write(s2)
                        ' Unequal length means the candidate is not identical.
                        If (s1.Length = s2.Length) Then
                            s1.Position = 0
                            s2.Position = 0
                            
                            ' Compares byte by byte up to the first mismatch or the end of s1.
                            Do While ((s1.Position <> s1.Length)  _
                                        AndAlso (s1.ReadByte = s2.ReadByte))
                                
                                
                            Loop
                            ' A full walk means an identical schema is already in xs.
                            If (s1.Position = s1.Length) Then
                                Return type
                            End If
                        End If
                        
                    Loop
                Finally
                    ' Frees both buffers on every exit.
                    If (Not (s1) Is Nothing) Then
                        s1.Close
                    End If
                    If (Not (s2) Is Nothing) Then
                        s2.Close
                    End If
                End Try
            End If
            ' Adds the schema when no identical one was found.
            xs.Add(dsSchema)
            Return type
        End Function
    End Class
    
    '''<summary>
    '''Represents the strongly named DataTable class.
    '''</summary>
    <Global.System.Serializable(),  _
     Global.System.Xml.Serialization.XmlSchemaProviderAttribute("GetTypedTableSchema")>  _
    Partial Public Class detailsDataTable
        Inherits Global.System.Data.TypedTableBase(Of detailsRow)
        
        ''' <summary>
        ''' Column fields of the details table, bound by InitClass or InitVars.
        ''' </summary>
        Private columnissuerNames As Global.System.Data.DataColumn
        
        Private columnpaymentType As Global.System.Data.DataColumn
        
        Private columnvatStake As Global.System.Data.DataColumn
        
        Private columnreasonForTaxation As Global.System.Data.DataColumn
        
        ''' <summary>
        ''' taxBuyer is a Boolean column, so AdddetailsRow always supplies True or False for it.
        ''' </summary>
        Private columntaxBuyer As Global.System.Data.DataColumn
        
        Private columnreasonNewAuto As Global.System.Data.DataColumn
        
        ''' <summary>
        ''' Hidden link to the parent invoice, copied from its index 8.
        ''' </summary>
        Private columnSEPInvoiceDataSet_Id As Global.System.Data.DataColumn
        
        ''' <summary>
        ''' Creates an empty table named "details" and builds its schema inside BeginInit and
        ''' EndInit.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Sub New()
            MyBase.New
            Me.TableName = "details"
            Me.BeginInit
            Me.InitClass
            Me.EndInit
        End Sub
        
        ''' <summary>
        ''' Takes naming and culture settings from an existing table without creating columns. The
        ''' source table's DataSet must be set.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Friend Sub New(ByVal table As Global.System.Data.DataTable)
            MyBase.New
            Me.TableName = table.TableName
            If (table.CaseSensitive <> table.DataSet.CaseSensitive) Then
                Me.CaseSensitive = table.CaseSensitive
            End If
            ' Locale is copied only when its culture name differs from the DataSet's.
            If (table.Locale.ToString <> table.DataSet.Locale.ToString) Then
                Me.Locale = table.Locale
            End If
            If (table.Namespace <> table.DataSet.Namespace) Then
                Me.Namespace = table.Namespace
            End If
            Me.Prefix = table.Prefix
            Me.MinimumCapacity = table.MinimumCapacity
        End Sub
        
        ''' <summary>
        ''' Restores a serialized details table and rebinds its seven fields.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
            Me.InitVars
        End Sub
        
        ''' <summary>
        ''' Gives the issuerNames column, which is required and capped at 127 characters.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property issuerNamesColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnissuerNames
            End Get
        End Property
        
        ''' <summary>
        ''' Gives the paymentType column, which is optional and capped at 255 characters.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property paymentTypeColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnpaymentType
            End Get
        End Property
        
        ''' <summary>
        ''' Gives the vatStake column, a required Decimal.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property vatStakeColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnvatStake
            End Get
        End Property
        
        ''' <summary>
        ''' Gives the reasonForTaxation column, which is optional and has no length cap.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property reasonForTaxationColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnreasonForTaxation
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property taxBuyerColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columntaxBuyer
            End Get
        End Property
        
        ''' <summary>
        ''' Gives the reasonNewAuto column, which is optional and has no length cap.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property reasonNewAutoColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnreasonNewAuto
            End Get
        End Property
        
        ''' <summary>
        ''' Gives the hidden link to the invoice.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property SEPInvoiceDataSet_IdColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnSEPInvoiceDataSet_Id
            End Get
        End Property
        
        ''' <summary>
        ''' Number of details rows, including deleted ones that have not been accepted.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0"),  _
         Global.System.ComponentModel.Browsable(false)>  _
        Public ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property
        
        ''' <summary>
        ''' Typed indexer over the details rows.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Default ReadOnly Property Item(ByVal index As Integer) As detailsRow
            Get
                Return CType(Me.Rows(index),detailsRow)
            End Get
        End Property
        
        ''' <summary>
        ''' Typed details notifications raised by the OnRow overrides.
        ''' </summary>
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Event detailsRowChanging As detailsRowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Event detailsRowChanged As detailsRowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Event detailsRowDeleting As detailsRowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Event detailsRowDeleted As detailsRowChangeEventHandler
        
        ''' <summary>
        ''' Adds a prepared details row.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Overloads Sub AdddetailsRow(ByVal row As detailsRow)
            Me.Rows.Add(row)
        End Sub
        
        ''' <summary>
        ''' Creates and adds a details row from six values plus an optional parent invoice. vatStake
        ''' and taxBuyer are value types, so only the string columns can be left empty, and only an
        ''' empty issuerNames is refused.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Overloads Function AdddetailsRow(ByVal issuerNames As String, ByVal paymentType As String, ByVal vatStake As Decimal, ByVal reasonForTaxation As String, ByVal taxBuyer As Boolean, ByVal reasonNewAuto As String, ByVal parentSEPInvoiceDataSetRowBySEPInvoiceDataSet_details As SEPInvoiceDataSetRow) As detailsRow
            Dim rowdetailsRow As detailsRow = CType(Me.NewRow,detailsRow)
            ' Seven entries in InitClass order, with the link last at index 6.
            Dim columnValuesArray() As Object = New Object() {issuerNames, paymentType, vatStake, reasonForTaxation, taxBuyer, reasonNewAuto, Nothing}
            If (Not (parentSEPInvoiceDataSetRowBySEPInvoiceDataSet_details) Is Nothing) Then
                ' Index 8 of the invoice row is its key; for example an invoice keyed 7 gives this
                ' details row a link of 7.
                columnValuesArray(6) = parentSEPInvoiceDataSetRowBySEPInvoiceDataSet_details(8)
            End If
            rowdetailsRow.ItemArray = columnValuesArray
            ' Adding enforces the required issuerNames and vatStake columns and the 127-character
            ' limit.
            Me.Rows.Add(rowdetailsRow)
            Return rowdetailsRow
        End Function
        
        ''' <summary>
        ''' Copies the details structure and rebinds its fields.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Overrides Function Clone() As Global.System.Data.DataTable
            Dim cln As detailsDataTable = CType(MyBase.Clone,detailsDataTable)
            cln.InitVars
            Return cln
        End Function
        
        ''' <summary>
        ''' Factory for typed details tables used by base copy operations.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
            Return New detailsDataTable()
        End Function
        
        ''' <summary>
        ''' Binds the seven fields by name to existing columns.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Friend Sub InitVars()
            Me.columnissuerNames = MyBase.Columns("issuerNames")
            Me.columnpaymentType = MyBase.Columns("paymentType")
            Me.columnvatStake = MyBase.Columns("vatStake")
            Me.columnreasonForTaxation = MyBase.Columns("reasonForTaxation")
            Me.columntaxBuyer = MyBase.Columns("taxBuyer")
            Me.columnreasonNewAuto = MyBase.Columns("reasonNewAuto")
            Me.columnSEPInvoiceDataSet_Id = MyBase.Columns("SEPInvoiceDataSet_Id")
        End Sub
        
        ''' <summary>
        ''' Creates six data columns and the hidden link. There is no primary key, so several
        ''' details rows per invoice are not prevented here.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Private Sub InitClass()
            ' Each data column is Element-mapped and written as a child element of details.
            ' Me.Columns here is the same inherited collection the other tables reach through
            ' MyBase.Columns.
            Me.columnissuerNames = New Global.System.Data.DataColumn("issuerNames", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnissuerNames)
            Me.columnpaymentType = New Global.System.Data.DataColumn("paymentType", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnpaymentType)
            Me.columnvatStake = New Global.System.Data.DataColumn("vatStake", GetType(Decimal), Nothing, Global.System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnvatStake)
            Me.columnreasonForTaxation = New Global.System.Data.DataColumn("reasonForTaxation", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnreasonForTaxation)
            ' taxBuyer is stored as a Boolean.
            Me.columntaxBuyer = New Global.System.Data.DataColumn("taxBuyer", GetType(Boolean), Nothing, Global.System.Data.MappingType.Element)
            Me.Columns.Add(Me.columntaxBuyer)
            Me.columnreasonNewAuto = New Global.System.Data.DataColumn("reasonNewAuto", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            Me.Columns.Add(Me.columnreasonNewAuto)
            Me.columnSEPInvoiceDataSet_Id = New Global.System.Data.DataColumn("SEPInvoiceDataSet_Id", GetType(Integer), Nothing, Global.System.Data.MappingType.Hidden)
            Me.Columns.Add(Me.columnSEPInvoiceDataSet_Id)
            ' issuerNames is required with a 127-character limit; for example a 128-character
            ' value is refused.
            Me.columnissuerNames.AllowDBNull = false
            Me.columnissuerNames.MaxLength = 127
            Me.columnpaymentType.MaxLength = 255
            ' vatStake is required, while the remaining details columns stay nullable.
            Me.columnvatStake.AllowDBNull = false
        End Sub
        
        ''' <summary>
        ''' Returns a detached details row.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Function NewdetailsRow() As detailsRow
            Return CType(Me.NewRow,detailsRow)
        End Function
        
        ''' <summary>
        ''' Factory that makes NewRow return detailsRow instances.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
            Return New detailsRow(builder)
        End Function
        
        ''' <summary>
        ''' Declares detailsRow as the row class of this table.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Function GetRowType() As Global.System.Type
            Return GetType(detailsRow)
        End Function
        
        ''' <summary>
        ''' Typed changed event, raised after the base event when detailsRowChangedEvent is set.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            If (Not (Me.detailsRowChangedEvent) Is Nothing) Then
                RaiseEvent detailsRowChanged(Me, New detailsRowChangeEvent(CType(e.Row,detailsRow), e.Action))
            End If
        End Sub
        
        ''' <summary>
        ''' Typed changing event, raised before the change takes effect.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            If (Not (Me.detailsRowChangingEvent) Is Nothing) Then
                RaiseEvent detailsRowChanging(Me, New detailsRowChangeEvent(CType(e.Row,detailsRow), e.Action))
            End If
        End Sub
        
        ''' <summary>
        ''' Typed deleted event, raised after the deletion.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            If (Not (Me.detailsRowDeletedEvent) Is Nothing) Then
                RaiseEvent detailsRowDeleted(Me, New detailsRowChangeEvent(CType(e.Row,detailsRow), e.Action))
            End If
        End Sub
        
        ''' <summary>
        ''' Typed deleting event, raised before the deletion.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            If (Not (Me.detailsRowDeletingEvent) Is Nothing) Then
                RaiseEvent detailsRowDeleting(Me, New detailsRowChangeEvent(CType(e.Row,detailsRow), e.Action))
            End If
        End Sub
        
        ''' <summary>
        ''' Removes the details row from the table outright.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Sub RemovedetailsRow(ByVal row As detailsRow)
            Me.Rows.Remove(row)
        End Sub
        
        ''' <summary>
        ''' Schema provider for details data. It returns the two-wildcard type named after this
        ''' table and adds the DataSet schema to xs at most once per identical copy.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Shared Function GetTypedTableSchema(ByVal xs As Global.System.Xml.Schema.XmlSchemaSet) As Global.System.Xml.Schema.XmlSchemaComplexType
            Dim type As Global.System.Xml.Schema.XmlSchemaComplexType = New Global.System.Xml.Schema.XmlSchemaComplexType()
            Dim sequence As Global.System.Xml.Schema.XmlSchemaSequence = New Global.System.Xml.Schema.XmlSchemaSequence()
            ' A new DataSet provides the namespace and schema.
            Dim ds As SEPInvoiceDataSet = New SEPInvoiceDataSet()
            ' Wildcard allowing an inline schema zero or more times.
            Dim any1 As Global.System.Xml.Schema.XmlSchemaAny = New Global.System.Xml.Schema.XmlSchemaAny()
            any1.Namespace = "http://www.w3.org/2001/XMLSchema"
            any1.MinOccurs = New Decimal(0)
            any1.MaxOccurs = Decimal.MaxValue
            any1.ProcessContents = Global.System.Xml.Schema.XmlSchemaContentProcessing.Lax
            sequence.Items.Add(any1)
            ' Wildcard requiring the diffgram element once.
            Dim any2 As Global.System.Xml.Schema.XmlSchemaAny = New Global.System.Xml.Schema.XmlSchemaAny()
            any2.Namespace = "urn:schemas-microsoft-com:xml-diffgram-v1"
            any2.MinOccurs = New Decimal(1)
            any2.ProcessContents = Global.System.Xml.Schema.XmlSchemaContentProcessing.Lax
            sequence.Items.Add(any2)
            Dim attribute1 As Global.System.Xml.Schema.XmlSchemaAttribute = New Global.System.Xml.Schema.XmlSchemaAttribute()
            attribute1.Name = "namespace"
            attribute1.FixedValue = ds.Namespace
            type.Attributes.Add(attribute1)
            Dim attribute2 As Global.System.Xml.Schema.XmlSchemaAttribute = New Global.System.Xml.Schema.XmlSchemaAttribute()
            attribute2.Name = "tableTypeName"
            ' Fixed tableTypeName for the details table class.
            attribute2.FixedValue = "detailsDataTable"
            type.Attributes.Add(attribute2)
            type.Particle = sequence
            Dim dsSchema As Global.System.Xml.Schema.XmlSchema = ds.GetSchemaSerializable
            ' Looks for an identical registered schema only when the namespace is present.
            If xs.Contains(dsSchema.TargetNamespace) Then
                Dim s1 As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
                Dim s2 As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
                Try 
                    Dim schema As Global.System.Xml.Schema.XmlSchema = Nothing
                    dsSchema.Write(s1)
                    Dim schemas As Global.System.Collections.IEnumerator = xs.Schemas(dsSchema.TargetNamespace).GetEnumerator
                    Do While schemas.MoveNext
                        schema = CType(schemas.Current,Global.System.Xml.Schema.XmlSchema)
                        ' Empties s2 before serializing the next candidate.
                        s2.SetLength(0)
                        schema.Write(s2)
                        ' Compares contents only when the lengths agree.
                        If (s1.Length = s2.Length) Then
                            s1.Position = 0
                            s2.Position = 0
                            
                            ' Reads matching bytes until a difference or the end of s1.
                            Do While ((s1.Position <> s1.Length)  _
                                        AndAlso (s1.ReadByte = s2.ReadByte))
                                
                                
                            Loop
                            ' Reaching the end means identical, so the method returns without
                            ' adding.
                            If (s1.Position = s1.Length) Then
                                Return type
                            End If
                        End If
                        
                    Loop
                Finally
                    ' Both streams are closed on every exit.
                    If (Not (s1) Is Nothing) Then
                        s1.Close
                    End If
                    If (Not (s2) Is Nothing) Then
                        s2.Close
                    End If
                End Try
            End If
            ' Adds the schema because no identical copy was found.
            xs.Add(dsSchema)
            Return type
        End Function
    End Class
    
    '''<summary>
    '''Represents the strongly named DataTable class.
    '''</summary>
    <Global.System.Serializable(),  _
     Global.System.Xml.Serialization.XmlSchemaProviderAttribute("GetTypedTableSchema")>  _
    Partial Public Class additionalDataTable
        Inherits Global.System.Data.TypedTableBase(Of additionalRow)
        
        ''' <summary>
        ''' Optional buyer email column capped at 512 characters.
        ''' </summary>
        Private columnbuyerEmail As Global.System.Data.DataColumn
        
        ''' <summary>
        ''' additional_Id is this table's own auto-increment key. contacts and presentation rows
        ''' copy it from index 1.
        ''' </summary>
        Private columnadditional_Id As Global.System.Data.DataColumn
        
        ''' <summary>
        ''' Hidden link to the parent invoice, copied from its index 8.
        ''' </summary>
        Private columnSEPInvoiceDataSet_Id As Global.System.Data.DataColumn
        
        ''' <summary>
        ''' Creates an empty table named "additional" and builds its schema inside BeginInit and
        ''' EndInit.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Sub New()
            MyBase.New
            Me.TableName = "additional"
            Me.BeginInit
            Me.InitClass
            Me.EndInit
        End Sub
        
        ''' <summary>
        ''' Copies another table's name and settings without creating columns. That table must
        ''' belong to a DataSet.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Friend Sub New(ByVal table As Global.System.Data.DataTable)
            MyBase.New
            Me.TableName = table.TableName
            ' Case sensitivity is copied only when it differs from the DataSet's setting.
            If (table.CaseSensitive <> table.DataSet.CaseSensitive) Then
                Me.CaseSensitive = table.CaseSensitive
            End If
            If (table.Locale.ToString <> table.DataSet.Locale.ToString) Then
                Me.Locale = table.Locale
            End If
            If (table.Namespace <> table.DataSet.Namespace) Then
                Me.Namespace = table.Namespace
            End If
            Me.Prefix = table.Prefix
            Me.MinimumCapacity = table.MinimumCapacity
        End Sub
        
        ''' <summary>
        ''' Restores a serialized additional table and rebinds its fields.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
            Me.InitVars
        End Sub
        
        ''' <summary>
        ''' Gives the buyerEmail column.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property buyerEmailColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnbuyerEmail
            End Get
        End Property
        
        ''' <summary>
        ''' Gives the table's own key column, which child tables point to.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property additional_IdColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnadditional_Id
            End Get
        End Property
        
        ''' <summary>
        ''' Gives the hidden link to the invoice.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property SEPInvoiceDataSet_IdColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnSEPInvoiceDataSet_Id
            End Get
        End Property
        
        ''' <summary>
        ''' Number of additional rows, including deleted ones that have not been accepted.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0"),  _
         Global.System.ComponentModel.Browsable(false)>  _
        Public ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property
        
        ''' <summary>
        ''' Typed indexer over the additional rows.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Default ReadOnly Property Item(ByVal index As Integer) As additionalRow
            Get
                Return CType(Me.Rows(index),additionalRow)
            End Get
        End Property
        
        ''' <summary>
        ''' Typed additional notifications raised by the OnRow overrides.
        ''' </summary>
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Event additionalRowChanging As additionalRowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Event additionalRowChanged As additionalRowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Event additionalRowDeleting As additionalRowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Event additionalRowDeleted As additionalRowChangeEventHandler
        
        ''' <summary>
        ''' Adds a prepared additional row whose key is already generated.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Overloads Sub AddadditionalRow(ByVal row As additionalRow)
            Me.Rows.Add(row)
        End Sub
        
        ''' <summary>
        ''' Creates and adds an additional row from an email and an optional parent invoice,
        ''' returning it so it can serve as the parent of contacts and presentation rows.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Overloads Function AddadditionalRow(ByVal buyerEmail As String, ByVal parentSEPInvoiceDataSetRowBySEPInvoiceDataSet_additional As SEPInvoiceDataSetRow) As additionalRow
            Dim rowadditionalRow As additionalRow = CType(Me.NewRow,additionalRow)
            ' Index 1 stays Nothing so additional_Id is generated, and index 2 holds the invoice
            ' link.
            Dim columnValuesArray() As Object = New Object() {buyerEmail, Nothing, Nothing}
            If (Not (parentSEPInvoiceDataSetRowBySEPInvoiceDataSet_additional) Is Nothing) Then
                ' Copies the invoice key from index 8; for example an invoice keyed 2 gives a link
                ' of 2.
                columnValuesArray(2) = parentSEPInvoiceDataSetRowBySEPInvoiceDataSet_additional(8)
            End If
            rowadditionalRow.ItemArray = columnValuesArray
            ' Adding enforces the primary key on additional_Id.
            Me.Rows.Add(rowadditionalRow)
            Return rowadditionalRow
        End Function
        
        ''' <summary>
        ''' Copies the additional structure and rebinds its three fields.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Overrides Function Clone() As Global.System.Data.DataTable
            Dim cln As additionalDataTable = CType(MyBase.Clone,additionalDataTable)
            cln.InitVars
            Return cln
        End Function
        
        ''' <summary>
        ''' Factory for typed additional tables used by base copy operations.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
            Return New additionalDataTable()
        End Function
        
        ''' <summary>
        ''' Binds the three fields by name to existing columns.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Friend Sub InitVars()
            Me.columnbuyerEmail = MyBase.Columns("buyerEmail")
            Me.columnadditional_Id = MyBase.Columns("additional_Id")
            Me.columnSEPInvoiceDataSet_Id = MyBase.Columns("SEPInvoiceDataSet_Id")
        End Sub
        
        ''' <summary>
        ''' Creates the email column, the own key and the invoice link, and makes additional_Id the
        ''' primary key. The key must stay at index 1, because the child tables read it there.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Private Sub InitClass()
            ' buyerEmail is written as a child element.
            Me.columnbuyerEmail = New Global.System.Data.DataColumn("buyerEmail", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnbuyerEmail)
            ' The own key is hidden from XML.
            Me.columnadditional_Id = New Global.System.Data.DataColumn("additional_Id", GetType(Integer), Nothing, Global.System.Data.MappingType.Hidden)
            MyBase.Columns.Add(Me.columnadditional_Id)
            Me.columnSEPInvoiceDataSet_Id = New Global.System.Data.DataColumn("SEPInvoiceDataSet_Id", GetType(Integer), Nothing, Global.System.Data.MappingType.Hidden)
            MyBase.Columns.Add(Me.columnSEPInvoiceDataSet_Id)
            ' True turns the unique constraint on additional_Id into the primary key.
            Me.Constraints.Add(New Global.System.Data.UniqueConstraint("Constraint1", New Global.System.Data.DataColumn() {Me.columnadditional_Id}, true))
            ' buyerEmail is optional with a 512-character limit.
            Me.columnbuyerEmail.MaxLength = 512
            ' additional_Id is generated on add, and the next two settings repeat the primary
            ' key's rules.
            Me.columnadditional_Id.AutoIncrement = true
            Me.columnadditional_Id.AllowDBNull = false
            Me.columnadditional_Id.Unique = true
        End Sub
        
        ''' <summary>
        ''' Returns a detached additional row with its key generated.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Function NewadditionalRow() As additionalRow
            Return CType(Me.NewRow,additionalRow)
        End Function
        
        ''' <summary>
        ''' Factory that makes NewRow return additionalRow instances.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
            Return New additionalRow(builder)
        End Function
        
        ''' <summary>
        ''' Declares additionalRow as the row class of this table.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Function GetRowType() As Global.System.Type
            Return GetType(additionalRow)
        End Function
        
        ''' <summary>
        ''' Typed changed event, raised after the base event when handlers exist.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            If (Not (Me.additionalRowChangedEvent) Is Nothing) Then
                RaiseEvent additionalRowChanged(Me, New additionalRowChangeEvent(CType(e.Row,additionalRow), e.Action))
            End If
        End Sub
        
        ''' <summary>
        ''' Typed changing event, raised before the change is committed.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            If (Not (Me.additionalRowChangingEvent) Is Nothing) Then
                RaiseEvent additionalRowChanging(Me, New additionalRowChangeEvent(CType(e.Row,additionalRow), e.Action))
            End If
        End Sub
        
        ''' <summary>
        ''' Typed deleted event, raised after the deletion.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            If (Not (Me.additionalRowDeletedEvent) Is Nothing) Then
                RaiseEvent additionalRowDeleted(Me, New additionalRowChangeEvent(CType(e.Row,additionalRow), e.Action))
            End If
        End Sub
        
        ''' <summary>
        ''' Typed deleting event, raised before the deletion.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            If (Not (Me.additionalRowDeletingEvent) Is Nothing) Then
                RaiseEvent additionalRowDeleting(Me, New additionalRowChangeEvent(CType(e.Row,additionalRow), e.Action))
            End If
        End Sub
        
        ''' <summary>
        ''' Detaches the additional row from the table immediately.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Sub RemoveadditionalRow(ByVal row As additionalRow)
            Me.Rows.Remove(row)
        End Sub
        
        ''' <summary>
        ''' Schema provider for additional data. It returns the two-wildcard type named after this
        ''' table and registers the DataSet schema in xs unless an identical copy is present.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Shared Function GetTypedTableSchema(ByVal xs As Global.System.Xml.Schema.XmlSchemaSet) As Global.System.Xml.Schema.XmlSchemaComplexType
            Dim type As Global.System.Xml.Schema.XmlSchemaComplexType = New Global.System.Xml.Schema.XmlSchemaComplexType()
            Dim sequence As Global.System.Xml.Schema.XmlSchemaSequence = New Global.System.Xml.Schema.XmlSchemaSequence()
            ' Supplies the namespace and schema.
            Dim ds As SEPInvoiceDataSet = New SEPInvoiceDataSet()
            ' Wildcard for an optional inline schema.
            Dim any1 As Global.System.Xml.Schema.XmlSchemaAny = New Global.System.Xml.Schema.XmlSchemaAny()
            any1.Namespace = "http://www.w3.org/2001/XMLSchema"
            any1.MinOccurs = New Decimal(0)
            any1.MaxOccurs = Decimal.MaxValue
            any1.ProcessContents = Global.System.Xml.Schema.XmlSchemaContentProcessing.Lax
            sequence.Items.Add(any1)
            ' Wildcard for the mandatory diffgram element.
            Dim any2 As Global.System.Xml.Schema.XmlSchemaAny = New Global.System.Xml.Schema.XmlSchemaAny()
            any2.Namespace = "urn:schemas-microsoft-com:xml-diffgram-v1"
            any2.MinOccurs = New Decimal(1)
            any2.ProcessContents = Global.System.Xml.Schema.XmlSchemaContentProcessing.Lax
            sequence.Items.Add(any2)
            Dim attribute1 As Global.System.Xml.Schema.XmlSchemaAttribute = New Global.System.Xml.Schema.XmlSchemaAttribute()
            attribute1.Name = "namespace"
            attribute1.FixedValue = ds.Namespace
            type.Attributes.Add(attribute1)
            Dim attribute2 As Global.System.Xml.Schema.XmlSchemaAttribute = New Global.System.Xml.Schema.XmlSchemaAttribute()
            attribute2.Name = "tableTypeName"
            ' Fixed tableTypeName for the additional table class.
            attribute2.FixedValue = "additionalDataTable"
            type.Attributes.Add(attribute2)
            type.Particle = sequence
            Dim dsSchema As Global.System.Xml.Schema.XmlSchema = ds.GetSchemaSerializable
            ' Checks for an identical schema only when the namespace is known.
            If xs.Contains(dsSchema.TargetNamespace) Then
                Dim s1 As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
                Dim s2 As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
                Try 
                    Dim schema As Global.System.Xml.Schema.XmlSchema = Nothing
                    dsSchema.Write(s1)
                    Dim schemas As Global.System.Collections.IEnumerator = xs.Schemas(dsSchema.TargetNamespace).GetEnumerator
                    Do While schemas.MoveNext
                        schema = CType(schemas.Current,Global.System.Xml.Schema.XmlSchema)
                        ' Clears s2 before each candidate.
                        s2.SetLength(0)
                        schema.Write(s2)
                        ' Contents are compared only at equal length.
                        If (s1.Length = s2.Length) Then
                            s1.Position = 0
                            s2.Position = 0
                            
                            ' Byte comparison running to the first difference or the end of s1.
                            Do While ((s1.Position <> s1.Length)  _
                                        AndAlso (s1.ReadByte = s2.ReadByte))
                                
                                
                            Loop
                            ' A finished walk means a match, and the method returns early.
                            If (s1.Position = s1.Length) Then
                                Return type
                            End If
                        End If
                        
                    Loop
                Finally
                    ' Closes the streams on every exit.
                    If (Not (s1) Is Nothing) Then
                        s1.Close
                    End If
                    If (Not (s2) Is Nothing) Then
                        s2.Close
                    End If
                End Try
            End If
            ' Adds the schema when no identical one exists.
            xs.Add(dsSchema)
            Return type
        End Function
    End Class
    
    '''<summary>
    '''Represents the strongly named DataTable class.
    '''</summary>
    <Global.System.Serializable(),  _
     Global.System.Xml.Serialization.XmlSchemaProviderAttribute("GetTypedTableSchema")>  _
    Partial Public Class contactsDataTable
        Inherits Global.System.Data.TypedTableBase(Of contactsRow)
        
        ''' <summary>
        ''' Column fields of the contacts table, bound by InitClass or InitVars.
        ''' </summary>
        Private columnnames As Global.System.Data.DataColumn
        
        Private columnposition As Global.System.Data.DataColumn
        
        Private columnphone As Global.System.Data.DataColumn
        
        Private columnmobile As Global.System.Data.DataColumn
        
        Private columnfax As Global.System.Data.DataColumn
        
        ''' <summary>
        ''' The column is named "e-mail", which is not a valid identifier, so the field is
        ''' column_e_mail and the property is _e_mailColumn.
        ''' </summary>
        Private column_e_mail As Global.System.Data.DataColumn
        
        Private columnwebsite As Global.System.Data.DataColumn
        
        ''' <summary>
        ''' Hidden link to the parent additional row, copied from its index 1.
        ''' </summary>
        Private columnadditional_Id As Global.System.Data.DataColumn
        
        ''' <summary>
        ''' Creates an empty table named "contacts" and builds its schema inside BeginInit and
        ''' EndInit.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Sub New()
            MyBase.New
            Me.TableName = "contacts"
            Me.BeginInit
            Me.InitClass
            Me.EndInit
        End Sub
        
        ''' <summary>
        ''' Copies another table's name and settings without creating columns. The source table must
        ''' have a DataSet.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Friend Sub New(ByVal table As Global.System.Data.DataTable)
            MyBase.New
            Me.TableName = table.TableName
            If (table.CaseSensitive <> table.DataSet.CaseSensitive) Then
                Me.CaseSensitive = table.CaseSensitive
            End If
            If (table.Locale.ToString <> table.DataSet.Locale.ToString) Then
                Me.Locale = table.Locale
            End If
            ' Namespace is copied only when it differs from the DataSet's.
            If (table.Namespace <> table.DataSet.Namespace) Then
                Me.Namespace = table.Namespace
            End If
            Me.Prefix = table.Prefix
            Me.MinimumCapacity = table.MinimumCapacity
        End Sub
        
        ''' <summary>
        ''' Restores a serialized contacts table and rebinds its eight fields.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
            Me.InitVars
        End Sub
        
        ''' <summary>
        ''' Gives the names column, which is optional and capped at 255 characters.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property namesColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnnames
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property positionColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnposition
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property phoneColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnphone
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property mobileColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnmobile
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property faxColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnfax
            End Get
        End Property
        
        ''' <summary>
        ''' Gives the e-mail column under its adapted property name.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property _e_mailColumn() As Global.System.Data.DataColumn
            Get
                Return Me.column_e_mail
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property websiteColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnwebsite
            End Get
        End Property
        
        ''' <summary>
        ''' Gives the hidden link to the parent additional row.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property additional_IdColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnadditional_Id
            End Get
        End Property
        
        ''' <summary>
        ''' Number of contacts rows, including deleted ones that have not been accepted.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0"),  _
         Global.System.ComponentModel.Browsable(false)>  _
        Public ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property
        
        ''' <summary>
        ''' Typed indexer over the contacts rows.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Default ReadOnly Property Item(ByVal index As Integer) As contactsRow
            Get
                Return CType(Me.Rows(index),contactsRow)
            End Get
        End Property
        
        ''' <summary>
        ''' Typed contacts notifications raised by the OnRow overrides.
        ''' </summary>
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Event contactsRowChanging As contactsRowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Event contactsRowChanged As contactsRowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Event contactsRowDeleting As contactsRowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Event contactsRowDeleted As contactsRowChangeEventHandler
        
        ''' <summary>
        ''' Adds a prepared contacts row.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Overloads Sub AddcontactsRow(ByVal row As contactsRow)
            Me.Rows.Add(row)
        End Sub
        
        ''' <summary>
        ''' Creates and adds a contacts row from seven strings plus an optional parent additional
        ''' row. Every data column is nullable, so Nothing values are accepted as long as the length
        ''' limits hold.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Overloads Function AddcontactsRow(ByVal names As String, ByVal position As String, ByVal phone As String, ByVal mobile As String, ByVal fax As String, ByVal _e_mail As String, ByVal website As String, ByVal parentadditionalRowByadditional_contacts As additionalRow) As contactsRow
            Dim rowcontactsRow As contactsRow = CType(Me.NewRow,contactsRow)
            ' Eight entries in InitClass order, with the link last at index 7.
            Dim columnValuesArray() As Object = New Object() {names, position, phone, mobile, fax, _e_mail, website, Nothing}
            If (Not (parentadditionalRowByadditional_contacts) Is Nothing) Then
                ' Index 1 of an additional row is its additional_Id; for example a parent keyed 0
                ' gives a link of 0.
                columnValuesArray(7) = parentadditionalRowByadditional_contacts(1)
            End If
            rowcontactsRow.ItemArray = columnValuesArray
            ' Adding applies the length limits; for example a 256-character names value is
            ' refused.
            Me.Rows.Add(rowcontactsRow)
            Return rowcontactsRow
        End Function
        
        ''' <summary>
        ''' Copies the contacts structure and rebinds its fields.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Overrides Function Clone() As Global.System.Data.DataTable
            Dim cln As contactsDataTable = CType(MyBase.Clone,contactsDataTable)
            cln.InitVars
            Return cln
        End Function
        
        ''' <summary>
        ''' Factory for typed contacts tables used by base copy operations.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
            Return New contactsDataTable()
        End Function
        
        ''' <summary>
        ''' Binds the fields by name, so the lookup must use "e-mail" exactly as InitClass names the
        ''' column.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Friend Sub InitVars()
            Me.columnnames = MyBase.Columns("names")
            Me.columnposition = MyBase.Columns("position")
            Me.columnphone = MyBase.Columns("phone")
            Me.columnmobile = MyBase.Columns("mobile")
            Me.columnfax = MyBase.Columns("fax")
            Me.column_e_mail = MyBase.Columns("e-mail")
            Me.columnwebsite = MyBase.Columns("website")
            Me.columnadditional_Id = MyBase.Columns("additional_Id")
        End Sub
        
        ''' <summary>
        ''' Creates seven string columns and the hidden link. There is no key, so duplicate contacts
        ''' rows are accepted.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Private Sub InitClass()
            ' Each contact value is written as a child element of contacts.
            Me.columnnames = New Global.System.Data.DataColumn("names", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnnames)
            Me.columnposition = New Global.System.Data.DataColumn("position", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnposition)
            Me.columnphone = New Global.System.Data.DataColumn("phone", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnphone)
            Me.columnmobile = New Global.System.Data.DataColumn("mobile", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnmobile)
            Me.columnfax = New Global.System.Data.DataColumn("fax", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnfax)
            ' The hyphenated name is what the XML element is called.
            Me.column_e_mail = New Global.System.Data.DataColumn("e-mail", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.column_e_mail)
            Me.columnwebsite = New Global.System.Data.DataColumn("website", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnwebsite)
            Me.columnadditional_Id = New Global.System.Data.DataColumn("additional_Id", GetType(Integer), Nothing, Global.System.Data.MappingType.Hidden)
            MyBase.Columns.Add(Me.columnadditional_Id)
            ' names is capped at 255 characters and every other contact column at 512. None of
            ' them is required.
            Me.columnnames.MaxLength = 255
            Me.columnposition.MaxLength = 512
            Me.columnphone.MaxLength = 512
            Me.columnmobile.MaxLength = 512
            Me.columnfax.MaxLength = 512
            Me.column_e_mail.MaxLength = 512
            Me.columnwebsite.MaxLength = 512
        End Sub
        
        ''' <summary>
        ''' Returns a detached contacts row.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Function NewcontactsRow() As contactsRow
            Return CType(Me.NewRow,contactsRow)
        End Function
        
        ''' <summary>
        ''' Factory that makes NewRow return contactsRow instances.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
            Return New contactsRow(builder)
        End Function
        
        ''' <summary>
        ''' Declares contactsRow as the row class of this table.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Function GetRowType() As Global.System.Type
            Return GetType(contactsRow)
        End Function
        
        ''' <summary>
        ''' Typed changed event, raised after the base event when handlers exist.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            If (Not (Me.contactsRowChangedEvent) Is Nothing) Then
                RaiseEvent contactsRowChanged(Me, New contactsRowChangeEvent(CType(e.Row,contactsRow), e.Action))
            End If
        End Sub
        
        ''' <summary>
        ''' Typed changing event, raised before the change is committed.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            If (Not (Me.contactsRowChangingEvent) Is Nothing) Then
                RaiseEvent contactsRowChanging(Me, New contactsRowChangeEvent(CType(e.Row,contactsRow), e.Action))
            End If
        End Sub
        
        ''' <summary>
        ''' Typed deleted event, raised after the deletion.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            If (Not (Me.contactsRowDeletedEvent) Is Nothing) Then
                RaiseEvent contactsRowDeleted(Me, New contactsRowChangeEvent(CType(e.Row,contactsRow), e.Action))
            End If
        End Sub
        
        ''' <summary>
        ''' Typed deleting event, raised before the deletion.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            If (Not (Me.contactsRowDeletingEvent) Is Nothing) Then
                RaiseEvent contactsRowDeleting(Me, New contactsRowChangeEvent(CType(e.Row,contactsRow), e.Action))
            End If
        End Sub
        
        ''' <summary>
        ''' Removes the contacts row from the table outright.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Sub RemovecontactsRow(ByVal row As contactsRow)
            Me.Rows.Remove(row)
        End Sub
        
        ''' <summary>
        ''' Schema provider for contacts data. It returns the two-wildcard type named after this
        ''' table and adds the DataSet schema to xs unless an identical copy exists.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Shared Function GetTypedTableSchema(ByVal xs As Global.System.Xml.Schema.XmlSchemaSet) As Global.System.Xml.Schema.XmlSchemaComplexType
            Dim type As Global.System.Xml.Schema.XmlSchemaComplexType = New Global.System.Xml.Schema.XmlSchemaComplexType()
            Dim sequence As Global.System.Xml.Schema.XmlSchemaSequence = New Global.System.Xml.Schema.XmlSchemaSequence()
            ' Provides the namespace and schema.
            Dim ds As SEPInvoiceDataSet = New SEPInvoiceDataSet()
            ' Optional wildcard for an inline schema.
            Dim any1 As Global.System.Xml.Schema.XmlSchemaAny = New Global.System.Xml.Schema.XmlSchemaAny()
            any1.Namespace = "http://www.w3.org/2001/XMLSchema"
            any1.MinOccurs = New Decimal(0)
            any1.MaxOccurs = Decimal.MaxValue
            any1.ProcessContents = Global.System.Xml.Schema.XmlSchemaContentProcessing.Lax
            sequence.Items.Add(any1)
            ' Mandatory wildcard for the diffgram content.
            Dim any2 As Global.System.Xml.Schema.XmlSchemaAny = New Global.System.Xml.Schema.XmlSchemaAny()
            any2.Namespace = "urn:schemas-microsoft-com:xml-diffgram-v1"
            any2.MinOccurs = New Decimal(1)
            any2.ProcessContents = Global.System.Xml.Schema.XmlSchemaContentProcessing.Lax
            sequence.Items.Add(any2)
            Dim attribute1 As Global.System.Xml.Schema.XmlSchemaAttribute = New Global.System.Xml.Schema.XmlSchemaAttribute()
            attribute1.Name = "namespace"
            attribute1.FixedValue = ds.Namespace
            type.Attributes.Add(attribute1)
            Dim attribute2 As Global.System.Xml.Schema.XmlSchemaAttribute = New Global.System.Xml.Schema.XmlSchemaAttribute()
            attribute2.Name = "tableTypeName"
            ' Fixed tableTypeName for the contacts table class.
            attribute2.FixedValue = "contactsDataTable"
            type.Attributes.Add(attribute2)
            type.Particle = sequence
            Dim dsSchema As Global.System.Xml.Schema.XmlSchema = ds.GetSchemaSerializable
            ' Compares against existing schemas only when the namespace is registered.
            If xs.Contains(dsSchema.TargetNamespace) Then
                Dim s1 As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
                Dim s2 As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
                Try 
                    Dim schema As Global.System.Xml.Schema.XmlSchema = Nothing
                    dsSchema.Write(s1)
                    Dim schemas As Global.System.Collections.IEnumerator = xs.Schemas(dsSchema.TargetNamespace).GetEnumerator
                    Do While schemas.MoveNext
                        schema = CType(schemas.Current,Global.System.Xml.Schema.XmlSchema)
                        ' Resets s2 for the next candidate.
                        s2.SetLength(0)
                        schema.Write(s2)
                        ' Compares only equal-length serializations.
                        If (s1.Length = s2.Length) Then
                            s1.Position = 0
                            s2.Position = 0
                            
                            ' Steps through both streams until they differ or s1 ends.
                            Do While ((s1.Position <> s1.Length)  _
                                        AndAlso (s1.ReadByte = s2.ReadByte))
                                
                                
                            Loop
                            ' A complete walk means identical, and the method returns without
                            ' adding.
                            If (s1.Position = s1.Length) Then
                                Return type
                            End If
                        End If
                        
                    Loop
                Finally
                    ' Stream cleanup on every exit.
                    If (Not (s1) Is Nothing) Then
                        s1.Close
                    End If
                    If (Not (s2) Is Nothing) Then
                        s2.Close
                    End If
                End Try
            End If
            ' Adds the schema when it is not already present in identical form.
            xs.Add(dsSchema)
            Return type
        End Function
    End Class
    
    '''<summary>
    '''Represents the strongly named DataTable class.
    '''</summary>
    <Global.System.Serializable(),  _
     Global.System.Xml.Serialization.XmlSchemaProviderAttribute("GetTypedTableSchema")>  _
    Partial Public Class presentationDataTable
        Inherits Global.System.Data.TypedTableBase(Of presentationRow)
        
        ''' <summary>
        ''' Optional transformation string capped at 255 characters.
        ''' </summary>
        Private columntransformation As Global.System.Data.DataColumn
        
        ''' <summary>
        ''' Hidden link to the parent additional row, copied from its index 1.
        ''' </summary>
        Private columnadditional_Id As Global.System.Data.DataColumn
        
        ''' <summary>
        ''' Creates an empty table named "presentation" and builds its schema inside BeginInit and
        ''' EndInit.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Sub New()
            MyBase.New
            Me.TableName = "presentation"
            Me.BeginInit
            Me.InitClass
            Me.EndInit
        End Sub
        
        ''' <summary>
        ''' Copies another table's name and settings without creating columns. The source table must
        ''' belong to a DataSet.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Friend Sub New(ByVal table As Global.System.Data.DataTable)
            MyBase.New
            Me.TableName = table.TableName
            If (table.CaseSensitive <> table.DataSet.CaseSensitive) Then
                Me.CaseSensitive = table.CaseSensitive
            End If
            ' Locale is copied only when its culture name differs from the DataSet's.
            If (table.Locale.ToString <> table.DataSet.Locale.ToString) Then
                Me.Locale = table.Locale
            End If
            If (table.Namespace <> table.DataSet.Namespace) Then
                Me.Namespace = table.Namespace
            End If
            Me.Prefix = table.Prefix
            Me.MinimumCapacity = table.MinimumCapacity
        End Sub
        
        ''' <summary>
        ''' Restores a serialized presentation table and rebinds its two fields.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
            Me.InitVars
        End Sub
        
        ''' <summary>
        ''' Gives the transformation column.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property transformationColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columntransformation
            End Get
        End Property
        
        ''' <summary>
        ''' Gives the hidden link to the additional row.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property additional_IdColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnadditional_Id
            End Get
        End Property
        
        ''' <summary>
        ''' Number of presentation rows, including deleted ones that have not been accepted.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0"),  _
         Global.System.ComponentModel.Browsable(false)>  _
        Public ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property
        
        ''' <summary>
        ''' Typed indexer over the presentation rows.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Default ReadOnly Property Item(ByVal index As Integer) As presentationRow
            Get
                Return CType(Me.Rows(index),presentationRow)
            End Get
        End Property
        
        ''' <summary>
        ''' Typed presentation notifications raised by the OnRow overrides.
        ''' </summary>
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Event presentationRowChanging As presentationRowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Event presentationRowChanged As presentationRowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Event presentationRowDeleting As presentationRowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Event presentationRowDeleted As presentationRowChangeEventHandler
        
        ''' <summary>
        ''' Adds a prepared presentation row.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Overloads Sub AddpresentationRow(ByVal row As presentationRow)
            Me.Rows.Add(row)
        End Sub
        
        ''' <summary>
        ''' Creates and adds a presentation row from a transformation string and an optional parent
        ''' additional row.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Overloads Function AddpresentationRow(ByVal transformation As String, ByVal parentadditionalRowByadditional_presentation As additionalRow) As presentationRow
            Dim rowpresentationRow As presentationRow = CType(Me.NewRow,presentationRow)
            ' Two entries: the transformation, and the link, which stays Nothing without a parent.
            Dim columnValuesArray() As Object = New Object() {transformation, Nothing}
            If (Not (parentadditionalRowByadditional_presentation) Is Nothing) Then
                ' Reads the parent's additional_Id at index 1; for example a parent keyed 3 gives
                ' this row a link of 3.
                columnValuesArray(1) = parentadditionalRowByadditional_presentation(1)
            End If
            rowpresentationRow.ItemArray = columnValuesArray
            ' Adding applies the 255-character limit on transformation.
            Me.Rows.Add(rowpresentationRow)
            Return rowpresentationRow
        End Function
        
        ''' <summary>
        ''' Copies the presentation structure and rebinds its fields.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Overrides Function Clone() As Global.System.Data.DataTable
            Dim cln As presentationDataTable = CType(MyBase.Clone,presentationDataTable)
            cln.InitVars
            Return cln
        End Function
        
        ''' <summary>
        ''' Factory for typed presentation tables used by base copy operations.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
            Return New presentationDataTable()
        End Function
        
        ''' <summary>
        ''' Binds the two fields by name to existing columns.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Friend Sub InitVars()
            Me.columntransformation = MyBase.Columns("transformation")
            Me.columnadditional_Id = MyBase.Columns("additional_Id")
        End Sub
        
        ''' <summary>
        ''' Creates the transformation column and the hidden link. There is no key and no required
        ''' column.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Private Sub InitClass()
            ' transformation is written as a child element of presentation.
            Me.columntransformation = New Global.System.Data.DataColumn("transformation", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columntransformation)
            Me.columnadditional_Id = New Global.System.Data.DataColumn("additional_Id", GetType(Integer), Nothing, Global.System.Data.MappingType.Hidden)
            MyBase.Columns.Add(Me.columnadditional_Id)
            ' Only transformation gets a length limit; the link has none, being an Integer.
            Me.columntransformation.MaxLength = 255
        End Sub
        
        ''' <summary>
        ''' Returns a detached presentation row.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Function NewpresentationRow() As presentationRow
            Return CType(Me.NewRow,presentationRow)
        End Function
        
        ''' <summary>
        ''' Factory that makes NewRow return presentationRow instances.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
            Return New presentationRow(builder)
        End Function
        
        ''' <summary>
        ''' Declares presentationRow as the row class of this table.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Function GetRowType() As Global.System.Type
            Return GetType(presentationRow)
        End Function
        
        ''' <summary>
        ''' Typed changed event, raised after the base event when handlers exist.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            If (Not (Me.presentationRowChangedEvent) Is Nothing) Then
                RaiseEvent presentationRowChanged(Me, New presentationRowChangeEvent(CType(e.Row,presentationRow), e.Action))
            End If
        End Sub
        
        ''' <summary>
        ''' Typed changing event, raised before the change is committed.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            If (Not (Me.presentationRowChangingEvent) Is Nothing) Then
                RaiseEvent presentationRowChanging(Me, New presentationRowChangeEvent(CType(e.Row,presentationRow), e.Action))
            End If
        End Sub
        
        ''' <summary>
        ''' Typed deleted event, raised after the deletion.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            If (Not (Me.presentationRowDeletedEvent) Is Nothing) Then
                RaiseEvent presentationRowDeleted(Me, New presentationRowChangeEvent(CType(e.Row,presentationRow), e.Action))
            End If
        End Sub
        
        ''' <summary>
        ''' Typed deleting event, raised before the deletion.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            If (Not (Me.presentationRowDeletingEvent) Is Nothing) Then
                RaiseEvent presentationRowDeleting(Me, New presentationRowChangeEvent(CType(e.Row,presentationRow), e.Action))
            End If
        End Sub
        
        ''' <summary>
        ''' Detaches the presentation row immediately.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Sub RemovepresentationRow(ByVal row As presentationRow)
            Me.Rows.Remove(row)
        End Sub
        
        ''' <summary>
        ''' Schema provider for presentation data. It returns the two-wildcard type named after this
        ''' table and registers the DataSet schema in xs unless an identical copy is already there.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Shared Function GetTypedTableSchema(ByVal xs As Global.System.Xml.Schema.XmlSchemaSet) As Global.System.Xml.Schema.XmlSchemaComplexType
            Dim type As Global.System.Xml.Schema.XmlSchemaComplexType = New Global.System.Xml.Schema.XmlSchemaComplexType()
            Dim sequence As Global.System.Xml.Schema.XmlSchemaSequence = New Global.System.Xml.Schema.XmlSchemaSequence()
            ' Used only for its namespace and schema.
            Dim ds As SEPInvoiceDataSet = New SEPInvoiceDataSet()
            ' Optional, unbounded inline-schema wildcard.
            Dim any1 As Global.System.Xml.Schema.XmlSchemaAny = New Global.System.Xml.Schema.XmlSchemaAny()
            any1.Namespace = "http://www.w3.org/2001/XMLSchema"
            any1.MinOccurs = New Decimal(0)
            any1.MaxOccurs = Decimal.MaxValue
            any1.ProcessContents = Global.System.Xml.Schema.XmlSchemaContentProcessing.Lax
            sequence.Items.Add(any1)
            ' Required diffgram wildcard.
            Dim any2 As Global.System.Xml.Schema.XmlSchemaAny = New Global.System.Xml.Schema.XmlSchemaAny()
            any2.Namespace = "urn:schemas-microsoft-com:xml-diffgram-v1"
            any2.MinOccurs = New Decimal(1)
            any2.ProcessContents = Global.System.Xml.Schema.XmlSchemaContentProcessing.Lax
            sequence.Items.Add(any2)
            Dim attribute1 As Global.System.Xml.Schema.XmlSchemaAttribute = New Global.System.Xml.Schema.XmlSchemaAttribute()
            attribute1.Name = "namespace"
            attribute1.FixedValue = ds.Namespace
            type.Attributes.Add(attribute1)
            Dim attribute2 As Global.System.Xml.Schema.XmlSchemaAttribute = New Global.System.Xml.Schema.XmlSchemaAttribute()
            attribute2.Name = "tableTypeName"
            ' Fixed tableTypeName for the presentation table class.
            attribute2.FixedValue = "presentationDataTable"
            type.Attributes.Add(attribute2)
            type.Particle = sequence
            Dim dsSchema As Global.System.Xml.Schema.XmlSchema = ds.GetSchemaSerializable
            ' The duplicate check runs only when xs already holds this namespace.
            If xs.Contains(dsSchema.TargetNamespace) Then
                Dim s1 As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
                Dim s2 As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
                Try 
                    Dim schema As Global.System.Xml.Schema.XmlSchema = Nothing
                    dsSchema.Write(s1)
                    Dim schemas As Global.System.Collections.IEnumerator = xs.Schemas(dsSchema.TargetNamespace).GetEnumerator
                    Do While schemas.MoveNext
                        schema = CType(schemas.Current,Global.System.Xml.Schema.XmlSchema)
                        ' Clears the candidate buffer before writing the next schema.
                        s2.SetLength(0)
                        schema.Write(s2)
                        ' Lengths must match before bytes are compared.
                        If (s1.Length = s2.Length) Then
                            s1.Position = 0
                            s2.Position = 0
                            
                            ' Compares byte pairs until a mismatch or the end of s1.
                            Do While ((s1.Position <> s1.Length)  _
                                        AndAlso (s1.ReadByte = s2.ReadByte))
                                
                                
                            Loop
                            ' Reaching the end means a match, and the method returns without
                            ' adding.
                            If (s1.Position = s1.Length) Then
                                Return type
                            End If
                        End If
                        
                    Loop
                Finally
                    ' Closes both streams on every exit.
                    If (Not (s1) Is Nothing) Then
                        s1.Close
                    End If
                    If (Not (s2) Is Nothing) Then
                        s2.Close
                    End If
                End Try
            End If
            ' Adds the DataSet schema because no identical copy was found in xs.
            xs.Add(dsSchema)
            Return type
        End Function
    End Class
    
End Class
