' Collects the print and posting parameters for a tax document (a sale invoice, a credit note or a
' debit note) and keeps the results on m_Document and in several m_ fields. Event handlers save
' the chosen print options when the form closes and let the user pick a base invoice for credit
' and debit notes. They also fill in and check the recipient, the number and the partner. Helper
' methods bind payment types, read a payment end date and rearrange controls for each language or
' alternative layout. GetSrcDocID turns the typed base invoice number into an account ID in
' m_SrcDocID. m_PrintAgain decides which set of settings files is written, and m_PartnerChanged
' records that the partner was replaced.
Imports System.Data.OleDb
Imports System.IO
Imports Microsoft.VisualBasic.FileIO.FileSystem

Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports CrystalDecisions.ReportSource
Imports Telbebex.Operations.TaxDocument
Imports Telbebex.Common
Imports Telbebex.Data
Imports Telbebex.Nomenclatures
Imports Telbebex.ReportEngine
Imports System.Drawing.Printing
Imports Telbebex.Controls
Imports Telbebex.Resources
Imports Telbebex.Controls.IntervalPanel.IntervalPanel
Imports Telbebex.Common.CommonModule
Imports Telbebex.Controls.S1C.ViaSql
Imports Telbebex.TaxDevice
Imports Excel = Microsoft.Office.Interop.Excel

Namespace Operations
Partial Public Class TaxDocumentForm
    Inherits MIForm

#Region "Properties"
    ''' <summary>
    ''' The settings file depends on two things: m_PrintAgain and the operation type, which gives
    ''' six files in all. Only the invoice files include chbToCashDevice. The print-again lists
    ''' leave out cbPaymentType and put rbOriginalOnly before chbDocGrouping, so each file has its
    ''' own control list.
    ''' </summary>
    Private Sub InvoiceParametersForm_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        If Not m_PrintAgain Then
            Select Case m_Document.Details.OperType
                Case TOperType.CreditNote
                    Serialization.Save("CreditNoteParamForm3.dat", New Object() {Me, rbCopy, rbOriginal, rbOriginal2, cbPaymentType, chbDocGrouping, rbOriginalOnly, chbElectronicInvoice, chbSendDocByEMail})
                Case TOperType.DebitNote
                    Serialization.Save("DebitNoteParamForm3.dat", New Object() {Me, rbCopy, rbOriginal, rbOriginal2, cbPaymentType, chbDocGrouping, rbOriginalOnly, chbElectronicInvoice, chbSendDocByEMail})
                Case Else
                    Serialization.Save("InvoiceParamForm3.dat", New Object() {Me, chbToCashDevice, rbCopy, rbOriginal, rbOriginal2, cbPaymentType, chbDocGrouping, rbOriginalOnly, chbElectronicInvoice, chbSendDocByEMail})
            End Select
        Else
            Select Case m_Document.Details.OperType
                Case TOperType.CreditNote
                    Serialization.Save("CreditNoteParamFormPrint3.dat", New Object() {Me, rbCopy, rbOriginal, rbOriginal2, rbOriginalOnly, chbDocGrouping, chbElectronicInvoice, chbSendDocByEMail})
                Case TOperType.DebitNote
                    Serialization.Save("DebitNoteParamFormPrint3.dat", New Object() {Me, rbCopy, rbOriginal, rbOriginal2, rbOriginalOnly, chbDocGrouping, chbElectronicInvoice, chbSendDocByEMail})
                Case Else
                    Serialization.Save("InvoiceParamFormPrint3.dat", New Object() {Me, chbToCashDevice, rbCopy, rbOriginal, rbOriginal2, rbOriginalOnly, chbDocGrouping, chbElectronicInvoice, chbSendDocByEMail})
            End Select
        End If
    End Sub
#End Region

#Region "Form Events"

    ''' <summary>
    ''' Acts only on F4, and only for credit and debit notes. The chooser is limited to EditInvoice
    ''' documents. The chosen number is padded to ten digits, so 123 becomes "0000000123". The
    ''' date's Tag gets the short date string, and its Text gets the Date converted implicitly.
    ''' </summary>
    Private Sub tbExternalInvoiceNumber_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles tbExternalInvoiceNumber.KeyDown
        If e.KeyCode = Keys.F4 Then
            Select Case m_Document.Details.OperType
                Case TOperType.CreditNote, TOperType.DebitNote
                    Using formDocuments As New ChooseDocumentForm(m_Document.DatabaseApplication, m_Document.DatabaseReplication, m_Document.Config)
                    formDocuments.ChosenDocumentType = DocumentType.EditInvoice
                    If formDocuments.ShowDialog() = DialogResult.OK Then
                        tbExternalInvoiceNumber.Text = Format(formDocuments.SelectedDocNumber, "0000000000")
                        tbExternalInvoiceDate.Tag = formDocuments.SelectedDocDate.ToShortDateString
                        tbExternalInvoiceDate.Text = formDocuments.SelectedDocDate
                    End If
                    End Using
            End Select
        End If
    End Sub

    Private Sub tbExternalInvoiceNumber_DoubleClick(sender As System.Object, e As System.EventArgs) Handles tbExternalInvoiceNumber.DoubleClick
        ' Builds a synthetic F4 press, so a double-click follows the same path and the same
        ' operation-type limit as the key.
        tbExternalInvoiceNumber_KeyDown(sender, New KeyEventArgs(Keys.F4))
    End Sub

    Private Sub cbRecipient_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles cbRecipient.SelectedIndexChanged
        ' The separator entry is only a divider in the list and not a recipient; selecting it
        ' clears the text, which raises TextChanged.
        If cbRecipient.Text = strSeparator Then cbRecipient.Text = String.Empty
    End Sub

    ''' <summary>
    ''' Every change to the recipient text looks up that recipient's EGN in documents and overwrites
    ''' cbEGN. If the lookup throws, the error is shown and the recipient text is cleared.
    ''' </summary>
    Private Sub cbRecipient_TextChanged(sender As Object, e As System.EventArgs) Handles cbRecipient.TextChanged
        Try
            Dim sql As String = "SELECT EGN FROM documents WHERE Recipient = ?"
            cbEGN.Text = CStr(m_Document.DatabaseApplication.ExecuteScalar(sql, cbRecipient.Text))
        Catch ex As Exception
            ErrorReport.ShowError(ex, "cbRecipient_TextChanged", "")
            cbRecipient.Text = String.Empty
        End Try
    End Sub

    ''' <summary>
    ''' Lists the recipients that appeared on this partner's sale or consignation accounting
    ''' documents dated in the last 30 days. The inner query groups by Recipient and keeps each
    ''' recipient's earliest date and lowest ID, and the outer query sorts them newest first. The
    ''' partner's MOL2 is skipped inside the loop and added once at the end.
    ''' </summary>
    Private Sub FillRecipientCombo()
        Dim sql As String = String.Empty
        Dim sMol As String = String.Empty
        Dim readerDocs As IDataReader = Nothing

        Try
            sql = "SELECT MOL2 FROM partners WHERE ID = ?"
            Dim sMolF As String = m_Document.DatabaseApplication.ExecuteScalar(sql, m_Document.Details.PartnerID)
            ' Turns an empty MOL2 into String.Empty before it is compared with each recipient and
            ' appended.
            sMolF = IIf(String.IsNullOrEmpty(sMolF), String.Empty, sMolF)
            sql = "SELECT InvoiceDate, Recipient, ID FROM (SELECT MIN(d.InvoiceDate) AS InvoiceDate, MIN(d.ID) AS ID, d.Recipient FROM documents d, operations o WHERE 1=1 " & _
              " AND o.OperType = d.OperType " & _
              " AND o.Acct = d.Acct " & _
              " AND d.OperType IN (?, ?) " & _
              " AND d.Recipient <> ' '" & _
              " AND o.PartnerID = ? AND d.InvoiceDate >= ? GROUP BY Recipient) doc ORDER BY InvoiceDate DESC, ID DESC"
            readerDocs = m_Document.DatabaseApplication.ExecuteReader(sql,
                                                                      CInt(TOperType.Sale),
                                                                      CInt(TOperType.ConsignationAccounting),
                                                                      m_Document.Details.PartnerID,
                                                                      Date.Now.Date.AddDays(-30))
            While readerDocs.Read()
                If CStr(readerDocs.Item(1)) <> sMolF Then
                    cbRecipient.Items.Add(CStr(readerDocs.Item(1)))
                End If
            End While
            ' Added after the loop whether or not it is empty, so the partner's own MOL2 is always
            ' the last entry.
            cbRecipient.Items.Add(sMolF)
        Catch ex As Exception
            ' Clears whatever was added before the failure, so the user never sees a partial list.
            cbRecipient.Items.Clear()
            ErrorReport.ShowError(ex, "InvoiceParametersForm.FillRecipientCombo", "")
        Finally
            ' Runs on both success and failure, so the reader is always closed even when reading
            ' throws.
            If readerDocs IsNot Nothing Then
                readerDocs.Close()
                readerDocs.Dispose()
            End If
        End Try
    End Sub

    Private Sub LabelPartnerPreview_DoubleClick(sender As System.Object, e As System.EventArgs) Handles lblPartnerPreview.DoubleClick
        ' Without a partners object there is nothing to choose from. The list is reloaded each
        ' time so the picker shows current data.
        If m_Partners Is Nothing Then Exit Sub

        m_Partners.Load()
        Dim formPartners As New PartnersForm(m_Partners, False, True)

        If formPartners.ShowDialog() = DialogResult.OK Then
            lblPartnerPreview.Text = m_Partners.Partner.Company
            ' The document's partner is changed only when the dialog returns OK, and
            ' m_PartnerChanged records that it happened.
            m_Document.PartnerID = m_Partners.Partner.ID
            m_PartnerChanged = True
        End If
    End Sub

    Private Sub tbNumber_TextChanged(sender As System.Object, e As System.EventArgs) Handles tbNumber.TextChanged
        ' The checks apply only when DocsByObjects is on. AndAlso and the order of the branches
        ' make sure IsNumeric passes before CLng runs. For example, "2147483648" is numeric but
        ' larger than Integer.MaxValue (2147483647), so OK is disabled.
        If m_Document.Config.DocsByObjects AndAlso Not IsNumeric(tbNumber.Text) Then
            InvoiceErrorProvider.SetError(tbNumber, Dictionary.GetResource("strNonNumericInvoice"))
            btnOK.Enabled = False
        ElseIf m_Document.Config.DocsByObjects AndAlso CLng(tbNumber.Text) > Integer.MaxValue Then
            InvoiceErrorProvider.SetError(tbNumber, Dictionary.GetResource("strNumberTooHigh"))
            btnOK.Enabled = False
        Else
            InvoiceErrorProvider.SetError(tbNumber, String.Empty)
            btnOK.Enabled = True
        End If
    End Sub

#End Region

#Region "Methods"
    ''' <summary>
    ''' Opens the named workbook from the Templates folder under the startup path. It then attaches
    ''' to the running Excel and calls the workbook's PassParameter macro with the document number.
    ''' An empty or blank name does nothing. Any failure shows the generic Excel error message.
    ''' </summary>
    Sub PrintExcelDocument(ByVal excelDocFileName As String)
        Try
            If (excelDocFileName.Trim <> String.Empty) Then
                Dim path As String = IO.Path.Combine(IO.Path.Combine(Application.StartupPath, "Templates"), excelDocFileName)
                If IO.File.Exists(path) Then
                    ' Opens the file with its associated application, so that an Excel instance is
                    ' running when GetActiveObject looks for one.
                    Process.Start(path)
                End If
                Dim xlapp As Excel.Application
                Try
                    xlapp = CType(Runtime.InteropServices.Marshal.GetActiveObject("Excel.Application"), Excel.Application)
                Catch ex As NotImplementedException
                    ' Mono keeps no table of running COM objects to attach to: Excel is started
                    ' here and the template opened in it.
                    xlapp = CType(CreateObject("Excel.Application"), Excel.Application)
                    If IO.File.Exists(path) Then xlapp.Workbooks.Open(path)
                End Try
                Dim sDocNumber As String
                sDocNumber = m_Document.Details.Number

                Try
                    ' Errors from the macro call, such as a workbook that has no PassParameter
                    ' macro, are ignored on purpose.
                    xlapp.ActiveWorkbook.Application.Run("PassParameter", sDocNumber)
                Catch
                End Try

            End If
        Catch
            MIMessageBox.Show(Dictionary.GetResource("strExcelError"), Dictionary.GetResource("strErrorCaption"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FillPaymentTypes()
        ' The first argument is true when the config allows cash payment or when the operation is
        ' neither a sale nor consignation accounting. The cash setting therefore limits only those
        ' two operation types.
        Dim paymentTypesTable As DataTable = m_PayTypes.GetAvailablePaymentTypes(m_Document.Config.IsPaymentCashAllowed OrElse Not (m_Document.Details.OperType = TOperType.Sale OrElse m_Document.Details.OperType = TOperType.ConsignationAccounting OrElse m_Document.Details.OperType = TOperType.ConsignationAccounting),
                                                                                 m_Document.Details.OperType, m_Document.Config.isRegulation18)

        cbPaymentType.Items.Clear()

        ' The display and value members are set before DataSource, so the combo binds straight
        ' away to Name for its text and ID for its value.
        cbPaymentType.DisplayMember = "Name"
        cbPaymentType.ValueMember = "ID"
        cbPaymentType.DataSource = paymentTypesTable
    End Sub

    ''' <summary>
    ''' Reads the end date of the Mode -1 payment for the document's first account from the
    ''' replication database. Any exception makes it return the current date and time instead.
    ''' </summary>
    Private Function GetPaymentEndDate() As Date
        Dim sql As String
        Dim paymentEndDate As Date
        Try
            sql = "SELECT EndDate FROM payments WHERE OperType = ? AND Acct = ? AND [Mode] = -1"
            paymentEndDate = CType(m_Document.DatabaseReplication.ExecuteScalar(sql, CInt(m_Document.Details.OperType), m_Document.Accounts(0).Acct), Date)
        Catch ex As Exception
            paymentEndDate = Date.Now
        End Try
        Return paymentEndDate
    End Function

    Private Sub LocalizeControlsByLanguage()
        ' Sets fixed widths for Turkish, Romanian and English; any other language keeps the
        ' designer layout. Romanian and English share most values, and English also resizes
        ' lbDealPlace and raises it by 8 px. The buttons are shifted relative to where they
        ' already are: 5 px for Turkish, 8 px for the others.
        Select Case CType(m_Document.Config.Language, TLanguage)
            Case TLanguage.Turkish
                grpInformation.Width = 532
                lblTotalSum.Width = 150
                grpPrint.Width = 172
                rbCopy.Width = 160
                rbOriginalOnly.Width = 160
                rbOriginal.Width = 160
                rbOriginal2.Width = 160
                grpCopies.Width = 172
                chbDocGrouping.Width = 160
                chbToCashDevice.Width = 160
                chbElectronicInvoice.Width = 160
                grpAdditional.Width = 533
                tbTaxDate.Width = 114
                cbReason.Width = 433
                cbDescription.Width = 433
                cbDealPlace.Width = 433
                btnOK.Location = New System.Drawing.Point(btnOK.Location.X + 5, btnOK.Location.Y)
                btnCancel.Location = New System.Drawing.Point(btnCancel.Location.X + 5, btnCancel.Location.Y)
            Case TLanguage.Romanian
                grpInformation.Width = 537
                lblTotalSum.Width = 155
                grpPrint.Width = 177
                rbCopy.Width = 165
                rbOriginalOnly.Width = 165
                rbOriginal.Width = 165
                rbOriginal2.Width = 165
                grpCopies.Width = 177
                chbDocGrouping.Width = 165
                chbToCashDevice.Width = 165
                chbElectronicInvoice.Width = 165
                grpAdditional.Width = 538
                tbTaxDate.Width = 119
                cbReason.Width = 438
                cbDescription.Width = 438
                cbDealPlace.Width = 438
                btnOK.Location = New System.Drawing.Point(btnOK.Location.X + 8, btnOK.Location.Y)
                btnCancel.Location = New System.Drawing.Point(btnCancel.Location.X + 8, btnCancel.Location.Y)
            Case TLanguage.English
                grpInformation.Width = 537
                lblTotalSum.Width = 155
                grpPrint.Width = 177
                rbCopy.Width = 165
                rbOriginalOnly.Width = 165
                rbOriginal.Width = 165
                rbOriginal2.Width = 165
                grpCopies.Width = 177
                chbDocGrouping.Width = 166
                chbToCashDevice.Width = 166
                chbElectronicInvoice.Width = 166
                grpAdditional.Width = 538
                tbTaxDate.Width = 119
                cbReason.Width = 438
                cbDescription.Width = 438
                cbDealPlace.Width = 438
                lbDealPlace.Width = 74
                lbDealPlace.Height = 28
                btnOK.Location = New System.Drawing.Point(btnOK.Location.X + 8, btnOK.Location.Y)
                btnCancel.Location = New System.Drawing.Point(btnCancel.Location.X + 8, btnCancel.Location.Y)
                lbDealPlace.Location = New System.Drawing.Point(lbDealPlace.Location.X, lbDealPlace.Location.Y - 8)
        End Select
    End Sub

    ''' <summary>
    ''' Swaps the places of the description and recipient fields. First the two exchange locations,
    ''' and the saved size lets them exchange sizes too. Next, description and external invoice
    ''' number exchange vertical positions, and the external date follows the number. Last, each
    ''' control moves to the other group box, so the recipient ends up in grpAdditional and the
    ''' description in grpBase.
    ''' </summary>
    Private Sub ChangeLayoutOfSomeFields()
        Dim savedPositionLblDescription As Point = lblDescription.Location
        Dim savedPositionCbDescription As Point = cbDescription.Location
        Dim savedSizeCbDescription As Size = cbDescription.Size
        lblDescription.Location = lbRecipient.Location
        cbDescription.Location = cbRecipient.Location
        lbRecipient.Location = savedPositionLblDescription
        lbRecipient.Size = lblDescription.Size
        cbRecipient.Location = savedPositionCbDescription
        cbDescription.Size = cbRecipient.Size
        cbRecipient.Size = savedSizeCbDescription
        lblDescription.Text = Dictionary.GetResource("lblNote1.Text")

        savedPositionLblDescription = lblDescription.Location
        savedPositionCbDescription = cbDescription.Location
        lblDescription.Location = lbExternalInvoiceNumber.Location
        ' Only Top is changed here, so the description keeps the left edge it took from the
        ' recipient combo.
        cbDescription.Top = tbExternalInvoiceNumber.Top
        lbExternalInvoiceNumber.Location = savedPositionLblDescription
        tbExternalInvoiceNumber.Top = savedPositionCbDescription.Y
        lbExternalInvoiceDate.Top = lbExternalInvoiceNumber.Top
        tbExternalInvoiceDate.Top = tbExternalInvoiceNumber.Top

        ' Locations are relative to the parent. The positions are exchanged first, and then each
        ' control moves into the other group, so it lands where its counterpart used to be.
        grpBase.Controls.Remove(lbRecipient)
        grpAdditional.Controls.Add(lbRecipient)
        grpBase.Controls.Add(lblDescription)
        grpAdditional.Controls.Remove(lblDescription)
        grpBase.Controls.Remove(cbRecipient)
        grpAdditional.Controls.Add(cbRecipient)
        grpBase.Controls.Add(cbDescription)
        grpAdditional.Controls.Remove(cbDescription)
    End Sub

    ''' <summary>
    ''' Moves the reason fields into grpBase at the EGN position and gives them tab order 5, with
    ''' provider at 6 and EGN at 7. EGN moves 24 px below the composer and provider row.
    ''' grpAdditional loses 24 px of height, and its remaining fields move up 24 px to close the
    ''' gap. grpBase grows 6 px, and grpPrint moves down by the same amount.
    ''' </summary>
    Private Sub ChangeLayoutOfSomeFields2()
        grpAdditional.Controls.Remove(lblReason)
        grpBase.Controls.Add(lblReason)
        grpAdditional.Controls.Remove(cbReason)
        grpBase.Controls.Add(cbReason)
        lblReason.Location = lbEGN.Location
        cbReason.Location = cbEGN.Location
        cbReason.Size = cbEGN.Size
        cbReason.TabIndex = 5
        cbProvider.TabIndex = 6

        lbEGN.Location = lbComposer.Location
        lbEGN.Top += 24
        cbEGN.Location = cbProvider.Location
        cbEGN.Top += 24
        cbEGN.TabIndex = 7

        grpBase.Height += 6
        grpPrint.Top += 6

        grpAdditional.Top += 24
        grpAdditional.Height -= 24

        lblDescription.Top -= 24
        cbDescription.Top -= 24
        lbDealPlace.Top -= 24
        cbDealPlace.Top -= 24

        ' These labels get fixed texts rather than Dictionary resources, and the text differs only
        ' between Invoice and every other operation type.
        If m_Document.Details.OperType = TOperType.Invoice Then
            lblNumber.Text = "Numar NIR"
            lbExternalInvoiceNumber.Text = "Factura furnizor"
        Else
            lblNumber.Text = "Numar fact"
            lbExternalInvoiceNumber.Text = "Nr fact de baza"
        End If
    End Sub

    ''' <summary>
    ''' Does something only when Regulation 18 is on and the document is a credit or debit note;
    ''' otherwise m_SrcDocID is left as it is. It looks up sale and consignation accounting
    ''' documents whose InvoiceNumber matches the typed base number. With several matches the user
    ''' picks one from a chooser limited to their Acct values, and cancelling gives 0. With exactly
    ''' one match its Acct is used. With none a warning is shown and the value is 0.
    ''' </summary>
    Private Sub GetSrcDocID()
        If m_Document.Config.isRegulation18 AndAlso (m_Document.Details.OperType = TOperType.CreditNote OrElse m_Document.Details.OperType = TOperType.DebitNote) Then
            Dim dt As DataTable = m_Document.DatabaseApplication.ExecuteDataset("SELECT Acct FROM documents WHERE OperType IN (?, ?) AND InvoiceNumber = ?", CInt(TOperType.Sale), CInt(TOperType.ConsignationAccounting), tbExternalInvoiceNumber.Text).Tables(0)
            If dt.Rows.Count > 1 Then
                Using ChooseDocForm As New ChooseDocumentForm(m_Document.DatabaseApplication, m_Document.DatabaseReplication, m_Document.Config)
                    SetHelpKeyword(ChooseDocForm, Dictionary.GetResource("ChooseDocumentForm.Text"))
                    ChooseDocForm.ChosenDocumentType = DocumentType.PrintAgainSale
                    Dim lstFilterOperationAccts As New List(Of Integer)
                    For Each row As DataRow In dt.Rows
                        lstFilterOperationAccts.Add(CInt(row.Item("Acct")))
                    Next
                    ' Limits the chooser to the accounts found above, so the user can only pick
                    ' among documents that carry this invoice number.
                    ChooseDocForm.ListFilterOperationAccts = lstFilterOperationAccts
                    If ChooseDocForm.ShowDialog() = DialogResult.OK Then
                        m_SrcDocID = ChooseDocForm.SelectedDocNumber
                    Else
                        m_SrcDocID = 0
                    End If
                End Using
            ElseIf dt.Rows.Count = 1 Then
                m_SrcDocID = CInt(dt.Rows(0).Item("Acct"))
            Else
                MIMessageBox.Show(Dictionary.GetResource("strNoSaleOrConsigAccounting"),
                                            Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                m_SrcDocID = 0
            End If
        End If
    End Sub
#End Region

End Class
End Namespace
