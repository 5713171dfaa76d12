' Prints a partner's payment statement through an Excel template and runs group payments for one
' partner. ShowPaymentStatement has ExecuteDatFileInExcel copy a .dat template from the Templates
' folder to an .xls copy and open it. The excelFileStarted field carries the launch result back,
' and only then is the partner ID handed to a workbook macro. GroupPaymentByPartner gathers
' documents through AddDocumentData and builds a Payments object. It shows the edit dialog, checks
' the fiscal printer with IsConnected when a receipt is wanted, then commits, prints and disposes.
' HasGroupPaymentSingleRow and GenerateExcelDataset read balances and statement data for a
' partner.
Imports Telbebex.Common.CommonModule
Imports Telbebex.Setup
Imports Telbebex.Controls
Imports Telbebex.Resources
Imports Telbebex.WarehousePro

Namespace Operations
Partial Public Class PaymentsForm
    Inherits MIForm

#Region " Print Payment Statement "
    Private Sub ShowPaymentStatement()
        Dim fileNameDat As String = "PaymentStatement.dat"
        Dim PartID As Integer
        ' The grid must be bound to a DataView and have a current row, since the partner is read
        ' from the view item at the current row's index.
        PartID = DirectCast(dgView.DataSource, DataView).Item(dgView.CurrentRow.Index).Item("PartnerID")

        Try
            ' ExecuteDatFileInExcel shows its own messages on failure and leaves excelFileStarted
            ' False, so only a successful launch goes on to the macro call.
            Me.ExecuteDatFileInExcel(fileNameDat)
            If Not excelFileStarted Then Exit Sub
            Dim excelApp As Microsoft.Office.Interop.Excel.Application
            ' GetActiveObject attaches to an Excel instance already registered as running; if none
            ' is found it throws, and the catch below shows the Excel error message.
            excelApp = System.Runtime.InteropServices.Marshal.GetActiveObject("Excel.Application")

            PartID = DirectCast(dgView.DataSource, DataView).Item(dgView.CurrentRow.Index).Item("PartnerID")
            ' The "PassParameter" macro runs in whichever workbook is active in that Excel
            ' instance, receiving the partner ID as its only argument.
            excelApp.ActiveWorkbook.Application.Run("PassParameter", PartID)
        Catch ex As Exception
            MIMessageBox.Show(Dictionary.GetResource("strExcelError"), Dictionary.GetResource("strErrorCaption"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Set False at the start of each ExecuteDatFileInExcel call and True only after Process.Start
    ''' returns without an exception.
    ''' </summary>
    Private excelFileStarted As Boolean

    Private Sub ExecuteDatFileInExcel(ByVal fileNameDat As String)
        excelFileStarted = False
        Dim newInvoiceTemplateFileName As String
        Dim finvoiceTemplatePath As String
        ' Drops the last three characters and appends "xls": "PaymentStatement.dat" (20 chars)
        ' keeps "PaymentStatement." and becomes "PaymentStatement.xls"; this presumes a
        ' three-letter extension.
        Dim withNewExtension As String = fileNameDat.Substring(0, fileNameDat.Length - 3) & "xls"
        finvoiceTemplatePath = System.IO.Path.Combine(System.IO.Path.Combine(Application.StartupPath, "Templates"), fileNameDat)
        newInvoiceTemplateFileName = System.IO.Path.Combine(System.IO.Path.Combine(Application.StartupPath, "Templates"), withNewExtension)

        If System.IO.File.Exists(finvoiceTemplatePath) Then
            Busy(True)
            Try
                ' Overwrite is True, so an earlier copy is replaced; an IOException, such as a
                ' locked target, shows a message and leaves with the flag still False.
                System.IO.File.Copy(finvoiceTemplatePath, newInvoiceTemplateFileName, True)
            Catch exIO As System.IO.IOException
                MIMessageBox.Show(GetResStringWithParams(Dictionary.GetResource("strFileOpenError"), New String() {newInvoiceTemplateFileName}), Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Error)
                Busy(False)
                Exit Sub
            End Try

            Try
                ' Opens the .xls through the shell's file association; a Win32Exception here means
                ' the associated program could not be started.
                System.Diagnostics.Process.Start(newInvoiceTemplateFileName)
                excelFileStarted = True
            Catch w32Ex As System.ComponentModel.Win32Exception
                MIMessageBox.Show(Dictionary.GetResource("strExcelError"), Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Error)
            Catch ex As Exception
                ErrorReport.ShowError(ex, "PaymentsForm.ExecuteDatFileInExcel", Dictionary.GetResource("strExportError"))
            End Try
            ' Reached after either catch as well as after success, so the busy state is always
            ' cleared on this branch.
            Busy(False)
        Else
            ' A missing template reports the .xls target path in the message, not the .dat source.
            MIMessageBox.Show(GetResStringWithParams(Dictionary.GetResource("strFileOpenError"), New String() {newInvoiceTemplateFileName}), Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Error)
        End If

    End Sub

#End Region

#Region " Group payment "

#Region " DataMember "

#End Region

    Private Function GroupPaymentByPartner(ByVal partnerID As Integer, ByRef Acct As Long, ByRef operType As TOperType) As Boolean
        Dim selectedDocs As List(Of DocumentData) = Nothing
        Dim docData As DocumentData
        Dim paym As Payments = Nothing

        Try
            selectedDocs = New List(Of DocumentData)

            ' With one selected row, every row of the payments table is scanned for that partner;
            ' with several, only the selected grid rows are considered; both passes skip zero
            ' balances.
            If Me.dgView.SelectedRows.Count = 1 Then
                For Each data As DataRow In dsPayment.Tables("payments").Rows
                    Me.AddDocumentData(partnerID, Acct, operType, docData, selectedDocs, data, True)
                Next
            Else
                For i As Integer = 0 To Me.dgView.SelectedRows.Count - 1
                    Me.AddDocumentData(partnerID, Acct, operType, docData, selectedDocs, Me.dgView.SelectedRows(i), True)
                Next
            End If

            ' Fallback when nothing with a balance was found: the selected rows are retried
            ' without the balance check, stopping at the first one accepted.
            If selectedDocs.Count = 0 Then
                For i As Integer = 0 To Me.dgView.SelectedRows.Count - 1
                    If Me.AddDocumentData(partnerID, Acct, operType, docData, selectedDocs, Me.dgView.SelectedRows(i), False) Then
                        Exit For
                    End If
                Next
            End If

            ' Nothing usable was found, so the function ends with its default False.
            If selectedDocs.Count = 0 Then Exit Function

            paym = New Payments(Me.dbApplication, Me.dbReplication, Me.config, _
                                                operType, _
                                                partnerID, _
                                                selectedDocs, _
                                                True, _
                                                0)

            ' An empty PaymentTable means the chosen documents have nothing unpaid, which is
            ' reported instead of opening the dialog.
            If paym.PaymentTable.Rows.Count > 0 Then

                Dim payEditForm As PaymentsEditForm = New PaymentsEditForm(paym)
                Dim result As DialogResult = payEditForm.ShowDialog()
                payEditForm.Dispose()
                If result = DialogResult.OK Then
                    Busy(True)
                    ' With a receipt requested, changes are committed only after the fiscal print
                    ' succeeds; a failed print or no printer connection disposes without
                    ' committing and returns False.
                    If payEditForm.PrintReceipt Then
                        If IsConnected() Then
                            If paym.PrintReceipt(payEditForm.GetDeductionAmount, Nothing, Nothing) Then
                                paym.CommitChanges()
                            Else
                                MIMessageBox.Show(Dictionary.GetResource("strPrintError"), Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                                paym.Dispose()
                                Return False
                            End If
                        Else
                            paym.Dispose()
                            Return False
                        End If
                    Else
                        paym.CommitChanges()
                    End If
                    ' The document print runs after the commit, whichever commit path was taken.
                    If payEditForm.PrintDocument Then
                        paym.PrintDocument("GroupPayment")
                    End If
                    paym.Dispose()
                    Return True
                Else
                    paym.Dispose()
                End If
            Else
                paym.Dispose()
                MIMessageBox.Show(Dictionary.GetResource("strNoUnpaidDocs"), Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Exclamation)
            End If

        Catch ex As Exception
            ' Any exception clears the busy state, releases the Payments object if it was created
            ' and reports under the "PaymentsForm.GroupPayment" label.
            Busy(False)
            If paym IsNot Nothing Then paym.Dispose()
            ErrorReport.ShowError(ex, "PaymentsForm.GroupPayment", "")
        End Try
        Return False
    End Function

    ''' <summary>
    ''' rowData is either a DataRow or a grid row bound to a DataRowView. Returns False, adding
    ''' nothing, for another partner, for a zero balance when checkRemaining is set, or when
    ''' CheckObjectRestriction returns True.
    ''' </summary>
    Private Function AddDocumentData(ByRef partnerID As Integer, _
                                     ByRef Acct As Long, _
                                     ByRef operType As TOperType, _
                                     ByRef docData As DocumentData, _
                                     ByRef selectedDocs As List(Of DocumentData), _
                                     ByRef rowData As Object, _
                                     ByVal checkRemaining As Boolean) As Boolean
        Dim data As DataRow
        If rowData.GetType Is GetType(DataRow) Then
            data = DirectCast(rowData, DataRow)
        Else
            data = DirectCast(DirectCast(rowData, DataGridViewRow).DataBoundItem, DataRowView).Row
        End If

        ' A Remaining within 1e-7 of zero counts as settled: 0.00000005 is rejected while 0.01 is
        ' accepted; a different partner is rejected whether or not checkRemaining is set.
        If (checkRemaining AndAlso (CDbl(data("Remaining")) < 0.0000001 AndAlso _
                (CDbl(data("Remaining")) > -0.0000001))) OrElse _
        CInt(data("PartnerID")) <> partnerID Then Return False

        ' The document number is converted with CInt before being widened into the Long Acct, and
        ' it is later narrowed back with CInt for DocNo.
        Acct = CInt(data("Document"))
        operType = CType(data("OperationType"), TOperType)
        partnerID = CInt(data("PartnerID"))

        ' Documents that CheckObjectRestriction flags are skipped, although Acct and operType have
        ' already been overwritten for the caller.
        If Me.CheckObjectRestriction(Acct, operType, False) Then Return False

        docData.DocNo = CInt(Acct)
        docData.OperType = operType
        docData.PartnerID = partnerID
        ' The same docData variable is refilled on each call, and each Add stores its current
        ' field values.
        selectedDocs.Add(docData)
        Return True
    End Function


    ''' <summary>
    ''' True only when exactly one row is selected and the net non-zero remaining of its partner's
    ''' unrestricted documents is non-zero; balances of +50 and -50 net to zero and give False.
    ''' </summary>
    Private Function HasGroupPaymentSingleRow() As Boolean
        Dim partID As Integer
        Dim dblRemaining As Double
        If Me.dgView.SelectedRows.Count <> 1 Then Return False

        partID = DirectCast(dgView.DataSource, DataView).Item(dgView.CurrentRow.Index).Item("PartnerID")

        For Each data As DataRow In dsPayment.Tables("payments").Rows
            ' Writes defaults into the dataset rows themselves, so a null Remaining becomes 0 and
            ' a null PartnerID becomes 1 in the table.
            If IsDBNull(data("Remaining")) Then data("Remaining") = 0
            If IsDBNull(data("PartnerID")) Then data("PartnerID") = 1
            If CDbl(data("Remaining")) > 0.0000001 OrElse CDbl(data("Remaining")) < -0.0000001 Then
                If CInt(data("PartnerID")) = partID Then
                    If Not CheckObjectRestriction(CInt(data("Document")), CType(data("OperationType"), TOperType), False) Then
                        dblRemaining += CDbl(data("Remaining"))
                    End If
                End If
            End If
        Next

        If dblRemaining > 0.0000001 OrElse dblRemaining < -0.0000001 Then Return True Else Return False
    End Function

    Private Function IsConnected() As Boolean

        Dim PrintToFiscal As PrintToFiscalPrinterBase
        ' Picks the printer class from the configured receipt source; an unlisted source leaves no
        ' printer object.
        Select Case config.FPPrintSource
            Case Configuration.TPrintReceiptSource.PrintToFPServerOld
                PrintToFiscal = New PrintToFPServerOld(Me.dbReplication, config)
            Case Configuration.TPrintReceiptSource.PrintToFPManagerNew
                PrintToFiscal = New PrintToFPManagerNew(Me.dbReplication, config)
            Case Configuration.TPrintReceiptSource.PrintToDeviceManager
                PrintToFiscal = New PrintToDeviceManager(Me.dbReplication, config)
            Case Configuration.TPrintReceiptSource.PrintToSmartPrinter
                PrintToFiscal = New PrintToSmartPrinter(Me.dbReplication, config)
            Case Else
                PrintToFiscal = Nothing
        End Select

        Dim Connected As Boolean
        If Not PrintToFiscal Is Nothing Then
            ' IIf evaluates both arguments, so IsConnected() on the printer is called even when
            ' isRegulation18 is False, though the result is then True.
            Connected = IIf(Me.config.isRegulation18, PrintToFiscal.IsConnected(), True)
        Else
            ' With no printer class, the check passes only when isRegulation18 is False.
            Connected = Not Me.config.isRegulation18
        End If
        If Not Connected Then
            MIMessageBox.Show(Dictionary.GetResource("strNoECRConnection"), Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
        End If
        Return Connected

    End Function

    Private Function GenerateExcelDataset(ByVal PartID As Integer) As DataSet

        Dim query As String = String.Empty
        Dim dsToExcelExport As New DataSet

        query += " SELECT payments.Acct, "
        ' The operation name column is chosen by appending the culture abbreviation directly into
        ' the SQL text, both here and in the GROUP BY.
        query += " operationtype." & config.CultureAbbreviation(False) & " AS [Operation], "
        ' Style 104 formats the date as dd.mm.yyyy, and MIN takes the smallest such text per
        ' group.
        query += " MIN(CONVERT(char, payments.Date, 104)) AS [Date], "

        query += " (SELECT Min(InvoiceNumber) FROM documents "
        query += " WHERE documents.acct= payments.Acct and documents.Opertype= payments.Opertype) as Invoice, "

        query += " CONVERT(char, payments.EndDate, 104) as [Enddate], "
        ' DUEDOC sums Qtty*Sign for Mode -1 rows only, while Remaining sums Qtty*Mode*Sign*-1: a
        ' Mode -1 row of 100 and a Mode 1 row of 30, both Sign 1, give DUEDOC 100 and Remaining
        ' 70.
        query += " SUM(CASE payments.Mode WHEN - 1 THEN payments.Qtty ELSE 0 END * payments.Sign)  AS [DUEDOC], "
        query += " SUM(payments.Qtty * payments.Mode * payments.Sign * - 1) AS [Remaining] "

        query += " FROM payments LEFT JOIN operationtype ON payments.OperType = operationtype.ID  "
        ' The ? placeholder is filled positionally by the PartID argument passed to
        ' ExecuteDataset.
        query += " WHERE payments.partnerID = ? "
        query += " AND payments.Opertype IN (2,16,27)"

        query += " GROUP BY payments.Acct, OperType, payments.Enddate, operationtype." & config.CultureAbbreviation(False) & " "
        ' Keeps groups whose Qtty*Mode sum, without Sign, is at least 0.01 away from zero.
        query += " HAVING(Sum(Payments.Qtty * Payments.Mode) <= -0.01 Or Sum(Payments.Qtty * Payments.Mode) >= 0.01)"
        query += " ORDER By [Acct]"

        dsToExcelExport = dbReplication.ExecuteDataset(query, "payments", PartID)

        query = String.Empty
        query += " SELECT partners.Company, partners.City, "
        query += " partners.Address, partners.Phone, partners.MOL, "
        query += " partners.Bulstat, partners.TaxNo, partners.BankName, partners.BankCode "
        query += " FROM partners WHERE partners.ID = ? "
        ' Adds a "partners" table to the same dataset, so the result holds both "payments" and
        ' "partners".
        dbReplication.FillDataset(query, dsToExcelExport, New String() {"partners"}, PartID)

        Return dsToExcelExport

    End Function

#End Region


End Class
End Namespace
