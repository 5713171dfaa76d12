Option Strict Off
Option Explicit On

'''<summary>
'''Represents a strongly typed in-memory cache of data.
'''</summary>
<Global.System.Serializable(),  _
 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "2.0.0.0"),  _
 Global.System.ComponentModel.DesignerCategoryAttribute("code"),  _
 Global.System.ComponentModel.ToolboxItem(true),  _
 Global.System.Xml.Serialization.XmlSchemaProviderAttribute("GetTypedDataSetSchema"),  _
 Global.System.Xml.Serialization.XmlRootAttribute("Invoice"),  _
 Global.System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")>  _
Partial Public Class eFakturaDataSet
    Inherits Global.System.Data.DataSet
    
    Private tableAddressDelivery As AddressDataTable
    
    Private tableAddressBiller As AddressDataTable
    
    Private tableAddressRecipient As AddressDataTable
    
    Private tableInvoiceHeader As InvoiceHeaderDataTable
    
    Private tableDelivery As DeliveryDataTable
    
    Private tableBiller As BillerDataTable
    
    Private tableRecipient As RecipientDataTable
    
    Private tableDetails As DetailsDataTable
    
    Private tableItemList As ItemListDataTable
    
    Private tableListLineItem As ListLineItemDataTable
    
    Private tableListElement As ListElementDataTable
    
    Private tableTax As TaxDataTable
    
    Private tableVAT As VATDataTable
    
    Private table_Item As ItemDataTable
    
    Private tableTaxedAmount As TaxedAmountDataTable
    
    Private tableAmount As AmountDataTable
    
    Private tableTotalGrossAmount As TotalGrossAmountDataTable
    
    Private tablePaymentMethod As PaymentMethodDataTable
    
    Private tableBeneficiaryAccount As BeneficiaryAccountDataTable
    
    Private tablePaymentConditions As PaymentConditionsDataTable
    
    Private tablePresentationDetails As PresentationDetailsDataTable
    
    Private tableCustom As CustomDataTable
    
    Private tableDescription As DescriptionDataTable
    
    Private relationDelivery_Address As Global.System.Data.DataRelation
    
    Private relationBiller_Address As Global.System.Data.DataRelation
    
    Private relationRecipient_Address As Global.System.Data.DataRelation
    
    Private relationDetails_ItemList As Global.System.Data.DataRelation
    
    Private relationItemList_ListLineItem As Global.System.Data.DataRelation
    
    Private relationListLineItem_ListElement As Global.System.Data.DataRelation
    
    Private relationTax_VAT As Global.System.Data.DataRelation
    
    Private relationVAT_Item As Global.System.Data.DataRelation
    
    Private relationItem_TaxedAmount As Global.System.Data.DataRelation
    
    Private relationItem_Amount As Global.System.Data.DataRelation
    
    Private relationPaymentMethod_BeneficiaryAccount As Global.System.Data.DataRelation
    
    Private relationCustom_Description As Global.System.Data.DataRelation
    
    Private _schemaSerializationMode As Global.System.Data.SchemaSerializationMode = Global.System.Data.SchemaSerializationMode.IncludeSchema
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Public Sub New()
        MyBase.New
        Me.BeginInit
        Me.InitClass
        Dim schemaChangedHandler As Global.System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
        AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
        AddHandler MyBase.Relations.CollectionChanged, schemaChangedHandler
        Me.EndInit
    End Sub
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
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
            If (Not (ds.Tables("Address")) Is Nothing) Then
                MyBase.Tables.Add(New AddressDataTable(ds.Tables("Address")))
            End If
            If (Not (ds.Tables("InvoiceHeader")) Is Nothing) Then
                MyBase.Tables.Add(New InvoiceHeaderDataTable(ds.Tables("InvoiceHeader")))
            End If
            If (Not (ds.Tables("Delivery")) Is Nothing) Then
                MyBase.Tables.Add(New DeliveryDataTable(ds.Tables("Delivery")))
            End If
            If (Not (ds.Tables("Biller")) Is Nothing) Then
                MyBase.Tables.Add(New BillerDataTable(ds.Tables("Biller")))
            End If
            If (Not (ds.Tables("Recipient")) Is Nothing) Then
                MyBase.Tables.Add(New RecipientDataTable(ds.Tables("Recipient")))
            End If
            If (Not (ds.Tables("Details")) Is Nothing) Then
                MyBase.Tables.Add(New DetailsDataTable(ds.Tables("Details")))
            End If
            If (Not (ds.Tables("ItemList")) Is Nothing) Then
                MyBase.Tables.Add(New ItemListDataTable(ds.Tables("ItemList")))
            End If
            If (Not (ds.Tables("ListLineItem")) Is Nothing) Then
                MyBase.Tables.Add(New ListLineItemDataTable(ds.Tables("ListLineItem")))
            End If
            If (Not (ds.Tables("ListElement")) Is Nothing) Then
                MyBase.Tables.Add(New ListElementDataTable(ds.Tables("ListElement")))
            End If
            If (Not (ds.Tables("Tax")) Is Nothing) Then
                MyBase.Tables.Add(New TaxDataTable(ds.Tables("Tax")))
            End If
            If (Not (ds.Tables("VAT")) Is Nothing) Then
                MyBase.Tables.Add(New VATDataTable(ds.Tables("VAT")))
            End If
            If (Not (ds.Tables("Item")) Is Nothing) Then
                MyBase.Tables.Add(New ItemDataTable(ds.Tables("Item")))
            End If
            If (Not (ds.Tables("TaxedAmount")) Is Nothing) Then
                MyBase.Tables.Add(New TaxedAmountDataTable(ds.Tables("TaxedAmount")))
            End If
            If (Not (ds.Tables("Amount")) Is Nothing) Then
                MyBase.Tables.Add(New AmountDataTable(ds.Tables("Amount")))
            End If
            If (Not (ds.Tables("TotalGrossAmount")) Is Nothing) Then
                MyBase.Tables.Add(New TotalGrossAmountDataTable(ds.Tables("TotalGrossAmount")))
            End If
            If (Not (ds.Tables("PaymentMethod")) Is Nothing) Then
                MyBase.Tables.Add(New PaymentMethodDataTable(ds.Tables("PaymentMethod")))
            End If
            If (Not (ds.Tables("BeneficiaryAccount")) Is Nothing) Then
                MyBase.Tables.Add(New BeneficiaryAccountDataTable(ds.Tables("BeneficiaryAccount")))
            End If
            If (Not (ds.Tables("PaymentConditions")) Is Nothing) Then
                MyBase.Tables.Add(New PaymentConditionsDataTable(ds.Tables("PaymentConditions")))
            End If
            If (Not (ds.Tables("PresentationDetails")) Is Nothing) Then
                MyBase.Tables.Add(New PresentationDetailsDataTable(ds.Tables("PresentationDetails")))
            End If
            If (Not (ds.Tables("Custom")) Is Nothing) Then
                MyBase.Tables.Add(New CustomDataTable(ds.Tables("Custom")))
            End If
            If (Not (ds.Tables("Description")) Is Nothing) Then
                MyBase.Tables.Add(New DescriptionDataTable(ds.Tables("Description")))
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
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property AddressDelivery() As AddressDataTable
        Get
            Return Me.tableAddressDelivery
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property AddressBiller() As AddressDataTable
        Get
            Return Me.tableAddressBiller
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property AddressRecipient() As AddressDataTable
        Get
            Return Me.tableAddressRecipient
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property InvoiceHeader() As InvoiceHeaderDataTable
        Get
            Return Me.tableInvoiceHeader
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property Delivery() As DeliveryDataTable
        Get
            Return Me.tableDelivery
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property Biller() As BillerDataTable
        Get
            Return Me.tableBiller
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property Recipient() As RecipientDataTable
        Get
            Return Me.tableRecipient
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property Details() As DetailsDataTable
        Get
            Return Me.tableDetails
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property ItemList() As ItemListDataTable
        Get
            Return Me.tableItemList
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property ListLineItem() As ListLineItemDataTable
        Get
            Return Me.tableListLineItem
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property ListElement() As ListElementDataTable
        Get
            Return Me.tableListElement
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property Tax() As TaxDataTable
        Get
            Return Me.tableTax
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property VAT() As VATDataTable
        Get
            Return Me.tableVAT
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property Item() As ItemDataTable
        Get
            Return Me.table_Item
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property TaxedAmount() As TaxedAmountDataTable
        Get
            Return Me.tableTaxedAmount
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property Amount() As AmountDataTable
        Get
            Return Me.tableAmount
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property TotalGrossAmount() As TotalGrossAmountDataTable
        Get
            Return Me.tableTotalGrossAmount
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property PaymentMethod() As PaymentMethodDataTable
        Get
            Return Me.tablePaymentMethod
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property BeneficiaryAccount() As BeneficiaryAccountDataTable
        Get
            Return Me.tableBeneficiaryAccount
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property PaymentConditions() As PaymentConditionsDataTable
        Get
            Return Me.tablePaymentConditions
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property PresentationDetails() As PresentationDetailsDataTable
        Get
            Return Me.tablePresentationDetails
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property Custom() As CustomDataTable
        Get
            Return Me.tableCustom
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property Description() As DescriptionDataTable
        Get
            Return Me.tableDescription
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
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
     Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Hidden)>  _
    Public Shadows ReadOnly Property Tables() As Global.System.Data.DataTableCollection
        Get
            Return MyBase.Tables
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Hidden)>  _
    Public Shadows ReadOnly Property Relations() As Global.System.Data.DataRelationCollection
        Get
            Return MyBase.Relations
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Protected Overrides Sub InitializeDerivedDataSet()
        Me.BeginInit
        Me.InitClass
        Me.EndInit
    End Sub
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Public Overrides Function Clone() As Global.System.Data.DataSet
        Dim cln As eFakturaDataSet = CType(MyBase.Clone,eFakturaDataSet)
        cln.InitVars
        cln.SchemaSerializationMode = Me.SchemaSerializationMode
        Return cln
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Protected Overrides Function ShouldSerializeTables() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Protected Overrides Function ShouldSerializeRelations() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Protected Overrides Sub ReadXmlSerializable(ByVal reader As Global.System.Xml.XmlReader)
        If (Me.DetermineSchemaSerializationMode(reader) = Global.System.Data.SchemaSerializationMode.IncludeSchema) Then
            Me.Reset
            Dim ds As Global.System.Data.DataSet = New Global.System.Data.DataSet()
            ds.ReadXml(reader)
            If (Not (ds.Tables("Address")) Is Nothing) Then
                MyBase.Tables.Add(New AddressDataTable(ds.Tables("Address")))
            End If
            If (Not (ds.Tables("InvoiceHeader")) Is Nothing) Then
                MyBase.Tables.Add(New InvoiceHeaderDataTable(ds.Tables("InvoiceHeader")))
            End If
            If (Not (ds.Tables("Delivery")) Is Nothing) Then
                MyBase.Tables.Add(New DeliveryDataTable(ds.Tables("Delivery")))
            End If
            If (Not (ds.Tables("Biller")) Is Nothing) Then
                MyBase.Tables.Add(New BillerDataTable(ds.Tables("Biller")))
            End If
            If (Not (ds.Tables("Recipient")) Is Nothing) Then
                MyBase.Tables.Add(New RecipientDataTable(ds.Tables("Recipient")))
            End If
            If (Not (ds.Tables("Details")) Is Nothing) Then
                MyBase.Tables.Add(New DetailsDataTable(ds.Tables("Details")))
            End If
            If (Not (ds.Tables("ItemList")) Is Nothing) Then
                MyBase.Tables.Add(New ItemListDataTable(ds.Tables("ItemList")))
            End If
            If (Not (ds.Tables("ListLineItem")) Is Nothing) Then
                MyBase.Tables.Add(New ListLineItemDataTable(ds.Tables("ListLineItem")))
            End If
            If (Not (ds.Tables("ListElement")) Is Nothing) Then
                MyBase.Tables.Add(New ListElementDataTable(ds.Tables("ListElement")))
            End If
            If (Not (ds.Tables("Tax")) Is Nothing) Then
                MyBase.Tables.Add(New TaxDataTable(ds.Tables("Tax")))
            End If
            If (Not (ds.Tables("VAT")) Is Nothing) Then
                MyBase.Tables.Add(New VATDataTable(ds.Tables("VAT")))
            End If
            If (Not (ds.Tables("Item")) Is Nothing) Then
                MyBase.Tables.Add(New ItemDataTable(ds.Tables("Item")))
            End If
            If (Not (ds.Tables("TaxedAmount")) Is Nothing) Then
                MyBase.Tables.Add(New TaxedAmountDataTable(ds.Tables("TaxedAmount")))
            End If
            If (Not (ds.Tables("Amount")) Is Nothing) Then
                MyBase.Tables.Add(New AmountDataTable(ds.Tables("Amount")))
            End If
            If (Not (ds.Tables("TotalGrossAmount")) Is Nothing) Then
                MyBase.Tables.Add(New TotalGrossAmountDataTable(ds.Tables("TotalGrossAmount")))
            End If
            If (Not (ds.Tables("PaymentMethod")) Is Nothing) Then
                MyBase.Tables.Add(New PaymentMethodDataTable(ds.Tables("PaymentMethod")))
            End If
            If (Not (ds.Tables("BeneficiaryAccount")) Is Nothing) Then
                MyBase.Tables.Add(New BeneficiaryAccountDataTable(ds.Tables("BeneficiaryAccount")))
            End If
            If (Not (ds.Tables("PaymentConditions")) Is Nothing) Then
                MyBase.Tables.Add(New PaymentConditionsDataTable(ds.Tables("PaymentConditions")))
            End If
            If (Not (ds.Tables("PresentationDetails")) Is Nothing) Then
                MyBase.Tables.Add(New PresentationDetailsDataTable(ds.Tables("PresentationDetails")))
            End If
            If (Not (ds.Tables("Custom")) Is Nothing) Then
                MyBase.Tables.Add(New CustomDataTable(ds.Tables("Custom")))
            End If
            If (Not (ds.Tables("Description")) Is Nothing) Then
                MyBase.Tables.Add(New DescriptionDataTable(ds.Tables("Description")))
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
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Protected Overrides Function GetSchemaSerializable() As Global.System.Xml.Schema.XmlSchema
        Dim stream As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
        Me.WriteXmlSchema(New Global.System.Xml.XmlTextWriter(stream, Nothing))
        stream.Position = 0
        Return Global.System.Xml.Schema.XmlSchema.Read(New Global.System.Xml.XmlTextReader(stream), Nothing)
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Friend Overloads Sub InitVars()
        Me.InitVars(true)
    End Sub
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Friend Overloads Sub InitVars(ByVal initTable As Boolean)
        Me.tableAddressDelivery = CType(MyBase.Tables("AddressDelivery"),AddressDataTable)
        If (initTable = true) Then
            If (Not (Me.tableAddressDelivery) Is Nothing) Then
                Me.tableAddressDelivery.InitVars
            End If
        End If
        Me.tableAddressBiller = CType(MyBase.Tables("AddressBiller"),AddressDataTable)
        If (initTable = true) Then
            If (Not (Me.tableAddressBiller) Is Nothing) Then
                Me.tableAddressBiller.InitVars
            End If
        End If
        Me.tableAddressRecipient = CType(MyBase.Tables("AddressRecipient"),AddressDataTable)
        If (initTable = true) Then
            If (Not (Me.tableAddressRecipient) Is Nothing) Then
                Me.tableAddressRecipient.InitVars
            End If
        End If
        Me.tableInvoiceHeader = CType(MyBase.Tables("InvoiceHeader"),InvoiceHeaderDataTable)
        If (initTable = true) Then
            If (Not (Me.tableInvoiceHeader) Is Nothing) Then
                Me.tableInvoiceHeader.InitVars
            End If
        End If
        Me.tableDelivery = CType(MyBase.Tables("Delivery"),DeliveryDataTable)
        If (initTable = true) Then
            If (Not (Me.tableDelivery) Is Nothing) Then
                Me.tableDelivery.InitVars
            End If
        End If
        Me.tableBiller = CType(MyBase.Tables("Biller"),BillerDataTable)
        If (initTable = true) Then
            If (Not (Me.tableBiller) Is Nothing) Then
                Me.tableBiller.InitVars
            End If
        End If
        Me.tableRecipient = CType(MyBase.Tables("Recipient"),RecipientDataTable)
        If (initTable = true) Then
            If (Not (Me.tableRecipient) Is Nothing) Then
                Me.tableRecipient.InitVars
            End If
        End If
        Me.tableDetails = CType(MyBase.Tables("Details"),DetailsDataTable)
        If (initTable = true) Then
            If (Not (Me.tableDetails) Is Nothing) Then
                Me.tableDetails.InitVars
            End If
        End If
        Me.tableItemList = CType(MyBase.Tables("ItemList"),ItemListDataTable)
        If (initTable = true) Then
            If (Not (Me.tableItemList) Is Nothing) Then
                Me.tableItemList.InitVars
            End If
        End If
        Me.tableListLineItem = CType(MyBase.Tables("ListLineItem"),ListLineItemDataTable)
        If (initTable = true) Then
            If (Not (Me.tableListLineItem) Is Nothing) Then
                Me.tableListLineItem.InitVars
            End If
        End If
        Me.tableListElement = CType(MyBase.Tables("ListElement"),ListElementDataTable)
        If (initTable = true) Then
            If (Not (Me.tableListElement) Is Nothing) Then
                Me.tableListElement.InitVars
            End If
        End If
        Me.tableTax = CType(MyBase.Tables("Tax"),TaxDataTable)
        If (initTable = true) Then
            If (Not (Me.tableTax) Is Nothing) Then
                Me.tableTax.InitVars
            End If
        End If
        Me.tableVAT = CType(MyBase.Tables("VAT"),VATDataTable)
        If (initTable = true) Then
            If (Not (Me.tableVAT) Is Nothing) Then
                Me.tableVAT.InitVars
            End If
        End If
        Me.table_Item = CType(MyBase.Tables("Item"),ItemDataTable)
        If (initTable = true) Then
            If (Not (Me.table_Item) Is Nothing) Then
                Me.table_Item.InitVars
            End If
        End If
        Me.tableTaxedAmount = CType(MyBase.Tables("TaxedAmount"),TaxedAmountDataTable)
        If (initTable = true) Then
            If (Not (Me.tableTaxedAmount) Is Nothing) Then
                Me.tableTaxedAmount.InitVars
            End If
        End If
        Me.tableAmount = CType(MyBase.Tables("Amount"),AmountDataTable)
        If (initTable = true) Then
            If (Not (Me.tableAmount) Is Nothing) Then
                Me.tableAmount.InitVars
            End If
        End If
        Me.tableTotalGrossAmount = CType(MyBase.Tables("TotalGrossAmount"),TotalGrossAmountDataTable)
        If (initTable = true) Then
            If (Not (Me.tableTotalGrossAmount) Is Nothing) Then
                Me.tableTotalGrossAmount.InitVars
            End If
        End If
        Me.tablePaymentMethod = CType(MyBase.Tables("PaymentMethod"),PaymentMethodDataTable)
        If (initTable = true) Then
            If (Not (Me.tablePaymentMethod) Is Nothing) Then
                Me.tablePaymentMethod.InitVars
            End If
        End If
        Me.tableBeneficiaryAccount = CType(MyBase.Tables("BeneficiaryAccount"),BeneficiaryAccountDataTable)
        If (initTable = true) Then
            If (Not (Me.tableBeneficiaryAccount) Is Nothing) Then
                Me.tableBeneficiaryAccount.InitVars
            End If
        End If
        Me.tablePaymentConditions = CType(MyBase.Tables("PaymentConditions"),PaymentConditionsDataTable)
        If (initTable = true) Then
            If (Not (Me.tablePaymentConditions) Is Nothing) Then
                Me.tablePaymentConditions.InitVars
            End If
        End If
        Me.tablePresentationDetails = CType(MyBase.Tables("PresentationDetails"),PresentationDetailsDataTable)
        If (initTable = true) Then
            If (Not (Me.tablePresentationDetails) Is Nothing) Then
                Me.tablePresentationDetails.InitVars
            End If
        End If
        Me.tableCustom = CType(MyBase.Tables("Custom"),CustomDataTable)
        If (initTable = true) Then
            If (Not (Me.tableCustom) Is Nothing) Then
                Me.tableCustom.InitVars
            End If
        End If
        Me.tableDescription = CType(MyBase.Tables("Description"),DescriptionDataTable)
        If (initTable = true) Then
            If (Not (Me.tableDescription) Is Nothing) Then
                Me.tableDescription.InitVars
            End If
        End If
        Me.relationDelivery_Address = Me.Relations("Delivery_Address")
        Me.relationBiller_Address = Me.Relations("Biller_Address")
        Me.relationRecipient_Address = Me.Relations("Recipient_Address")
        Me.relationDetails_ItemList = Me.Relations("Details_ItemList")
        Me.relationItemList_ListLineItem = Me.Relations("ItemList_ListLineItem")
        Me.relationListLineItem_ListElement = Me.Relations("ListLineItem_ListElement")
        Me.relationTax_VAT = Me.Relations("Tax_VAT")
        Me.relationVAT_Item = Me.Relations("VAT_Item")
        Me.relationItem_TaxedAmount = Me.Relations("Item_TaxedAmount")
        Me.relationItem_Amount = Me.Relations("Item_Amount")
        Me.relationPaymentMethod_BeneficiaryAccount = Me.Relations("PaymentMethod_BeneficiaryAccount")
        Me.relationCustom_Description = Me.Relations("Custom_Description")
    End Sub
    
End Class
