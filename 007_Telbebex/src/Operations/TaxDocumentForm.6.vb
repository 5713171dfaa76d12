' Fills a tax document parameter form when it loads: it builds pick lists from earlier documents,
' shows a partner and total preview, then fills the fields either for a new document or read-only
' from an existing one. Everything hangs off m_Document, which supplies the database connection,
' the configuration (country, VATPrice, isRegulation18), the document Details and the selected
' Accounts. Country and operation type then switch controls on or off, change labels and move
' controls. The steps run in a fixed order, so a later country or permission rule overrides
' whatever earlier steps set on the same control, chbToCashDevice above all. The outer Try reports
' any failure and leaves the form as far as it got.
#Region " Imports "

Imports Telbebex.Common
Imports Telbebex.Common.CommonModule
Imports Telbebex.Controls
Imports Telbebex.Documents
Imports Telbebex.MIDictionary
Imports Telbebex.Operations.TaxDocument
Imports System.Text.RegularExpressions
Imports Telbebex.Data
Imports Telbebex.PayDeskFiscalPrinter
Imports Telbebex.Security

#End Region

Namespace Operations

    Partial Public Class TaxDocumentForm
        Inherits MIForm


#Region " Form Load "


        ''' <summary>
        ''' Runs once on form load, before the user can edit anything. Pick lists are filled first
        ''' because later steps select from them, for example cbProvider.SelectedIndex = 0 and
        ''' cbPaymentType.SelectedIndex = 0. Layout changes come last so they act on the final
        ''' enabled and visible state of each control.
        ''' </summary>
        Private Sub InvoiceParametersForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
            Dim lastMonth As Date
            Dim date_ As Object
            Dim countryHasSeal As Boolean
            Dim dataSet As New DataSet
            LocalizeControlsByLanguage()

            Try
                SetHelpKeyword(Me, m_Document.HelpKeyword)

                Me.Text = m_Document.HelpKeyword
                Dim rowNumber As Int32
                ' Cutoff for the recent-history lists: the day 30 days before now. Passing it
                ' through a "yyyy-MM-dd" string keeps only the date, so the cutoff falls at
                ' midnight of that day.
                lastMonth = Date.Now.AddDays(-30).ToString("yyyy-MM-dd")

                FillPaymentTypes()

                FillRecipientCombo()

                ' The EGN list has no date limit and draws every distinct non-blank EGN from all
                ' documents. The lists below only look at documents from the last 30 days.
                Dim sql As String = " SELECT EGN FROM documents WHERE EGN <> ' ' GROUP BY EGN "
                dataSet = m_Document.DatabaseApplication.ExecuteDataset(sql)
                cbEGN.Items.Clear()
                For rowNumber = 0 To dataSet.Tables(0).Rows.Count - 1
                    cbEGN.Items.Add(CStr(dataSet.Tables(0).Rows(rowNumber).Item(0)))
                Next
                DataDispose(dataSet)

                dataSet = New DataSet
                ' Ordering by ProvCount descending puts the provider used most often in the last
                ' 30 days first, and the new-document branch later selects that first entry.
                ' Column 1 holds the provider name, which is why the loop reads Item(1).
                sql = "SELECT COUNT(Provider) AS ProvCount, Provider FROM documents WHERE 1=1 " & _
                                            " AND Provider <> ' ' " & _
                                            " AND InvoiceDate >= ? " & _
                                            "GROUP BY Provider " & _
                                            "ORDER BY ProvCount DESC"
                dataSet = m_Document.DatabaseApplication.ExecuteDataset(sql, lastMonth)
                cbProvider.Items.Clear()
                For rowNumber = 0 To dataSet.Tables(0).Rows.Count - 1
                    cbProvider.Items.Add(CStr(dataSet.Tables(0).Rows(rowNumber).Item(1)))
                Next
                DataDispose(dataSet)

                sql = " SELECT Reason FROM documents WHERE Reason <> ' ' AND InvoiceDate >= ?" & _
                       " GROUP BY Reason "
                dataSet = m_Document.DatabaseApplication.ExecuteDataset(sql, lastMonth)
                cbReason.Items.Clear()
                For rowNumber = 0 To dataSet.Tables(0).Rows.Count - 1
                    cbReason.Items.Add(CStr(dataSet.Tables(0).Rows(rowNumber).Item(0)))
                Next
                DataDispose(dataSet)

                ' For Belarus deliveries and consignment receipts, the description list comes from
                ' this partner's earlier documents of the same operation type, with no date limit.
                ' Column 0 is Description, and the ID column is read but not used. Every other
                ' case uses descriptions from the last 30 days.
                If (m_Document.Details.OperType = TOperType.Delivery _
                OrElse m_Document.Details.OperType = TOperType.ReceiveConsignationAccounting) _
                AndAlso m_Document.Config.Country = TCountry.Belarus Then
                    sql = "SELECT doc.Description, doc.ID FROM " &
                          "(SELECT MIN(d.InvoiceDate) AS InvoiceDate, MIN(d.ID) AS ID, d.Description FROM documents d, operations o " &
                          "WHERE o.OperType = d.OperType AND o.Acct = d.Acct AND d.OperType = ? AND d.Description <> ' ' AND o.PartnerID = ? " &
                          "GROUP BY [Description]) doc"
                    dataSet = m_Document.DatabaseApplication.ExecuteDataset(sql, m_Document.Details.OperType, m_Document.Details.PartnerID)
                Else
                    sql = " SELECT Description FROM documents WHERE Description <> ' ' AND InvoiceDate >= ?" & _
                           " GROUP BY Description"
                    dataSet = m_Document.DatabaseApplication.ExecuteDataset(sql, lastMonth)
                End If
                cbDescription.Items.Clear()
                For rowNumber = 0 To dataSet.Tables(0).Rows.Count - 1
                    cbDescription.Items.Add(CStr(dataSet.Tables(0).Rows(rowNumber).Item(0)))
                Next
                DataDispose(dataSet)

                sql = " SELECT Place FROM documents WHERE Place <> ' ' AND InvoiceDate >= ?" & _
                    " GROUP BY Place "
                dataSet = m_Document.DatabaseApplication.ExecuteDataset(sql, lastMonth)
                cbDealPlace.Items.Clear()
                For rowNumber = 0 To dataSet.Tables(0).Rows.Count - 1
                    cbDealPlace.Items.Add(CStr(dataSet.Tables(0).Rows(rowNumber).Item(0)))
                Next
                DataDispose(dataSet)

                Dim currencies As Nomenclatures.Currency = Nothing
                Try
                    ' The currency nomenclature is only created so that currencies.Load() fills
                    ' Nomenclatures.Currency.DefaultCurrency for the total label. It is disposed
                    ' on both the success path and the catch path.
                    currencies = New Nomenclatures.Currency(m_Document.DatabaseApplication, m_Document.DatabaseReplication, m_Document.Config)
                    Dim dblSum As Double
                    Dim aAccts As New List(Of String)

                    currencies.Load()

                    ' Picks the price expression that is summed into DocTotal. Sale-side documents
                    ' use PriceOut. VatOut is added only when Config.VATPrice is False.
                    Dim price_field As String = "operations.PriceOut"

                    If Not m_Document.Config.VATPrice Then price_field = "(operations.PriceOut + operations.VatOut)"


                    ' Purchase-side and quote types in Belarus (Delivery, ProformaInvoice, Offer,
                    ' ReceiveConsignationAccounting) use the inbound price columns in the same
                    ' way: PriceIn alone, or PriceIn + VatIn.
                    If m_Document.Config.Country = TCountry.Belarus _
                        AndAlso (m_Document.Details.OperType = TOperType.Delivery _
                        OrElse m_Document.Details.OperType = TOperType.ProformaInvoice _
                        OrElse m_Document.Details.OperType = TOperType.Offer _
                        OrElse m_Document.Details.OperType = TOperType.ReceiveConsignationAccounting) Then

                        If m_Document.Config.VATPrice Then
                            price_field = "operations.PriceIn"
                        Else
                            price_field = "(operations.PriceIn + operations.VatIn)"
                        End If

                    End If

                    For Each sc As Common.SelectedAccountDetails In m_Document.Accounts
                        aAccts.Add(sc.Acct)
                    Next

                    Dim sAccts As String = String.Join(",", aAccts.ToArray)

                    ' Totals quantity times price for each partner across the selected accounts.
                    ' The account numbers are joined with commas into the IN list, so two accounts
                    ' "12" and "15" give "IN (12,15)". The query takes two operation-type
                    ' parameters so that paired types can be summed together.
                    sql = "SELECT partners.Company, partners.Company2, SUM(operations.Qtty * " & price_field & ") AS DocTotal " & _
                    "FROM partners, operations WHERE partners.ID = operations.PartnerID AND (operations.OperType = ? OR operations.OperType = ?) AND operations.Acct IN (" & _
                    sAccts & ") " & _
                    "GROUP BY partners.Company, partners.Company2"
                    ' Sale and ConsignationAccounting are counted together, and so are Delivery
                    ' and ReceiveConsignationAccounting. Any other type passes its own value
                    ' twice, which makes the OR match only that type.
                    If m_Document.Details.OperType = TOperType.Sale Or m_Document.Details.OperType = TOperType.ConsignationAccounting Then
                        dataSet = m_Document.DatabaseApplication.ExecuteDataset(sql, TOperType.Sale, TOperType.ConsignationAccounting)
                    ElseIf m_Document.Details.OperType = TOperType.Delivery Or m_Document.Details.OperType = TOperType.ReceiveConsignationAccounting Then
                        dataSet = m_Document.DatabaseApplication.ExecuteDataset(sql, TOperType.Delivery, TOperType.ReceiveConsignationAccounting)
                    Else
                        dataSet = m_Document.DatabaseApplication.ExecuteDataset(sql, m_Document.Details.OperType, m_Document.Details.OperType)
                    End If
                    ' The preview shows the first partner row: Company2 as the text and Company in
                    ' Tag. If the query returns no rows, Rows(0) throws and the catch block sets
                    ' "NA" and 0.00. The sum still adds up every row, so two partners with 100 and
                    ' 50.5 show "150.50" followed by the default currency code.
                    lblPartnerPreview.Text = CStr(dataSet.Tables(0).Rows(0).Item("Company2"))
                    lblPartnerPreview.Tag = CStr(dataSet.Tables(0).Rows(0).Item("Company"))
                    For Each row As DataRow In dataSet.Tables(0).Rows
                        dblSum += CDbl(row.Item("DocTotal"))
                    Next
                    lblTotalSum.Text = Format(dblSum, "0.00") & " " & Nomenclatures.Currency.DefaultCurrency.Currency
                    currencies.Dispose()

                Catch ex As Exception
                    ' A failure in the preview only affects this inner block. The error is shown,
                    ' placeholder values are filled in, and loading goes on with the rest of the
                    ' form.
                    ErrorReport.ShowError(ex, "TaxDocumentForm.LoadInformationPanel", "")
                    If currencies IsNot Nothing Then currencies.Dispose()
                    lblPartnerPreview.Text = "NA"
                    lblTotalSum.Text = Format(0, "0.00")
                End Try


                ' A new document (m_PrintAgain False) gets a fresh number and the remembered
                ' options. When printing again, the stored details are shown and the edit fields
                ' are locked.
                If Not m_PrintAgain Then
                    With m_Document.Details
                        ' The next number is the value from GetNextAcct plus one when it is
                        ' numeric. If it returns Nothing it counts as "0", which becomes "1". A
                        ' value that is not numeric is kept as it is.
                        .Number = m_Document.GetNextAcct()
                        If .Number Is Nothing Then .Number = "0"
                        If IsNumeric(.Number) Then .Number = (CLng(.Number) + 1).ToString


                        Select Case .OperType
                            Case TOperType.CreditNote
                                ' Each document type restores from its own .dat file. Invoices
                                ' also include chbToCashDevice, and the order of the controls
                                ' listed differs per call.
                                Serialization.Restore("CreditNoteParamForm3.dat", Me, rbCopy, rbOriginal, rbOriginal2, cbPaymentType, chbDocGrouping, rbOriginalOnly, chbElectronicInvoice, chbSendDocByEMail)
                            Case TOperType.DebitNote
                                Serialization.Restore("DebitNoteParamForm3.dat", Me, rbCopy, rbOriginal, rbOriginal2, cbPaymentType, chbDocGrouping, rbOriginalOnly, chbElectronicInvoice, chbSendDocByEMail)
                            Case Else
                                Serialization.Restore("InvoiceParamForm3.dat", Me, chbToCashDevice, rbCopy, rbOriginal, rbOriginal2, cbPaymentType, chbDocGrouping, rbOriginalOnly, chbElectronicInvoice, chbSendDocByEMail)
                        End Select

                        ' New South Korea documents cannot be printed as copies. A restored copy
                        ' choice is switched to original.
                        If m_Document.Config.Country = TCountry.SouthKorea Then

                            rbCopy.Enabled = False
                            rbOriginalOnly.Enabled = True
                            rbOriginal.Enabled = True
                            rbOriginal2.Enabled = True

                            If rbCopy.Checked Then
                                rbCopy.Checked = False
                                rbOriginal.Checked = True
                            End If
                        End If

                        cbPaymentType.SelectedValue = .PaymentTypeID

                        ' Belarus, Kosovo, Serbia and Croatia show the number as it is. Other
                        ' countries pad it with zeros to 10 characters: "42" becomes "0000000042".
                        ' A number longer than 10 characters is reset to "0" first, which shows as
                        ' "0000000000".
                        Select Case m_Document.Config.Country
                            Case TCountry.Belarus, TCountry.Kosovo, TCountry.Serbia, TCountry.Croatia
                                tbNumber.Text = .Number.ToString()
                            Case Else
                                If .Number.Length > 10 Then .Number = "0"
                                tbNumber.Text = StrDup(10 - .Number.Length, "0") & .Number
                        End Select

                        ' Text shows the date in the system short-date format, while Tag keeps the
                        ' short-date string. The tax date starts out equal to the document date.
                        tbDate.Text = .Date.ToString("d", SystemDTFI)
                        tbDate.Tag = .Date.ToShortDateString

                        tbTaxDate.Text = tbDate.Text
                        tbTaxDate.Tag = tbDate.Tag

                        ' In these countries the recipient is filled in beforehand from the
                        ' partner's MOL field. Because of that, the next lines only pick the first
                        ' recipient when the text is still blank.
                        If m_Document.Config.Country = TCountry.Serbia _
                        Or m_Document.Config.Country = TCountry.Kosovo _
                        Or m_Document.Config.Country = TCountry.Croatia Then
                            cbRecipient.Text = CStr(m_Document.DatabaseApplication.ExecuteScalar("SELECT MOL FROM partners WHERE ID=?", _
                            .PartnerID))
                        End If

                        ' Default selections are made after all the lists are filled.
                        ' cbPaymentType falls back to index 0 when restoring or setting
                        ' PaymentTypeID left nothing selected.
                        If cbProvider.Items.Count > 0 Then cbProvider.SelectedIndex = 0
                        If cbRecipient.Text.Trim() = String.Empty AndAlso cbRecipient.Items.Count > 0 Then cbRecipient.SelectedIndex = 0
                        If cbPaymentType.SelectedIndex < 0 Then cbPaymentType.SelectedIndex = 0

                        ' Applies only to Russia with exactly one account. It checks whether that
                        ' operation was transformed from a payment request. If so, Reason is built
                        ' from the source request's number, padded to 10 digits, followed by " от
                        ' " and that request's date.
                        If m_Document.Config.Country = TCountry.Russia AndAlso m_Document.Accounts.Length = 1 Then
                            Dim fromAcct As Integer = 0
                            sql = "SELECT FromAcct FROM transformations WHERE ToOperType=? AND ToAcct=? AND FromOperType=?"
                            fromAcct = CInt(m_Document.DatabaseApplication.ExecuteScalar(sql, m_Document.Accounts(0).OperType, m_Document.Accounts(0).Acct, TOperType.OPER_PAYMENT_REQUEST))

                            If fromAcct > 0 Then
                                sql = "SELECT [Date] FROM operations WHERE OperType=? AND Acct=?"
                                Dim fromDate As Date
                                fromDate = CDate(m_Document.DatabaseApplication.ExecuteScalar(sql, TOperType.OPER_PAYMENT_REQUEST, fromAcct))
                                Dim strFromDate As String = fromDate.ToShortDateString()
                                cbReason.Text = "по счету № " & StrDup(10 - fromAcct.ToString().Length, "0") & fromAcct.ToString()
                                cbReason.Text = cbReason.Text & " от " & strFromDate
                            End If
                        End If
                    End With
                Else
                    ' Printing again must not change the stored document, so every field that
                    ' feeds its details is disabled before being filled from m_Document.Details.
                    tbNumber.Enabled = False
                    tbDate.Enabled = False
                    tbExternalInvoiceNumber.Enabled = False
                    tbExternalInvoiceDate.Enabled = False
                    cbRecipient.Enabled = False
                    cbEGN.Enabled = False
                    cbProvider.Enabled = False
                    cbPaymentType.Enabled = False
                    tbTaxDate.Enabled = False
                    cbReason.Enabled = False
                    cbDescription.Enabled = False
                    cbDealPlace.Enabled = False
                    btnRefreshInvoiceNo.Enabled = False

                    tbNumber.Text = m_Document.Details.Number
                    tbDate.Text = m_Document.Details.Date.ToString("d", SystemDTFI)
                    tbDate.Tag = m_Document.Details.Date
                    tbTaxDate.Text = m_Document.Details.TaxDate.ToString("d", SystemDTFI)
                    tbTaxDate.Tag = m_Document.Details.TaxDate

                    cbReason.Text = m_Document.Details.Reason.Trim()

                    ' For Russia, any date after "от" in the stored reason is reformatted to the
                    ' current short-date format. posIndex + 3 skips the two letters and the space
                    ' after them. The text is rewritten only when the rest parses as a date;
                    ' otherwise the trimmed reason stays as it is.
                    If m_Document.Config.Country = TCountry.Russia Then
                        Dim posIndex As Integer = m_Document.Details.Reason.Trim().IndexOf("от")
                        If posIndex > -1 AndAlso posIndex + 3 <= m_Document.Details.Reason.Trim().Length Then
                            If IsDate(m_Document.Details.Reason.Trim().Substring(posIndex + 3)) Then
                                cbReason.Text = m_Document.Details.Reason.Trim().Substring(0, posIndex + 3)
                                cbReason.Text &= CDate(m_Document.Details.Reason.Trim().Substring(posIndex + 3)).ToShortDateString()
                            End If
                        End If
                    End If

                    cbRecipient.Text = m_Document.Details.Recipient.Trim()
                    cbEGN.Text = m_Document.Details.EGN.Trim
                    cbProvider.Text = m_Document.Details.Provider.Trim()

                    ' An unset external invoice date (the default Date value) leaves the field
                    ' empty instead of showing the minimum date.
                    If IsDate(m_Document.Details.ExternalInvoiceDate) AndAlso
                        m_Document.Details.ExternalInvoiceDate <> Nothing Then
                        tbExternalInvoiceDate.Text = m_Document.Details.ExternalInvoiceDate.ToString("d", SystemDTFI)
                        tbExternalInvoiceDate.Tag = m_Document.Details.ExternalInvoiceDate
                    Else
                        tbExternalInvoiceDate.Text = String.Empty
                    End If

                    tbExternalInvoiceNumber.Text = m_Document.Details.ExternalInvoiceNo.Trim()

                    ' Reprints use separate .dat files and restore only the copy, grouping and
                    ' cash-device options. Payment type and e-mail or e-invoice choices come from
                    ' the document or keep their designer defaults.
                    Select Case m_Document.Details.OperType
                        Case TOperType.CreditNote
                            Serialization.Restore("CreditNoteParamFormPrint3.dat", Me, rbCopy, rbOriginal, rbOriginal2, rbOriginalOnly, chbDocGrouping)
                        Case TOperType.DebitNote
                            Serialization.Restore("DebitNoteParamFormPrint3.dat", Me, rbCopy, rbOriginal, rbOriginal2, rbOriginalOnly, chbDocGrouping)
                        Case Else
                            Serialization.Restore("InvoiceParamFormPrint3.dat", Me, chbToCashDevice, rbCopy, rbOriginal, rbOriginal2, rbOriginalOnly, chbDocGrouping)
                    End Select

                    ' A South Korea reprint is forced to a copy, and all the original options are
                    ' disabled, the reverse of the rule for new documents.
                    If m_Document.Config.Country = TCountry.SouthKorea Then

                        rbCopy.Enabled = True
                        rbCopy.Checked = True
                        rbOriginalOnly.Enabled = False
                        rbOriginal.Enabled = False
                        rbOriginal2.Enabled = False
                    End If

                    cbPaymentType.SelectedValue = m_Document.Details.PaymentTypeID
                    cbDealPlace.Text = m_Document.Details.DealPlace.Trim()
                    cbDescription.Text = m_Document.Details.Description.Trim()
                    chbToCashDevice.Checked = False
                End If

                ' Only debit and credit notes get a browse button on the external invoice number,
                ' which points to the invoice they correct.
                Select Case m_Document.Details.OperType
                    Case TOperType.DebitNote, TOperType.CreditNote
                        tbExternalInvoiceNumber.BrowseButton = True
                End Select

                ' Belarus numbers are allowed up to 16 characters. The number box is widened by 24
                ' pixels, and the refresh button is moved by the same 24 pixels so it doesn't
                ' overlap.
                If m_Document.Config.Country = TCountry.Belarus Then ChangeLayoutOfSomeFields2()

                If m_Document.Config.Country = TCountry.Belarus Then
                    tbNumber.MaxLength = 16
                    tbNumber.Width += 24
                    btnRefreshInvoiceNo.Left += 24
                End If

                ' Under isRegulation18 the cash-device checkbox is hidden. Its vertical slot,
                ' measured as the gap between the two checkboxes, is removed by moving everything
                ' below it up and shrinking the groups and the form. For example, tops of 20 and
                ' 40 give nDelta = 20, so each control below moves up 20 pixels and the form is 20
                ' pixels shorter.
                If m_Document.Config.isRegulation18 Then
                    chbToCashDevice.Visible = False
                    chbToCashDevice.Checked = False
                    chbToCashDevice.Enabled = False

                    Dim nDelta As Integer = chbSendDocByEMail.Top - chbElectronicInvoice.Top
                    grpBase.Height -= nDelta
                    chbElectronicInvoice.Location = New Point(chbElectronicInvoice.Location.X, chbElectronicInvoice.Location.Y - nDelta)
                    chbSendDocByEMail.Location = New Point(chbSendDocByEMail.Location.X, chbSendDocByEMail.Location.Y - nDelta)

                    grpPrint.Height -= nDelta
                    btnOK.Location = New Point(btnOK.Location.X, btnOK.Location.Y - nDelta)
                    btnCancel.Location = New Point(btnCancel.Location.X, btnCancel.Location.Y - nDelta)

                    grpAdditional.Location = New Point(grpAdditional.Location.X, grpAdditional.Location.Y - nDelta)

                    Height -= nDelta
                Else
                    ' In Bulgaria the cash device is offered only if no selected operation already
                    ' has a fiscal receipt or was paid by bank. The loop stops at the first
                    ' operation that fails either check. With no accounts, countryHasSeal keeps
                    ' its default False and the checkbox stays disabled.
                    If m_Document.Config.Country = TCountry.Bulgaria Then
                        For Each accountData As Common.SelectedAccountDetails In m_Document.Accounts
                            countryHasSeal = Not OperationHasFiscalReceipt(accountData.Acct, accountData.OperType)
                            If countryHasSeal Then countryHasSeal = Not OperationWasPaidByBank(accountData.Acct, accountData.OperType)
                            If Not countryHasSeal Then Exit For
                        Next
                        chbToCashDevice.Checked = False
                        chbToCashDevice.Enabled = countryHasSeal
                    End If

                    ' In EU countries, a partner whose Note2 starts with "OSS=" cannot be sent to
                    ' the cash device. A null or DBNull Note2 is treated as an empty string, which
                    ' does not match.
                    If CountryIsInEU(m_Document.Config.Country) Then
                        sql = "SELECT Note2 FROM Partners WHERE ID = ?"
                        date_ = m_Document.DatabaseApplication.ExecuteScalar(sql, m_Document.Details.PartnerID)
                        If Regex.Match(CStr(IIf(date_ Is Nothing OrElse IsDBNull(date_), String.Empty, date_)), "^OSS\=(.*)").Success Then
                            chbToCashDevice.Checked = False
                            chbToCashDevice.Enabled = False
                        End If
                    End If
                End If

                ' Belarus purchase-side and quote documents turn off grouping, the cash device and
                ' e-invoicing, force a copy, lock the partner-related fields, and retitle the
                ' form. The tax date is replaced by the payment end date.
                If (m_Document.Details.OperType = TOperType.Delivery _
                OrElse m_Document.Details.OperType = TOperType.ProformaInvoice _
                OrElse m_Document.Details.OperType = TOperType.Offer _
                OrElse m_Document.Details.OperType = TOperType.ReceiveConsignationAccounting) _
                AndAlso m_Document.Config.Country = TCountry.Belarus Then

                    chbDocGrouping.Checked = False
                    chbToCashDevice.Checked = False
                    chbToCashDevice.Enabled = False
                    chbElectronicInvoice.Checked = False
                    chbElectronicInvoice.Enabled = False
                    rbCopy.Checked = True
                    grpCopies.Enabled = False
                    chbDocGrouping.Text = "Vânz. amănuntul"
                    Me.Text = "Factura de cumparare"
                    grpAdditional.Enabled = False
                    cbProvider.Enabled = False
                    cbRecipient.Enabled = False
                    cbEGN.Enabled = False

                    Dim PayDate = GetPaymentEndDate()
                    tbTaxDate.Text = PayDate.ToString("d", SystemDTFI)
                    tbTaxDate.Tag = PayDate

                    ChangeLayoutOfSomeFields()

                Else
                    ' Serbia, Kosovo and Croatia shrink the additional group to 45 pixels. The
                    ' buttons go 14 pixels below it, and the form height is set 39 pixels below
                    ' the buttons.
                    If m_Document.Config.Country = TCountry.Serbia _
                    Or m_Document.Config.Country = TCountry.Kosovo _
                    Or m_Document.Config.Country = TCountry.Croatia Then
                        grpAdditional.Height = 45
                        btnOK.Top = grpAdditional.Bottom + 14
                        btnCancel.Top = btnOK.Top
                        Height = btnOK.Bottom + 39


                        ' Payments lock the payment type. Debit and credit notes clear and lock
                        ' the recipient, EGN and provider, and relabel the external invoice
                        ' fields. Any other type relabels the number field.
                        Select Case m_Document.Details.OperType
                            Case TOperType.OPER_PAYMENT
                                lblPayment.Enabled = False
                                cbPaymentType.Enabled = False
                            Case TOperType.DebitNote, TOperType.CreditNote
                                lbRecipient.Enabled = False
                                cbRecipient.Enabled = False
                                lbEGN.Enabled = False
                                cbEGN.Enabled = False
                                lbComposer.Enabled = False
                                cbProvider.Enabled = False

                                cbRecipient.Text = ""
                                cbEGN.Text = ""
                                cbProvider.Text = ""
                                grpAdditional.Enabled = False

                                lbExternalInvoiceNumber.Text = "Inv. #"
                                lbExternalInvoiceDate.Text = "Inv. date"
                            Case Else
                                lblNumber.Text = "Invoice #"
                        End Select
                    End If
                End If

                ' Belarus sales and consignment accounting turn e-invoicing on by default. This
                ' overrides any value restored earlier.
                If m_Document.Details.OperType = TOperType.Sale OrElse m_Document.Details.OperType = TOperType.ConsignationAccounting Then
                    If m_Document.Config.Country = TCountry.Belarus Then
                        chbElectronicInvoice.Checked = True
                    End If
                End If

                ' The permission check runs last, so a user without the print-receipt permission
                ' can never have the cash device enabled by the earlier rules.
                If UserSecurity.Security.GetControlSetting("mnuOperSalesmnuPrintReceipt") <> PermisionType.Available Then
                    chbToCashDevice.Enabled = False
                End If

                ' The form width follows the additional group plus an 18-pixel margin, after all
                ' the layout changes above.
                Width = grpAdditional.Width + 18

            Catch ex As Exception
                ' Any failure outside the preview block stops the remaining setup. The form still
                ' opens, with whatever state it had reached.
                ErrorReport.ShowError(ex, "InvoiceParametersForm_Load", "")
            End Try

        End Sub

#End Region

    End Class

End Namespace
