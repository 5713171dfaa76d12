Option Strict Off
Option Explicit On

Partial Public Class Invoice
    Inherits Global.System.Data.DataSet

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Friend Overloads Sub InitVars(ByVal initTable As Boolean)
        Me.tableAddress = CType(MyBase.Tables("Address"),AddressDataTable)
        If (initTable = true) Then
            If (Not (Me.tableAddress) Is Nothing) Then
                Me.tableAddress.InitVars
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
        Me.table_Item = CType(MyBase.Tables("Item"),_ItemDataTable)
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

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Sub InitClass()
        Me.DataSetName = "Invoice"
        Me.Prefix = ""
        Me.Locale = New Global.System.Globalization.CultureInfo("en-US")
        Me.EnforceConstraints = true
        Me.SchemaSerializationMode = Global.System.Data.SchemaSerializationMode.IncludeSchema
        Me.tableAddress = New AddressDataTable()
        MyBase.Tables.Add(Me.tableAddress)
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
        Me.table_Item = New _ItemDataTable()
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
        fkc = New Global.System.Data.ForeignKeyConstraint("Delivery_Address", New Global.System.Data.DataColumn() {Me.tableDelivery.Delivery_IdColumn}, New Global.System.Data.DataColumn() {Me.tableAddress.Delivery_IdColumn})
        Me.tableAddress.Constraints.Add(fkc)
        fkc.AcceptRejectRule = Global.System.Data.AcceptRejectRule.None
        fkc.DeleteRule = Global.System.Data.Rule.Cascade
        fkc.UpdateRule = Global.System.Data.Rule.Cascade
        fkc = New Global.System.Data.ForeignKeyConstraint("Biller_Address", New Global.System.Data.DataColumn() {Me.tableBiller.Biller_IdColumn}, New Global.System.Data.DataColumn() {Me.tableAddress.Biller_IdColumn})
        Me.tableAddress.Constraints.Add(fkc)
        fkc.AcceptRejectRule = Global.System.Data.AcceptRejectRule.None
        fkc.DeleteRule = Global.System.Data.Rule.Cascade
        fkc.UpdateRule = Global.System.Data.Rule.Cascade
        fkc = New Global.System.Data.ForeignKeyConstraint("Recipient_Address", New Global.System.Data.DataColumn() {Me.tableRecipient.Recipient_IdColumn}, New Global.System.Data.DataColumn() {Me.tableAddress.Recipient_IdColumn})
        Me.tableAddress.Constraints.Add(fkc)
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
        Me.relationDelivery_Address = New Global.System.Data.DataRelation("Delivery_Address", New Global.System.Data.DataColumn() {Me.tableDelivery.Delivery_IdColumn}, New Global.System.Data.DataColumn() {Me.tableAddress.Delivery_IdColumn}, False)
        Me.relationDelivery_Address.Nested = true
        Me.Relations.Add(Me.relationDelivery_Address)
        Me.relationBiller_Address = New Global.System.Data.DataRelation("Biller_Address", New Global.System.Data.DataColumn() {Me.tableBiller.Biller_IdColumn}, New Global.System.Data.DataColumn() {Me.tableAddress.Biller_IdColumn}, False)
        Me.relationBiller_Address.Nested = true
        Me.Relations.Add(Me.relationBiller_Address)
        Me.relationRecipient_Address = New Global.System.Data.DataRelation("Recipient_Address", New Global.System.Data.DataColumn() {Me.tableRecipient.Recipient_IdColumn}, New Global.System.Data.DataColumn() {Me.tableAddress.Recipient_IdColumn}, False)
        Me.relationRecipient_Address.Nested = true
        Me.Relations.Add(Me.relationRecipient_Address)
        Me.relationDetails_ItemList = New Global.System.Data.DataRelation("Details_ItemList", New Global.System.Data.DataColumn() {Me.tableDetails.Details_IdColumn}, New Global.System.Data.DataColumn() {Me.tableItemList.Details_IdColumn}, False)
        Me.relationDetails_ItemList.Nested = true
        Me.Relations.Add(Me.relationDetails_ItemList)
        Me.relationItemList_ListLineItem = New Global.System.Data.DataRelation("ItemList_ListLineItem", New Global.System.Data.DataColumn() {Me.tableItemList.ItemList_IdColumn}, New Global.System.Data.DataColumn() {Me.tableListLineItem.ItemList_IdColumn}, False)
        Me.relationItemList_ListLineItem.Nested = true
        Me.Relations.Add(Me.relationItemList_ListLineItem)
        Me.relationListLineItem_ListElement = New Global.System.Data.DataRelation("ListLineItem_ListElement", New Global.System.Data.DataColumn() {Me.tableListLineItem.ListLineItem_IdColumn}, New Global.System.Data.DataColumn() {Me.tableListElement.ListLineItem_IdColumn}, False)
        Me.relationListLineItem_ListElement.Nested = true
        Me.Relations.Add(Me.relationListLineItem_ListElement)
        Me.relationTax_VAT = New Global.System.Data.DataRelation("Tax_VAT", New Global.System.Data.DataColumn() {Me.tableTax.Tax_IdColumn}, New Global.System.Data.DataColumn() {Me.tableVAT.Tax_IdColumn}, False)
        Me.relationTax_VAT.Nested = true
        Me.Relations.Add(Me.relationTax_VAT)
        Me.relationVAT_Item = New Global.System.Data.DataRelation("VAT_Item", New Global.System.Data.DataColumn() {Me.tableVAT.VAT_IdColumn}, New Global.System.Data.DataColumn() {Me.table_Item.VAT_IdColumn}, False)
        Me.relationVAT_Item.Nested = true
        Me.Relations.Add(Me.relationVAT_Item)
        Me.relationItem_TaxedAmount = New Global.System.Data.DataRelation("Item_TaxedAmount", New Global.System.Data.DataColumn() {Me.table_Item.Item_IdColumn}, New Global.System.Data.DataColumn() {Me.tableTaxedAmount.Item_IdColumn}, False)
        Me.relationItem_TaxedAmount.Nested = true
        Me.Relations.Add(Me.relationItem_TaxedAmount)
        Me.relationItem_Amount = New Global.System.Data.DataRelation("Item_Amount", New Global.System.Data.DataColumn() {Me.table_Item.Item_IdColumn}, New Global.System.Data.DataColumn() {Me.tableAmount.Item_IdColumn}, False)
        Me.relationItem_Amount.Nested = true
        Me.Relations.Add(Me.relationItem_Amount)
        Me.relationPaymentMethod_BeneficiaryAccount = New Global.System.Data.DataRelation("PaymentMethod_BeneficiaryAccount", New Global.System.Data.DataColumn() {Me.tablePaymentMethod.PaymentMethod_IdColumn}, New Global.System.Data.DataColumn() {Me.tableBeneficiaryAccount.PaymentMethod_IdColumn}, False)
        Me.relationPaymentMethod_BeneficiaryAccount.Nested = true
        Me.Relations.Add(Me.relationPaymentMethod_BeneficiaryAccount)
        Me.relationCustom_Description = New Global.System.Data.DataRelation("Custom_Description", New Global.System.Data.DataColumn() {Me.tableCustom.Custom_IdColumn}, New Global.System.Data.DataColumn() {Me.tableDescription.Custom_IdColumn}, False)
        Me.relationCustom_Description.Nested = true
        Me.Relations.Add(Me.relationCustom_Description)
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Function ShouldSerializeAddress() As Boolean
        Return false
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Function ShouldSerializeInvoiceHeader() As Boolean
        Return false
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Function ShouldSerializeDelivery() As Boolean
        Return false
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Function ShouldSerializeBiller() As Boolean
        Return false
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Function ShouldSerializeRecipient() As Boolean
        Return false
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Function ShouldSerializeDetails() As Boolean
        Return false
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Function ShouldSerializeItemList() As Boolean
        Return false
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Function ShouldSerializeListLineItem() As Boolean
        Return false
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Function ShouldSerializeListElement() As Boolean
        Return false
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Function ShouldSerializeTax() As Boolean
        Return false
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Function ShouldSerializeVAT() As Boolean
        Return false
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Function ShouldSerialize_Item() As Boolean
        Return false
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Function ShouldSerializeTaxedAmount() As Boolean
        Return false
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Function ShouldSerializeAmount() As Boolean
        Return false
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Function ShouldSerializeTotalGrossAmount() As Boolean
        Return false
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Function ShouldSerializePaymentMethod() As Boolean
        Return false
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Function ShouldSerializeBeneficiaryAccount() As Boolean
        Return false
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Function ShouldSerializePaymentConditions() As Boolean
        Return false
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Function ShouldSerializePresentationDetails() As Boolean
        Return false
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Function ShouldSerializeCustom() As Boolean
        Return false
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Function ShouldSerializeDescription() As Boolean
        Return false
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Sub SchemaChanged(ByVal sender As Object, ByVal e As Global.System.ComponentModel.CollectionChangeEventArgs)
        If (e.Action = Global.System.ComponentModel.CollectionChangeAction.Remove) Then
            Me.InitVars
        End If
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Public Shared Function GetTypedDataSetSchema(ByVal xs As Global.System.Xml.Schema.XmlSchemaSet) As Global.System.Xml.Schema.XmlSchemaComplexType
        Dim ds As Invoice = New Invoice()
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
End Class
