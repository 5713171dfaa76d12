Option Strict Off
Option Explicit On

Partial Public Class SEPInvoiceDataSet
    Inherits Global.System.Data.DataSet
    
    '''<summary>
    '''Initializes the DataSet.
    '''</summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
    Private Sub InitClass()
        Me.DataSetName = "SEPInvoiceDataSet"
        Me.Prefix = ""
        Me.Namespace = "http://www.sepbulgaria.com/services"
        Me.Locale = New Global.System.Globalization.CultureInfo("")
        Me.EnforceConstraints = true
        Me.SchemaSerializationMode = Global.System.Data.SchemaSerializationMode.IncludeSchema
        Me.tableSEPInvoiceDataSet = New SEPInvoiceDataSetDataTable()
        MyBase.Tables.Add(Me.tableSEPInvoiceDataSet)
        Me.tableseller = New sellerDataTable()
        MyBase.Tables.Add(Me.tableseller)
        Me.tablebuyer = New buyerDataTable()
        MyBase.Tables.Add(Me.tablebuyer)
        Me.tablegoods = New goodsDataTable()
        MyBase.Tables.Add(Me.tablegoods)
        Me.tablerow = New rowDataTable()
        MyBase.Tables.Add(Me.tablerow)
        Me.tablecustomFields = New customFieldsDataTable()
        MyBase.Tables.Add(Me.tablecustomFields)
        Me.tablefield = New fieldDataTable()
        MyBase.Tables.Add(Me.tablefield)
        Me.tabledetails = New detailsDataTable()
        MyBase.Tables.Add(Me.tabledetails)
        Me.tableadditional = New additionalDataTable()
        MyBase.Tables.Add(Me.tableadditional)
        Me.tablecontacts = New contactsDataTable()
        MyBase.Tables.Add(Me.tablecontacts)
        Me.tablepresentation = New presentationDataTable()
        MyBase.Tables.Add(Me.tablepresentation)
        Dim fk As Global.System.Data.ForeignKeyConstraint
        fk = New Global.System.Data.ForeignKeyConstraint("SEPInvoiceDataSet_seller", New Global.System.Data.DataColumn() {Me.tableSEPInvoiceDataSet.SEPInvoiceDataSet_IdColumn}, New Global.System.Data.DataColumn() {Me.tableseller.SEPInvoiceDataSet_IdColumn})
        Me.tableseller.Constraints.Add(fk)
        fk.AcceptRejectRule = Global.System.Data.AcceptRejectRule.None
        fk.DeleteRule = Global.System.Data.Rule.Cascade
        fk.UpdateRule = Global.System.Data.Rule.Cascade
        fk = New Global.System.Data.ForeignKeyConstraint("SEPInvoiceDataSet_buyer", New Global.System.Data.DataColumn() {Me.tableSEPInvoiceDataSet.SEPInvoiceDataSet_IdColumn}, New Global.System.Data.DataColumn() {Me.tablebuyer.SEPInvoiceDataSet_IdColumn})
        Me.tablebuyer.Constraints.Add(fk)
        fk.AcceptRejectRule = Global.System.Data.AcceptRejectRule.None
        fk.DeleteRule = Global.System.Data.Rule.Cascade
        fk.UpdateRule = Global.System.Data.Rule.Cascade
        fk = New Global.System.Data.ForeignKeyConstraint("SEPInvoiceDataSet_goods", New Global.System.Data.DataColumn() {Me.tableSEPInvoiceDataSet.SEPInvoiceDataSet_IdColumn}, New Global.System.Data.DataColumn() {Me.tablegoods.SEPInvoiceDataSet_IdColumn})
        Me.tablegoods.Constraints.Add(fk)
        fk.AcceptRejectRule = Global.System.Data.AcceptRejectRule.None
        fk.DeleteRule = Global.System.Data.Rule.Cascade
        fk.UpdateRule = Global.System.Data.Rule.Cascade
        fk = New Global.System.Data.ForeignKeyConstraint("goods_row", New Global.System.Data.DataColumn() {Me.tablegoods.goods_IdColumn}, New Global.System.Data.DataColumn() {Me.tablerow.goods_IdColumn})
        Me.tablerow.Constraints.Add(fk)
        fk.AcceptRejectRule = Global.System.Data.AcceptRejectRule.None
        fk.DeleteRule = Global.System.Data.Rule.Cascade
        fk.UpdateRule = Global.System.Data.Rule.Cascade
        fk = New Global.System.Data.ForeignKeyConstraint("row_customFields", New Global.System.Data.DataColumn() {Me.tablerow.row_IdColumn}, New Global.System.Data.DataColumn() {Me.tablecustomFields.row_IdColumn})
        Me.tablecustomFields.Constraints.Add(fk)
        fk.AcceptRejectRule = Global.System.Data.AcceptRejectRule.None
        fk.DeleteRule = Global.System.Data.Rule.Cascade
        fk.UpdateRule = Global.System.Data.Rule.Cascade
        fk = New Global.System.Data.ForeignKeyConstraint("SEPInvoiceDataSet_customFields", New Global.System.Data.DataColumn() {Me.tableSEPInvoiceDataSet.SEPInvoiceDataSet_IdColumn}, New Global.System.Data.DataColumn() {Me.tablecustomFields.SEPInvoiceDataSet_IdColumn})
        Me.tablecustomFields.Constraints.Add(fk)
        fk.AcceptRejectRule = Global.System.Data.AcceptRejectRule.None
        fk.DeleteRule = Global.System.Data.Rule.Cascade
        fk.UpdateRule = Global.System.Data.Rule.Cascade
        fk = New Global.System.Data.ForeignKeyConstraint("customFields_field", New Global.System.Data.DataColumn() {Me.tablecustomFields.customFields_IdColumn}, New Global.System.Data.DataColumn() {Me.tablefield.customFields_IdColumn})
        Me.tablefield.Constraints.Add(fk)
        fk.AcceptRejectRule = Global.System.Data.AcceptRejectRule.None
        fk.DeleteRule = Global.System.Data.Rule.Cascade
        fk.UpdateRule = Global.System.Data.Rule.Cascade
        fk = New Global.System.Data.ForeignKeyConstraint("SEPInvoiceDataSet_details", New Global.System.Data.DataColumn() {Me.tableSEPInvoiceDataSet.SEPInvoiceDataSet_IdColumn}, New Global.System.Data.DataColumn() {Me.tabledetails.SEPInvoiceDataSet_IdColumn})
        Me.tabledetails.Constraints.Add(fk)
        fk.AcceptRejectRule = Global.System.Data.AcceptRejectRule.None
        fk.DeleteRule = Global.System.Data.Rule.Cascade
        fk.UpdateRule = Global.System.Data.Rule.Cascade
        fk = New Global.System.Data.ForeignKeyConstraint("SEPInvoiceDataSet_additional", New Global.System.Data.DataColumn() {Me.tableSEPInvoiceDataSet.SEPInvoiceDataSet_IdColumn}, New Global.System.Data.DataColumn() {Me.tableadditional.SEPInvoiceDataSet_IdColumn})
        Me.tableadditional.Constraints.Add(fk)
        fk.AcceptRejectRule = Global.System.Data.AcceptRejectRule.None
        fk.DeleteRule = Global.System.Data.Rule.Cascade
        fk.UpdateRule = Global.System.Data.Rule.Cascade
        fk = New Global.System.Data.ForeignKeyConstraint("additional_contacts", New Global.System.Data.DataColumn() {Me.tableadditional.additional_IdColumn}, New Global.System.Data.DataColumn() {Me.tablecontacts.additional_IdColumn})
        Me.tablecontacts.Constraints.Add(fk)
        fk.AcceptRejectRule = Global.System.Data.AcceptRejectRule.None
        fk.DeleteRule = Global.System.Data.Rule.Cascade
        fk.UpdateRule = Global.System.Data.Rule.Cascade
        fk = New Global.System.Data.ForeignKeyConstraint("additional_presentation", New Global.System.Data.DataColumn() {Me.tableadditional.additional_IdColumn}, New Global.System.Data.DataColumn() {Me.tablepresentation.additional_IdColumn})
        Me.tablepresentation.Constraints.Add(fk)
        fk.AcceptRejectRule = Global.System.Data.AcceptRejectRule.None
        fk.DeleteRule = Global.System.Data.Rule.Cascade
        fk.UpdateRule = Global.System.Data.Rule.Cascade
        Me.relationSEPInvoiceDataSet_seller = New Global.System.Data.DataRelation("SEPInvoiceDataSet_seller", New Global.System.Data.DataColumn() {Me.tableSEPInvoiceDataSet.SEPInvoiceDataSet_IdColumn}, New Global.System.Data.DataColumn() {Me.tableseller.SEPInvoiceDataSet_IdColumn}, false)
        Me.relationSEPInvoiceDataSet_seller.Nested = true
        Me.Relations.Add(Me.relationSEPInvoiceDataSet_seller)
        Me.relationSEPInvoiceDataSet_buyer = New Global.System.Data.DataRelation("SEPInvoiceDataSet_buyer", New Global.System.Data.DataColumn() {Me.tableSEPInvoiceDataSet.SEPInvoiceDataSet_IdColumn}, New Global.System.Data.DataColumn() {Me.tablebuyer.SEPInvoiceDataSet_IdColumn}, false)
        Me.relationSEPInvoiceDataSet_buyer.Nested = true
        Me.Relations.Add(Me.relationSEPInvoiceDataSet_buyer)
        Me.relationSEPInvoiceDataSet_goods = New Global.System.Data.DataRelation("SEPInvoiceDataSet_goods", New Global.System.Data.DataColumn() {Me.tableSEPInvoiceDataSet.SEPInvoiceDataSet_IdColumn}, New Global.System.Data.DataColumn() {Me.tablegoods.SEPInvoiceDataSet_IdColumn}, false)
        Me.relationSEPInvoiceDataSet_goods.Nested = true
        Me.Relations.Add(Me.relationSEPInvoiceDataSet_goods)
        Me.relationgoods_row = New Global.System.Data.DataRelation("goods_row", New Global.System.Data.DataColumn() {Me.tablegoods.goods_IdColumn}, New Global.System.Data.DataColumn() {Me.tablerow.goods_IdColumn}, false)
        Me.relationgoods_row.Nested = true
        Me.Relations.Add(Me.relationgoods_row)
        Me.relationrow_customFields = New Global.System.Data.DataRelation("row_customFields", New Global.System.Data.DataColumn() {Me.tablerow.row_IdColumn}, New Global.System.Data.DataColumn() {Me.tablecustomFields.row_IdColumn}, false)
        Me.relationrow_customFields.Nested = true
        Me.Relations.Add(Me.relationrow_customFields)
        Me.relationSEPInvoiceDataSet_customFields = New Global.System.Data.DataRelation("SEPInvoiceDataSet_customFields", New Global.System.Data.DataColumn() {Me.tableSEPInvoiceDataSet.SEPInvoiceDataSet_IdColumn}, New Global.System.Data.DataColumn() {Me.tablecustomFields.SEPInvoiceDataSet_IdColumn}, false)
        Me.relationSEPInvoiceDataSet_customFields.Nested = true
        Me.Relations.Add(Me.relationSEPInvoiceDataSet_customFields)
        Me.relationcustomFields_field = New Global.System.Data.DataRelation("customFields_field", New Global.System.Data.DataColumn() {Me.tablecustomFields.customFields_IdColumn}, New Global.System.Data.DataColumn() {Me.tablefield.customFields_IdColumn}, false)
        Me.relationcustomFields_field.Nested = true
        Me.Relations.Add(Me.relationcustomFields_field)
        Me.relationSEPInvoiceDataSet_details = New Global.System.Data.DataRelation("SEPInvoiceDataSet_details", New Global.System.Data.DataColumn() {Me.tableSEPInvoiceDataSet.SEPInvoiceDataSet_IdColumn}, New Global.System.Data.DataColumn() {Me.tabledetails.SEPInvoiceDataSet_IdColumn}, false)
        Me.relationSEPInvoiceDataSet_details.Nested = true
        Me.Relations.Add(Me.relationSEPInvoiceDataSet_details)
        Me.relationSEPInvoiceDataSet_additional = New Global.System.Data.DataRelation("SEPInvoiceDataSet_additional", New Global.System.Data.DataColumn() {Me.tableSEPInvoiceDataSet.SEPInvoiceDataSet_IdColumn}, New Global.System.Data.DataColumn() {Me.tableadditional.SEPInvoiceDataSet_IdColumn}, false)
        Me.relationSEPInvoiceDataSet_additional.Nested = true
        Me.Relations.Add(Me.relationSEPInvoiceDataSet_additional)
        Me.relationadditional_contacts = New Global.System.Data.DataRelation("additional_contacts", New Global.System.Data.DataColumn() {Me.tableadditional.additional_IdColumn}, New Global.System.Data.DataColumn() {Me.tablecontacts.additional_IdColumn}, false)
        Me.relationadditional_contacts.Nested = true
        Me.Relations.Add(Me.relationadditional_contacts)
        Me.relationadditional_presentation = New Global.System.Data.DataRelation("additional_presentation", New Global.System.Data.DataColumn() {Me.tableadditional.additional_IdColumn}, New Global.System.Data.DataColumn() {Me.tablepresentation.additional_IdColumn}, false)
        Me.relationadditional_presentation.Nested = true
        Me.Relations.Add(Me.relationadditional_presentation)
    End Sub
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
    Private Function ShouldSerializeSEPInvoiceDataSet() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
    Private Function ShouldSerializeseller() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
    Private Function ShouldSerializebuyer() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
    Private Function ShouldSerializegoods() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
    Private Function ShouldSerializerow() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
    Private Function ShouldSerializecustomFields() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
    Private Function ShouldSerializefield() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
    Private Function ShouldSerializedetails() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
    Private Function ShouldSerializeadditional() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
    Private Function ShouldSerializecontacts() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
    Private Function ShouldSerializepresentation() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
    Private Sub SchemaChanged(ByVal sender As Object, ByVal e As Global.System.ComponentModel.CollectionChangeEventArgs)
        If (e.Action = Global.System.ComponentModel.CollectionChangeAction.Remove) Then
            Me.InitVars
        End If
    End Sub
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
    Public Shared Function GetTypedDataSetSchema(ByVal xs As Global.System.Xml.Schema.XmlSchemaSet) As Global.System.Xml.Schema.XmlSchemaComplexType
        Dim ds As SEPInvoiceDataSet = New SEPInvoiceDataSet()
        Dim type As Global.System.Xml.Schema.XmlSchemaComplexType = New Global.System.Xml.Schema.XmlSchemaComplexType()
        Dim sequence As Global.System.Xml.Schema.XmlSchemaSequence = New Global.System.Xml.Schema.XmlSchemaSequence()
        Dim any As Global.System.Xml.Schema.XmlSchemaAny = New Global.System.Xml.Schema.XmlSchemaAny()
        any.Namespace = ds.Namespace
        sequence.Items.Add(any)
        type.Particle = sequence
        Dim dsSchema As Global.System.Xml.Schema.XmlSchema = ds.GetSchemaSerializable
        If xs.Contains(dsSchema.TargetNamespace) Then
            Dim s1 As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
            Dim s2 As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
            Try 
                Dim schema As Global.System.Xml.Schema.XmlSchema = Nothing
                dsSchema.Write(s1)
                Dim schemas As Global.System.Collections.IEnumerator = xs.Schemas(dsSchema.TargetNamespace).GetEnumerator
                Do While schemas.MoveNext
                    schema = CType(schemas.Current,Global.System.Xml.Schema.XmlSchema)
                    s2.SetLength(0)
                    schema.Write(s2)
                    If (s1.Length = s2.Length) Then
                        s1.Position = 0
                        s2.Position = 0
                        
                        Do While ((s1.Position <> s1.Length)  _
                                    AndAlso (s1.ReadByte = s2.ReadByte))
                            
                            
                        Loop
                        If (s1.Position = s1.Length) Then
                            Return type
                        End If
                    End If
                    
                Loop
            Finally
                If (Not (s1) Is Nothing) Then
                    s1.Close
                End If
                If (Not (s2) Is Nothing) Then
                    s2.Close
                End If
            End Try
        End If
        xs.Add(dsSchema)
        Return type
    End Function
    
    '''<summary>
    '''Represents the strongly named DataTable class.
    '''</summary>
    <Global.System.Serializable(),  _
     Global.System.Xml.Serialization.XmlSchemaProviderAttribute("GetTypedTableSchema")>  _
    Partial Public Class SEPInvoiceDataSetDataTable
        Inherits Global.System.Data.TypedTableBase(Of SEPInvoiceDataSetRow)
        
        Private columnformatVersion As Global.System.Data.DataColumn
        
        Private columnnumber As Global.System.Data.DataColumn
        
        Private columnissueDate As Global.System.Data.DataColumn
        
        Private columntype As Global.System.Data.DataColumn
        
        Private columntoInvoiceNum As Global.System.Data.DataColumn
        
        Private columntoInvoiceDate As Global.System.Data.DataColumn
        
        Private columneventDate As Global.System.Data.DataColumn
        
        Private columncomment As Global.System.Data.DataColumn
        
        Private columnSEPInvoiceDataSet_Id As Global.System.Data.DataColumn
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Sub New()
            MyBase.New
            Me.TableName = "SEPInvoiceDataSet"
            Me.BeginInit
            Me.InitClass
            Me.EndInit
        End Sub
        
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
            If (table.Namespace <> table.DataSet.Namespace) Then
                Me.Namespace = table.Namespace
            End If
            Me.Prefix = table.Prefix
            Me.MinimumCapacity = table.MinimumCapacity
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
            Me.InitVars
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property formatVersionColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnformatVersion
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property numberColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnnumber
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property issueDateColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnissueDate
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property typeColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columntype
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property toInvoiceNumColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columntoInvoiceNum
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property toInvoiceDateColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columntoInvoiceDate
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property eventDateColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columneventDate
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property commentColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columncomment
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property SEPInvoiceDataSet_IdColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnSEPInvoiceDataSet_Id
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0"),  _
         Global.System.ComponentModel.Browsable(false)>  _
        Public ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Default ReadOnly Property Item(ByVal index As Integer) As SEPInvoiceDataSetRow
            Get
                Return CType(Me.Rows(index),SEPInvoiceDataSetRow)
            End Get
        End Property
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Event SEPInvoiceDataSetRowChanging As SEPInvoiceDataSetRowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Event SEPInvoiceDataSetRowChanged As SEPInvoiceDataSetRowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Event SEPInvoiceDataSetRowDeleting As SEPInvoiceDataSetRowChangeEventHandler
        
    End Class
    
    
End Class
