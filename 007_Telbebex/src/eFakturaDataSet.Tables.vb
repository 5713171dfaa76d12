Option Strict Off
Option Explicit On

'''<summary>
'''DataTable members of the eFakturaDataSet typed DataSet that its pieces lack, as the DataSet designer writes them.
'''</summary>
Partial Public Class eFakturaDataSet
    Inherits Global.System.Data.DataSet
    
    Partial Public Class CustomDataTable
        
        ''' <summary>
        ''' Returns the field that InitClass fills when it builds the column, or that InitVars fills
        ''' by looking the column up by name, so it is Nothing until one of those has run.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property Custom_IdColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnCustom_Id
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.ComponentModel.Browsable(false)>  _
        Public ReadOnly Property Count() As Integer
            Get
                ' Counts every row in the Rows collection, including rows marked deleted whose
                ' deletion has not yet been accepted.
                Return Me.Rows.Count
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Default ReadOnly Property Item(ByVal index As Integer) As CustomRow
            Get
                ' Casts the row at this position to the typed row; an index outside 0 to Count - 1
                ' throws from the Rows collection.
                Return CType(Me.Rows(index),CustomRow)
            End Get
        End Property
        
        ''' <summary>
        ''' These four typed events are raised only by the OnRow overrides below, and only when at
        ''' least one handler is attached.
        ''' </summary>
        Public Event CustomRowChanging As CustomRowChangeEventHandler
        
        Public Event CustomRowChanged As CustomRowChangeEventHandler
        
        Public Event CustomRowDeleting As CustomRowChangeEventHandler
        
        Public Event CustomRowDeleted As CustomRowChangeEventHandler
        
        ''' <summary>
        ''' The row must come from this table, for example from NewCustomRow; a row that already
        ''' belongs to a table cannot be added again.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Overloads Sub AddCustomRow(ByVal row As CustomRow)
            Me.Rows.Add(row)
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Overloads Function AddCustomRow() As CustomRow
            Dim rowCustomRow As CustomRow = CType(Me.NewRow,CustomRow)
            ' A one-element array matches the table's single column; a Nothing entry leaves that
            ' column at its new-row value, which for the AutoIncrement Custom_Id is the next
            ' generated number.
            Dim columnValuesArray() As Object = New Object() {Nothing}
            rowCustomRow.ItemArray = columnValuesArray
            ' The row is added before it is returned, so the caller gets a row that already has
            ' its Custom_Id and is attached to the table.
            Me.Rows.Add(rowCustomRow)
            Return rowCustomRow
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Overridable Function GetEnumerator() As Global.System.Collections.IEnumerator Implements Global.System.Collections.IEnumerable.GetEnumerator
            ' Enumerates the rows as untyped objects, in collection order, including rows marked
            ' deleted.
            Return Me.Rows.GetEnumerator
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Overrides Function Clone() As Global.System.Data.DataTable
            ' The base Clone builds the copy through CreateInstance and copies the schema, but the
            ' copy's column fields start empty.
            Dim cln As CustomDataTable = CType(MyBase.Clone,CustomDataTable)
            ' Rebinds the copy's column field by name, so Custom_IdColumn on the clone returns the
            ' clone's own column rather than Nothing.
            cln.InitVars
            Return cln
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
            ' Returning the typed table here makes the cast in Clone succeed.
            Return New CustomDataTable()
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Friend Sub InitVars()
            ' If no column named Custom_Id exists, the lookup yields Nothing and Custom_IdColumn
            ' returns Nothing.
            Me.columnCustom_Id = MyBase.Columns("Custom_Id")
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Private Sub InitClass()
            ' MappingType.Hidden keeps Custom_Id out of the XML written for a row; it exists to
            ' link Custom rows to Description rows.
            Me.columnCustom_Id = New Global.System.Data.DataColumn("Custom_Id", GetType(Integer), Nothing, Global.System.Data.MappingType.Hidden)
            MyBase.Columns.Add(Me.columnCustom_Id)
            ' The final true makes this unique constraint the table's primary key, so two rows
            ' with the same Custom_Id are rejected.
            Me.Constraints.Add(New Global.System.Data.UniqueConstraint("Constraint1", New Global.System.Data.DataColumn() {Me.columnCustom_Id}, true))
            ' With the default seed 0 and step 1, the first three rows added get Custom_Id 0, 1
            ' and 2.
            Me.columnCustom_Id.AutoIncrement = true
            Me.columnCustom_Id.AllowDBNull = false
            Me.columnCustom_Id.Unique = true
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function NewCustomRow() As CustomRow
            ' The new row is detached until it is passed to AddCustomRow; it is not part of Count
            ' or the enumeration before that.
            Return CType(Me.NewRow,CustomRow)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
            ' NewRow calls this override, which is why NewRow can be cast to CustomRow in
            ' AddCustomRow and NewCustomRow.
            Return New CustomRow(builder)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Protected Overrides Function GetRowType() As Global.System.Type
            Return GetType(CustomRow)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            ' The base call runs first, so untyped RowChanged handlers see the change before the
            ' typed CustomRowChanged handlers do.
            MyBase.OnRowChanged(e)
            ' CustomRowChangedEvent is the hidden backing field of the event; checking it avoids
            ' building event arguments when nobody listens.
            If (Not (Me.CustomRowChangedEvent) Is Nothing) Then
                RaiseEvent CustomRowChanged(Me, New CustomRowChangeEvent(CType(e.Row,CustomRow), e.Action))
            End If
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            ' As in OnRowChanged, the base notification comes first, then the typed event wraps
            ' the same row and action.
            MyBase.OnRowChanging(e)
            If (Not (Me.CustomRowChangingEvent) Is Nothing) Then
                RaiseEvent CustomRowChanging(Me, New CustomRowChangeEvent(CType(e.Row,CustomRow), e.Action))
            End If
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            ' The typed deleted event carries the row cast to CustomRow together with the original
            ' action.
            MyBase.OnRowDeleted(e)
            If (Not (Me.CustomRowDeletedEvent) Is Nothing) Then
                RaiseEvent CustomRowDeleted(Me, New CustomRowChangeEvent(CType(e.Row,CustomRow), e.Action))
            End If
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            ' Raised before the deletion takes effect, after the base DataTable's own RowDeleting
            ' notification.
            MyBase.OnRowDeleting(e)
            If (Not (Me.CustomRowDeletingEvent) Is Nothing) Then
                RaiseEvent CustomRowDeleting(Me, New CustomRowChangeEvent(CType(e.Row,CustomRow), e.Action))
            End If
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub RemoveCustomRow(ByVal row As CustomRow)
            ' Remove takes the row out of the collection at once, rather than leaving it marked
            ' deleted for a later AcceptChanges.
            Me.Rows.Remove(row)
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Shared Function GetTypedTableSchema(ByVal xs As Global.System.Xml.Schema.XmlSchemaSet) As Global.System.Xml.Schema.XmlSchemaComplexType
            ' Builds the XML schema type returned to the serializer: a sequence of two wildcards
            ' plus two fixed attributes naming the data set's namespace and the table type.
            Dim type As Global.System.Xml.Schema.XmlSchemaComplexType = New Global.System.Xml.Schema.XmlSchemaComplexType
            Dim sequence As Global.System.Xml.Schema.XmlSchemaSequence = New Global.System.Xml.Schema.XmlSchemaSequence
            Dim ds As eFakturaDataSet = New eFakturaDataSet
            Dim any1 As Global.System.Xml.Schema.XmlSchemaAny = New Global.System.Xml.Schema.XmlSchemaAny
            ' The first wildcard accepts zero or more elements from the XML Schema namespace, so
            ' an inline schema may precede the data.
            any1.Namespace = "http://www.w3.org/2001/XMLSchema"
            any1.MinOccurs = New Decimal(0)
            any1.MaxOccurs = Decimal.MaxValue
            any1.ProcessContents = Global.System.Xml.Schema.XmlSchemaContentProcessing.Lax
            sequence.Items.Add(any1)
            Dim any2 As Global.System.Xml.Schema.XmlSchemaAny = New Global.System.Xml.Schema.XmlSchemaAny
            any2.Namespace = "urn:schemas-microsoft-com:xml-diffgram-v1"
            ' The second wildcard demands at least one element from the diffgram namespace; its
            ' MaxOccurs is left at the default of 1.
            any2.MinOccurs = New Decimal(1)
            any2.ProcessContents = Global.System.Xml.Schema.XmlSchemaContentProcessing.Lax
            sequence.Items.Add(any2)
            Dim attribute1 As Global.System.Xml.Schema.XmlSchemaAttribute = New Global.System.Xml.Schema.XmlSchemaAttribute
            attribute1.Name = "namespace"
            attribute1.FixedValue = ds.Namespace
            type.Attributes.Add(attribute1)
            Dim attribute2 As Global.System.Xml.Schema.XmlSchemaAttribute = New Global.System.Xml.Schema.XmlSchemaAttribute
            attribute2.Name = "tableTypeName"
            attribute2.FixedValue = "CustomDataTable"
            type.Attributes.Add(attribute2)
            type.Particle = sequence
            ' The data set's full schema is added to the set unless an identical schema is already
            ' registered under the same target namespace.
            Dim dsSchema As Global.System.Xml.Schema.XmlSchema = ds.GetSchemaSerializable
            If xs.Contains(dsSchema.TargetNamespace) Then
                Dim s1 As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream
                Dim s2 As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream
                Try 
                    Dim schema As Global.System.Xml.Schema.XmlSchema = Nothing
                    ' The candidate schema is written once into s1, then compared against each
                    ' existing schema written into s2.
                    dsSchema.Write(s1)
                    Dim schemas As Global.System.Collections.IEnumerator = xs.Schemas(dsSchema.TargetNamespace).GetEnumerator
                    Do While schemas.MoveNext
                        schema = CType(schemas.Current,Global.System.Xml.Schema.XmlSchema)
                        ' Truncating s2 before each write keeps bytes from a longer earlier schema
                        ' out of the comparison.
                        s2.SetLength(0)
                        schema.Write(s2)
                        ' Schemas of different byte lengths cannot match, so only equal lengths
                        ' get the byte-by-byte check.
                        If (s1.Length = s2.Length) Then
                            s1.Position = 0
                            s2.Position = 0
                            
                            ' Both streams advance together and stop at the first differing byte
                            ' or at the end of s1; with 500-byte schemas differing at byte 120,
                            ' both stop at position 121.
                            Do While ((s1.Position <> s1.Length)  _
                                        AndAlso (s1.ReadByte = s2.ReadByte))
                                
                                
                            Loop
                            ' Reaching the end of s1 means every byte matched, so the type is
                            ' returned without adding a duplicate schema.
                            If (s1.Position = s1.Length) Then
                                Return type
                            End If
                        End If
                        
                    Loop
                Finally
                    ' The Finally block closes both streams on every path, including the early
                    ' Return inside the loop.
                    If (Not (s1) Is Nothing) Then
                        s1.Close
                    End If
                    If (Not (s2) Is Nothing) Then
                        s2.Close
                    End If
                End Try
            End If
            ' Runs when no identical schema was found, including when the namespace already holds
            ' a different schema.
            xs.Add(dsSchema)
            Return type
        End Function
    End Class
    
    '''<summary>
    '''Represents the strongly named DataTable class.
    '''</summary>
    <Global.System.Serializable(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "2.0.0.0"),  _
     Global.System.Xml.Serialization.XmlSchemaProviderAttribute("GetTypedTableSchema")>  _
    Partial Public Class DescriptionDataTable
        
        ''' <summary>
        ''' The three column fields are set by InitClass in the parameterless constructor and by
        ''' InitVars after cloning or deserializing.
        ''' </summary>
        Private columnID As Global.System.Data.DataColumn
        
        Private columnValue As Global.System.Data.DataColumn
        
        Private columnCustom_Id As Global.System.Data.DataColumn
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub New()
            ' The table name is set before the columns are built.
            MyBase.New
            Me.TableName = "Description"
            ' BeginInit and EndInit bracket InitClass so the column setup is applied as one
            ' initialization.
            Me.BeginInit
            Me.InitClass
            Me.EndInit
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Friend Sub New(ByVal table As Global.System.Data.DataTable)
            MyBase.New
            Me.TableName = table.TableName
            ' A setting is copied only where it differs from the source's DataSet, so values the
            ' table inherited from its DataSet are not fixed on the new table.
            If (table.CaseSensitive <> table.DataSet.CaseSensitive) Then
                Me.CaseSensitive = table.CaseSensitive
            End If
            ' Locales are compared by their culture names, so two equal cultures held as different
            ' objects count as the same.
            If (table.Locale.ToString <> table.DataSet.Locale.ToString) Then
                Me.Locale = table.Locale
            End If
            If (table.Namespace <> table.DataSet.Namespace) Then
                Me.Namespace = table.Namespace
            End If
            Me.Prefix = table.Prefix
            Me.MinimumCapacity = table.MinimumCapacity
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
            ' The base constructor restores the columns from the serialized data; InitVars then
            ' rebinds the column fields by name.
            MyBase.New(info, context)
            Me.InitVars
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property IDColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnID
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property ValueColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnValue
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property Custom_IdColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnCustom_Id
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.ComponentModel.Browsable(false)>  _
        Public ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Default ReadOnly Property Item(ByVal index As Integer) As DescriptionRow
            Get
                ' Casts the row at this position to DescriptionRow; an index outside the range
                ' throws from the Rows collection.
                Return CType(Me.Rows(index),DescriptionRow)
            End Get
        End Property
        
        ''' <summary>
        ''' Raised by the OnRow overrides below, each only when a handler is attached.
        ''' </summary>
        Public Event DescriptionRowChanging As DescriptionRowChangeEventHandler
        
        Public Event DescriptionRowChanged As DescriptionRowChangeEventHandler
        
        Public Event DescriptionRowDeleting As DescriptionRowChangeEventHandler
        
        Public Event DescriptionRowDeleted As DescriptionRowChangeEventHandler
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Overloads Sub AddDescriptionRow(ByVal row As DescriptionRow)
            ' The row must have been created by this table and not yet added.
            Me.Rows.Add(row)
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Overloads Function AddDescriptionRow(ByVal ID As String, ByVal Value As String, ByVal parentCustomRowByCustom_Description As CustomRow) As DescriptionRow
            Dim rowDescriptionRow As DescriptionRow = CType(Me.NewRow,DescriptionRow)
            ' Columns are filled in order ID, Value, Custom_Id; the third entry starts as Nothing,
            ' which leaves Custom_Id at its default, an empty value.
            Dim columnValuesArray() As Object = New Object() {ID, Value, Nothing}
            If (Not (parentCustomRowByCustom_Description) Is Nothing) Then
                ' Copies the parent's first column, its Custom_Id, into the link column; a parent
                ' with Custom_Id 3 gives the array {ID, Value, 3}.
                columnValuesArray(2) = parentCustomRowByCustom_Description(0)
            End If
            rowDescriptionRow.ItemArray = columnValuesArray
            Me.Rows.Add(rowDescriptionRow)
            Return rowDescriptionRow
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Overridable Function GetEnumerator() As Global.System.Collections.IEnumerator Implements Global.System.Collections.IEnumerable.GetEnumerator
            ' Enumerates rows as untyped objects, including rows marked deleted.
            Return Me.Rows.GetEnumerator
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Overrides Function Clone() As Global.System.Data.DataTable
            ' The base Clone copies the schema through CreateInstance; InitVars then points the
            ' three column fields at the copy's columns.
            Dim cln As DescriptionDataTable = CType(MyBase.Clone,DescriptionDataTable)
            cln.InitVars
            Return cln
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
            Return New DescriptionDataTable()
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Friend Sub InitVars()
            ' Each lookup yields Nothing if the column name is absent, leaving the matching
            ' property returning Nothing.
            Me.columnID = MyBase.Columns("ID")
            Me.columnValue = MyBase.Columns("Value")
            Me.columnCustom_Id = MyBase.Columns("Custom_Id")
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Private Sub InitClass()
            ' ID and Value are written as XML elements; no constraints are added, so duplicate or
            ' empty IDs are accepted.
            Me.columnID = New Global.System.Data.DataColumn("ID", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnID)
            Me.columnValue = New Global.System.Data.DataColumn("Value", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnValue)
            ' Custom_Id here is hidden from the XML and neither auto-incremented nor unique; it
            ' holds the Custom_Id of a CustomDataTable row, so many Description rows may share one
            ' value.
            Me.columnCustom_Id = New Global.System.Data.DataColumn("Custom_Id", GetType(Integer), Nothing, Global.System.Data.MappingType.Hidden)
            MyBase.Columns.Add(Me.columnCustom_Id)
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function NewDescriptionRow() As DescriptionRow
            ' The row stays detached until passed to AddDescriptionRow.
            Return CType(Me.NewRow,DescriptionRow)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
            ' Makes NewRow produce DescriptionRow instances, which the casts in the Add and New
            ' methods rely on.
            Return New DescriptionRow(builder)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Protected Overrides Function GetRowType() As Global.System.Type
            Return GetType(DescriptionRow)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            ' The base RowChanged notification runs before the typed DescriptionRowChanged event
            ' is raised.
            MyBase.OnRowChanged(e)
            If (Not (Me.DescriptionRowChangedEvent) Is Nothing) Then
                RaiseEvent DescriptionRowChanged(Me, New DescriptionRowChangeEvent(CType(e.Row,DescriptionRow), e.Action))
            End If
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            ' The base RowChanging notification runs first; the typed event then receives the same
            ' row and action.
            MyBase.OnRowChanging(e)
            If (Not (Me.DescriptionRowChangingEvent) Is Nothing) Then
                RaiseEvent DescriptionRowChanging(Me, New DescriptionRowChangeEvent(CType(e.Row,DescriptionRow), e.Action))
            End If
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            ' The typed deleted event carries the row cast to DescriptionRow together with the
            ' original action.
            MyBase.OnRowDeleted(e)
            If (Not (Me.DescriptionRowDeletedEvent) Is Nothing) Then
                RaiseEvent DescriptionRowDeleted(Me, New DescriptionRowChangeEvent(CType(e.Row,DescriptionRow), e.Action))
            End If
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            ' Raised before the deletion takes effect, after the base DataTable's own RowDeleting
            ' notification.
            MyBase.OnRowDeleting(e)
            If (Not (Me.DescriptionRowDeletingEvent) Is Nothing) Then
                RaiseEvent DescriptionRowDeleting(Me, New DescriptionRowChangeEvent(CType(e.Row,DescriptionRow), e.Action))
            End If
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub RemoveDescriptionRow(ByVal row As DescriptionRow)
            ' The row leaves the collection at once instead of remaining marked deleted until
            ' AcceptChanges.
            Me.Rows.Remove(row)
        End Sub
    End Class
    
End Class
