' Defines typed in-memory tables for invoice data and seller data inside a DataSet, and describes
' the invoice table to XML serialization. Each table creates its columns once in InitClass and
' keeps references to them in fields. InitVars later re-binds those fields by column name after
' cloning or deserialization, so the names used in the two methods must stay identical. Rows are
' created through NewRowFromBuilder, which makes each row the table's typed row class, and base
' row events are re-raised as typed events. Seller rows point to an invoice through the hidden
' integer invoice_Id column, which the invoice table numbers automatically and keeps unique.
Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.Serialization
Imports System.Xml
Imports System.Xml.Schema
Imports System.Xml.Serialization

Partial Public Class NewDataSet
    Inherits DataSet

    Partial Public Class invoiceDataTable
        Inherits DataTable
        Implements System.Collections.IEnumerable

        ''' <summary>
        ''' Base DataTable cloning and copying call this to get a blank table of the same class, so
        ''' the copy can be cast back to invoiceDataTable.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Function CreateInstance() As DataTable
            Return New invoiceDataTable()
        End Function

        ''' <summary>
        ''' Re-binds the column fields to columns that already exist rather than creating them. The
        ''' name indexer returns Nothing for an unknown name, so a misspelled name here leaves that
        ''' field Nothing without raising an error.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Friend Sub InitVars()
            Me.columnformatVersion = MyBase.Columns("formatVersion")
            Me.columnnumber = MyBase.Columns("number")
            Me.columnissueDate = MyBase.Columns("issueDate")
            Me.columntype = MyBase.Columns("type")
            Me.columntoInvoiceNum = MyBase.Columns("toInvoiceNum")
            Me.columntoInvoiceDate = MyBase.Columns("toInvoiceDate")
            Me.columneventDate = MyBase.Columns("eventDate")
            Me.columncomment = MyBase.Columns("comment")
            Me.columninvoice_Id = MyBase.Columns("invoice_Id")
        End Sub

        ''' <summary>
        ''' Columns are added in a fixed order, and that order sets ItemArray positions:
        ''' formatVersion is index 0 and invoice_Id is index 8. AddsellerRow reads index 8 of a
        ''' parent invoice row, so reordering these columns would break it.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Private Sub InitClass()
            ' Attribute mapping writes these columns as XML attributes on the invoice element,
            ' while comment below is written as a child element.
            Me.columnformatVersion = New DataColumn("formatVersion", GetType(System.String), Nothing, System.Data.MappingType.Attribute)
            MyBase.Columns.Add(Me.columnformatVersion)
            Me.columnnumber = New DataColumn("number", GetType(System.String), Nothing, System.Data.MappingType.Attribute)
            MyBase.Columns.Add(Me.columnnumber)
            Me.columnissueDate = New DataColumn("issueDate", GetType(System.DateTime), Nothing, System.Data.MappingType.Attribute)
            MyBase.Columns.Add(Me.columnissueDate)
            Me.columntype = New DataColumn("type", GetType(System.String), Nothing, System.Data.MappingType.Attribute)
            MyBase.Columns.Add(Me.columntype)
            Me.columntoInvoiceNum = New DataColumn("toInvoiceNum", GetType(System.String), Nothing, System.Data.MappingType.Attribute)
            MyBase.Columns.Add(Me.columntoInvoiceNum)
            Me.columntoInvoiceDate = New DataColumn("toInvoiceDate", GetType(System.DateTime), Nothing, System.Data.MappingType.Attribute)
            MyBase.Columns.Add(Me.columntoInvoiceDate)
            Me.columneventDate = New DataColumn("eventDate", GetType(System.DateTime), Nothing, System.Data.MappingType.Attribute)
            MyBase.Columns.Add(Me.columneventDate)
            Me.columncomment = New DataColumn("comment", GetType(System.String), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columncomment)
            ' Hidden mapping keeps this key out of the ordinary XML attributes and elements. It
            ' exists only to relate seller rows to their invoice.
            Me.columninvoice_Id = New DataColumn("invoice_Id", GetType(System.Int32), Nothing, System.Data.MappingType.Hidden)
            MyBase.Columns.Add(Me.columninvoice_Id)
            ' The final True makes this constraint the primary key, so invoice_Id must be present
            ' and distinct in every row, and a duplicate value raises a constraint exception.
            Me.Constraints.Add(New UniqueConstraint("Constraint1", New DataColumn() {Me.columninvoice_Id}, true))
            ' formatVersion is required and limited to 512 characters, and a longer string is
            ' rejected when assigned.
            Me.columnformatVersion.AllowDBNull = false
            ' An empty Namespace places the attribute in no namespace instead of inheriting the
            ' table's namespace.
            Me.columnformatVersion.Namespace = ""
            Me.columnformatVersion.MaxLength = 512
            Me.columnnumber.AllowDBNull = false
            Me.columnnumber.Namespace = ""
            ' number is capped at 11 characters, so a 12-character value is rejected.
            Me.columnnumber.MaxLength = 11
            Me.columnissueDate.AllowDBNull = false
            Me.columnissueDate.Namespace = ""
            Me.columntype.AllowDBNull = false
            Me.columntype.Namespace = ""
            ' toInvoiceNum keeps the default AllowDBNull of True, so it is optional, but it has
            ' the same 11-character cap as number.
            Me.columntoInvoiceNum.Namespace = ""
            Me.columntoInvoiceNum.MaxLength = 11
            Me.columntoInvoiceDate.Namespace = ""
            Me.columneventDate.Namespace = ""
            ' With the default seed 0 and step 1, the first three rows get keys 0, 1 and 2, so
            ' callers normally never set this column.
            Me.columninvoice_Id.AutoIncrement = true
            Me.columninvoice_Id.AllowDBNull = false
            Me.columninvoice_Id.Unique = true
        End Sub

        ''' <summary>
        ''' Returns a detached row with column defaults applied. The caller sets the required
        ''' columns and then adds the row. The cast succeeds because NewRowFromBuilder always builds
        ''' invoiceRow.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function NewinvoiceRow() As invoiceRow
            Return CType(Me.NewRow,invoiceRow)
        End Function

        ''' <summary>
        ''' Every row this table creates passes through here, including rows loaded from XML, so
        ''' each row is an invoiceRow.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            Return New invoiceRow(builder)
        End Function

        ''' <summary>
        ''' Tells the base table which row class it holds, so that typed row arrays can be created
        ''' for it.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Function GetRowType() As System.Type
            Return GetType(invoiceRow)
        End Function

        ''' <summary>
        ''' The base handler runs first, so untyped RowChanged listeners hear of the change before
        ''' typed listeners. The cast is valid because every row is built as invoiceRow.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Sub OnRowChanged(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            RaiseEvent invoiceRowChanged(Me, New invoiceRowChangeEvent(CType(e.Row,invoiceRow), e.Action))
        End Sub

        ''' <summary>
        ''' Raised before the change is committed, after the base RowChanging notification.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Sub OnRowChanging(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            RaiseEvent invoiceRowChanging(Me, New invoiceRowChangeEvent(CType(e.Row,invoiceRow), e.Action))
        End Sub

        ''' <summary>
        ''' Raised after a row has been marked deleted.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Sub OnRowDeleted(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            RaiseEvent invoiceRowDeleted(Me, New invoiceRowChangeEvent(CType(e.Row,invoiceRow), e.Action))
        End Sub

        ''' <summary>
        ''' Raised before a delete, after the base RowDeleting notification.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Sub OnRowDeleting(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            RaiseEvent invoiceRowDeleting(Me, New invoiceRowChangeEvent(CType(e.Row,invoiceRow), e.Action))
        End Sub

        ''' <summary>
        ''' Rows.Remove detaches the row at once instead of marking it Deleted, so no pending delete
        ''' is left to record.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub RemoveinvoiceRow(ByVal row As invoiceRow)
            Me.Rows.Remove(row)
        End Sub

        ''' <summary>
        ''' Builds the XML schema type for this table: a sequence of any XML Schema content (zero or
        ''' more) followed by exactly one diffgram element, plus two fixed attributes. It also makes
        ''' sure the DataSet's own schema is present in xs.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Shared Function GetTypedTableSchema(ByVal xs As XmlSchemaSet) As XmlSchemaComplexType
            Dim type As XmlSchemaComplexType = New XmlSchemaComplexType()
            Dim sequence As XmlSchemaSequence = New XmlSchemaSequence()
            ' This instance is used only to read the DataSet's namespace and schema. No data is
            ' put into it.
            Dim ds As NewDataSet = New NewDataSet()
            Dim any1 As XmlSchemaAny = New XmlSchemaAny()
            ' The first wildcard accepts any number of elements from the XML Schema namespace, and
            ' Lax validates them only where a definition is known.
            any1.Namespace = "http://www.w3.org/2001/XMLSchema"
            any1.MinOccurs = New Decimal(0)
            any1.MaxOccurs = Decimal.MaxValue
            any1.ProcessContents = XmlSchemaContentProcessing.Lax
            sequence.Items.Add(any1)
            Dim any2 As XmlSchemaAny = New XmlSchemaAny()
            ' The second wildcard requires one element from the diffgram namespace, which carries
            ' the row data.
            any2.Namespace = "urn:schemas-microsoft-com:xml-diffgram-v1"
            any2.MinOccurs = New Decimal(1)
            any2.ProcessContents = XmlSchemaContentProcessing.Lax
            sequence.Items.Add(any2)
            Dim attribute1 As XmlSchemaAttribute = New XmlSchemaAttribute()
            attribute1.Name = "namespace"
            ' The fixed attribute values tie the serialized form to this DataSet's namespace and
            ' to this table's class name.
            attribute1.FixedValue = ds.Namespace
            type.Attributes.Add(attribute1)
            Dim attribute2 As XmlSchemaAttribute = New XmlSchemaAttribute()
            attribute2.Name = "tableTypeName"
            attribute2.FixedValue = "invoiceDataTable"
            type.Attributes.Add(attribute2)
            type.Particle = sequence
            ' If xs already holds a schema for the same target namespace, the code compares bytes
            ' before adding, so that an identical schema is not added twice.
            Dim dsSchema As XmlSchema = ds.GetSchemaSerializable
            If xs.Contains(dsSchema.TargetNamespace) Then
                Dim s1 As MemoryStream = New MemoryStream()
                Dim s2 As MemoryStream = New MemoryStream()
                Try 
                    Dim schema As XmlSchema = Nothing
                    ' The DataSet schema is serialized once, and each candidate is compared
                    ' against this single copy.
                    dsSchema.Write(s1)
                    Dim schemas As IEnumerator = xs.Schemas(dsSchema.TargetNamespace).GetEnumerator
                    Do While schemas.MoveNext
                        schema = CType(schemas.Current,XmlSchema)
                        ' SetLength(0) empties the reused buffer, so bytes left from the previous
                        ' candidate do not affect the comparison.
                        s2.SetLength(0)
                        schema.Write(s2)
                        ' Schemas of different length cannot match, so the byte walk runs only
                        ' when the lengths are equal.
                        If (s1.Length = s2.Length) Then
                            s1.Position = 0
                            s2.Position = 0
                            
                            ' Both streams advance together while their bytes are equal. The loop
                            ' stops at the first difference or at the end of s1.
                            Do While ((s1.Position <> s1.Length)  _
                                        AndAlso (s1.ReadByte = s2.ReadByte))
                                
                                
                            Loop
                            ' Reaching the end means every byte matched. For two 500-byte copies,
                            ' Position ends at 500, equal to Length, and the method returns
                            ' without adding. A difference at byte 37 leaves Position at 38, so
                            ' the next candidate is tried.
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
            ' Reached when xs has no schema in that namespace, or when none of them matched byte
            ' for byte.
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
        Inherits DataTable
        Implements System.Collections.IEnumerable

        ''' <summary>
        ''' The column fields are set by InitClass or InitVars. The column properties below return
        ''' them directly.
        ''' </summary>
        Private columnid As DataColumn

        Private columnvatUIC As DataColumn

        Private columnname As DataColumn

        Private columncountry As DataColumn

        Private columncity As DataColumn

        Private columnaddress As DataColumn

        Private columnresponsible As DataColumn

        Private columniban As DataColumn

        Private columnbic As DataColumn

        Private columnbank As DataColumn

        ''' <summary>
        ''' Holds the invoice_Id of the parent invoice row, using the same Int32 type as the invoice
        ''' key.
        ''' </summary>
        Private columninvoice_Id As DataColumn

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub New()
            MyBase.New
            Me.TableName = "seller"
            Me.BeginInit
            Me.InitClass
            Me.EndInit
        End Sub

        ''' <summary>
        ''' Copies table-level settings from an existing table. CaseSensitive, Locale and Namespace
        ''' are copied only when the source differs from its DataSet, and otherwise stay inherited.
        ''' The code reads table.DataSet, so a table outside any DataSet fails here. No columns are
        ''' created, so the column fields stay Nothing until InitVars runs.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Friend Sub New(ByVal table As DataTable)
            MyBase.New
            Me.TableName = table.TableName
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
        ''' The base constructor restores the columns from the serialized data, so only InitVars is
        ''' needed. Calling InitClass here would try to add the same columns again.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
            Me.InitVars
        End Sub

        ''' <summary>
        ''' Each column property returns its cached field. The value is Nothing if InitVars found no
        ''' column of that name.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property idColumn() As DataColumn
            Get
                Return Me.columnid
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property vatUICColumn() As DataColumn
            Get
                Return Me.columnvatUIC
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property nameColumn() As DataColumn
            Get
                Return Me.columnname
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property countryColumn() As DataColumn
            Get
                Return Me.columncountry
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property cityColumn() As DataColumn
            Get
                Return Me.columncity
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property addressColumn() As DataColumn
            Get
                Return Me.columnaddress
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property responsibleColumn() As DataColumn
            Get
                Return Me.columnresponsible
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property ibanColumn() As DataColumn
            Get
                Return Me.columniban
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property bicColumn() As DataColumn
            Get
                Return Me.columnbic
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property bankColumn() As DataColumn
            Get
                Return Me.columnbank
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property invoice_IdColumn() As DataColumn
            Get
                Return Me.columninvoice_Id
            End Get
        End Property

        ''' <summary>
        ''' Equals Rows.Count, so rows marked Deleted but not yet accepted are still counted.
        ''' Browsable(False) hides it from property grids.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
         Global.System.ComponentModel.Browsable(false)>  _
        Public ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property

        ''' <summary>
        ''' Casts the untyped row. An index outside 0 to Count-1 throws from the Rows indexer.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Default ReadOnly Property Item(ByVal index As Integer) As sellerRow
            Get
                Return CType(Me.Rows(index),sellerRow)
            End Get
        End Property

        ''' <summary>
        ''' These typed events are raised from the OnRow overrides below, each after the matching
        ''' base event.
        ''' </summary>
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Event sellerRowChanging As sellerRowChangeEventHandler

        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Event sellerRowChanged As sellerRowChangeEventHandler

        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Event sellerRowDeleting As sellerRowChangeEventHandler

        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Event sellerRowDeleted As sellerRowChangeEventHandler

        ''' <summary>
        ''' The row should come from NewsellerRow on this table, because a row that belongs to
        ''' another table cannot be added.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Overloads Sub AddsellerRow(ByVal row As sellerRow)
            Me.Rows.Add(row)
        End Sub

        ''' <summary>
        ''' Builds the values in column order and adds the row in one call. Passing Nothing for the
        ''' parent leaves invoice_Id unset, so the row is linked to no invoice.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Overloads Function AddsellerRow(ByVal id As String, ByVal vatUIC As String, ByVal name As String, ByVal country As String, ByVal city As String, ByVal address As String, ByVal responsible As String, ByVal iban As String, ByVal bic As String, ByVal bank As String, ByVal parentinvoiceRowByinvoice_seller As invoiceRow) As sellerRow
            Dim rowsellerRow As sellerRow = CType(Me.NewRow,sellerRow)
            Dim columnValuesArray() As Object = New Object() {id, vatUIC, name, country, city, address, responsible, iban, bic, bank, Nothing}
            If (Not (parentinvoiceRowByinvoice_seller) Is Nothing) Then
                ' Index 8 of an invoice row is invoice_Id, following the invoice column order, and
                ' index 10 is this table's invoice_Id. A parent with key 3 gives the seller row
                ' the value 3 here.
                columnValuesArray(10) = parentinvoiceRowByinvoice_seller(8)
            End If
            ' The values are checked against the column rules. Nothing for id, name, country, city
            ' or address breaks AllowDBNull False, and a string over 255 characters in a capped
            ' column is rejected.
            rowsellerRow.ItemArray = columnValuesArray
            Me.Rows.Add(rowsellerRow)
            Return rowsellerRow
        End Function

        ''' <summary>
        ''' Enumerates the underlying Rows collection, and each item can be cast to sellerRow.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Overridable Function GetEnumerator() As Global.System.Collections.IEnumerator Implements Global.System.Collections.IEnumerable.GetEnumerator
            Return Me.Rows.GetEnumerator
        End Function

        ''' <summary>
        ''' The base Clone copies the columns through CreateInstance, but the new instance's fields
        ''' start empty. InitVars binds them, and without it every column property of the clone
        ''' would return Nothing.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Overrides Function Clone() As DataTable
            Dim cln As sellerDataTable = CType(MyBase.Clone,sellerDataTable)
            cln.InitVars
            Return cln
        End Function

        ''' <summary>
        ''' Used by cloning so that the copy is a sellerDataTable.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Function CreateInstance() As DataTable
            Return New sellerDataTable()
        End Function

        ''' <summary>
        ''' Binds the fields to existing columns by name. The names must match those in InitClass.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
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
            Me.columninvoice_Id = MyBase.Columns("invoice_Id")
        End Sub

        ''' <summary>
        ''' Ten Element columns followed by the hidden invoice_Id give ItemArray indices 0 to 10,
        ''' which AddsellerRow relies on.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Private Sub InitClass()
            Me.columnid = New DataColumn("id", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnid)
            Me.columnvatUIC = New DataColumn("vatUIC", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnvatUIC)
            Me.columnname = New DataColumn("name", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnname)
            Me.columncountry = New DataColumn("country", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columncountry)
            Me.columncity = New DataColumn("city", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columncity)
            Me.columnaddress = New DataColumn("address", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnaddress)
            Me.columnresponsible = New DataColumn("responsible", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnresponsible)
            Me.columniban = New DataColumn("iban", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columniban)
            Me.columnbic = New DataColumn("bic", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnbic)
            Me.columnbank = New DataColumn("bank", GetType(Global.System.String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnbank)
            Me.columninvoice_Id = New DataColumn("invoice_Id", GetType(Global.System.Int32), Nothing, Global.System.Data.MappingType.Hidden)
            MyBase.Columns.Add(Me.columninvoice_Id)
            ' id, name, country, city and address are required and capped at 255 characters.
            ' vatUIC, iban and bic keep the defaults: nullable and with no length limit.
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
            ' responsible and bank are optional but still capped at 255 characters.
            Me.columnresponsible.MaxLength = 255
            Me.columnbank.MaxLength = 255
        End Sub

        ''' <summary>
        ''' Returns a detached sellerRow. It is added to the table only through AddsellerRow or
        ''' Rows.Add.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function NewsellerRow() As sellerRow
            Return CType(Me.NewRow,sellerRow)
        End Function

        ''' <summary>
        ''' Every row this table creates becomes a sellerRow through this method, which makes the
        ''' casts in Item and in the event overrides valid.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            Return New sellerRow(builder)
        End Function

        ''' <summary>
        ''' Tells the base table which row class it holds, so that typed row arrays can be created
        ''' for it.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Function GetRowType() As Global.System.Type
            Return GetType(sellerRow)
        End Function

        ''' <summary>
        ''' Base listeners are notified first, then sellerRowChanged is raised with the typed row.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Sub OnRowChanged(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            RaiseEvent sellerRowChanged(Me, New sellerRowChangeEvent(CType(e.Row,sellerRow), e.Action))
        End Sub

        ''' <summary>
        ''' Raised before a change is committed, after the base RowChanging notification.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Sub OnRowChanging(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            RaiseEvent sellerRowChanging(Me, New sellerRowChangeEvent(CType(e.Row,sellerRow), e.Action))
        End Sub

        ''' <summary>
        ''' Raised after a row has been marked deleted.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Sub OnRowDeleted(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            RaiseEvent sellerRowDeleted(Me, New sellerRowChangeEvent(CType(e.Row,sellerRow), e.Action))
        End Sub

        ''' <summary>
        ''' Raised before a delete, after the base RowDeleting notification.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Sub OnRowDeleting(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            RaiseEvent sellerRowDeleting(Me, New sellerRowChangeEvent(CType(e.Row,sellerRow), e.Action))
        End Sub

        ''' <summary>
        ''' Detaches the row immediately instead of marking it Deleted, so no pending delete remains
        ''' for it.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub RemovesellerRow(ByVal row As sellerRow)
            Me.Rows.Remove(row)
        End Sub

    End Class

End Class
