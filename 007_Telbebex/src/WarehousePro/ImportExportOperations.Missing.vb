Imports System.Globalization
Imports Telbebex.Common
Imports Telbebex.Common.CommonModule
Imports Telbebex.Controls
Imports Telbebex.Nomenclatures
Imports Telbebex.Operations.ImportExportAuditor
Imports Dictionary = Telbebex.Resources.Dictionary

Namespace WarehousePro
Partial Public Class ImportExportOperations

#Region "Setup"

    ''' <summary>
    ''' The lists the form works with: the nomenclatures its boxes search, and the choices of the
    ''' auditor page (the registered firms, the kinds of site, the kinds of operation an auditor
    ''' file is imported as).
    ''' </summary>
    Private Sub LoadConfigurations()
        m_partners = New Partners(dbApplication, dbApplication, config)
        m_objects = New Objects(dbApplication, dbApplication, config)
        m_users = New Users(dbApplication, dbApplication, config)
        m_goods = New Goods(dbApplication, dbApplication, config)

        Dim firms As DataTable = dbApplication.ExecuteDataset("SELECT ID, Company FROM registration ORDER BY ID").Tables(0)
        cmbAuditorExportFirm.DisplayMember = "Company"
        cmbAuditorExportFirm.ValueMember = "ID"
        cmbAuditorExportFirm.DataSource = firms

        ' e_shop_type of the audit file: 1 an e-shop of the firm's own, 2 a shop on a platform.
        cmbAuditorExportTypeSite.DisplayMember = "Name"
        cmbAuditorExportTypeSite.ValueMember = "Value"
        cmbAuditorExportTypeSite.DataSource = ChoiceTable({"1", "Собствен електронен магазин"}, {"2", "Електронен магазин на платформа"})

        cmbAuditorImportTypeOperation.DisplayMember = "Name"
        cmbAuditorImportTypeOperation.ValueMember = "Value"
        cmbAuditorImportTypeOperation.DataSource = ChoiceTable({CInt(TOperType.Sale).ToString(), Dictionary.GetResource("strSaleOp")},
                                                               {CInt(TOperType.Order).ToString(), Dictionary.GetResource("strOrderOp")})
    End Sub

    Private Shared Function ChoiceTable(ByVal ParamArray choices()() As String) As DataTable
        Dim table As New DataTable("Choices")
        table.Columns.Add("Value", GetType(String))
        table.Columns.Add("Name", GetType(String))
        For Each choice As String() In choices
            table.Rows.Add(choice(0), choice(1))
        Next
        Return table
    End Function

    ''' <summary>The names of the objects, partners and users, offered as the boxes of the auditor page are typed in.</summary>
    Private Sub InitAutoComplete()
        SetAutoComplete(tbAuditorExportObject, m_objects)
        SetAutoComplete(tbAuditorImportObject, m_objects)
        SetAutoComplete(tbAuditorImportPartner, m_partners)
        SetAutoComplete(tbAuditorImportOperator, m_users)
    End Sub

    Private Shared Sub SetAutoComplete(ByVal box As MITextBox, ByVal nomenclature As Nomenclature)
        nomenclature.Load()
        box.AutoCompleteCustomSource = nomenclature.AutoCompleteSource
        box.AutoCompleteSource = AutoCompleteSource.CustomSource
        box.AutoCompleteMode = AutoCompleteMode.SuggestAppend
    End Sub

    ''' <summary>
    ''' Worker threads do not take the application's culture, so resources and dates would follow
    ''' the system's; this gives the worker the program's.
    ''' </summary>
    Private Sub SetWorkerCulture()
        Threading.Thread.CurrentThread.CurrentUICulture = SetUICulture(GetCultureName(config.Language, False))
        Threading.Thread.CurrentThread.CurrentCulture = SetCultureBG()
    End Sub

    ''' <summary>The number of the signed-in user (users.Code), by which Melsatix knows who asks.</summary>
    Private ReadOnly Property UserNumber As String
        Get
            Return CStr(dbApplication.ExecuteScalar("SELECT Code FROM users WHERE ID = ?", config.ActiveUserID))
        End Get
    End Property

#End Region

#Region "Export ranges"

    ''' <summary>
    ''' A line of the export's description (what the file holds), with who made it and when; the
    ''' import shows it before the file is read in.
    ''' </summary>
    Private Sub AddRowToDescription(ByVal operationRange As String)
        dtDescription.Rows.Add(operationRange, m_UserName, Now.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture),
                               Now.ToString("HH:mm:ss", CultureInfo.InvariantCulture))
    End Sub

    ''' <summary>The operation type whose range a From/To box gives.</summary>
    Private Function GetOperType(ByVal box As MITextBox) As TOperType
        If box Is tbSaleFrom OrElse box Is tbSaleTo OrElse box Is tbSaleInvoiceFrom OrElse box Is tbSaleInvoiceTo Then Return TOperType.Sale
        If box Is tbDeliveryFrom OrElse box Is tbDeliveryTo OrElse box Is tbDeliveryInvoiceFrom OrElse box Is tbDeliveryInvoiceTo Then Return TOperType.Delivery
        If box Is tbTransferFrom OrElse box Is tbTransferTo Then Return TOperType.Transfer
        If box Is tbWasteFrom OrElse box Is tbWasteTo Then Return TOperType.Waste
        If box Is tbWriteOutFrom OrElse box Is tbWriteOutTo Then Return TOperType.WriteOut
        If box Is tbOfferFrom OrElse box Is tbOfferTo Then Return TOperType.Offer
        If box Is tbRequestFrom OrElse box Is tbRequestTo Then Return TOperType.Request
        If box Is tbProformFrom OrElse box Is tbProformTo Then Return TOperType.ProformaInvoice
        If box Is tbRefundFrom OrElse box Is tbRefundTo Then Return TOperType.Refund
        If box Is tbDebitNoteFrom OrElse box Is tbDebitNoteTo Then Return TOperType.DebitNote
        If box Is tbCreditNoteFrom OrElse box Is tbCreditNoteTo Then Return TOperType.CreditNote
        Return TOperType.None
    End Function

    ''' <summary>The name of the kind of document a From/To box gives, as its row on the page shows it.</summary>
    Private Function GetOperationResource(ByVal box As MITextBox) As String
        Dim label As Control
        If box Is tbSaleInvoiceFrom OrElse box Is tbSaleInvoiceTo Then
            label = lblSaleInvoice
        ElseIf box Is tbDeliveryInvoiceFrom OrElse box Is tbDeliveryInvoiceTo Then
            label = lblDeliveryInvoice
        ElseIf box Is tbCashBookFrom OrElse box Is tbCashBookTo Then
            label = lblCashBook
        Else
            Select Case GetOperType(box)
                Case TOperType.Sale : label = lblSale
                Case TOperType.Delivery : label = lblDelivery
                Case TOperType.Transfer : label = lblTransfer
                Case TOperType.Waste : label = lblWaste
                Case TOperType.WriteOut : label = lblWriteOut
                Case TOperType.Offer : label = lblOffer
                Case TOperType.Request : label = lblRequest
                Case TOperType.ProformaInvoice : label = lblProform
                Case TOperType.Refund : label = lblRefundFrom
                Case TOperType.DebitNote : label = lblDebitNote
                Case TOperType.CreditNote : label = lblCreditNote
                Case Else : Return String.Empty
            End Select
        End If
        Return label.Text.Replace("&", String.Empty).TrimEnd(":"c, " "c)
    End Function

    Private ReadOnly m_documentsParameters As New List(Of Object)

    ''' <summary>
    ''' The condition of one kind of tax document for the invoices export, as GenerateWHEREClause
    ''' gives the operations': by invoice date (the boxes in date mode) or by invoice number, one
    ''' parenthesised condition followed by " OR ". A pair left empty adds nothing. The dates and
    ''' numbers stand in it as `?`, their values added in order to m_documentsParameters.
    ''' </summary>
    Private Function GenerateDocumentsWHERE(ByVal tbFrom As MITextBox, ByVal tbTo As MITextBox) As String
        Dim operType As Integer = CInt(GetOperType(tbTo))
        Dim firstParameter As Integer = m_documentsParameters.Count
        Dim where As String
        If GetOperType(tbTo) = TOperType.Sale Then
            where = "(documents.OperType IN (" & CInt(TOperType.Sale) & "," & CInt(TOperType.ConsignationAccounting) & ")"
        ElseIf GetOperType(tbTo) = TOperType.Delivery Then
            where = "(documents.OperType IN (" & CInt(TOperType.Delivery) & "," & CInt(TOperType.ReceiveConsignationAccounting) & ")"
        Else
            where = "(documents.OperType = ?"
        End If
        Dim description As String = GetOperationResource(tbTo) & " " & Dictionary.GetResource("strFrom") & " "

        If tbFrom.BrowseButton AndAlso tbTo.BrowseButton Then
            Dim hasFrom As Boolean = IsDate(tbFrom.Tag) AndAlso CDate(tbFrom.Tag) > Date.MinValue
            Dim hasTo As Boolean = IsDate(tbTo.Tag) AndAlso CDate(tbTo.Tag) > Date.MinValue
            If Not hasFrom AndAlso Not hasTo Then Return String.Empty
            If hasFrom Then where &= " AND documents.InvoiceDate >= ?" : m_documentsParameters.Add(CDate(tbFrom.Tag).Date)
            If hasTo Then where &= " AND documents.InvoiceDate < ?" : m_documentsParameters.Add(CDate(tbTo.Tag).Date.AddDays(1))
            AddRowToDescription(description & Dictionary.GetResource("strHeaderTextDate") & " " & tbFrom.Text & Dictionary.GetResource("strRangeTo") & tbTo.Text)
        Else
            Dim numberFrom, numberTo As Integer
            Dim hasFrom As Boolean = Integer.TryParse(tbFrom.Text, numberFrom) AndAlso numberFrom > 0
            Dim hasTo As Boolean = Integer.TryParse(tbTo.Text, numberTo) AndAlso numberTo > 0
            If Not hasFrom AndAlso Not hasTo Then Return String.Empty
            ' Invoice numbers are text; they are compared as numbers.
            If hasFrom Then where &= " AND CAST(documents.InvoiceNumber AS bigint) >= ?" : m_documentsParameters.Add(numberFrom)
            If hasTo Then where &= " AND CAST(documents.InvoiceNumber AS bigint) <= ?" : m_documentsParameters.Add(numberTo)
            AddRowToDescription(description & Dictionary.GetResource("strDocNum") & tbFrom.Text.Trim() & Dictionary.GetResource("strRangeTo") & tbTo.Text.Trim())
        End If
        ' The document type's value stands before the dates or numbers that follow it.
        If where.StartsWith("(documents.OperType = ?") Then m_documentsParameters.Insert(firstParameter, operType)
        Return where & ") OR "
    End Function

#End Region

#Region "Cash book"

    ''' <summary>
    ''' The table "cashbook" of the export: the cash book entries in the dates of the cash book
    ''' boxes, with the code and name of their object, so that the import finds the object again.
    ''' Without dates the table stays empty.
    ''' </summary>
    Private Sub GenerateCashBookTable()
        Dim sql As String = "SELECT cashbook.ID AS cashbook_ID, cashbook.[Date] AS cashbook_Date, cashbook.[Desc] AS cashbook_Desc, " &
            "cashbook.OperType AS cashbook_OperType, cashbook.Sign AS cashbook_Sign, cashbook.Profit AS cashbook_Profit, " &
            "cashbook.ObjectID AS cashbook_ObjectID, cashbook.UserID AS cashbook_UserID, cashbook.UserRealTime AS cashbook_UserRealTime, " &
            "objects.Code AS objects_Code, objects.Name AS objects_Name, objects.Name2 AS objects_Name2 " &
            "FROM cashbook LEFT JOIN objects ON cashbook.ObjectID = objects.ID "
        Dim parameters As New List(Of Object)
        Dim hasFrom As Boolean = IsDate(tbCashBookFrom.Tag) AndAlso CDate(tbCashBookFrom.Tag) > Date.MinValue
        Dim hasTo As Boolean = IsDate(tbCashBookTo.Tag) AndAlso CDate(tbCashBookTo.Tag) > Date.MinValue
        If hasFrom OrElse hasTo Then
            sql &= "WHERE 1 = 1"
            If hasFrom Then
                sql &= " AND cashbook.[Date] >= ?"
                parameters.Add(CDate(tbCashBookFrom.Tag).Date)
            End If
            If hasTo Then
                sql &= " AND cashbook.[Date] < ?"
                parameters.Add(CDate(tbCashBookTo.Tag).Date.AddDays(1))
            End If
            AddRowToDescription(GetOperationResource(tbCashBookTo) & " " & Dictionary.GetResource("strFrom") & " " & Dictionary.GetResource("strHeaderTextDate") &
                                " " & tbCashBookFrom.Text & Dictionary.GetResource("strRangeTo") & tbCashBookTo.Text)
        Else
            sql &= "WHERE 1 = 0"
        End If
        dsImportExport.Merge(dbApplication.ExecuteDataset(sql & " ORDER BY cashbook.[Date], cashbook.ID", "cashbook", parameters.ToArray()))
        If Not dsImportExport.Tables.Contains("cashbook") Then dsImportExport.Tables.Add("cashbook")
    End Sub

    ''' <summary>
    ''' Writes the cash book entries of the file, each under the object of this database with the
    ''' same code (or name); an object that is not here is created. The entries are by the user who
    ''' imports.
    ''' </summary>
    Private Sub ImportCashBookData()
        If Not dsImportExport.Tables.Contains("cashbook") Then Return
        For Each row As DataRow In dsImportExport.Tables("cashbook").Rows
            Dim oldObjectID As Integer = CInt(row("cashbook_ObjectID"))
            If Not htObjectsInCashBook.ContainsKey(oldObjectID) Then
                htObjectsInCashBook(oldObjectID) = FindOrAddObject(row)
            End If
            dbApplication.ExecuteNonQuery("INSERT INTO cashbook ([Date], [Desc], OperType, Sign, Profit, ObjectID, UserID, UserRealTime) " &
                                          "VALUES (?, ?, ?, ?, ?, ?, ?, ?)",
                                          row("cashbook_Date"), row("cashbook_Desc"), row("cashbook_OperType"), row("cashbook_Sign"),
                                          row("cashbook_Profit"), htObjectsInCashBook(oldObjectID), config.ActiveUserID, Now)
        Next
    End Sub

#End Region

#Region "Nomenclatures of the imported operations"

    ' Each row of an export carries, beside the operation, the goods, object, partner, user,
    ' currency and lot it names (goods_*, objects_*, ...), their IDs as the exporting database has
    ' them. These give each such entry its ID here: the entry with the same code (or name), or a
    ' new one made from the row. The row's operation then takes the IDs of this database.

    Private Function RelatedTable(ByVal isInvoice As Boolean) As DataTable
        Return If(isInvoice, dsInvoices, dsImportExport).Tables("OperationsRelated")
    End Function

    Private Sub ProcessGoods(ByVal row As DataRow, ByVal isInvoice As Boolean)
        Dim oldID As Integer = CInt(row("goods_ID"))
        If Not htGoods.ContainsKey(oldID) Then
            Dim id As Object = FindID("goods", "Code", row("goods_Code"), "Name", row("goods_Name"))
            If id Is Nothing Then
                Dim taxGroup As Object = dbApplication.ExecuteScalar("SELECT ID FROM vatgroups WHERE ID = ?", row("goods_TaxGroup"))
                dbApplication.ExecuteNonQuery("INSERT INTO goods (Code, Name, Name2, BarCode1, BarCode2, BarCode3, Catalog1, Catalog2, Catalog3, " &
                    "Measure1, Measure2, Ratio, PriceIn, PriceOut1, PriceOut2, PriceOut3, PriceOut4, PriceOut5, PriceOut6, PriceOut7, PriceOut8, " &
                    "PriceOut9, PriceOut10, MinQtty, NormalQtty, Description, Type, IsRecipe, TaxGroup, IsVeryUsed, GroupID, Deleted) " &
                    "VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)",
                    row("goods_Code"), row("goods_Name"), row("goods_Name2"), row("goods_BarCode1"), row("goods_BarCode2"), row("goods_BarCode3"),
                    row("goods_Catalog1"), row("goods_Catalog2"), row("goods_Catalog3"), row("goods_Measure1"), row("goods_Measure2"), row("goods_Ratio"),
                    row("goods_PriceIn"), row("goods_PriceOut1"), row("goods_PriceOut2"), row("goods_PriceOut3"), row("goods_PriceOut4"),
                    row("goods_PriceOut5"), row("goods_PriceOut6"), row("goods_PriceOut7"), row("goods_PriceOut8"), row("goods_PriceOut9"),
                    row("goods_PriceOut10"), row("goods_MinQtty"), row("goods_NormalQtty"), row("goods_Description"), row("goods_Type"),
                    row("goods_IsRecipe"), If(taxGroup, 1), row("goods_IsVeryUsed"), -1, 0)
                id = dbApplication.Identity("goods")
                arrNonExistingGoodsIDs.Add(CInt(id))
            Else
                arrExistingGoodsIDs.Add(CInt(id))
            End If
            htGoods(oldID) = CInt(id)
        End If
        row("operations_GoodID") = htGoods(oldID)
        If Not isInvoice Then row("IsItemsUpdated") = True Else row("IsUpdated") = True
        EnsureStoreRow(row)
    End Sub

    Private Sub ProcessPartners(ByVal row As DataRow, ByVal isInvoice As Boolean)
        Dim oldID As Integer = CInt(row("partners_ID"))
        If Not htPartners.ContainsKey(oldID) Then
            Dim id As Object = FindID("partners", "Code", row("partners_Code"), "Company", row("partners_Company"))
            If id Is Nothing Then
                dbApplication.ExecuteNonQuery("INSERT INTO partners (Code, Company, Company2, MOL, MOL2, City, City2, Address, Address2, Phone, Phone2, " &
                    "Fax, eMail, TaxNo, Bulstat, BankName, BankCode, BankAcct, BankVATName, BankVATCode, BankVATAcct, PriceGroup, Discount, Type, " &
                    "IsVeryUsed, UserID, UserRealTime, GroupID, Deleted) " &
                    "VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)",
                    row("partners_Code"), row("partners_Company"), row("partners_Company2"), row("partners_MOL"), row("partners_MOL2"),
                    row("partners_City"), row("partners_City2"), row("partners_Address"), row("partners_Address2"), row("partners_Phone"),
                    row("partners_Phone2"), row("partners_Fax"), row("partners_eMail"), row("partners_TaxNo"), row("partners_Bulstat"),
                    row("partners_BankName"), row("partners_BankCode"), row("partners_BankAcct"), row("partners_BankVATName"),
                    row("partners_BankVATCode"), row("partners_BankVATAcct"), row("partners_PriceGroup"), row("partners_Discount"),
                    row("partners_Type"), row("partners_IsVeryUsed"), config.ActiveUserID, Now, -1, 0)
                id = dbApplication.Identity("partners")
                arrNonExistingPartnersIDs.Add(CInt(id))
            End If
            htPartners(oldID) = CInt(id)
        End If
        row("operations_PartnerID") = htPartners(oldID)
        If Not isInvoice Then row("IsPartnersUpdated") = True
    End Sub

    Private Sub ProcessObjects(ByVal row As DataRow, ByVal isInvoice As Boolean)
        Dim oldID As Integer = CInt(row("objects_ID"))
        If Not htObjects.ContainsKey(oldID) Then
            htObjects(oldID) = FindOrAddObject(row)
        End If
        row("operations_ObjectID") = htObjects(oldID)
        If Not isInvoice Then row("IsObjectsUpdated") = True
        EnsureStoreRow(row)
    End Sub

    ''' <summary>The object (location) with the code or name of the row's objects_ columns; one is made when none is here.</summary>
    Private Function FindOrAddObject(ByVal row As DataRow) As Integer
        Dim id As Object = FindID("objects", "Code", row("objects_Code"), "Name", row("objects_Name"))
        If id Is Nothing Then
            Dim priceGroup As Object = If(row.Table.Columns.Contains("objects_PriceGroup"), row("objects_PriceGroup"), 0)
            dbApplication.ExecuteNonQuery("INSERT INTO objects (Code, Name, Name2, PriceGroup, GroupID, IsVeryUsed, Deleted) VALUES (?, ?, ?, ?, ?, ?, ?)",
                                          row("objects_Code"), row("objects_Name"), row("objects_Name2"), priceGroup, -1, 0, 0)
            id = dbApplication.Identity("objects")
            arrNonExistingObjectsIDs.Add(CInt(id))
        End If
        Return CInt(id)
    End Function

    Private Sub ProcessUsers(ByVal row As DataRow, ByVal isInvoice As Boolean)
        Dim oldID As Integer = CInt(row("users_ID"))
        If Not htUsers.ContainsKey(oldID) Then
            Dim id As Object = FindID("users", "Code", row("users_Code"), "Name", row("users_Name"))
            If id Is Nothing Then
                ' The operator comes without a password and at the lowest level.
                dbApplication.ExecuteNonQuery("INSERT INTO users (Code, Name, Name2, Password, UserLevel, GroupID, IsVeryUsed, Deleted) VALUES (?, ?, ?, ?, ?, ?, ?, ?)",
                                              row("users_Code"), row("users_Name"), row("users_Name2"), String.Empty, 0, -1, 0, 0)
                id = dbApplication.Identity("users")
                arrNonExistingUsersIDs.Add(CInt(id))
            End If
            htUsers(oldID) = CInt(id)
        End If
        row("operations_OperatorID") = htUsers(oldID)
        ' The operations are entered here by the user who imports them.
        row("operations_UserID") = config.ActiveUserID
    End Sub

    Private Sub ProcessCurrencies(ByVal row As DataRow, ByVal isInvoice As Boolean)
        Dim oldID As Integer = CInt(row("currencies_ID"))
        If Not htCurrencies.ContainsKey(oldID) Then
            Dim id As Object = FindID("currencies", "Currency", row("currencies_Currency"), Nothing, Nothing)
            If id Is Nothing Then
                dbApplication.ExecuteNonQuery("INSERT INTO currencies (Currency, Description, ExchangeRate, Deleted) VALUES (?, ?, ?, ?)",
                                              row("currencies_Currency"), row("currencies_Description"), row("currencies_ExchangeRate"), 0)
                id = dbApplication.Identity("currencies")
            End If
            htCurrencies(oldID) = CInt(id)
        End If
        row("operations_CurrencyID") = htCurrencies(oldID)
    End Sub

    Private Sub ProcessLots(ByVal row As DataRow, ByVal isInvoice As Boolean)
        Dim oldID As Integer = CInt(row("lots_ID"))
        If Not htLots.ContainsKey(oldID) Then
            Dim id As Object
            If oldID = 1 Then
                ' Lot 1 is the "no lot" of every database.
                id = 1
            Else
                id = dbApplication.ExecuteScalar("SELECT MIN(ID) FROM lots WHERE SerialNo = ? AND Location = ?",
                                                 AvoidNullText(row("lots_SerialNo").ToString()).Trim(), AvoidNullText(row("lots_Location").ToString()).Trim())
                If IsDBNull(id) OrElse id Is Nothing Then
                    dbApplication.ExecuteNonQuery("INSERT INTO lots (SerialNo, EndDate, ProductionDate, Location) VALUES (?, ?, ?, ?)",
                                                  row("lots_SerialNo").ToString().Trim(), row("lots_EndDate"), row("lots_ProductionDate"), row("lots_Location").ToString().Trim())
                    id = dbApplication.Identity("lots")
                End If
            End If
            htLots(oldID) = CInt(id)
        End If
        row("operations_LotID") = htLots(oldID)
    End Sub

    ''' <summary>The ID here of an entry of the file that the import has mapped (a payment's partner or object); else the ID as it is.</summary>
    Private Shared Function MapID(ByVal map As Hashtable, ByVal oldID As Object) As Object
        If map IsNot Nothing AndAlso Not IsDBNull(oldID) AndAlso IsNumeric(oldID) AndAlso map.ContainsKey(CInt(oldID)) Then Return map(CInt(oldID))
        Return oldID
    End Function

    ''' <summary>
    ''' The ID of the row of the table whose first column equals the first value (when that is not
    ''' blank), else whose second column equals the second; Nothing when there is none.
    ''' </summary>
    Private Function FindID(ByVal table As String, ByVal column As String, ByVal value As Object,
                            ByVal otherColumn As String, ByVal otherValue As Object) As Object
        For Each pair As KeyValuePair(Of String, Object) In {New KeyValuePair(Of String, Object)(column, value),
                                                             New KeyValuePair(Of String, Object)(otherColumn, otherValue)}
            If pair.Key Is Nothing OrElse IsDBNull(pair.Value) OrElse pair.Value Is Nothing OrElse pair.Value.ToString().Trim() = String.Empty Then Continue For
            Dim id As Object = dbApplication.ExecuteScalar("SELECT MIN(ID) FROM " & table & " WHERE " & pair.Key & " = ? AND Deleted = 0", pair.Value.ToString().Trim())
            If Not IsDBNull(id) AndAlso id IsNot Nothing Then Return CInt(id)
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Without lots the quantities of a good are kept in one store row per object, which the import
    ''' changes; one is made (empty) when the good has none in the row's object.
    ''' </summary>
    Private Sub EnsureStoreRow(ByVal row As DataRow)
        If config.Lot Then Return
        Dim objectID As Integer = CInt(row("operations_ObjectID"))
        Dim goodID As Integer = CInt(row("operations_GoodID"))
        If CInt(dbApplication.ExecuteScalar("SELECT COUNT(*) FROM store WHERE ObjectID = ? AND GoodID = ?", objectID, goodID)) = 0 Then
            dbApplication.ExecuteNonQuery("INSERT INTO store (ObjectID, GoodID, Qtty, Price, Lot, LotID) VALUES (?, ?, ?, ?, ?, ?)",
                                          objectID, goodID, 0, row("goods_PriceIn"), " ", 1)
        End If
    End Sub

    ''' <summary>Writes to the application log the goods, partners, objects and users the import made.</summary>
    Private Sub LogNomenclatureData()
        LogNewEntries(m_goods, "strGoods", "goods", "Name", arrNonExistingGoodsIDs)
        LogNewEntries(m_partners, "strPartners", "partners", "Company", arrNonExistingPartnersIDs)
        LogNewEntries(m_objects, "strObjects", "objects", "Name", arrNonExistingObjectsIDs)
        LogNewEntries(m_users, "strUser", "users", "Name", arrNonExistingUsersIDs)
    End Sub

    Private Sub LogNewEntries(ByVal nomenclature As Nomenclature, ByVal titleKey As String, ByVal table As String,
                              ByVal nameColumn As String, ByVal ids As ArrayList)
        If nomenclature Is Nothing OrElse ids Is Nothing Then Return
        For Each id As Integer In ids
            Dim name As Object = dbApplication.ExecuteScalar("SELECT " & nameColumn & " FROM " & table & " WHERE ID = ?", id)
            nomenclature.LogNomenclatureData(Dictionary.GetResource(titleKey), TNomenclatureActionSource.Add, "A", id,
                                             If(IsDBNull(name) OrElse name Is Nothing, String.Empty, CStr(name)), New Object() {})
        Next
    End Sub

#End Region

#Region "Auditor file"

    ''' <summary>A date that can be used for the audit export: one was chosen (not the empty date).</summary>
    Private Function ValidateDates(ByVal theDate As Date) As Boolean
        If theDate = Date.MinValue Then
            MIMessageBox.Show(Dictionary.GetResource("strNotValidDate"), Dictionary.GetResource("strWarning"),
                              MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Exclamation)
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' The import of an auditor file needs the partner, the object and the operator it is written
    ''' under, each one of this database, and the kind of operation; the first missing one is
    ''' named and gets the focus.
    ''' </summary>
    Private Function ValidationFields() As Boolean
        Dim checks As New List(Of Tuple(Of MITextBox, Nomenclature, Control)) From {
            Tuple.Create(tbAuditorImportPartner, CType(m_partners, Nomenclature), CType(lblAuditorImportPartner, Control)),
            Tuple.Create(tbAuditorImportObject, CType(m_objects, Nomenclature), CType(lblAuditorImportObject, Control)),
            Tuple.Create(tbAuditorImportOperator, CType(m_users, Nomenclature), CType(lblAuditorImportOperator, Control))}
        For Each check In checks
            If check.Item2.Find(check.Item1.Text.Trim(), True) = INomenclature.SearchResultsType.NoResults Then
                MIMessageBox.Show(check.Item3.Text & ": " & Dictionary.GetResource("strNoResults"), Dictionary.GetResource("strWarning"),
                                  MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Exclamation)
                check.Item1.Focus()
                Return False
            End If
        Next
        If cmbAuditorImportTypeOperation.SelectedValue Is Nothing Then
            cmbAuditorImportTypeOperation.Focus()
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Writes the orders of an auditor file as documents of the chosen kind (sale or order) under
    ''' the chosen partner, object and operator: a line for each article (the good of that name;
    ''' one is made when none is here), the order's payment (a sale also takes the goods out of the
    ''' store). It opens a transaction and commits it when all is written; on an error it returns
    ''' False with the transaction open, for the caller to roll back.
    ''' </summary>
    Private Function OperationImport(ByVal importModel As ExportAuditorModel) As Boolean
        Dim operType As Integer = CInt(cmbAuditorImportTypeOperation.SelectedValue)
        Dim sign As Integer = If(operType = TOperType.Sale, -1, 0)
        m_partners.Find(tbAuditorImportPartner.Text.Trim(), True)
        m_objects.Find(tbAuditorImportObject.Text.Trim(), True)
        m_users.Find(tbAuditorImportOperator.Text.Trim(), True)
        Dim partnerID As Integer = m_partners.Partner.ID
        Dim objectID As Integer = m_objects.Object.ID
        Dim operatorID As Integer = m_users.User.ID
        Dim invariant As CultureInfo = CultureInfo.InvariantCulture

        dbApplication.BeginTransaction()
        Try
            For Each order As OrderFields In importModel.Order
                Dim acct As Object = dbApplication.ExecuteScalar("SELECT MAX(Acct) + 1 FROM operations WHERE OperType = ?", operType)
                Dim docNumber As Integer = If(IsDBNull(acct) OrElse acct Is Nothing, 1, CInt(acct))
                Dim docDate As Date = Date.ParseExact(order.OrderDate, "yyyy-MM-dd", invariant)
                Dim total As Double = 0
                For Each art As ArtFields In order.Articles
                    Dim qtty As Double = Double.Parse(art.Quantity, NumberStyles.Any, invariant)
                    Dim net As Double = Double.Parse(art.PriceNoDiscountNoVat, NumberStyles.Any, invariant)
                    Dim vat As Double = If(qtty = 0, 0, Double.Parse(art.TotalVat, NumberStyles.Any, invariant) / qtty)
                    Dim priceOut As Double = If(config.VATPrice, net + vat, net)
                    Dim goodID As Integer = FindOrAddAuditorGood(art, priceOut)
                    dbApplication.ExecuteNonQuery("INSERT INTO operations (OperType, Acct, GoodID, PartnerID, ObjectID, OperatorID, Qtty, Sign, PriceIn, PriceOut, " &
                                                  "VATIn, VATOut, Discount, CurrencyID, CurrencyRate, [Date], Lot, LotID, [Note], SrcDocID, UserID, UserRealTime) " &
                                                  "VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)",
                                                  operType, docNumber, goodID, partnerID, objectID, operatorID, qtty, sign,
                                                  dbApplication.ExecuteScalar("SELECT PriceIn FROM goods WHERE ID = ?", goodID), priceOut,
                                                  0, vat, 0, 1, 1, docDate, " ", 1, order.OrderNumber, 0, config.ActiveUserID, Now)
                    If sign <> 0 Then
                        If config.Lot Then
                            UpdateQttyInStore(objectID, goodID, sign * qtty, " ", 0, 1)
                        Else
                            dbApplication.ExecuteNonQuery("UPDATE store SET Qtty = Qtty + (?) WHERE ObjectID = ? AND GoodID = ?", sign * qtty, objectID, goodID)
                        End If
                    End If
                    total += qtty * (net + vat)
                Next

                ' The file's payment codes (1 periodic, 2 credit card, 3 single, other) back to the
                ' payment methods the export took them from (2, 3, 1, 4).
                Dim method As Integer
                Select Case order.PaymentType
                    Case 3 : method = 1
                    Case 1 : method = 2
                    Case 2 : method = 3
                    Case Else : method = 4
                End Select
                Dim paymentType As Object = dbApplication.ExecuteScalar("SELECT MIN(ID) FROM paymenttypes WHERE PaymentMethod = ?", method)
                InsertDuePayment(docNumber, operType, partnerID, objectID, docDate, total)
                dbApplication.ExecuteNonQuery("INSERT INTO payments (Acct, OperType, PartnerID, Qtty, Mode, Sign, [Date], UserID, ObjectID, Type, TransactionNumber, EndDate, UserRealTime) " &
                                              "VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)",
                                              docNumber, operType, partnerID, MIRound(total, 2), 1, GetPaymentSign(CType(operType, TOperType)), docDate,
                                              config.ActiveUserID, objectID, If(IsDBNull(paymentType) OrElse paymentType Is Nothing, 1, paymentType),
                                              If(order.TransactionNumber, String.Empty), docDate, Now)
            Next
            dbApplication.CommitTransaction()
            Return True
        Catch ex As Exception
            WriteError(ex, "ImportExportOperations.OperationImport")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The amount due of an imported document, as the program saves its own (Operations.InitPayment, Payments.AddRecord):
    ''' a row of Mode -1 and type 1 for the document's total, due after the partner's payment days, beside what is paid.
    ''' </summary>
    Private Sub InsertDuePayment(ByVal acct As Object, ByVal operType As Integer, ByVal partnerID As Integer, ByVal objectID As Integer, ByVal docDate As Date, ByVal total As Double)
        Dim days As Object = dbApplication.ExecuteScalar("SELECT PaymentDays FROM partners WHERE ID = ?", partnerID)
        dbApplication.ExecuteNonQuery("INSERT INTO payments (Acct, OperType, PartnerID, Qtty, Mode, Sign, [Date], UserID, ObjectID, Type, TransactionNumber, EndDate, UserRealTime) " &
                                      "VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)",
                                      acct, operType, partnerID, MIRound(total, 2), -1, GetPaymentSign(CType(operType, TOperType)), docDate, config.ActiveUserID,
                                      objectID, 1, " ", docDate.AddDays(If(IsDBNull(days) OrElse days Is Nothing, 0, CInt(days))), Now)
    End Sub

    ''' <summary>The good an article names (by its second name, as the export writes it, or its name); a new one at the article's VAT rate otherwise.</summary>
    Private Function FindOrAddAuditorGood(ByVal art As ArtFields, ByVal priceOut As Double) As Integer
        Dim id As Object = FindID("goods", "Name2", art.Name, "Name", art.Name)
        If id IsNot Nothing Then Return CInt(id)
        Dim rate As Double = Double.Parse(art.VatRate, NumberStyles.Any, CultureInfo.InvariantCulture)
        Dim taxGroup As Object = dbApplication.ExecuteScalar("SELECT MIN(ID) FROM vatgroups WHERE VATValue = ?", rate)
        dbApplication.ExecuteNonQuery("INSERT INTO goods (Code, Name, Name2, PriceOut2, TaxGroup, GroupID) VALUES (?, ?, ?, ?, ?, ?)",
                                      String.Empty, art.Name, art.Name, priceOut, If(IsDBNull(taxGroup) OrElse taxGroup Is Nothing, 1, taxGroup), -1)
        Dim goodID As Integer = dbApplication.Identity("goods")
        dbApplication.ExecuteNonQuery("INSERT INTO store (ObjectID, GoodID, Qtty, Price, Lot, LotID) SELECT ID, ?, 0, 0, ' ', 1 FROM objects", goodID)
        Return goodID
    End Function

#End Region

End Class
End Namespace
