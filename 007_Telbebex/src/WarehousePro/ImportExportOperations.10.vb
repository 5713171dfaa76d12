' Builds and reads an XML auditor report of sales and refunds for one object over a date range.
' The export handler checks the dates and firm, loads sale rows (opertype 2) and refund rows
' (opertype 34), and groups them by document number. It then fills an ExportAuditorModel whose
' orders carry article lines and running totals, and serializes it with XmlSerializer to a file
' the user picks. The import handler deserializes the same model type from a file and, after the
' user confirms, passes it to OperationImport. Both handlers turn CommonModule.Busy on during the
' work and off again before showing their result message.
Imports System.ComponentModel
Imports System.IO
Imports System.Xml.Serialization
Imports Telbebex.Common
Imports Telbebex.Controls
Imports Telbebex.Resources
Imports Telbebex.Operations.ImportExportAuditor

Namespace WarehousePro
Partial Public Class ImportExportOperations
    Inherits Telbebex.Controls.MIForm

#Region "Declaration"

#End Region

#Region "Export"

    ''' <summary>
    ''' Exports one XML file covering sales and refunds of the object in tbAuditorExportObject, for
    ''' the firm chosen in cmbAuditorExportFirm, within the typed date range.
    ''' </summary>
    Private Sub BtnExportAuditor_Click(sender As Object, e As EventArgs) Handles btnAuditorExport.Click

        Dim DiscountPercent As Decimal
        ' Marks that the current document's header fields are already filled. The loop over a
        ' document's rows sets it, and it is reset after each document.
        Dim firstRecord As Boolean
        Dim scopeOrderNumber As Object
        Dim PaymentType As Integer
        Dim objID As Integer
        Try
            ' The parsed dates are kept in each text box's Tag, and the rest of the method reads
            ' them from there. A parse failure clears both boxes and stops before any database
            ' access.
            tbAuditorExportDateFrom.Tag = DateTime.Parse(tbAuditorExportDateFrom.Text, CommonModule.SystemDTFI)
            tbAuditorExportDateTo.Tag = DateTime.Parse(tbAuditorExportDateTo.Text, CommonModule.SystemDTFI)
        Catch ex As Exception
            MIMessageBox.Show(Dictionary.GetResource("strNotValidDate"), Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Exclamation)
            tbAuditorExportDateFrom.Focus()
            tbAuditorExportDateFrom.Text = ""
            tbAuditorExportDateTo.Text = ""
            Exit Sub
        End Try
        ' Resolves the object typed by name into the ID that filters the operations query.
        objID = CInt(dbApplication.ExecuteScalar("SELECT ID FROM Objects WHERE Name = ?", tbAuditorExportObject.Text))
        Dim regDT As New DataTable
        ' Only the first registration row is used. It supplies the company ID code, the shop code
        ' and the domain name, and its note1 value decides the shop type further down.
        regDT = dbApplication.ExecuteDataset("SELECT bulstat, code, company, note1  FROM registration WHERE ID=?", CInt(cmbAuditorExportFirm.SelectedValue)).Tables(0)
        Dim exportModel As New ExportAuditorModel

        exportModel.EIK = regDT.Rows(0)("bulstat").ToString
        exportModel.ShopCode = regDT.Rows(0)("code").ToString
        exportModel.DomainName = regDT.Rows(0)("company").ToString

        ' Without a shop code no file is produced. The message tells the user where to set it.
        If Trim(exportModel.ShopCode) = String.Empty Then
            MIMessageBox.Show("Не е заден Уникален номер на електронния магазин. Задайте го в Редакция - Администриране - Обекти за регистрация в полето Код на фирмата", Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Exclamation)
            Return
        End If

        If Not ValidateDates(CDate(IIf(tbAuditorExportDateFrom.Tag Is Nothing OrElse CStr(tbAuditorExportDateFrom.Tag) = String.Empty, DateTime.MinValue, tbAuditorExportDateFrom.Tag))) Then
            tbAuditorExportDateFrom.Focus()
            Exit Sub
        End If

        If Not ValidateDates(CDate(IIf(tbAuditorExportDateTo.Tag Is Nothing OrElse CStr(tbAuditorExportDateTo.Tag) = String.Empty, DateTime.MinValue, tbAuditorExportDateTo.Tag))) Then
            tbAuditorExportDateTo.Focus()
            Exit Sub
        End If

        ' After this check the From date is never later than the To date.
        If CDate(tbAuditorExportDateFrom.Tag) > CDate(tbAuditorExportDateTo.Tag) Then
            MIMessageBox.Show(Dictionary.GetResource("strEndDateLessStar"), Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Exclamation)
            tbAuditorExportDateTo.Focus()
            Exit Sub
        End If

        ' Because of the check above, minDate is the From date in both branches. Its month and
        ' year become the report period, so a range spanning several months is reported under its
        ' first month.
        Dim minDate As DateTime
        If CDate(tbAuditorExportDateFrom.Tag) < CDate(tbAuditorExportDateTo.Tag) Then
            minDate = CDate(tbAuditorExportDateFrom.Tag)
        Else
            minDate = CDate(tbAuditorExportDateTo.Tag)
        End If

        exportModel.CreationDate = DateTime.Now.ToString("yyyy-MM-dd")
        exportModel.ReportMonth = minDate.Month.ToString("00")
        exportModel.ReportYear = minDate.Year.ToString("0000")


        ' When note1 is "2", the shop type is fixed to "2" and the site type combo is ignored.
        If regDT.Rows(0)("note1").ToString <> "2" Then ' от импорт
            exportModel.ShopType = cmbAuditorExportTypeSite.SelectedValue.ToString
        Else
            exportModel.ShopType = "2"
        End If

        CommonModule.Busy(True)

        Dim orderDT As New DataTable

        ' Both date bounds are passed as yyyy-MM-dd strings and are inclusive. The ORDER BY keeps
        ' each document's rows together in date order, so the first row of a document supplies its
        ' header date.
        orderDT = dbApplication.ExecuteDataset("SELECT
                            date,
                            opertype,
                            acct,
                            priceout,
                            qtty,
                            vatout,
                            discount,
                            goodid,
                            name2,
                            vatvalue
                        FROM
                            (operations o LEFT JOIN
                                goods g ON g.ID = o.GoodID) LEFT JOIN
                                    vatgroups vg ON vg.ID = g.TaxGroup
                        WHERE 1=1
                            AND PartnerID > 0
                            AND objectid = ?
                            AND (opertype = 2 OR opertype = 34)
                            AND date >= ?
                            AND date <= ?
                        ORDER BY Date ASC, Opertype ASC, Acct ASC", objID, CDate(tbAuditorExportDateFrom.Tag).ToString("yyyy-MM-dd"), CDate(tbAuditorExportDateTo.Tag).ToString("yyyy-MM-dd")).Tables(0)

        ' With no matching rows, the first empty input gets the focus. If all inputs are filled,
        ' the method simply ends after the message.
        If orderDT.Rows.Count = 0 Then 'no rows
            MIMessageBox.Show(Dictionary.GetResource("strNoRows"), Dictionary.GetResource("strExportError"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Error)
            CommonModule.Busy(False)
            If tbAuditorExportObject.Text = "" Then
                tbAuditorExportObject.Focus()
                Exit Sub
            End If
            If Not IsDate(tbAuditorExportDateFrom.Tag) Then
                tbAuditorExportDateFrom.Focus()
                Exit Sub
            End If
            If Not IsDate(tbAuditorExportDateTo.Tag) Then
                tbAuditorExportDateTo.Focus()
                Exit Sub
            End If
        Else

            Dim DV As New DataView

            DV = New DataView(orderDT)
            Dim dicOrders As New Dictionary(Of Long, Integer)
            Dim dicRefundOrders As New Dictionary(Of Long, Integer)

            ' ToTable(True, ...) yields distinct acct/opertype pairs. After filtering on one
            ' opertype each acct appears once, so Add never meets a duplicate key here.
            For Each row As DataRow In DV.ToTable(True, "acct", "opertype").Select("opertype = 2")
                dicOrders.Add(CLng(row(0)), CInt(row(1)))
            Next

            For Each row As DataRow In DV.ToTable(True, "acct", "opertype").Select("opertype = 34")
                dicRefundOrders.Add(CLng(row(0)), CInt(row(1)))
            Next

            '------------------------------------Orders-------------------------------------------------------------
            For Each keyvaluepair In dicOrders
                Dim orderField As New OrderFields
                ' Gets all rows of one document, in the order of the sorted query result.
                Dim rowArray = orderDT.Select($"acct = {keyvaluepair.Key} AND opertype = {keyvaluepair.Value}")
                For Each row As DataRow In rowArray
                    ' The header is taken from the document's first row only. Later rows only add
                    ' articles and totals.
                    If Not firstRecord Then
                        orderField.OrderNumber = CLng(row.Item("acct")).ToString("0000000000")

                        orderField.OrderDate = CDate(row.Item("date")).ToString("yyyy-MM-dd") '2020-05-06
                        orderField.DocumentNumber = CLng(row.Item("acct")).ToString("0000000000")

                        orderField.DocumentDate = CDate(row.Item("date")).ToString("yyyy-MM-dd") '2020-05-06
                        ' The transaction number is the highest one among the document's payments
                        ' with Mode = 1. If there is none, the field keeps its default.
                        scopeOrderNumber = dbApplication.ExecuteScalar("SELECT MAX(TransactionNumber) FROM payments p WHERE Acct = ? AND Opertype = ? AND Mode = 1", row.Item("acct"), row.Item("opertype"))

                        If Not IsDBNull(scopeOrderNumber) Then
                            orderField.TransactionNumber = scopeOrderNumber.ToString.Trim
                        End If

                        ' A document without a payment method is treated as method 1.
                        scopeOrderNumber = dbApplication.ExecuteScalar("SELECT pt.PaymentMethod FROM payments p LEFT JOIN paymenttypes pt ON p.Type = pt.ID WHERE Acct = ? AND Opertype = ? AND Mode = 1", row.Item("acct"), row.Item("opertype"))

                        If Not IsDBNull(scopeOrderNumber) Then
                            PaymentType = CInt(scopeOrderNumber)
                        Else
                            PaymentType = 1
                        End If
                        ' Stored method codes are mapped to the report's codes: 1→3, 2→1, 3→2,
                        ' anything else→5. For example, a missing method becomes 1 and then 3.
                        Select Case PaymentType
                            Case 1 '1 каса 3 еднократен
                                PaymentType = 3
                            Case 2 '2 дебитна карта 1 периодичен
                                PaymentType = 1
                            Case 3 '4 кредитна карта 2 грешка
                                PaymentType = 2
                            Case Else '3 чек 5 грешка
                                PaymentType = 5
                        End Select
                        orderField.PaymentType = PaymentType ' плащане по документа
                        firstRecord = True
                    End If
                    Dim artField As New ArtFields

                    ' A good without a second name (the goods editor leaves it empty) is named by its name.
                    artField.Name = If(CStr(row.Item("name2")).Trim() = String.Empty, CStr(dbApplication.ExecuteScalar("SELECT Name FROM goods WHERE ID = ?", row.Item("goodid"))), CStr(row.Item("name2")))
                    ' Quantities and amounts are rounded to two places with MIRound and written as
                    ' fixed two-decimal strings.
                    artField.Quantity = CDec(CommonModule.MIRound(CDbl(row.Item("qtty")), 2)).ToString("F2") '1.00 
                    ' When config.VATPrice is set, priceout includes VAT, so vatout is taken off.
                    ' For example, priceout 12 with vatout 2 gives 10.00; with VATPrice off the
                    ' same row gives 12.00.
                    artField.PriceNoDiscountNoVat = CDec(CommonModule.MIRound(CDbl(row.Item("priceout")) - CDbl(IIf(config.VATPrice, row.Item("vatout"), 0)), 2)).ToString("F2") ' без ДДС
                    artField.VatRate = CDec(CommonModule.MIRound(CDbl(row.Item("vatvalue")), 2)).ToString("F2")
                    ' Line VAT is the rounded unit VAT times the rounded quantity. For example,
                    ' vatout 2 and qtty 3 give 6.00.
                    artField.TotalVat = CDec(CommonModule.MIRound(CDbl(row.Item("vatout")), 2) * CommonModule.MIRound(CDbl(row.Item("qtty")), 2)).ToString("F2")  ''DDS
                    ' Line total with VAT. With VATPrice off, vatout is added to priceout:
                    ' priceout 10, vatout 2, qtty 3 give 36.00. With VATPrice on, priceout is used
                    ' as it is.
                    artField.Total = CDec(CommonModule.MIRound(CDbl(row.Item("priceout")) + CDbl(IIf(config.VATPrice, 0, row.Item("vatout"))), 2) * CommonModule.MIRound(CDbl(row.Item("qtty")), 2)).ToString("F2")    '' with dds
                    ' The order totals are kept as strings. Each row parses the current value,
                    ' adds its share and formats the result again. This row adds qtty times the
                    ' net unit price.
                    orderField.OrderTotalNoVat = (CDec(orderField.OrderTotalNoVat) + CDec(CommonModule.MIRound(CDbl(row.Item("qtty")), 2)) * CDec(CommonModule.MIRound(CDbl(row.Item("priceout")) - CDbl(IIf(config.VATPrice, row.Item("vatout"), 0)), 2))).ToString("F2")
                    Dim DiscountValue = CDbl(row.Item("discount"))
                    Dim PriceOutValue = CDbl(row.Item("priceout"))

                    ' DiscountPercent holds a per-unit discount amount, not a percent.
                    If DiscountValue = 100 Then
                        DiscountPercent = 0
                    Else
                        ' This rebuilds the pre-discount unit price from the discounted priceout
                        ' and keeps the difference. For example, priceout 90 with discount 10
                        ' gives 90 / 0.9 - 90 = 10.00. A 100% discount is special-cased because
                        ' the divisor would be zero. The per-unit amount is multiplied by qtty
                        ' when it is added.
                        DiscountPercent = CDec(CommonModule.MIRound((((PriceOutValue) / (1 - (DiscountValue / 100))) - (PriceOutValue)), 2))  ''discount with vat dds
                    End If
                    ' Adds qtty times the per-unit discount. With the example above and qtty 2
                    ' this adds 20.00.
                    orderField.OrderDiscount = (CDec(orderField.OrderDiscount) + CDec(CommonModule.MIRound(CDbl(row.Item("qtty")), 2)) * DiscountPercent).ToString("F2")
                    ' The VAT of the row, as each article's TotalVat, whether or not priceout
                    ' carries it.
                    orderField.OrderVat = CDec(CDec(orderField.OrderVat) + CommonModule.MIRound(CDbl(row.Item("qtty")), 2) * CommonModule.MIRound(CDbl(row.Item("vatout")), 2)).ToString("F2")

                    ' The total with VAT, as each article's Total: vatout is added when priceout
                    ' is without it.
                    orderField.OrderTotalVat = CDec(CDec(orderField.OrderTotalVat) + CommonModule.MIRound(CDbl(row.Item("qtty")), 2) * CommonModule.MIRound(CDbl(row.Item("priceout")) + CDbl(IIf(config.VATPrice, 0, row.Item("vatout"))), 2)).ToString("F2")


                    orderField.Articles.Add(artField)

                Next
                ' Each document becomes one order. Resetting firstRecord lets the next document's
                ' first row fill its own header.
                exportModel.Order.Add(orderField)
                firstRecord = False
            Next




            '------------------------------------RefundOrders---------------------------------------------------------------------------------------
            For Each keyvaluepair In dicRefundOrders
                ' Refunds are grouped by document like sales, but they carry only a number, a
                ' date, a payment type and an amount.
                Dim refundorderfields As New RorderFields

                Dim rowArray = orderDT.Select($"acct = {keyvaluepair.Key} AND opertype = {keyvaluepair.Value}")


                For Each row As DataRow In rowArray


                    ' Shares firstRecord with the sales loop. That loop leaves it False, so each
                    ' refund's first row fills the header.
                    If Not firstRecord Then
                        refundorderfields.RefundOrderNumber = CLng(row.Item("acct")).ToString("0000000000")
                        refundorderfields.RefundDate = CDate(row.Item("date")).ToString("yyyy-MM-dd")

                        scopeOrderNumber = dbApplication.ExecuteScalar("SELECT PaymentMethod FROM payments p LEFT JOIN paymenttypes pt ON p.Type = pt.ID WHERE Acct = ? AND Opertype = ? AND Mode = 1", row.Item("acct"), row.Item("opertype"))
                        If Not IsDBNull(scopeOrderNumber) Then
                            PaymentType = CInt(scopeOrderNumber)
                        Else
                            PaymentType = 1
                        End If
                        ' Same mapping as for sales, except that unknown methods become 4 instead
                        ' of 5.
                        Select Case PaymentType
                            Case 1 '1 каса 3 еднократен
                                PaymentType = 3
                            Case 2 '2 дебитна карта 1 периодичен
                                PaymentType = 1
                            Case 3 '4 кредитна карта 2 грешка
                                PaymentType = 2
                            Case Else '3 чек 5 грешка
                                PaymentType = 4
                        End Select
                        refundorderfields.PaymentType = PaymentType ' плащане по документа
                        firstRecord = True
                    End If

                    ' The refund amount is the plain sum of priceout over the document's rows.
                    ' Quantity and VAT are not applied here, unlike the sales lines.
                    refundorderfields.RefundAmount = (CDec(refundorderfields.RefundAmount) + CDec(row.Item("priceout"))).ToString("F2")
                    ' RefundTotal accumulates over all refund documents in the file, and
                    ' RefundOrderCounter below counts them.
                    exportModel.RefundTotal = (CDec(exportModel.RefundTotal) + CDec(row.Item("priceout"))).ToString("F2")
                Next
                exportModel.RefundOrders.Add(refundorderfields)
                exportModel.RefundOrderCounter += 1
                firstRecord = False
            Next
            ' The save dialog opens only after the whole model is built, so cancelling discards
            ' the work and leaves the form open.
            Dim fdExport As New MIFileDialog(MIFileDialog.WindowType.SaveFileDialog, "Експорт на одиторски файл", CommonModule.GetApplicationDataPath)
            fdExport.FileTypes = {"*.xml"}
            ' The month is not zero-padded in the default name. A May 2020 period gives
            ' Auditor_5_2020.xml.
            fdExport.DefaultFileName = $"Auditor_{minDate.Month}_{minDate.Year}.xml"

            If fdExport.ShowDialog = DialogResult.OK Then

                Dim serializer As New XmlSerializer(GetType(ExportAuditorModel))
                Try
                    ' FileMode.Create replaces any existing file with the same name.
                    Using fs = File.Open(fdExport.FileName, FileMode.Create, FileAccess.Write)
                        serializer.Serialize(fs, exportModel)
                    End Using
                    MIMessageBox.Show(Dictionary.GetResource("strDeltaExpOK") & " " & fdExport.FileName & ".", Dictionary.GetResource("strInformation"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Information)
                Catch ex As Exception
                    ' A write failure is reported to the error log and also shown to the user. The
                    ' form still closes below.
                    ErrorReport.ShowError(ex, "ImportExportOperations.BtnExportAuditor", Dictionary.GetResource("strIOErrorReadingFile"))
                    MIMessageBox.Show(Dictionary.GetResource("strIOErrorReadingFile") & " " & fdExport.FileName & ".", Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                End Try
                ' The form closes with OK after any save attempt, whether or not the write
                ' succeeded.
                DialogResult = DialogResult.OK
                Close()
            End If
            ' Also runs when the save dialog is cancelled, so the busy state is cleared on that
            ' path too.
            CommonModule.Busy(False)
        End If
    End Sub

#End Region

#Region "Import"

    ''' <summary>
    ''' Reads an auditor XML file back into an ExportAuditorModel and imports its operations after
    ''' the user confirms.
    ''' </summary>
    Private Sub btnImportAuditor_Click(sender As Object, e As EventArgs) Handles btnAuditorImport.Click
        If ValidationFields() Then
            Dim importModel As New ExportAuditorModel
            Dim fdImport As New MIFileDialog(MIFileDialog.WindowType.OpenFile, Dictionary.GetResource("FilePathDescription"), CommonModule.GetApplicationDataPath)
            fdImport.FileTypes = {"*.xml"}
            If fdImport.ShowDialog = DialogResult.OK Then
                Dim operationWord As String
                Dim serializer As New XmlSerializer(GetType(ExportAuditorModel))
                Try
                    Using fs = File.OpenRead(fdImport.FileName)
                        ' Any deserialization error, including a file of another XML shape, ends
                        ' the import with a warning and without touching the database.
                        importModel = CType(serializer.Deserialize(fs), ExportAuditorModel)
                    End Using
                Catch ex As Exception
                    MIMessageBox.Show("Файлът не съдържа информация за импорт на операции от одиторски файл. " & fdImport.FileName & ".", Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                    Return
                End Try
                ' Picks the singular or plural word for the confirmation text.
                If importModel.Order.Count = 1 Then
                    operationWord = "операция. "
                Else
                    operationWord = "операции. "
                End If
                ' The prompt counts only sale orders, not refunds. Answering No leaves the form
                ' open.
                If MIMessageBox.Show(String.Format("Одиторският файл съдържа {0} ", importModel.Order.Count) & operationWord & "Желаете ли импорт на данни?", Dictionary.GetResource("strInformation"), MIMessageBox.MIMessageBoxButtons.YesNo, MIMessageBox.MIMessageBoxIcon.Information) = MIMessageBox.DialogResult.Yes Then
                    CommonModule.Busy(True)
                    ' On failure the transaction is rolled back here, after the error message. On
                    ' both outcomes the form closes afterwards.
                    If OperationImport(importModel) Then
                        CommonModule.Busy(False)
                        MIMessageBox.Show(Dictionary.GetResource("strImportFromMWPLightSuccessful") & " " & fdImport.FileName & ".", Dictionary.GetResource("strInformation"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Information)
                    Else
                        CommonModule.Busy(False)
                        MIMessageBox.Show(Dictionary.GetResource("lblTitleParams.Text"), Dictionary.GetResource("strImportError"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Error)
                        dbApplication.RollBackTransaction()
                    End If
                    Close()
                End If
            End If
        End If
    End Sub

#End Region

End Class
End Namespace
