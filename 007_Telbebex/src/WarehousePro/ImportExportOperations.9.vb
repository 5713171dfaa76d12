' Adjusts and converts stock rows in the store table, maps operation types to payment signs and
' document prefixes, finds removable drives, remaps IDs in the in-memory import and invoice
' datasets, and builds SQL filter fragments from pairs of text boxes. Database work goes through
' the shared dbApplication object, with quantity rounding taken from config. Long-running work
' reports progress through Busy, SetMDIPercent and SetMDIStatus, and resets them on both success
' and error. The remapping helpers depend on per-row "updated" flags, so a row whose ID has
' already been replaced is not matched again by a later remap within the same pass.
#Region "Imports"

Imports System.Text.RegularExpressions
Imports Telbebex.Common
Imports Telbebex.Common.Delegates
Imports Telbebex.Controls
Imports Telbebex.Resources
Imports Telbebex.Data
Imports Telbebex.Setup
Imports System.Linq
Imports System.IO
Imports System.IO.Compression
Imports System.Management
Imports Microsoft.VisualBasic
Imports Telbebex.WarehousePro.ExportImportExcel

#End Region

Namespace WarehousePro
Partial Public Class ImportExportOperations
    Inherits MIForm

#Region "Importing"
    
#End Region ' Importing


#Region "Exporting"


#End Region ' Exporting

#Region "Export/Import templates"
#End Region

    ''' <summary>
    ''' Changes the quantity of one lot by qttyToUpdate and collapses every matching row into a
    ''' single new row. A lot is identified by object, good, price, lot name and lot ID. Returns
    ''' False, without touching the table, when the result would be negative. It also returns False
    ''' on any exception. Example: two matching rows of 3 and 2 with qttyToUpdate -4 give 5 - 4 = 1,
    ''' so both rows are deleted and one row of 1 is inserted.
    ''' </summary>
    Private Function UpdateQttyInStore(ByVal objectID As Integer, ByVal goodID As Integer, ByVal qttyToUpdate As Double, ByVal lotName As String, ByVal lotPrice As Double, ByVal lotID As Integer) As Boolean
        Try
            Dim sql As String = "SELECT ID, Qtty FROM store" & vbCrLf & _
                                " WHERE ObjectID = ? AND" & vbCrLf & _
                                " GoodID = ? AND " & vbCrLf & _
                                " Price = ? AND" & vbCrLf & _
                                " Lot = ? AND" & vbCrLf & _
                                " LotID = ?"
            ' The parameter order follows the placeholders in the SQL (Price before Lot), not the
            ' order of the method's arguments.
            Dim parameters As Object() = New Object() {objectID, goodID, lotPrice, lotName, lotID}
            Dim maxLotOrder As Object
            Dim currentQtty As Double
            Dim newQtty As Double
            Dim lotOrder As Integer
            Dim ds As DataSet = dbApplication.ExecuteDataset(sql, parameters)

            If ds.Tables(0).Rows.Count > 0 Then
                ' DataTable.Compute sums the Qtty column in memory; the result is DBNull when
                ' every Qtty is null, which is treated as 0 here.
                Dim sumQtty As Object = ds.Tables(0).Compute("SUM(Qtty)", "")
                If IsDBNull(sumQtty) Then
                    sumQtty = 0
                End If
                currentQtty = MIRound(Val(sumQtty), config.DecimalPlacesQuantity)

                ' The lot already exists, so the merged row reuses the highest LotOrder among its
                ' rows and keeps its place among the lots of that good.
                sql = "SELECT MAX(LotOrder) FROM store" & vbCrLf & _
                      " WHERE ObjectID = ? AND" & vbCrLf & _
                      " GoodID = ? AND " & vbCrLf & _
                      " Price = ? AND" & vbCrLf & _
                      " Lot = ? AND" & vbCrLf & _
                      " LotID = ?"
                parameters = New Object() {objectID, goodID, lotPrice, lotName, lotID}
                maxLotOrder = dbApplication.ExecuteScalar(sql, parameters)
                If IsDBNull(maxLotOrder) Then
                    lotOrder = 1
                Else
                    lotOrder = CInt(maxLotOrder)
                End If
            Else
                currentQtty = 0
                ' No row matches this lot, so it is new and is ordered after every existing lot of
                ' the same good in the same object; the first lot of a good gets order 1.
                sql = "SELECT MAX(LotOrder) FROM store" & vbCrLf & _
                      " WHERE ObjectID = ? AND" & vbCrLf & _
                      " GoodID = ?"
                parameters = New Object() {objectID, goodID}
                maxLotOrder = dbApplication.ExecuteScalar(sql, parameters)
                If IsDBNull(maxLotOrder) Then
                    lotOrder = 1
                Else
                    lotOrder = CInt(maxLotOrder) + 1
                End If
            End If

            ' Rounding happens before the sign check. Example: current 5 with update -7 gives -2,
            ' and the method returns False before any DELETE runs.
            newQtty = MIRound(currentQtty + qttyToUpdate, config.DecimalPlacesQuantity)
            If newQtty < 0 Then
                Return False
            End If

            ' Deletes the rows read by the first query, matching on ID and Qtty as well as the lot
            ' key; when that query found nothing, the loop does no work.
            For Each row As DataRow In ds.Tables(0).Rows
                sql = "DELETE FROM store WHERE ObjectID = ? AND GoodID = ? AND " & vbCrLf & _
                      " Price = ? AND" & vbCrLf & _
                      " Lot = ? AND" & vbCrLf & _
                      " LotID = ? AND " & vbCrLf & _
                      " Qtty = ? AND " & vbCrLf & _
                      " ID = ?"
                parameters = New Object() {objectID, goodID, lotPrice, lotName, lotID, CDbl(row("Qtty")), CInt(row("ID"))}
                dbApplication.ExecuteNonQuery(sql, parameters)
            Next

            ' The merged row is inserted even when newQtty is 0, so a fully consumed lot remains
            ' as a zero-quantity row.
            sql = "INSERT INTO store (ObjectID, GoodID, Qtty, Price, Lot, LotID, LotOrder) VALUES (?, ?, ?, ?, ?, ?, ?)"
            parameters = New Object() {objectID, goodID, newQtty, lotPrice, lotName, lotID, lotOrder}
            dbApplication.ExecuteNonQuery(sql, parameters)
            Return True
        Catch ex As Exception
            ' Any failure is reported only through the return value; statements that already ran
            ' before the failure are not undone here.
            Return False
        End Try
    End Function

#Region "Conversion"
    ''' <summary>
    ''' Rebuilds the store table when lot tracking is switched on or off. With lotMode True,
    ''' zero-quantity rows are dropped and every store row and operation is put into lot '1'. With
    ''' lotMode False, stock is collapsed to one row per object and good, priced at the good's
    ''' quantity-weighted average. Zero rows are then added so that objects and goods missing from
    ''' store get entries.
    ''' </summary>
    Private Sub ConvertTable_Store_(ByVal lotMode As Boolean)
        ''restructure combining 'DAL-TO-CAL' and 'CAL-TO-DAL'.
        Busy()
        SetMDIPercent(0)
        SetMDIStatus(Dictionary.GetResource("strQttyUpdate"))

        Dim sql As String
        Dim j As Integer

        If lotMode Then
            'MODE_CAL_TO_DAL

            sql = "DELETE FROM store " _
                  & "WHERE Qtty = 0"
            Try
                ' Zero rows are removed first so they are not carried into lot '1' as empty lots.
                dbApplication.ExecuteNonQuery(sql)
                SetMDIPercent(50)
            Catch ex As Exception
                Busy(False)
                ErrorReport.ShowError(ex, "ImportExportOperations.ConvertTable_Store", Dictionary.GetResource("strImportError"))
                Return
            End Try

            ' A single lot value is given to every remaining store row and to every operation, so
            ' stock and history still agree after lots are enabled.
            sql = "UPDATE store " & _
                  "SET Lot='1'"
            Try
                dbApplication.ExecuteNonQuery(sql)
                SetMDIPercent(50)
            Catch ex As Exception
                ErrorReport.ShowError(ex, "ImportExportOperations.ConvertTable_Store", Dictionary.GetResource("strImportError"))
                Busy(False)
                Return
            End Try
            sql = "UPDATE operations " & _
                  "SET Lot='1'"
            Try
                dbApplication.ExecuteNonQuery(sql)
                SetMDIPercent(100)
            Catch ex As Exception
                ErrorReport.ShowError(ex, "ImportExportOperations.ConvertTable_Store", Dictionary.GetResource("strImportError"))
                Busy(False)
                Return
            End Try

            SetMDIPercent(-1)
            SetMDIStatus(String.Empty)

        ElseIf lotMode = False Then
            'MODE_DAL_TO_CAL

            Dim dsGoodsInStore As DataSet
            Dim dsObjectsInStore As DataSet
            Dim dsAllGoods As DataSet
            Dim dsObjectsNotInStore As DataSet

            Try
                ' The average is weighted by quantity over all objects. Example: 2 units at 10 and
                ' 3 at 20 give (20 + 60) / 5 = 16. The CASE gives 0 when a good's quantities sum
                ' to 0, avoiding a division by zero.
                sql = "SELECT GoodID, CASE SUM(Qtty) WHEN 0 THEN 0 ELSE SUM(Qtty*Price)/SUM(Qtty) END AS AveragePrice FROM store GROUP BY GoodID"
                dsGoodsInStore = dbApplication.ExecuteDataset(sql)

                ' Per-object totals are read now because the next statement empties the table;
                ' both aggregates live only in these datasets afterwards.
                sql = "SELECT GoodID, ObjectID, SUM(Qtty) AS ObjectQtty FROM store GROUP BY GoodID, ObjectID"
                dsObjectsInStore = dbApplication.ExecuteDataset(sql)

                dbApplication.ExecuteNonQuery("DELETE FROM store")

                SetMDIPercent(20)

                For j = 0 To dsObjectsInStore.Tables(0).Rows.Count - 1
                    ' Recreates one row per object and good with the summed quantity, a blank lot
                    ' and price 0. The price is set in the next loop. InvariantCulture keeps '.'
                    ' as the decimal separator in the SQL literal.
                    sql = "INSERT INTO store (ObjectID, GoodID, Qtty, Price, Lot) VALUES (" & dsObjectsInStore.Tables(0).Rows(j)("ObjectID").ToString & "," & dsObjectsInStore.Tables(0).Rows(j)("GoodID").ToString & "," & Convert.ToString(dsObjectsInStore.Tables(0).Rows(j)("ObjectQtty"), System.Globalization.CultureInfo.InvariantCulture) & ",0,' ')"
                    dbApplication.ExecuteNonQuery(sql)
                    SetMDIPercent(20 + (20 / dsObjectsInStore.Tables(0).Rows.Count * j))
                Next ' j
                For j = 0 To dsGoodsInStore.Tables(0).Rows.Count - 1
                    ' The same average price is written to every object's row of that good.
                    sql = "UPDATE store SET Price=" & Convert.ToString(dsGoodsInStore.Tables(0).Rows(j)("AveragePrice"), System.Globalization.CultureInfo.InvariantCulture) & " WHERE GoodID=" & dsGoodsInStore.Tables(0).Rows(j)("GoodID").ToString
                    dbApplication.ExecuteNonQuery(sql)
                    SetMDIPercent(40 + (20 / dsGoodsInStore.Tables(0).Rows.Count * j))
                Next ' j

                sql = "Select ID FROM objects"
                dbApplication.ExecuteDataset(sql)

                ' Objects that ended up with no store rows, for example because they had no stock
                ' of any good.
                sql = "SELECT objects.ID FROM objects LEFT JOIN store ON objects.ID=store.ObjectID WHERE (store.ID) IS NULL"
                dsObjectsNotInStore = dbApplication.ExecuteDataset(sql)

                dsAllGoods = dbApplication.ExecuteDataset("SELECT ID FROM goods")

                ' Goods with no store row in any object.
                sql = "SELECT goods.ID FROM goods LEFT JOIN store ON goods.ID=store.GoodID WHERE (store.ID) IS NULL"
                Dim dsGoodsNotInStore As DataSet
                dsGoodsNotInStore = dbApplication.ExecuteDataset(sql)

                ' Read before the fill loops below, so it lists only objects that already had rows
                ' after the rebuild.
                sql = "SELECT ObjectID FROM store GROUP BY ObjectID"
                Dim dsStoreObjects As DataSet
                dsStoreObjects = dbApplication.ExecuteDataset(sql)

                Dim startPercent As Integer = 60
                Dim percent As Integer = startPercent
                Dim i As Integer
                ' Each object without rows gets a zero row for every good; progress is kept at 80
                ' or below during this phase.
                For k As Integer = 0 To dsObjectsNotInStore.Tables(0).Rows.Count - 1
                    For i = 0 To dsAllGoods.Tables(0).Rows.Count - 1
                        sql = "INSERT INTO store (ObjectID, GoodID, Qtty, Price, Lot) " & _
                              " VALUES ( " & dsObjectsNotInStore.Tables(0).Rows(k)("ID").ToString & ", " & _
                              dsAllGoods.Tables(0).Rows(i)("ID").ToString & ", 0, 0, ' ')"
                        dbApplication.ExecuteNonQuery(sql)
                        percent = CInt(startPercent + (20 / dsObjectsNotInStore.Tables(0).Rows.Count) / dsAllGoods.Tables(0).Rows.Count * i)
                        If percent > 80 Then
                            percent = 80
                        End If
                        SetMDIPercent(percent)
                    Next ' i
                    startPercent = percent
                Next ' k
                startPercent = 80
                ' Goods missing from store get zero rows in the objects that already had rows.
                ' Objects filled by the previous loop received every good there, so each object
                ' and good pair is inserted once.
                For k As Integer = 0 To dsGoodsNotInStore.Tables(0).Rows.Count - 1
                    For n As Integer = 0 To dsStoreObjects.Tables(0).Rows.Count - 1
                        sql = "INSERT INTO store (ObjectID, GoodID, Qtty, Price, Lot) " & _
                              " VALUES ( " & dsStoreObjects.Tables(0).Rows(n)("ObjectID").ToString & ", " & _
                              dsGoodsNotInStore.Tables(0).Rows(k)("ID").ToString & ", 0, 0, ' ')"
                        dbApplication.ExecuteNonQuery(sql)
                        If dsGoodsNotInStore.Tables(0).Rows.Count = 0 OrElse dsAllGoods.Tables(0).Rows.Count = 0 Then
                            percent = CInt(startPercent + (20 / dsObjectsNotInStore.Tables(0).Rows.Count) / dsAllGoods.Tables(0).Rows.Count * i)
                        Else
                            percent = startPercent + 1
                        End If
                        SetMDIPercent(percent)
                    Next ' n
                    startPercent = percent
                Next ' k

                ' The catch below resets the status bar and busy state itself and returns, because
                ' the shared cleanup after the If block is skipped on error.
                SetMDIPercent(100)

            Catch ex As Exception
                ErrorReport.ShowError(ex, "ImportExportOperations.ConvertTable_Store", Dictionary.GetResource("strImportError"))
                SetMDIPercent(-1)
                Busy(False)
                SetMDIStatus(String.Empty)
                Return
            End Try
        End If

        SetMDIPercent(-1)
        SetMDIStatus(String.Empty)
        Busy(False)

    End Sub

#End Region

    ''' <summary>
    ''' Gives +1 for sale-like operations and -1 for delivery-like ones (deliveries, credit notes,
    ''' refunds and received consignment accounting); every other type gives 0.
    ''' </summary>
    Private Function GetPaymentSign(ByVal operType As TOperType) As Integer
        Select Case operType
            Case TOperType.Delivery, TOperType.CreditNote, TOperType.Refund, TOperType.ReceiveConsignationAccounting
                Return -1
            Case TOperType.Sale, TOperType.Revision, TOperType.ConsignationAccounting, TOperType.DebitNote, TOperType.AdvancePayment
                Return 1
            Case Else
                Return 0
        End Select
    End Function

    ''' <summary>
    ''' Returns the drive names such as "E:" whose WMI Win32_LogicalDisk DriveType is 2, which marks
    ''' a removable disk. If an error occurs, enumeration stops and the drives found so far are
    ''' returned.
    ''' </summary>
    Private Function GetRemovableDrives() As ArrayList
        Dim enumerator As IEnumerator
        Dim drive As String
        Dim drives As New ArrayList

        Try
            enumerator = Directory.GetLogicalDrives().GetEnumerator()
            While enumerator.MoveNext()
                drive = enumerator.Current.ToString()
                ' GetLogicalDrives yields names like "C:\"; the trailing backslash is removed
                ' because the WMI key expects "C:".
                drive = drive.Substring(0, drive.Length - 1)
                Using disk As New ManagementObject("Win32_logicaldisk='" & drive & "'")
                    disk.Get()
                    If Convert.ToInt32(disk.Properties("DriveType").Value) = 2 Then
                        drives.Add(drive)
                    End If
                End Using
            End While
        Catch ex As Exception
            ErrorReport.ShowError(ex, "ImportExportOperations.GetRemovableDrives", "")
        End Try

        Return drives
    End Function

    ''' <summary>
    ''' Maps an operation type to its document-number prefix. Paired types share a prefix: delivery
    ''' and received consignment accounting both give "D", and both transfer directions give "T".
    ''' Types without a case, or listed below with an empty case, return an empty string.
    ''' </summary>
    Public Function GetPrefix(ByVal OperType As TOperType) As String
        Dim prefix As String = String.Empty

        Select Case OperType
            Case TOperType.Delivery, TOperType.ReceiveConsignationAccounting
                prefix = "D"
            Case TOperType.Sale, TOperType.ConsignationAccounting
                prefix = "S"
            Case TOperType.Waste
                prefix = "WA"
            Case TOperType.WriteOut
                prefix = "WO"
            Case TOperType.Revision
                prefix = "Rev"
            Case TOperType.Production
                prefix = "PI"
            Case TOperType.ProductionOut
                prefix = "PO"
            Case TOperType.ComplexProduction
                prefix = "PCI"
            Case TOperType.Transfer, TOperType.TransferOut
                prefix = "T"
            Case TOperType.ConsignationGiving
                prefix = "CG"
            Case TOperType.ConsignationReturn
                prefix = "CR"
            Case TOperType.ConsignationTransform
                prefix = "CT"
            Case TOperType.Request
                prefix = "R"
            Case TOperType.Offer
                prefix = "OF"
            Case TOperType.ProformaInvoice
                prefix = "P"
            Case TOperType.None
                prefix = "N"
            Case TOperType.Order
                prefix = "OR"
            Case TOperType.WarrantyCard
                prefix = "G"
            Case TOperType.DebitNote
                prefix = "DN"
            Case TOperType.CreditNote
                prefix = "CN"
            Case TOperType.Refund
                prefix = "Rf"
            Case TOperType.ReceivedCreditNote
                prefix = "SCN"
            Case TOperType.ReceivedDebitNote
                prefix = "SDN"
            Case TOperType.Invoice
                prefix = "INV"
            Case TOperType.InputControl
                prefix = "IC"
            Case TOperType.ReceiveConsignationGiving
                prefix = "CGS"
            Case TOperType.ReceiveConsignationReturn
                prefix = "CRS"
            Case TOperType.AdvancePayment
                prefix = "AP"
            ' These types fall through with no assignment, so their prefix stays String.Empty.
            Case TOperType.RecipeIn
            Case TOperType.RecipeOut
            Case TOperType.ComplexRecipeIn
            Case TOperType.ComplexRecipeOut
            Case TOperType.ProduceOrderIn
            Case TOperType.ProduceOrderOut
            Case TOperType.ComplexProductionOut
            Case TOperType.WarrantyIn
            Case TOperType.WarrantyOut
            Case TOperType.ServiceIn
            Case TOperType.ServiceOut
            Case TOperType.Reservation
            Case TOperType.AdvanceReturn
            Case TOperType.ClosingBalance
        End Select

        Return prefix
    End Function

#Region "UpdatedTargetTable"

    ''' <summary>
    ''' Update target table fields
    ''' </summary>
    ''' <param name="tableName">Table in which rows will be updated</param>
    ''' <param name="columnName">Column for look for</param>
    ''' <param name="oldID">ID to find</param>
    ''' <param name="newID">ID to replace</param>
    ''' <param name="switchSign">Switch sign during update</param>
    ''' <remarks></remarks>
    Private Sub UpdateTargetTable(ByVal tableName As String, ByVal columnName As String, ByVal oldID As Integer, ByVal newID As Integer, Optional ByVal switchSign As Boolean = False)
        ' The view filter matches rows still holding oldID. For goods, partners and objects, it
        ' also requires that the row's flag is not yet set, so an ID written by an earlier remap
        ' (5→7) is not caught again by a later one (7→9).
        Dim filter As String = String.Empty
        Dim dv As DataView = Nothing

        Try
            dv = dsImportExport.Tables(tableName).DefaultView

            If columnName = "operations_GoodID" Then filter = " AND IsItemsUpdated = FALSE"
            If columnName = "operations_PartnerID" Then filter = " AND IsPartnersUpdated = FALSE"
            If columnName = "operations_ObjectID" Then filter = " AND IsObjectsUpdated = FALSE"

            dv.RowFilter = columnName & " = " & oldID & filter
            ' Each edited row leaves the filtered view, either because its column now holds newID
            ' or because its flag becomes True. The next matching row therefore moves to position
            ' 0, which is why dv(0) is used on every pass. The loop count is taken from the view
            ' before any edit.
            For j As Integer = 0 To dv.Count - 1
                dv(0).Row.BeginEdit()
                '' switch sign if needed
                If switchSign Then dv(0)("operations_Sign") = -1
                dv(0).Row(columnName) = newID
                If columnName = "operations_GoodID" Then dv(0).Row("IsItemsUpdated") = True
                If columnName = "operations_PartnerID" Then dv(0).Row("IsPartnersUpdated") = True
                If columnName = "operations_ObjectID" Then dv(0).Row("IsObjectsUpdated") = True
                dv(0).Row.EndEdit()
            Next j
        Catch ex As Exception
            ErrorReport.ShowError(ex, "ImportExportOperations.UpdateTargetTable", "")
        Finally
            ' The filter is cleared so that later readers of the shared DefaultView see every row
            ' again.
            dv.RowFilter = String.Empty
        End Try
    End Sub

    ''' <summary>
    ''' Works the same way as UpdateTargetTable but on dsInvoices, with one IsUpdated flag that
    ''' guards only the goods column. Rows leave the view after each edit, so dv(0) always holds the
    ''' next match.
    ''' </summary>
    Private Sub UpdateInvoicesTable(ByVal tableName As String, ByVal columnName As String, ByVal oldID As Integer, ByVal newID As Integer)
        Dim filter As String = String.Empty
        Dim dv As DataView = Nothing

        Try
            dv = dsInvoices.Tables(tableName).DefaultView

            If columnName = "operations_GoodID" Then _
                filter = " AND IsUpdated = FALSE"

            dv.RowFilter = columnName & " = " & oldID & filter
            For j As Integer = 0 To dv.Count - 1
                dv(0).Row.BeginEdit()
                dv(0).Row(columnName) = newID
                If columnName = "operations_GoodID" Then
                    dv(0).Row("IsUpdated") = True
                End If
                dv(0).Row.EndEdit()
            Next j

        Catch ex As Exception
            ErrorReport.ShowError(ex, "ImportExportOperations.UpdateInvoicesTable", "")
        Finally
            dv.RowFilter = String.Empty
        End Try
    End Sub

    ''' <summary>
    ''' Turns an empty string into a single space. Because the VB string = operator treats Nothing
    ''' as equal to String.Empty, Nothing also yields a space.
    ''' </summary>
    Private Function AvoidNullText(ByVal txt As String) As String
        If txt = String.Empty Then
            Return (Chr(32))
        End If
        Return (txt)
    End Function

    ''' <summary>
    ''' Builds one OR-able fragment for the operation type tied to tbTo. When both boxes have browse
    ''' buttons, the range is by date taken from their Tag values. Otherwise it is by document
    ''' number (Acct) taken from their Text. Each fragment ends in ") OR " so several can be joined.
    ''' It optionally adds a readable line to the description.
    ''' </summary>
    Private Function GenerateWHEREClause(ByVal tbFrom As MITextBox, ByVal tbTo As MITextBox, Optional ByVal addDescription As Boolean = True) As String
        Dim res As String = String.Empty
        Dim strFrom As String = String.Empty
        Dim strTo As String = String.Empty

        If Not IsNothing(tbFrom.Tag) Then
            ' Dates are written as yyyy-MM-dd literals so the comparison does not depend on the
            ' current culture.
            strFrom = Format(CDate(tbFrom.Tag), "yyyy-MM-dd")
        End If
        If Not IsNothing(tbTo.Tag) Then
            strTo = Format(CDate(tbTo.Tag), "yyyy-MM-dd")
        End If


        Dim strWhere As String
        ' Sales also include consignment accounting, deliveries include received consignment
        ' accounting, and transfers include the outgoing side. Each choice leaves one parenthesis
        ' open, which the ") OR " appended below closes.
        Select Case GetOperType(tbTo)
            Case TOperType.Sale
                strWhere = "((operations.OperType=" & CInt(TOperType.Sale).ToString & " OR operations.OperType=" & CInt(TOperType.ConsignationAccounting).ToString & ")"
            Case TOperType.Delivery
                strWhere = "((operations.OperType=" & CInt(TOperType.Delivery).ToString & " OR operations.OperType=" & CInt(TOperType.ReceiveConsignationAccounting).ToString & ")"
            Case TOperType.Transfer
                strWhere = "((operations.OperType=" & GetOperType(tbTo) & " OR operations.OperType=" & TOperType.TransferOut & ")"
            Case Else
                strWhere = "(operations.OperType=" & GetOperType(tbTo)
        End Select

        If tbFrom.BrowseButton AndAlso tbTo.BrowseButton Then
            '--- date range
            If IsDate(tbFrom.Tag) AndAlso IsDate(tbTo.Tag) Then
                res = res & strWhere & " AND operations.Date BETWEEN '" & strFrom & "' AND '" & strTo & "') OR "
                If addDescription Then AddRowToDescription(GetOperationResource(tbTo) & " " & Dictionary.GetResource("strFrom") & " " & Dictionary.GetResource("strHeaderTextDate") _
                          & " " & tbFrom.Text & Dictionary.GetResource("strRangeTo") & tbTo.Text)
                '--- one edge
            ElseIf IsDate(tbFrom.Tag) Then
                res = res & strWhere & " AND operations.Date >= '" & strFrom & "') OR "
                If addDescription Then AddRowToDescription(GetOperationResource(tbTo) & " " & Dictionary.GetResource("strFrom") & " " & Dictionary.GetResource("strHeaderTextDate") _
                                           & " " & tbFrom.Text)
            ElseIf IsDate(tbTo.Tag) Then
                res = res & strWhere & " AND operations.Date <= '" & strTo & "') OR "
                If addDescription Then AddRowToDescription(GetOperationResource(tbTo) & Dictionary.GetResource("strRangeTo") & Dictionary.GetResource("strHeaderTextDate") _
                                           & tbTo.Text)
                '--- without date
            Else
                ' With no date in either box, the bounds are tomorrow for "after" and yesterday
                ' for "before". No date can satisfy both, so this type matches no rows.
                Dim dateFrom, dateTo As String
                dateFrom = Now.AddDays(1).ToString("yyyy-MM-dd")
                dateTo = Now.AddDays(-1).ToString("yyyy-MM-dd")
                res = res & strWhere & " AND operations.Date > '" & dateFrom & "' AND operations.Date < '" & dateTo & "') OR "
            End If
        ElseIf Not tbFrom.BrowseButton OrElse Not tbTo.BrowseButton Then
            ' An empty box or "0" both mean "no bound", so each box decides which of the range,
            ' lower-only or upper-only forms is used.
            If tbFrom.Text <> String.Empty AndAlso tbFrom.Text <> "0" AndAlso tbTo.Text <> String.Empty AndAlso tbTo.Text <> "0" Then
                Dim acctFrom As Integer
                Dim acctTo As Integer
                ' A non-numeric entry is replaced in the box itself, with 0 for the lower bound
                ' and Integer.MaxValue for the upper. That way the SQL and the description both
                ' use the replaced value.
                If Not Integer.TryParse(tbFrom.Text, acctFrom) Then tbFrom.Text = "0"
                If Not Integer.TryParse(tbTo.Text, acctTo) Then tbTo.Text = Integer.MaxValue.ToString
                res = res & strWhere & " AND operations.Acct BETWEEN " & tbFrom.Text & " AND " & tbTo.Text & ") OR "
                If addDescription Then AddRowToDescription(GetOperationResource(tbTo) & " " & Dictionary.GetResource("strFrom") _
                                          & Dictionary.GetResource("strDocNum") & tbFrom.Text & Dictionary.GetResource("strRangeTo") & tbTo.Text)
            ElseIf tbFrom.Text <> String.Empty AndAlso tbFrom.Text <> "0" Then
                Dim acctFrom As Integer
                If Not Integer.TryParse(tbFrom.Text, acctFrom) Then tbFrom.Text = "0"
                res = res & strWhere & " AND operations.Acct >= " & tbFrom.Text & ") OR "
                If addDescription Then AddRowToDescription(GetOperationResource(tbTo) & " " & Dictionary.GetResource("strFrom") _
                                          & Dictionary.GetResource("strDocNum") & tbFrom.Text)
            ElseIf tbTo.Text <> String.Empty AndAlso tbTo.Text <> "0" Then
                Dim acctTo As Integer
                If Not Integer.TryParse(tbTo.Text, acctTo) Then tbTo.Text = Integer.MaxValue.ToString
                res = res & strWhere & " AND operations.Acct <= " & tbTo.Text & ") OR "
                If addDescription Then AddRowToDescription(GetOperationResource(tbTo) & Dictionary.GetResource("strRangeTo") _
                                          & Dictionary.GetResource("strDocNum") & tbTo.Text)
            Else
                ' The lower bound is set to Integer.MaxValue and the upper to Integer.MinValue, so
                ' no Acct can fall between them and this type matches no rows, as in the no-date
                ' case.
                Dim minVal As String = Integer.MaxValue.ToString
                Dim maxVal As String = Integer.MinValue.ToString
                res = res & strWhere & " AND operations.Acct > " & minVal & " AND operations.Acct < " & maxVal & ") OR "
            End If
        End If

        Return (res)
    End Function
#End Region


End Class
End Namespace
