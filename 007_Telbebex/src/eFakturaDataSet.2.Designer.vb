Option Strict Off
Option Explicit On

Partial Public Class eFakturaDataSet
    Inherits Global.System.Data.DataSet
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Sub InitClass()
        Me.DataSetName = "Invoice"
        Me.Prefix = ""
        Me.Locale = New Global.System.Globalization.CultureInfo("en-US")
        Me.EnforceConstraints = true
        Me.SchemaSerializationMode = Global.System.Data.SchemaSerializationMode.IncludeSchema
        Me.tableAddressDelivery = New AddressDataTable("AddressDelivery")
        MyBase.Tables.Add(Me.tableAddressDelivery)
        Me.tableAddressBiller = New AddressDataTable("AddressBiller")
        MyBase.Tables.Add(Me.tableAddressBiller)
        Me.tableAddressRecipient = New AddressDataTable("AddressRecipient")
        MyBase.Tables.Add(Me.tableAddressRecipient)
        Me.tableInvoiceHeader = New InvoiceHeaderDataTable()
        MyBase.Tables.Add(Me.tableInvoiceHeader)
        Me.tableDelivery = New DeliveryDataTable()
        MyBase.Tables.Add(Me.tableDelivery)
        Me.tableBiller = New BillerDataTable()
        MyBase.Tables.Add(Me.tableBiller)
        Me.tableRecipient = New RecipientDataTable()
        MyBase.Tables.Add(Me.tableRecipient)
        Me.tableDetails = New DetailsDataTable()
        MyBase.Tables.Add(Me.tableDetails)
        Me.tableItemList = New ItemListDataTable()
        MyBase.Tables.Add(Me.tableItemList)
        Me.tableListLineItem = New ListLineItemDataTable()
        MyBase.Tables.Add(Me.tableListLineItem)
        Me.tableListElement = New ListElementDataTable()
        MyBase.Tables.Add(Me.tableListElement)
        Me.tableTax = New TaxDataTable()
        MyBase.Tables.Add(Me.tableTax)
        Me.tableVAT = New VATDataTable()
        MyBase.Tables.Add(Me.tableVAT)
        Me.table_Item = New ItemDataTable()
        MyBase.Tables.Add(Me.table_Item)
        Me.tableTaxedAmount = New TaxedAmountDataTable()
        MyBase.Tables.Add(Me.tableTaxedAmount)
        Me.tableAmount = New AmountDataTable()
        MyBase.Tables.Add(Me.tableAmount)
        Me.tableTotalGrossAmount = New TotalGrossAmountDataTable()
        MyBase.Tables.Add(Me.tableTotalGrossAmount)
        Me.tablePaymentMethod = New PaymentMethodDataTable()
        MyBase.Tables.Add(Me.tablePaymentMethod)
        Me.tableBeneficiaryAccount = New BeneficiaryAccountDataTable()
        MyBase.Tables.Add(Me.tableBeneficiaryAccount)
        Me.tablePaymentConditions = New PaymentConditionsDataTable()
        MyBase.Tables.Add(Me.tablePaymentConditions)
        Me.tablePresentationDetails = New PresentationDetailsDataTable()
        MyBase.Tables.Add(Me.tablePresentationDetails)
        Me.tableCustom = New CustomDataTable()
        MyBase.Tables.Add(Me.tableCustom)
        Me.tableDescription = New DescriptionDataTable()
        MyBase.Tables.Add(Me.tableDescription)
        Dim fkc As Global.System.Data.ForeignKeyConstraint
        fkc = New Global.System.Data.ForeignKeyConstraint("Delivery_Address", New Global.System.Data.DataColumn() {Me.tableDelivery.Delivery_IdColumn}, New Global.System.Data.DataColumn() {Me.tableAddressDelivery.Delivery_IdColumn})
        Me.tableAddressDelivery.Constraints.Add(fkc)
        fkc.AcceptRejectRule = Global.System.Data.AcceptRejectRule.None
        fkc.DeleteRule = Global.System.Data.Rule.Cascade
        fkc.UpdateRule = Global.System.Data.Rule.Cascade
        fkc = New Global.System.Data.ForeignKeyConstraint("Biller_Address", New Global.System.Data.DataColumn() {Me.tableBiller.Biller_IdColumn}, New Global.System.Data.DataColumn() {Me.tableAddressBiller.Biller_IdColumn})
        Me.tableAddressBiller.Constraints.Add(fkc)
        fkc.AcceptRejectRule = Global.System.Data.AcceptRejectRule.None
        fkc.DeleteRule = Global.System.Data.Rule.Cascade
        fkc.UpdateRule = Global.System.Data.Rule.Cascade
        fkc = New Global.System.Data.ForeignKeyConstraint("Recipient_Address", New Global.System.Data.DataColumn() {Me.tableRecipient.Recipient_IdColumn}, New Global.System.Data.DataColumn() {Me.tableAddressRecipient.Recipient_IdColumn})
        Me.tableAddressRecipient.Constraints.Add(fkc)
        fkc.AcceptRejectRule = Global.System.Data.AcceptRejectRule.None
        fkc.DeleteRule = Global.System.Data.Rule.Cascade
        fkc.UpdateRule = Global.System.Data.Rule.Cascade
        fkc = New Global.System.Data.ForeignKeyConstraint("Details_ItemList", New Global.System.Data.DataColumn() {Me.tableDetails.Details_IdColumn}, New Global.System.Data.DataColumn() {Me.tableItemList.Details_IdColumn})
        Me.tableItemList.Constraints.Add(fkc)
        fkc.AcceptRejectRule = Global.System.Data.AcceptRejectRule.None
        fkc.DeleteRule = Global.System.Data.Rule.Cascade
        fkc.UpdateRule = Global.System.Data.Rule.Cascade
        fkc = New Global.System.Data.ForeignKeyConstraint("ItemList_ListLineItem", New Global.System.Data.DataColumn() {Me.tableItemList.ItemList_IdColumn}, New Global.System.Data.DataColumn() {Me.tableListLineItem.ItemList_IdColumn})
        Me.tableListLineItem.Constraints.Add(fkc)
        fkc.AcceptRejectRule = Global.System.Data.AcceptRejectRule.None
        fkc.DeleteRule = Global.System.Data.Rule.Cascade
        fkc.UpdateRule = Global.System.Data.Rule.Cascade
        fkc = New Global.System.Data.ForeignKeyConstraint("ListLineItem_ListElement", New Global.System.Data.DataColumn() {Me.tableListLineItem.ListLineItem_IdColumn}, New Global.System.Data.DataColumn() {Me.tableListElement.ListLineItem_IdColumn})
        Me.tableListElement.Constraints.Add(fkc)
        fkc.AcceptRejectRule = Global.System.Data.AcceptRejectRule.None
        fkc.DeleteRule = Global.System.Data.Rule.Cascade
        fkc.UpdateRule = Global.System.Data.Rule.Cascade
        fkc = New Global.System.Data.ForeignKeyConstraint("Tax_VAT", New Global.System.Data.DataColumn() {Me.tableTax.Tax_IdColumn}, New Global.System.Data.DataColumn() {Me.tableVAT.Tax_IdColumn})
        Me.tableVAT.Constraints.Add(fkc)
        fkc.AcceptRejectRule = Global.System.Data.AcceptRejectRule.None
        fkc.DeleteRule = Global.System.Data.Rule.Cascade
        fkc.UpdateRule = Global.System.Data.Rule.Cascade
        fkc = New Global.System.Data.ForeignKeyConstraint("VAT_Item", New Global.System.Data.DataColumn() {Me.tableVAT.VAT_IdColumn}, New Global.System.Data.DataColumn() {Me.table_Item.VAT_IdColumn})
        Me.table_Item.Constraints.Add(fkc)
        fkc.AcceptRejectRule = Global.System.Data.AcceptRejectRule.None
        fkc.DeleteRule = Global.System.Data.Rule.Cascade
        fkc.UpdateRule = Global.System.Data.Rule.Cascade
        fkc = New Global.System.Data.ForeignKeyConstraint("Item_TaxedAmount", New Global.System.Data.DataColumn() {Me.table_Item.Item_IdColumn}, New Global.System.Data.DataColumn() {Me.tableTaxedAmount.Item_IdColumn})
        Me.tableTaxedAmount.Constraints.Add(fkc)
        fkc.AcceptRejectRule = Global.System.Data.AcceptRejectRule.None
        fkc.DeleteRule = Global.System.Data.Rule.Cascade
        fkc.UpdateRule = Global.System.Data.Rule.Cascade
        fkc = New Global.System.Data.ForeignKeyConstraint("Item_Amount", New Global.System.Data.DataColumn() {Me.table_Item.Item_IdColumn}, New Global.System.Data.DataColumn() {Me.tableAmount.Item_IdColumn})
        Me.tableAmount.Constraints.Add(fkc)
        fkc.AcceptRejectRule = Global.System.Data.AcceptRejectRule.None
        fkc.DeleteRule = Global.System.Data.Rule.Cascade
        fkc.UpdateRule = Global.System.Data.Rule.Cascade
        fkc = New Global.System.Data.ForeignKeyConstraint("PaymentMethod_BeneficiaryAccount", New Global.System.Data.DataColumn() {Me.tablePaymentMethod.PaymentMethod_IdColumn}, New Global.System.Data.DataColumn() {Me.tableBeneficiaryAccount.PaymentMethod_IdColumn})
        Me.tableBeneficiaryAccount.Constraints.Add(fkc)
        fkc.AcceptRejectRule = Global.System.Data.AcceptRejectRule.None
        fkc.DeleteRule = Global.System.Data.Rule.Cascade
        fkc.UpdateRule = Global.System.Data.Rule.Cascade
        fkc = New Global.System.Data.ForeignKeyConstraint("Custom_Description", New Global.System.Data.DataColumn() {Me.tableCustom.Custom_IdColumn}, New Global.System.Data.DataColumn() {Me.tableDescription.Custom_IdColumn})
        Me.tableDescription.Constraints.Add(fkc)
        fkc.AcceptRejectRule = Global.System.Data.AcceptRejectRule.None
        fkc.DeleteRule = Global.System.Data.Rule.Cascade
        fkc.UpdateRule = Global.System.Data.Rule.Cascade
        Me.relationDelivery_Address = New Global.System.Data.DataRelation("Delivery_Address", New Global.System.Data.DataColumn() {Me.tableDelivery.Delivery_IdColumn}, New Global.System.Data.DataColumn() {Me.tableAddressDelivery.Delivery_IdColumn}, false)
        Me.relationDelivery_Address.Nested = true
        Me.Relations.Add(Me.relationDelivery_Address)
        Me.relationBiller_Address = New Global.System.Data.DataRelation("Biller_Address", New Global.System.Data.DataColumn() {Me.tableBiller.Biller_IdColumn}, New Global.System.Data.DataColumn() {Me.tableAddressBiller.Biller_IdColumn}, false)
        Me.relationBiller_Address.Nested = true
        Me.Relations.Add(Me.relationBiller_Address)
        Me.relationRecipient_Address = New Global.System.Data.DataRelation("Recipient_Address", New Global.System.Data.DataColumn() {Me.tableRecipient.Recipient_IdColumn}, New Global.System.Data.DataColumn() {Me.tableAddressRecipient.Recipient_IdColumn}, false)
        Me.relationRecipient_Address.Nested = true
        Me.Relations.Add(Me.relationRecipient_Address)
        Me.relationDetails_ItemList = New Global.System.Data.DataRelation("Details_ItemList", New Global.System.Data.DataColumn() {Me.tableDetails.Details_IdColumn}, New Global.System.Data.DataColumn() {Me.tableItemList.Details_IdColumn}, false)
        Me.relationDetails_ItemList.Nested = true
        Me.Relations.Add(Me.relationDetails_ItemList)
        Me.relationItemList_ListLineItem = New Global.System.Data.DataRelation("ItemList_ListLineItem", New Global.System.Data.DataColumn() {Me.tableItemList.ItemList_IdColumn}, New Global.System.Data.DataColumn() {Me.tableListLineItem.ItemList_IdColumn}, false)
        Me.relationItemList_ListLineItem.Nested = true
        Me.Relations.Add(Me.relationItemList_ListLineItem)
        Me.relationListLineItem_ListElement = New Global.System.Data.DataRelation("ListLineItem_ListElement", New Global.System.Data.DataColumn() {Me.tableListLineItem.ListLineItem_IdColumn}, New Global.System.Data.DataColumn() {Me.tableListElement.ListLineItem_IdColumn}, false)
        Me.relationListLineItem_ListElement.Nested = true
        Me.Relations.Add(Me.relationListLineItem_ListElement)
        Me.relationTax_VAT = New Global.System.Data.DataRelation("Tax_VAT", New Global.System.Data.DataColumn() {Me.tableTax.Tax_IdColumn}, New Global.System.Data.DataColumn() {Me.tableVAT.Tax_IdColumn}, false)
        Me.relationTax_VAT.Nested = true
        Me.Relations.Add(Me.relationTax_VAT)
        Me.relationVAT_Item = New Global.System.Data.DataRelation("VAT_Item", New Global.System.Data.DataColumn() {Me.tableVAT.VAT_IdColumn}, New Global.System.Data.DataColumn() {Me.table_Item.VAT_IdColumn}, false)
        Me.relationVAT_Item.Nested = true
        Me.Relations.Add(Me.relationVAT_Item)
        Me.relationItem_TaxedAmount = New Global.System.Data.DataRelation("Item_TaxedAmount", New Global.System.Data.DataColumn() {Me.table_Item.Item_IdColumn}, New Global.System.Data.DataColumn() {Me.tableTaxedAmount.Item_IdColumn}, false)
        Me.relationItem_TaxedAmount.Nested = true
        Me.Relations.Add(Me.relationItem_TaxedAmount)
        Me.relationItem_Amount = New Global.System.Data.DataRelation("Item_Amount", New Global.System.Data.DataColumn() {Me.table_Item.Item_IdColumn}, New Global.System.Data.DataColumn() {Me.tableAmount.Item_IdColumn}, false)
        Me.relationItem_Amount.Nested = true
        Me.Relations.Add(Me.relationItem_Amount)
        Me.relationPaymentMethod_BeneficiaryAccount = New Global.System.Data.DataRelation("PaymentMethod_BeneficiaryAccount", New Global.System.Data.DataColumn() {Me.tablePaymentMethod.PaymentMethod_IdColumn}, New Global.System.Data.DataColumn() {Me.tableBeneficiaryAccount.PaymentMethod_IdColumn}, false)
        Me.relationPaymentMethod_BeneficiaryAccount.Nested = true
        Me.Relations.Add(Me.relationPaymentMethod_BeneficiaryAccount)
        Me.relationCustom_Description = New Global.System.Data.DataRelation("Custom_Description", New Global.System.Data.DataColumn() {Me.tableCustom.Custom_IdColumn}, New Global.System.Data.DataColumn() {Me.tableDescription.Custom_IdColumn}, false)
        Me.relationCustom_Description.Nested = true
        Me.Relations.Add(Me.relationCustom_Description)
    End Sub
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function ShouldSerializeAddress() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function ShouldSerializeInvoiceHeader() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function ShouldSerializeDelivery() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function ShouldSerializeBiller() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function ShouldSerializeRecipient() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function ShouldSerializeDetails() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function ShouldSerializeItemList() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function ShouldSerializeListLineItem() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function ShouldSerializeListElement() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function ShouldSerializeTax() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function ShouldSerializeVAT() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function ShouldSerialize_Item() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function ShouldSerializeTaxedAmount() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function ShouldSerializeAmount() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function ShouldSerializeTotalGrossAmount() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function ShouldSerializePaymentMethod() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function ShouldSerializeBeneficiaryAccount() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function ShouldSerializePaymentConditions() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function ShouldSerializePresentationDetails() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function ShouldSerializeCustom() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function ShouldSerializeDescription() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Sub SchemaChanged(ByVal sender As Object, ByVal e As Global.System.ComponentModel.CollectionChangeEventArgs)
        If (e.Action = Global.System.ComponentModel.CollectionChangeAction.Remove) Then
            Me.InitVars
        End If
    End Sub
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Public Shared Function GetTypedDataSetSchema(ByVal xs As Global.System.Xml.Schema.XmlSchemaSet) As Global.System.Xml.Schema.XmlSchemaComplexType
        Dim ds As eFakturaDataSet = New eFakturaDataSet()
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
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "2.0.0.0"),  _
     Global.System.Serializable(),  _
     Global.System.Xml.Serialization.XmlSchemaProviderAttribute("GetTypedTableSchema")>  _
    Partial Public Class AddressDataTable
        Inherits Global.System.Data.DataTable
        Implements Global.System.Collections.IEnumerable
        
        Private columnName As Global.System.Data.DataColumn
        
        Private columnStreet As Global.System.Data.DataColumn
        
        Private columnTown As Global.System.Data.DataColumn
        
        Private columnZIP As Global.System.Data.DataColumn
        
        Private columnCountry As Global.System.Data.DataColumn
        
        Private columnPhone As Global.System.Data.DataColumn
        
        Private columnEmail As Global.System.Data.DataColumn
        
        Private columnFax As Global.System.Data.DataColumn
        
        Private columnContact As Global.System.Data.DataColumn
        
        Private columnAddressExtension As Global.System.Data.DataColumn
        
        Private columnDelivery_Id As Global.System.Data.DataColumn
        
        Private columnBiller_Id As Global.System.Data.DataColumn
        
        Private columnRecipient_Id As Global.System.Data.DataColumn
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub New(ByVal tblName As String)
            MyBase.New
            Me.TableName = tblName
            Me.BeginInit
            Me.InitClass
            Me.EndInit
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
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
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
            Me.InitVars
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property NameColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnName
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property StreetColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnStreet
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property TownColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnTown
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property ZIPColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnZIP
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property CountryColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnCountry
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property PhoneColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnPhone
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property EmailColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnEmail
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property FaxColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnFax
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property ContactColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnContact
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property AddressExtensionColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnAddressExtension
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property Delivery_IdColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnDelivery_Id
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property Biller_IdColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnBiller_Id
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property Recipient_IdColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnRecipient_Id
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
        Public Default ReadOnly Property Item(ByVal index As Integer) As AddressRow
            Get
                Return CType(Me.Rows(index),AddressRow)
            End Get
        End Property
        
        Public Event AddressRowChanging As AddressRowChangeEventHandler
        
        Public Event AddressRowChanged As AddressRowChangeEventHandler
        
        Public Event AddressRowDeleting As AddressRowChangeEventHandler
        
        Public Event AddressRowDeleted As AddressRowChangeEventHandler
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Overloads Sub AddAddressRow(ByVal row As AddressRow)
            Me.Rows.Add(row)
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Overloads Function AddAddressRow( _
                    ByVal Name As String,  _
                    ByVal Street As String,  _
                    ByVal Town As String,  _
                    ByVal ZIP As String,  _
                    ByVal Country As String,  _
                    ByVal Phone As String,  _
                    ByVal Email As String,  _
                    ByVal Fax As String,  _
                    ByVal Contact As String,  _
                    ByVal AddressExtension As String,  _
                    ByVal parentDeliveryRowByDelivery_Address As DeliveryRow,  _
                    ByVal parentBillerRowByBiller_Address As BillerRow,  _
                    ByVal parentRecipientRowByRecipient_Address As RecipientRow) As AddressRow
            Dim rowAddressRow As AddressRow = CType(Me.NewRow,AddressRow)
            Dim columnValuesArray() As Object = New Object() {Name, Street, Town, ZIP, Country, Phone, Email, Fax, Contact, AddressExtension, Nothing, Nothing, Nothing}
            If (Not (parentDeliveryRowByDelivery_Address) Is Nothing) Then
                columnValuesArray(10) = parentDeliveryRowByDelivery_Address(1)
            End If
            If (Not (parentBillerRowByBiller_Address) Is Nothing) Then
                columnValuesArray(11) = parentBillerRowByBiller_Address(3)
            End If
            If (Not (parentRecipientRowByRecipient_Address) Is Nothing) Then
                columnValuesArray(12) = parentRecipientRowByRecipient_Address(3)
            End If
            rowAddressRow.ItemArray = columnValuesArray
            Me.Rows.Add(rowAddressRow)
            Return rowAddressRow
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Overridable Function GetEnumerator() As Global.System.Collections.IEnumerator Implements Global.System.Collections.IEnumerable.GetEnumerator
            Return Me.Rows.GetEnumerator
        End Function
    End Class
    
End Class
