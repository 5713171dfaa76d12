Option Strict Off
Option Explicit On

'''<summary>
'''Represents a strongly typed in-memory cache of data.
'''</summary>
<Global.System.Serializable(),  _
 Global.System.ComponentModel.DesignerCategoryAttribute("code"),  _
 Global.System.ComponentModel.ToolboxItem(true),  _
 Global.System.Xml.Serialization.XmlSchemaProviderAttribute("GetTypedDataSetSchema"),  _
 Global.System.Xml.Serialization.XmlRootAttribute("NewDataSet"),  _
 Global.System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")>  _
Partial Public Class NewDataSet
    Inherits Global.System.Data.DataSet
    
    Private tableinvoice As invoiceDataTable
    
    Private tableseller As sellerDataTable
    
    Private tablebuyer As buyerDataTable
    
    Private tablegoods As goodsDataTable
    
    Private tablerow As rowDataTable
    
    Private tablecustomFields As customFieldsDataTable
    
    Private tablefield As fieldDataTable
    
    Private tabledetails As detailsDataTable
    
    Private tableadditional As additionalDataTable
    
    Private tablecontacts As contactsDataTable
    
    Private tablepresentation As presentationDataTable
    
    Private relationinvoice_seller As Global.System.Data.DataRelation
    
    Private relationinvoice_buyer As Global.System.Data.DataRelation
    
    Private relationinvoice_goods As Global.System.Data.DataRelation
    
    Private relationgoods_row As Global.System.Data.DataRelation
    
    Private relationrow_customFields As Global.System.Data.DataRelation
    
    Private relationinvoice_customFields As Global.System.Data.DataRelation
    
    Private relationcustomFields_field As Global.System.Data.DataRelation
    
    Private relationinvoice_details As Global.System.Data.DataRelation
    
    Private relationinvoice_additional As Global.System.Data.DataRelation
    
    Private relationadditional_contacts As Global.System.Data.DataRelation
    
    Private relationadditional_presentation As Global.System.Data.DataRelation
    
    Private _schemaSerializationMode As Global.System.Data.SchemaSerializationMode = Global.System.Data.SchemaSerializationMode.IncludeSchema
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Public Sub New()
        MyBase.New
        Me.BeginInit
        Me.InitClass
        Dim schemaChangedHandler As Global.System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
        AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
        AddHandler MyBase.Relations.CollectionChanged, schemaChangedHandler
        Me.EndInit
    End Sub
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context, false)
        If (Me.IsBinarySerialized(info, context) = true) Then
            Me.InitVars(false)
            Dim schemaChangedHandler1 As Global.System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
            AddHandler Me.Tables.CollectionChanged, schemaChangedHandler1
            AddHandler Me.Relations.CollectionChanged, schemaChangedHandler1
            Return
        End If
        Dim strSchema As String = CType(info.GetValue("XmlSchema", GetType(String)),String)
        If (Me.DetermineSchemaSerializationMode(info, context) = Global.System.Data.SchemaSerializationMode.IncludeSchema) Then
            Dim ds As Global.System.Data.DataSet = New Global.System.Data.DataSet()
            ds.ReadXmlSchema(New Global.System.Xml.XmlTextReader(New Global.System.IO.StringReader(strSchema)))
            If (Not (ds.Tables("invoice")) Is Nothing) Then
                MyBase.Tables.Add(New invoiceDataTable(ds.Tables("invoice")))
            End If
            If (Not (ds.Tables("seller")) Is Nothing) Then
                MyBase.Tables.Add(New sellerDataTable(ds.Tables("seller")))
            End If
            If (Not (ds.Tables("buyer")) Is Nothing) Then
                MyBase.Tables.Add(New buyerDataTable(ds.Tables("buyer")))
            End If
            If (Not (ds.Tables("goods")) Is Nothing) Then
                MyBase.Tables.Add(New goodsDataTable(ds.Tables("goods")))
            End If
            If (Not (ds.Tables("row")) Is Nothing) Then
                MyBase.Tables.Add(New rowDataTable(ds.Tables("row")))
            End If
            If (Not (ds.Tables("customFields")) Is Nothing) Then
                MyBase.Tables.Add(New customFieldsDataTable(ds.Tables("customFields")))
            End If
            If (Not (ds.Tables("field")) Is Nothing) Then
                MyBase.Tables.Add(New fieldDataTable(ds.Tables("field")))
            End If
            If (Not (ds.Tables("details")) Is Nothing) Then
                MyBase.Tables.Add(New detailsDataTable(ds.Tables("details")))
            End If
            If (Not (ds.Tables("additional")) Is Nothing) Then
                MyBase.Tables.Add(New additionalDataTable(ds.Tables("additional")))
            End If
            If (Not (ds.Tables("contacts")) Is Nothing) Then
                MyBase.Tables.Add(New contactsDataTable(ds.Tables("contacts")))
            End If
            If (Not (ds.Tables("presentation")) Is Nothing) Then
                MyBase.Tables.Add(New presentationDataTable(ds.Tables("presentation")))
            End If
            Me.DataSetName = ds.DataSetName
            Me.Prefix = ds.Prefix
            Me.Namespace = ds.Namespace
            Me.Locale = ds.Locale
            Me.CaseSensitive = ds.CaseSensitive
            Me.EnforceConstraints = ds.EnforceConstraints
            Me.Merge(ds, false, Global.System.Data.MissingSchemaAction.Add)
            Me.InitVars
        Else
            Me.ReadXmlSchema(New Global.System.Xml.XmlTextReader(New Global.System.IO.StringReader(strSchema)))
        End If
        Me.GetSerializationData(info, context)
        Dim schemaChangedHandler As Global.System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
        AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
        AddHandler Me.Relations.CollectionChanged, schemaChangedHandler
    End Sub
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property invoice() As invoiceDataTable
        Get
            Return Me.tableinvoice
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property seller() As sellerDataTable
        Get
            Return Me.tableseller
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property buyer() As buyerDataTable
        Get
            Return Me.tablebuyer
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property goods() As goodsDataTable
        Get
            Return Me.tablegoods
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property row() As rowDataTable
        Get
            Return Me.tablerow
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property customFields() As customFieldsDataTable
        Get
            Return Me.tablecustomFields
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property field() As fieldDataTable
        Get
            Return Me.tablefield
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property details() As detailsDataTable
        Get
            Return Me.tabledetails
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property additional() As additionalDataTable
        Get
            Return Me.tableadditional
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property contacts() As contactsDataTable
        Get
            Return Me.tablecontacts
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property presentation() As presentationDataTable
        Get
            Return Me.tablepresentation
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
     Global.System.ComponentModel.BrowsableAttribute(true),  _
     Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Visible)>  _
    Public Overrides Property SchemaSerializationMode() As Global.System.Data.SchemaSerializationMode
        Get
            Return Me._schemaSerializationMode
        End Get
        Set
            Me._schemaSerializationMode = value
        End Set
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
     Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Hidden)>  _
    Public Shadows ReadOnly Property Tables() As Global.System.Data.DataTableCollection
        Get
            Return MyBase.Tables
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
     Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Hidden)>  _
    Public Shadows ReadOnly Property Relations() As Global.System.Data.DataRelationCollection
        Get
            Return MyBase.Relations
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Protected Overrides Sub InitializeDerivedDataSet()
        Me.BeginInit
        Me.InitClass
        Me.EndInit
    End Sub
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Public Overrides Function Clone() As Global.System.Data.DataSet
        Dim cln As NewDataSet = CType(MyBase.Clone,NewDataSet)
        cln.InitVars
        cln.SchemaSerializationMode = Me.SchemaSerializationMode
        Return cln
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Protected Overrides Function ShouldSerializeTables() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Protected Overrides Function ShouldSerializeRelations() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Protected Overrides Sub ReadXmlSerializable(ByVal reader As Global.System.Xml.XmlReader)
        If (Me.DetermineSchemaSerializationMode(reader) = Global.System.Data.SchemaSerializationMode.IncludeSchema) Then
            Me.Reset
            Dim ds As Global.System.Data.DataSet = New Global.System.Data.DataSet()
            ds.ReadXml(reader)
            If (Not (ds.Tables("invoice")) Is Nothing) Then
                MyBase.Tables.Add(New invoiceDataTable(ds.Tables("invoice")))
            End If
            If (Not (ds.Tables("seller")) Is Nothing) Then
                MyBase.Tables.Add(New sellerDataTable(ds.Tables("seller")))
            End If
            If (Not (ds.Tables("buyer")) Is Nothing) Then
                MyBase.Tables.Add(New buyerDataTable(ds.Tables("buyer")))
            End If
            If (Not (ds.Tables("goods")) Is Nothing) Then
                MyBase.Tables.Add(New goodsDataTable(ds.Tables("goods")))
            End If
            If (Not (ds.Tables("row")) Is Nothing) Then
                MyBase.Tables.Add(New rowDataTable(ds.Tables("row")))
            End If
            If (Not (ds.Tables("customFields")) Is Nothing) Then
                MyBase.Tables.Add(New customFieldsDataTable(ds.Tables("customFields")))
            End If
            If (Not (ds.Tables("field")) Is Nothing) Then
                MyBase.Tables.Add(New fieldDataTable(ds.Tables("field")))
            End If
            If (Not (ds.Tables("details")) Is Nothing) Then
                MyBase.Tables.Add(New detailsDataTable(ds.Tables("details")))
            End If
            If (Not (ds.Tables("additional")) Is Nothing) Then
                MyBase.Tables.Add(New additionalDataTable(ds.Tables("additional")))
            End If
            If (Not (ds.Tables("contacts")) Is Nothing) Then
                MyBase.Tables.Add(New contactsDataTable(ds.Tables("contacts")))
            End If
            If (Not (ds.Tables("presentation")) Is Nothing) Then
                MyBase.Tables.Add(New presentationDataTable(ds.Tables("presentation")))
            End If
            Me.DataSetName = ds.DataSetName
            Me.Prefix = ds.Prefix
            Me.Namespace = ds.Namespace
            Me.Locale = ds.Locale
            Me.CaseSensitive = ds.CaseSensitive
            Me.EnforceConstraints = ds.EnforceConstraints
            Me.Merge(ds, false, Global.System.Data.MissingSchemaAction.Add)
            Me.InitVars
        Else
            Me.ReadXml(reader)
            Me.InitVars
        End If
    End Sub
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Protected Overrides Function GetSchemaSerializable() As Global.System.Xml.Schema.XmlSchema
        Dim stream As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
        Me.WriteXmlSchema(New Global.System.Xml.XmlTextWriter(stream, Nothing))
        stream.Position = 0
        Return Global.System.Xml.Schema.XmlSchema.Read(New Global.System.Xml.XmlTextReader(stream), Nothing)
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Friend Overloads Sub InitVars()
        Me.InitVars(true)
    End Sub
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Friend Overloads Sub InitVars(ByVal initTable As Boolean)
        Me.tableinvoice = CType(MyBase.Tables("invoice"),invoiceDataTable)
        If (initTable = true) Then
            If (Not (Me.tableinvoice) Is Nothing) Then
                Me.tableinvoice.InitVars
            End If
        End If
        Me.tableseller = CType(MyBase.Tables("seller"),sellerDataTable)
        If (initTable = true) Then
            If (Not (Me.tableseller) Is Nothing) Then
                Me.tableseller.InitVars
            End If
        End If
        Me.tablebuyer = CType(MyBase.Tables("buyer"),buyerDataTable)
        If (initTable = true) Then
            If (Not (Me.tablebuyer) Is Nothing) Then
                Me.tablebuyer.InitVars
            End If
        End If
        Me.tablegoods = CType(MyBase.Tables("goods"),goodsDataTable)
        If (initTable = true) Then
            If (Not (Me.tablegoods) Is Nothing) Then
                Me.tablegoods.InitVars
            End If
        End If
        Me.tablerow = CType(MyBase.Tables("row"),rowDataTable)
        If (initTable = true) Then
            If (Not (Me.tablerow) Is Nothing) Then
                Me.tablerow.InitVars
            End If
        End If
        Me.tablecustomFields = CType(MyBase.Tables("customFields"),customFieldsDataTable)
        If (initTable = true) Then
            If (Not (Me.tablecustomFields) Is Nothing) Then
                Me.tablecustomFields.InitVars
            End If
        End If
        Me.tablefield = CType(MyBase.Tables("field"),fieldDataTable)
        If (initTable = true) Then
            If (Not (Me.tablefield) Is Nothing) Then
                Me.tablefield.InitVars
            End If
        End If
        Me.tabledetails = CType(MyBase.Tables("details"),detailsDataTable)
        If (initTable = true) Then
            If (Not (Me.tabledetails) Is Nothing) Then
                Me.tabledetails.InitVars
            End If
        End If
        Me.tableadditional = CType(MyBase.Tables("additional"),additionalDataTable)
        If (initTable = true) Then
            If (Not (Me.tableadditional) Is Nothing) Then
                Me.tableadditional.InitVars
            End If
        End If
        Me.tablecontacts = CType(MyBase.Tables("contacts"),contactsDataTable)
        If (initTable = true) Then
            If (Not (Me.tablecontacts) Is Nothing) Then
                Me.tablecontacts.InitVars
            End If
        End If
        Me.tablepresentation = CType(MyBase.Tables("presentation"),presentationDataTable)
        If (initTable = true) Then
            If (Not (Me.tablepresentation) Is Nothing) Then
                Me.tablepresentation.InitVars
            End If
        End If
        Me.relationinvoice_seller = Me.Relations("invoice_seller")
        Me.relationinvoice_buyer = Me.Relations("invoice_buyer")
        Me.relationinvoice_goods = Me.Relations("invoice_goods")
        Me.relationgoods_row = Me.Relations("goods_row")
        Me.relationrow_customFields = Me.Relations("row_customFields")
        Me.relationinvoice_customFields = Me.Relations("invoice_customFields")
        Me.relationcustomFields_field = Me.Relations("customFields_field")
        Me.relationinvoice_details = Me.Relations("invoice_details")
        Me.relationinvoice_additional = Me.Relations("invoice_additional")
        Me.relationadditional_contacts = Me.Relations("additional_contacts")
        Me.relationadditional_presentation = Me.Relations("additional_presentation")
    End Sub
    
End Class
