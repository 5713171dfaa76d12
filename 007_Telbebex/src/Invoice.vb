' Invoice is a typed DataSet whose nested table classes give strongly typed access to VAT, item
' and taxed-amount rows. Each table sets its name and builds its columns inside a
' BeginInit/EndInit pair. It caches the columns in fields, which back typed column properties and
' a typed indexer. Its row-change overrides re-raise base notifications as typed events. For XML
' serialization, a shared GetTypedTableSchema method describes the table as a wildcard complex
' type. That method also makes sure the Invoice dataset schema is registered in the caller's
' schema set. Clone and deserialization paths call InitVars to rebind the cached column fields to
' the new instance's columns by name.
Partial Public Class Invoice
  Inherits Global.System.Data.DataSet

  Partial Class VATDataTable
    Inherits Global.System.Data.DataTable

    ''' <summary>
    ''' Rows.Remove detaches the row from the table entirely, unlike DataRow.Delete, so no
    ''' deleted-row state is kept for later AcceptChanges or RejectChanges processing.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
    Public Sub RemoveVATRow(ByVal row As VATRow)
      Me.Rows.Remove(row)
    End Sub

    ''' <summary>
    ''' Builds the complex type returned to the XML serializer for this table. As a side effect, it
    ''' adds the Invoice dataset schema to xs unless a matching schema is already there under the
    ''' same target namespace.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
    Public Shared Function GetTypedTableSchema(ByVal xs As Global.System.Xml.Schema.XmlSchemaSet) As Global.System.Xml.Schema.XmlSchemaComplexType
      Dim type As Global.System.Xml.Schema.XmlSchemaComplexType = New Global.System.Xml.Schema.XmlSchemaComplexType
      Dim sequence As Global.System.Xml.Schema.XmlSchemaSequence = New Global.System.Xml.Schema.XmlSchemaSequence
      ' A fresh Invoice is created only to read its Namespace and serializable schema; it is not
      ' otherwise used or returned.
      Dim ds As Invoice = New Invoice
      ' The first wildcard admits zero to unbounded (Decimal.MaxValue) elements from the XML
      ' Schema namespace, validated laxly, so inline schema content may appear before the data.
      Dim any1 As Global.System.Xml.Schema.XmlSchemaAny = New Global.System.Xml.Schema.XmlSchemaAny
      any1.Namespace = "http://www.w3.org/2001/XMLSchema"
      any1.MinOccurs = New Decimal(0)
      any1.MaxOccurs = Decimal.MaxValue
      any1.ProcessContents = Global.System.Xml.Schema.XmlSchemaContentProcessing.Lax
      sequence.Items.Add(any1)
      ' The second wildcard requires at least one diffgram element; MaxOccurs keeps its default of
      ' 1.
      Dim any2 As Global.System.Xml.Schema.XmlSchemaAny = New Global.System.Xml.Schema.XmlSchemaAny
      any2.Namespace = "urn:schemas-microsoft-com:xml-diffgram-v1"
      any2.MinOccurs = New Decimal(1)
      any2.ProcessContents = Global.System.Xml.Schema.XmlSchemaContentProcessing.Lax
      sequence.Items.Add(any2)
      ' Fixed-value attributes carry the dataset namespace and the table's type name inside the
      ' schema, so a consumer can map the wildcard type back to this table class.
      Dim attribute1 As Global.System.Xml.Schema.XmlSchemaAttribute = New Global.System.Xml.Schema.XmlSchemaAttribute
      attribute1.Name = "namespace"
      attribute1.FixedValue = ds.Namespace
      type.Attributes.Add(attribute1)
      Dim attribute2 As Global.System.Xml.Schema.XmlSchemaAttribute = New Global.System.Xml.Schema.XmlSchemaAttribute
      attribute2.Name = "tableTypeName"
      attribute2.FixedValue = "VATDataTable"
      type.Attributes.Add(attribute2)
      type.Particle = sequence
      Dim dsSchema As Global.System.Xml.Schema.XmlSchema = ds.GetSchemaSerializable
      ' If no schema with the dataset's target namespace is in the set yet, the comparison is
      ' skipped and the schema is added directly below.
      If xs.Contains(dsSchema.TargetNamespace) Then
        Dim s1 As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream
        Dim s2 As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream
        Try
          Dim schema As Global.System.Xml.Schema.XmlSchema = Nothing
          ' The dataset schema is written into s1 once; each candidate is rewritten into s2, which
          ' SetLength(0) empties so bytes from the previous candidate never linger.
          dsSchema.Write(s1)
          Dim schemas As Global.System.Collections.IEnumerator = xs.Schemas(dsSchema.TargetNamespace).GetEnumerator
          Do While schemas.MoveNext
            schema = CType(schemas.Current, Global.System.Xml.Schema.XmlSchema)
            s2.SetLength(0)
            schema.Write(s2)
            ' Streams of different length are rejected without any byte reading; only equal-length
            ' candidates reach the byte loop.
            If (s1.Length = s2.Length) Then
              s1.Position = 0
              s2.Position = 0

              ' The loop reads one byte from each stream per pass and stops at the end of s1 or
              ' when a pair differs. Example with 3-byte streams that differ at the second byte:
              ' s1.Position is 2 after that read, 2 is not 3, so the check below fails and the
              ' next candidate is tried.
              Do While ((s1.Position <> s1.Length) _
                          AndAlso (s1.ReadByte = s2.ReadByte))


              Loop
              ' Returning here skips xs.Add, so the set does not receive a second schema that was
              ' judged to match; the Finally block still closes both streams.
              If (s1.Position = s1.Length) Then
                Return type
              End If
            End If

          Loop
        Finally
          ' The Finally runs on the early Return and on any exception from Write or enumeration,
          ' so both memory streams are closed on every exit path.
          If (Not (s1) Is Nothing) Then
            s1.Close()
          End If
          If (Not (s2) Is Nothing) Then
            s2.Close()
          End If
        End Try
      End If
      ' Reached when the namespace was absent or no candidate passed the comparison. Adding a
      ' schema whose namespace already exists puts a second schema under that namespace in the
      ' set.
      xs.Add(dsSchema)
      Return type
    End Function
  End Class

  ''' <summary>
  ''' Typed table named "Item" holding a string Percentage column and two hidden integer columns.
  ''' XmlSchemaProviderAttribute directs XML serialization to GetTypedTableSchema for the type's
  ''' schema.
  ''' </summary>
  <Global.System.Serializable(), _
   Global.System.Xml.Serialization.XmlSchemaProviderAttribute("GetTypedTableSchema")> _
  Public Class _ItemDataTable
    Inherits Global.System.Data.DataTable
    Implements Global.System.Collections.IEnumerable


    ''' <summary>
    ''' Column references are cached in these fields by InitClass or InitVars; the column properties
    ''' return them and do no lookup of their own.
    ''' </summary>
    Private columnPercentage As Global.System.Data.DataColumn

    Private columnItem_Id As Global.System.Data.DataColumn

    Private columnVAT_Id As Global.System.Data.DataColumn

    ''' <summary>
    ''' BeginInit and EndInit wrap InitClass, so column and constraint setup is applied as one
    ''' initialization.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
    Public Sub New()
      MyBase.New()
      Me.TableName = "Item"
      Me.BeginInit()
      Me.InitClass()
      Me.EndInit()
    End Sub

    ''' <summary>
    ''' Copies table-level settings from an existing table but creates no columns, so the column
    ''' fields stay Nothing here. table.DataSet must be non-null, because each comparison reads it.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
    Friend Sub New(ByVal table As Global.System.Data.DataTable)
      MyBase.New()
      Me.TableName = table.TableName
      ' CaseSensitive, Locale and Namespace are copied only when they differ from the source's
      ' DataSet. When they are equal, this table is left to take them from whatever dataset
      ' contains it.
      If (table.CaseSensitive <> table.DataSet.CaseSensitive) Then
        Me.CaseSensitive = table.CaseSensitive
      End If
      ' Locales are compared through ToString, that is by culture name, rather than by object
      ' reference.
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
    ''' The base constructor restores the columns from the serialized data, and InitVars then points
    ''' the cached fields at them by name; without it every column property would return Nothing.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
    Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
      MyBase.New(info, context)
      Me.InitVars()
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
    Public ReadOnly Property PercentageColumn() As Global.System.Data.DataColumn
      Get
        Return Me.columnPercentage
      End Get
    End Property

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
    Public ReadOnly Property Item_IdColumn() As Global.System.Data.DataColumn
      Get
        Return Me.columnItem_Id
      End Get
    End Property

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
    Public ReadOnly Property VAT_IdColumn() As Global.System.Data.DataColumn
      Get
        Return Me.columnVAT_Id
      End Get
    End Property

    ''' <summary>
    ''' Count equals Rows.Count. Browsable(False) hides it from design-time property grids.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"), _
     Global.System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property Count() As Integer
      Get
        Return Me.Rows.Count
      End Get
    End Property

    ''' <summary>
    ''' The cast always succeeds for rows of this table, because NewRowFromBuilder creates _ItemRow
    ''' instances. An out-of-range index throws from the Rows indexer.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
    Public Default ReadOnly Property Item(ByVal index As Integer) As _ItemRow
      Get
        Return CType(Me.Rows(index), _ItemRow)
      End Get
    End Property

    ''' <summary>
    ''' These four typed events are raised by the OnRow* overrides below, each after the base class
    ''' has handled the matching untyped notification.
    ''' </summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
    Public Event _ItemRowChanging As _ItemRowChangeEventHandler

    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
    Public Event _ItemRowChanged As _ItemRowChangeEventHandler

    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
    Public Event _ItemRowDeleting As _ItemRowChangeEventHandler

    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
    Public Event _ItemRowDeleted As _ItemRowChangeEventHandler

    ''' <summary>
    ''' The row must have been created by this table (New_ItemRow or NewRow); adding a row owned by
    ''' another table, or one already added, throws.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
    Public Overloads Sub Add_ItemRow(ByVal row As _ItemRow)
      Me.Rows.Add(row)
    End Sub

    ''' <summary>
    ''' Builds and appends a row in one step. The array order matches the column order set in
    ''' InitClass: Percentage, Item_Id, VAT_Id.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
    Public Overloads Function Add_ItemRow(ByVal Percentage As String, ByVal parentVATRowByVAT_Item As VATRow) As _ItemRow
      Dim row As _ItemRow = CType(Me.NewRow, _ItemRow)
      ' A Nothing entry in ItemArray leaves that column's current value. Item_Id therefore keeps
      ' the number AutoIncrement gave it in NewRow, and VAT_Id stays null unless a parent is
      ' passed.
      Dim columnValuesArray() As Object = New Object() {Percentage, Nothing, Nothing}
      If (Not (parentVATRowByVAT_Item) Is Nothing) Then
        ' VAT_Id takes the parent's first column value; for example, a parent whose column 0 holds
        ' 5 yields VAT_Id 5.
        columnValuesArray(2) = parentVATRowByVAT_Item(0)
      End If
      row.ItemArray = columnValuesArray
      Me.Rows.Add(row)
      Return row
    End Function

    ''' <summary>
    ''' Enumerates Rows directly, so items come out as DataRow objects that are _ItemRow at run time
    ''' and need a cast.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
    Public Overridable Function GetEnumerator() As Global.System.Collections.IEnumerator Implements Global.System.Collections.IEnumerable.GetEnumerator
      Return Me.Rows.GetEnumerator
    End Function

    ''' <summary>
    ''' InitVars makes the clone's cached fields refer to the clone's own columns, looked up by
    ''' name, rather than leaving them unset.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
    Public Overrides Function Clone() As Global.System.Data.DataTable
      Dim cln As _ItemDataTable = CType(MyBase.Clone, _ItemDataTable)
      cln.InitVars()
      Return cln
    End Function

    ''' <summary>
    ''' Base DataTable operations that create a new table of the same kind, such as Clone, get an
    ''' _ItemDataTable through this override.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
    Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
      Return New _ItemDataTable
    End Function

    ''' <summary>
    ''' Looks up each column by name; a name the Columns collection does not contain yields Nothing,
    ''' which the matching property then returns.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
    Friend Sub InitVars()
      Me.columnPercentage = MyBase.Columns("Percentage")
      Me.columnItem_Id = MyBase.Columns("Item_Id")
      Me.columnVAT_Id = MyBase.Columns("VAT_Id")
    End Sub

    ''' <summary>
    ''' Called only from the parameterless constructor. MappingType.Hidden marks Item_Id and VAT_Id
    ''' as hidden columns in XML output, while Percentage maps as an element.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
    Private Sub InitClass()
      Me.columnPercentage = New Global.System.Data.DataColumn("Percentage", GetType(String), Nothing, Global.System.Data.MappingType.Element)
      MyBase.Columns.Add(Me.columnPercentage)
      Me.columnItem_Id = New Global.System.Data.DataColumn("Item_Id", GetType(Integer), Nothing, Global.System.Data.MappingType.Hidden)
      MyBase.Columns.Add(Me.columnItem_Id)
      Me.columnVAT_Id = New Global.System.Data.DataColumn("VAT_Id", GetType(Integer), Nothing, Global.System.Data.MappingType.Hidden)
      MyBase.Columns.Add(Me.columnVAT_Id)
      ' The constraint is created with isPrimaryKey True, so Item_Id becomes the table's primary
      ' key and duplicate or null Item_Id values are rejected on add.
      Me.Constraints.Add(New Global.System.Data.UniqueConstraint("Constraint1", New Global.System.Data.DataColumn() {Me.columnItem_Id}, True))
      ' With the default seed of 0 and step of 1, the first three new rows receive Item_Id values
      ' 0, 1 and 2.
      Me.columnItem_Id.AutoIncrement = True
      Me.columnItem_Id.AllowDBNull = False
      Me.columnItem_Id.Unique = True
    End Sub

    ''' <summary>
    ''' Returns a detached row with Item_Id already assigned; it joins the table only after
    ''' Add_ItemRow or Rows.Add.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
    Public Function New_ItemRow() As _ItemRow
      Return CType(Me.NewRow, _ItemRow)
    End Function

    ''' <summary>
    ''' Supplies _ItemRow as the concrete row for NewRow, which is what lets the CType casts in this
    ''' class succeed.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
    Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
      Return New _ItemRow(builder)
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
    Protected Overrides Function GetRowType() As Global.System.Type
      Return GetType(_ItemRow)
    End Function

    ''' <summary>
    ''' Base handling runs before the typed event, so untyped RowChanged subscribers are notified
    ''' first; the same order holds in the three overrides below.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
    Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
      MyBase.OnRowChanged(e)
      RaiseEvent _ItemRowChanged(Me, New _ItemRowChangeEvent(CType(e.Row, _ItemRow), e.Action))
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
    Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
      MyBase.OnRowChanging(e)
      RaiseEvent _ItemRowChanging(Me, New _ItemRowChangeEvent(CType(e.Row, _ItemRow), e.Action))
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
    Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
      MyBase.OnRowDeleted(e)
      RaiseEvent _ItemRowDeleted(Me, New _ItemRowChangeEvent(CType(e.Row, _ItemRow), e.Action))
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
    Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
      MyBase.OnRowDeleting(e)
      RaiseEvent _ItemRowDeleting(Me, New _ItemRowChangeEvent(CType(e.Row, _ItemRow), e.Action))
    End Sub

    ''' <summary>
    ''' Like the VAT removal, this detaches the row rather than marking it deleted.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
    Public Sub Remove_ItemRow(ByVal row As _ItemRow)
      Me.Rows.Remove(row)
    End Sub

    ''' <summary>
    ''' Follows the same steps as the VAT table's schema method; only the fixed tableTypeName value
    ''' differs.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
    Public Shared Function GetTypedTableSchema(ByVal xs As Global.System.Xml.Schema.XmlSchemaSet) As Global.System.Xml.Schema.XmlSchemaComplexType
      Dim type As Global.System.Xml.Schema.XmlSchemaComplexType = New Global.System.Xml.Schema.XmlSchemaComplexType
      Dim sequence As Global.System.Xml.Schema.XmlSchemaSequence = New Global.System.Xml.Schema.XmlSchemaSequence
      Dim ds As Invoice = New Invoice
      Dim any1 As Global.System.Xml.Schema.XmlSchemaAny = New Global.System.Xml.Schema.XmlSchemaAny
      any1.Namespace = "http://www.w3.org/2001/XMLSchema"
      any1.MinOccurs = New Decimal(0)
      any1.MaxOccurs = Decimal.MaxValue
      any1.ProcessContents = Global.System.Xml.Schema.XmlSchemaContentProcessing.Lax
      sequence.Items.Add(any1)
      Dim any2 As Global.System.Xml.Schema.XmlSchemaAny = New Global.System.Xml.Schema.XmlSchemaAny
      any2.Namespace = "urn:schemas-microsoft-com:xml-diffgram-v1"
      any2.MinOccurs = New Decimal(1)
      any2.ProcessContents = Global.System.Xml.Schema.XmlSchemaContentProcessing.Lax
      sequence.Items.Add(any2)
      Dim attribute1 As Global.System.Xml.Schema.XmlSchemaAttribute = New Global.System.Xml.Schema.XmlSchemaAttribute
      attribute1.Name = "namespace"
      attribute1.FixedValue = ds.Namespace
      type.Attributes.Add(attribute1)
      Dim attribute2 As Global.System.Xml.Schema.XmlSchemaAttribute = New Global.System.Xml.Schema.XmlSchemaAttribute
      attribute2.Name = "tableTypeName"
      attribute2.FixedValue = "_ItemDataTable"
      type.Attributes.Add(attribute2)
      type.Particle = sequence
      Dim dsSchema As Global.System.Xml.Schema.XmlSchema = ds.GetSchemaSerializable
      If xs.Contains(dsSchema.TargetNamespace) Then
        Dim s1 As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream
        Dim s2 As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream
        Try
          Dim schema As Global.System.Xml.Schema.XmlSchema = Nothing
          dsSchema.Write(s1)
          Dim schemas As Global.System.Collections.IEnumerator = xs.Schemas(dsSchema.TargetNamespace).GetEnumerator
          Do While schemas.MoveNext
            schema = CType(schemas.Current, Global.System.Xml.Schema.XmlSchema)
            s2.SetLength(0)
            schema.Write(s2)
            If (s1.Length = s2.Length) Then
              s1.Position = 0
              s2.Position = 0

              Do While ((s1.Position <> s1.Length) _
                          AndAlso (s1.ReadByte = s2.ReadByte))


              Loop
              If (s1.Position = s1.Length) Then
                Return type
              End If
            End If

          Loop
        Finally
          If (Not (s1) Is Nothing) Then
            s1.Close()
          End If
          If (Not (s2) Is Nothing) Then
            s2.Close()
          End If
        End Try
      End If
      ' A schema set can receive the Invoice schema through either table's method; the comparison
      ' above stops a second copy when the existing one passes it.
      xs.Add(dsSchema)
      Return type
    End Function
  End Class

  <Global.System.Serializable(), _
   Global.System.Xml.Serialization.XmlSchemaProviderAttribute("GetTypedTableSchema")> _
  Partial Public Class TaxedAmountDataTable
    Inherits Global.System.Data.DataTable
    Implements Global.System.Collections.IEnumerable

    ''' <summary>
    ''' Names the table "TaxedAmount" and builds its columns through InitClass inside the
    ''' BeginInit/EndInit pair.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
    Public Sub New()
      MyBase.New()
      Me.TableName = "TaxedAmount"
      Me.BeginInit()
      Me.InitClass()
      Me.EndInit()
    End Sub

    ''' <summary>
    ''' Same copying rules as the item table's constructor: settings are taken from the source only
    ''' where they differ from its DataSet, and table.DataSet must be non-null.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
    Friend Sub New(ByVal table As Global.System.Data.DataTable)
      MyBase.New()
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
    ''' After the base restores serialized columns, InitVars rebinds the cached column fields used
    ''' by the properties below.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
    Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
      MyBase.New(info, context)
      Me.InitVars()
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
    Public ReadOnly Property CurrencyColumn() As Global.System.Data.DataColumn
      Get
        Return Me.columnCurrency
      End Get
    End Property

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
    Public ReadOnly Property TaxedAmount_TextColumn() As Global.System.Data.DataColumn
      Get
        Return Me.columnTaxedAmount_Text
      End Get
    End Property

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
    Public ReadOnly Property Item_IdColumn() As Global.System.Data.DataColumn
      Get
        Return Me.columnItem_Id
      End Get
    End Property

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"), _
     Global.System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property Count() As Integer
      Get
        Return Me.Rows.Count
      End Get
    End Property

    ''' <summary>
    ''' The cast relies on this table's rows being TaxedAmountRow instances; an out-of-range index
    ''' throws from the Rows indexer.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
    Public Default ReadOnly Property Item(ByVal index As Integer) As TaxedAmountRow
      Get
        Return CType(Me.Rows(index), TaxedAmountRow)
      End Get
    End Property

    ''' <summary>
    ''' Typed counterparts of the DataTable row-change notifications, declared for handlers that
    ''' take TaxedAmountRow arguments.
    ''' </summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
    Public Event TaxedAmountRowChanging As TaxedAmountRowChangeEventHandler

    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
    Public Event TaxedAmountRowChanged As TaxedAmountRowChangeEventHandler

    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
    Public Event TaxedAmountRowDeleting As TaxedAmountRowChangeEventHandler

    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
    Public Event TaxedAmountRowDeleted As TaxedAmountRowChangeEventHandler

  End Class

End Class
