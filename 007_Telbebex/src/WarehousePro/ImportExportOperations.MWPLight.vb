Imports System.ComponentModel
Imports System.IO
Imports Telbebex.Common.CommonModule
Imports Telbebex.Controls
Imports Dictionary = Telbebex.Resources.Dictionary

Namespace WarehousePro
Partial Public Class ImportExportOperations

    ' The exchange with MWP Light, the small warehouse program of a shop or a mobile device. Both
    ' ways go through DataSet XML files in the exchange folder (pathToDBFile, the application data
    ' folder or, with "copy from removable", the removable disk):
    ' - Transfer.exp, written here: the goods (with their quantity in each object), partners,
    '   objects, users and payment types MWP Light works with;
    ' - Transfer_<device>.imp, written by MWP Light: its documents, table "operations" (OperType,
    '   Acct, GoodID, PartnerID, ObjectID, OperatorID, Qtty, PriceIn, PriceOut, VATOut, Discount,
    '   Date, Note) and their payments, table "payments" (OperType, Acct, Qtty, Type, Date). A good
    '   or partner made on the device stands as "NewItem:<name>" or "NewPartner:<name>" in place
    '   of its ID. An imported file is renamed to .imported, so it is not read twice.

    Private Const importedFileExtension As String = ".imported"

    Private Sub SetExchangeFolder()
        pathToDBFile = GetApplicationDataPath()
        If chbCopyFromRemovable.Checked Then
            For Each drive As String In GetRemovableDrives()
                pathToDBFile = drive & IO.Path.DirectorySeparatorChar
            Next
        End If
    End Sub

    ''' <summary>Starts the exchange worker: "import" reads the .imp files, "export" writes Transfer.exp.</summary>
    Private Sub InitAndStartBackgroundWorkerWHPL(ByVal direction As String)
        SetExchangeFolder()
        bgwExchangeDataWHPL = New BackgroundWorker With {.WorkerReportsProgress = True}
        btnOKtbpMWPLightExchange1.Enabled = False
        btnImportFromMWPLight.Enabled = False
        btnCancel.Enabled = False
        bgwExchangeDataWHPL.RunWorkerAsync(direction)
    End Sub

    Private Sub bgwExchangeDataWHPL_DoWork(ByVal sender As Object, ByVal e As DoWorkEventArgs) Handles bgwExchangeDataWHPL.DoWork
        SetWorkerCulture()
        e.Result = e.Argument
        If CStr(e.Argument) = "export" Then
            ExportAllDataWHPL()
        Else
            ImportAllDataWHPL()
        End If
    End Sub

    Private Sub bgwExchangeDataWHPL_ProgressChanged(ByVal sender As Object, ByVal e As ProgressChangedEventArgs) Handles bgwExchangeDataWHPL.ProgressChanged
        lblProgressStatus.Text = statusMessage
        Telbebex.Common.Delegates.SetMDIPercent.Invoke(e.ProgressPercentage)
    End Sub

    Private Sub bgwExchangeDataWHPL_RunWorkerCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs) Handles bgwExchangeDataWHPL.RunWorkerCompleted
        lblProgressStatus.Text = String.Empty
        Telbebex.Common.Delegates.SetMDIPercent.Invoke(-1)
        If e.Error IsNot Nothing Then
            ErrorReport.ShowError(e.Error, "ImportExportOperations.ExchangeDataWHPL", Dictionary.GetResource("strExchangeDataError"))
        ElseIf CStr(e.Result) = "export" Then
            MIMessageBox.Show(Dictionary.GetResource("strExchangeWithMWPLightSuccessful"), Me.Text,
                              MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Information)
        Else
            MIMessageBox.Show(Dictionary.GetResource("strImportFromMWPLightSuccessful") & " " & pathToDBFile, Me.Text,
                              MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Information)
        End If
        btnOKtbpMWPLightExchange1.Enabled = True
        btnImportFromMWPLight.Enabled = True
        btnCancel.Enabled = True
    End Sub

    Private Sub ReportWHPL(ByVal message As String, ByVal percent As Integer)
        statusMessage = message
        If bgwExchangeDataWHPL IsNot Nothing AndAlso bgwExchangeDataWHPL.IsBusy Then bgwExchangeDataWHPL.ReportProgress(Math.Max(0, Math.Min(100, percent)))
    End Sub

    ''' <summary>Writes Transfer.exp, the lists MWP Light works with.</summary>
    Private Sub ExportAllDataWHPL()
        If pathToDBFile Is Nothing Then SetExchangeFolder()
        Dim data As New DataSet("MWPLight")
        Dim queries As New List(Of KeyValuePair(Of String, String)) From {
            New KeyValuePair(Of String, String)("goods", "SELECT g.ID, g.Code, g.Name, g.BarCode1, g.Measure1, g.PriceIn, g.PriceOut2, g.TaxGroup, vg.VATValue, g.Type " &
                                                         "FROM goods g LEFT JOIN vatgroups vg ON g.TaxGroup = vg.ID WHERE g.Deleted = 0 ORDER BY g.ID"),
            New KeyValuePair(Of String, String)("store", "SELECT ObjectID, GoodID, SUM(Qtty) AS Qtty FROM store GROUP BY ObjectID, GoodID"),
            New KeyValuePair(Of String, String)("partners", "SELECT ID, Code, Company, MOL, City, Address, Bulstat, TaxNo, PriceGroup, Discount FROM partners WHERE Deleted = 0 ORDER BY ID"),
            New KeyValuePair(Of String, String)("objects", "SELECT ID, Code, Name, PriceGroup FROM objects WHERE Deleted = 0 ORDER BY ID"),
            New KeyValuePair(Of String, String)("users", "SELECT ID, Code, Name, UserLevel FROM users WHERE Deleted = 0 ORDER BY ID"),
            New KeyValuePair(Of String, String)("paymenttypes", "SELECT ID, Name, PaymentMethod FROM paymenttypes ORDER BY ID")}
        For i As Integer = 0 To queries.Count - 1
            currentTableName = queries(i).Key
            ReportWHPL(Dictionary.GetResource("strExport") & " " & currentTableName, CInt(100 * i / queries.Count))
            data.Merge(dbApplication.ExecuteDataset(queries(i).Value, currentTableName))
        Next
        data.WriteXml(Path.Combine(pathToDBFile, dbExportFileName), XmlWriteMode.WriteSchema)
        ReportWHPL(String.Empty, 100)
    End Sub

    ''' <summary>
    ''' Reads in every Transfer_*.imp of the exchange folder, each file in a transaction of its own:
    ''' each document takes the next number of its kind here, its goods leave (a sale) or enter (a
    ''' delivery) the store, its amount due and its payments follow it.
    ''' </summary>
    Private Sub ImportAllDataWHPL()
        If pathToDBFile Is Nothing Then SetExchangeFolder()
        ImportFiles = New ArrayList(Directory.GetFiles(pathToDBFile, dbImportFileName.Replace("%", "*")))
        ImportFiles.Sort()
        arrNonExistingGoodsIDs = New ArrayList
        arrNonExistingPartnersIDs = New ArrayList
        arrNonExistingObjectsIDs = New ArrayList
        arrNonExistingUsersIDs = New ArrayList
        For Each file As String In ImportFiles
            currentImportFile = file
            Dim data As New DataSet()
            data.ReadXml(file, XmlReadMode.Auto)
            If Not data.Tables.Contains("operations") Then Continue For
            Dim operationsTable As DataTable = data.Tables("operations")
            htDocNumbers = New Hashtable
            docsCount = operationsTable.DefaultView.ToTable(True, "OperType", "Acct").Rows.Count
            currentDocIndex = 0

            dbApplication.BeginTransaction()
            Try
                For Each row As DataRow In operationsTable.Select(String.Empty, "OperType, Acct")
                    Dim operType As Integer = CInt(row("OperType"))
                    Dim key As String = operType & "_" & row("Acct").ToString()
                    If Not htDocNumbers.ContainsKey(key) Then
                        Dim acct As Object = dbApplication.ExecuteScalar("SELECT MAX(Acct) + 1 FROM operations WHERE OperType = ?", operType)
                        htDocNumbers(key) = If(IsDBNull(acct) OrElse acct Is Nothing, 1, CInt(acct))
                        currentDocIndex += 1
                        ReportWHPL(Path.GetFileName(file), CInt(100 * currentDocIndex / Math.Max(docsCount, 1)))
                        ' Its amount due: a delivery at its purchase prices, other documents at their prices with VAT.
                        Dim due As Double = operationsTable.Select("OperType = " & operType & " AND Acct = " & CInt(row("Acct"))).Sum(
                            Function(line) CDbl(line("Qtty")) * If(operType = TOperType.Delivery, CDbl(Field(line, "PriceIn", 0)),
                                                                   CDbl(Field(line, "PriceOut", 0)) + If(config.VATPrice, 0, CDbl(Field(line, "VATOut", 0)))))
                        InsertDuePayment(htDocNumbers(key), operType, ResolveWHPLPartner(row("PartnerID")), CInt(row("ObjectID")), CDate(row("Date")).Date, due)
                    End If
                    Dim goodID As Integer = ResolveWHPLItem(row("GoodID"))
                    Dim partnerID As Integer = ResolveWHPLPartner(row("PartnerID"))
                    Dim objectID As Integer = CInt(row("ObjectID"))
                    Dim qtty As Double = CDbl(row("Qtty"))
                    Dim sign As Integer = GetWHPLSign(CType(operType, TOperType))
                    dbApplication.ExecuteNonQuery("INSERT INTO operations (OperType, Acct, GoodID, PartnerID, ObjectID, OperatorID, Qtty, Sign, PriceIn, PriceOut, " &
                                                  "VATIn, VATOut, Discount, CurrencyID, CurrencyRate, [Date], Lot, LotID, [Note], SrcDocID, UserID, UserRealTime) " &
                                                  "VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)",
                                                  operType, htDocNumbers(key), goodID, partnerID, objectID, Field(row, "OperatorID", config.ActiveUserID),
                                                  qtty, sign, Field(row, "PriceIn", 0), Field(row, "PriceOut", 0), 0, Field(row, "VATOut", 0),
                                                  Field(row, "Discount", 0), 1, 1, CDate(row("Date")).Date, " ", 1, Field(row, "Note", String.Empty),
                                                  0, config.ActiveUserID, Now)
                    If sign <> 0 Then
                        If config.Lot Then
                            UpdateQttyInStore(objectID, goodID, sign * qtty, " ", CDbl(Field(row, "PriceIn", 0)), 1)
                        Else
                            If CInt(dbApplication.ExecuteScalar("SELECT COUNT(*) FROM store WHERE ObjectID = ? AND GoodID = ?", objectID, goodID)) = 0 Then
                                dbApplication.ExecuteNonQuery("INSERT INTO store (ObjectID, GoodID, Qtty, Price, Lot, LotID) VALUES (?, ?, 0, ?, ' ', 1)",
                                                              objectID, goodID, Field(row, "PriceIn", 0))
                            End If
                            dbApplication.ExecuteNonQuery("UPDATE store SET Qtty = Qtty + (?) WHERE ObjectID = ? AND GoodID = ?", sign * qtty, objectID, goodID)
                        End If
                    End If
                Next

                If data.Tables.Contains("payments") Then
                    For Each payment As DataRow In data.Tables("payments").Rows
                        Dim key As String = payment("OperType").ToString() & "_" & payment("Acct").ToString()
                        If Not htDocNumbers.ContainsKey(key) Then Continue For
                        Dim document As DataRow = operationsTable.Select("OperType = " & CInt(payment("OperType")) & " AND Acct = " & CInt(payment("Acct")))(0)
                        dbApplication.ExecuteNonQuery("INSERT INTO payments (Acct, OperType, PartnerID, Qtty, Mode, Sign, [Date], UserID, ObjectID, Type, EndDate, UserRealTime) " &
                                                      "VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)",
                                                      htDocNumbers(key), CInt(payment("OperType")), ResolveWHPLPartner(document("PartnerID")), CDbl(payment("Qtty")), 1,
                                                      GetPaymentSign(CType(CInt(payment("OperType")), TOperType)), CDate(payment("Date")).Date, config.ActiveUserID,
                                                      CInt(document("ObjectID")), Field(payment, "Type", 1), CDate(payment("Date")).Date, Now)
                    Next
                End If
                dbApplication.CommitTransaction()
            Catch
                dbApplication.RollBackTransaction()
                Throw
            End Try
            data.Dispose()
            IO.File.Move(file, file & importedFileExtension)
        Next
        LogNomenclatureData()
        ReportWHPL(String.Empty, 100)
    End Sub

    ''' <summary>Goods leave the store with a sale, a waste or a write-off and enter it with a delivery or a refund.</summary>
    Private Shared Function GetWHPLSign(ByVal operType As TOperType) As Integer
        Select Case operType
            Case TOperType.Sale, TOperType.Waste, TOperType.WriteOut, TOperType.ConsignationAccounting
                Return -1
            Case TOperType.Delivery, TOperType.Refund, TOperType.ReceiveConsignationAccounting
                Return 1
            Case Else
                Return 0
        End Select
    End Function

    Private Shared Function Field(ByVal row As DataRow, ByVal column As String, ByVal defaultValue As Object) As Object
        If Not row.Table.Columns.Contains(column) OrElse IsDBNull(row(column)) Then Return defaultValue
        Return row(column)
    End Function

    ''' <summary>The ID of a good of the file: its number, or a good made on the device ("NewItem:name"), found by name or made here.</summary>
    Private Function ResolveWHPLItem(ByVal value As Object) As Integer
        Dim text As String = value.ToString()
        If Not text.StartsWith(newItemPrefix) Then Return CInt(text)
        Dim name As String = text.Substring(newItemPrefix.Length).Trim()
        Dim id As Object = FindID("goods", "Name", name, Nothing, Nothing)
        If id IsNot Nothing Then Return CInt(id)
        dbApplication.ExecuteNonQuery("INSERT INTO goods (Code, Name, Name2, GroupID) VALUES (?, ?, ?, ?)", String.Empty, name, name, -1)
        Dim goodID As Integer = dbApplication.Identity("goods")
        arrNonExistingGoodsIDs.Add(goodID)
        Return goodID
    End Function

    ''' <summary>The ID of a partner of the file: its number, or a partner made on the device ("NewPartner:name"), found by name or made here.</summary>
    Private Function ResolveWHPLPartner(ByVal value As Object) As Integer
        Dim text As String = value.ToString()
        If Not text.StartsWith(newPartnerPrefix) Then Return CInt(text)
        Dim name As String = text.Substring(newPartnerPrefix.Length).Trim()
        Dim id As Object = FindID("partners", "Company", name, Nothing, Nothing)
        If id IsNot Nothing Then Return CInt(id)
        dbApplication.ExecuteNonQuery("INSERT INTO partners (Code, Company, Company2, GroupID, UserID, UserRealTime) VALUES (?, ?, ?, ?, ?, ?)",
                                      String.Empty, name, name, -1, config.ActiveUserID, Now)
        Dim partnerID As Integer = dbApplication.Identity("partners")
        arrNonExistingPartnersIDs.Add(partnerID)
        Return partnerID
    End Function

End Class
End Namespace
