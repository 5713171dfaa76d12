' Handles the OK button of the tax document dialog. It validates the number, the dates and the
' external invoice fields according to operation type and country, builds a new
' TaxDocument.DocumentDetails from the form controls, and replaces m_Document.Details with it. It
' then reserves the number in nextacct, or deletes the old row when reprinting, saves through
' m_Document.SaveDocument, runs the Regulation18 step for qualifying debit notes, and commits when
' the form owns the transaction. Finally it decides between printing, emailing or both, picks a
' report key and data set for PrintCenter, and can print a cash receipt. Every exit resets the
' busy cursor and the MDI status text.
Imports Telbebex.Common
Imports Telbebex.Common.CommonModule
Imports Telbebex.Common.Delegates
Imports Telbebex.Controls
Imports Telbebex.Controls.MIMessageBox
Imports Telbebex.Data
Imports Telbebex.Nomenclatures
Imports Telbebex.Reports
Imports Telbebex.Resources
Imports Telbebex.Setup
Imports Telbebex.WarehousePro
Imports System.Text.RegularExpressions

Namespace Operations


    Partial Public Class TaxDocumentForm
        Inherits MIForm

        ''' <summary>
        ''' Runs the whole issue-and-print flow in one Try block. The busy cursor set below stays on
        ''' until an exit path clears it, so any new early Return must also call Busy(False) and
        ''' clear the status text, as the existing ones do.
        ''' </summary>
        Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
            Common.CommonModule.Busy(True)
            Try
                SetMDIStatus.Invoke(Dictionary.GetResource("strValidationData"))

                ' Rejects an empty number or the all-zero placeholder. When documents are numbered
                ' by objects, the number must also be numeric and non-zero. For example, "00A1"
                ' passes the first two tests but fails IsNumeric here. The plain Or operators
                ' evaluate every test, but CLng only runs after IsNumeric has succeeded.
                If tbNumber.Text = String.Empty Or tbNumber.Text = "0000000000" Or
                        (m_Document.Config.DocsByObjects AndAlso (Not IsNumeric(tbNumber.Text) OrElse CLng(tbNumber.Text) = 0)) Then
                    MIMessageBox.Show(Dictionary.GetResource("strNoNumber"), MyBase.Text, MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
                    tbNumber.Focus()
                    CommonModule.Busy(False)
                    SetMDIStatus.Invoke(String.Empty)
                    Return
                End If

                Dim sql As String
                ' Reused below for several scalar query results, each of which replaces the one
                ' before.
                Dim C As Object

                ' Checks specific to the operation type run before any data is built. A failed
                ' check returns without touching the database.
                Select Case m_Document.Details.OperType
                    Case Common.CommonModule.TOperType.CreditNote, Common.CommonModule.TOperType.DebitNote
                        ' Treats the external invoice reference as missing when its number is
                        ' empty, is the zero placeholder, is not a number or parses to 0, or when
                        ' its date is empty.
                        If tbExternalInvoiceNumber.Text = String.Empty OrElse tbExternalInvoiceNumber.Text = "0000000000" OrElse Not MI_IsNumber(tbExternalInvoiceNumber.Text) OrElse
                            CLng(tbExternalInvoiceNumber.Text) = 0 OrElse tbExternalInvoiceDate.Text = String.Empty Then
                            ' With Regulation18 enabled, a missing external invoice on a debit or
                            ' credit note is a hard stop with no way to continue.
                            If m_Document.Config.isRegulation18 AndAlso (m_Document.Details.OperType = Common.CommonModule.TOperType.DebitNote OrElse
                              m_Document.Details.OperType = Common.CommonModule.TOperType.CreditNote) Then
                                MIMessageBox.Show(Dictionary.GetResource("strInvalidExternalInvoice"), Dictionary.GetResource("strWarning"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
                                CommonModule.Busy(False)
                                SetMDIStatus.Invoke(String.Empty)
                                Return
                            End If
                            ' Without Regulation18, the user can confirm and go on with the
                            ' missing data. On a reprint (m_PrintAgain) the AndAlso
                            ' short-circuits, so no question is asked and processing continues.
                            If Not m_PrintAgain AndAlso MIMessageBox.Show(Dictionary.GetResource("strInvalidInvoiceToData"), Dictionary.GetResource("strWarning"), MIMessageBoxButtons.YesNo,
                                       MIMessageBoxIcon.Warning) = Windows.Forms.DialogResult.No Then
                                CommonModule.Busy(False)
                                SetMDIStatus.Invoke(String.Empty)
                                Return
                            End If
                        End If

                    Case CommonModule.TOperType.Delivery
                        ' Bulgarian deliveries require the document date, the external invoice
                        ' number and the external invoice date, checked in that order. The first
                        ' empty field is named in the warning by appending its label text.
                        ' Reprints skip all three checks and the duplicate check.
                        If m_Document.Config.Country = CommonModule.TCountry.BULGARIA AndAlso Not m_PrintAgain Then
                            If String.IsNullOrEmpty(tbDate.Text.Trim()) Then
                                MIMessageBox.Show(String.Concat(Dictionary.GetResource("strPleaseFill"), lblDate.Text), Dictionary.GetResource("strWarning"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
                                CommonModule.Busy(False)
                                SetMDIStatus.Invoke(String.Empty)
                                Return
                            End If

                            If String.IsNullOrEmpty(tbExternalInvoiceNumber.Text.Trim()) Then
                                MIMessageBox.Show(String.Concat(Dictionary.GetResource("strPleaseFill"), lbExternalInvoiceNumber.Text), Dictionary.GetResource("strWarning"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
                                CommonModule.Busy(False)
                                SetMDIStatus.Invoke(String.Empty)
                                Return
                            End If

                            If String.IsNullOrEmpty(tbExternalInvoiceDate.Text.Trim()) Then
                                MIMessageBox.Show(String.Concat(Dictionary.GetResource("strPleaseFill"), lbExternalInvoiceDate.Text), Dictionary.GetResource("strWarning"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
                                CommonModule.Busy(False)
                                SetMDIStatus.Invoke(String.Empty)
                                Return
                            End If

                            ' Looks for an existing Delivery document with the same external
                            ' invoice number among the accounts of this partner's Delivery
                            ' operations. The two operation-type values are formatted into the
                            ' text as integers, and the two positional parameters are PartnerID
                            ' and the external number, in that order.
                            sql = String.Format("SELECT 1 
                                FROM Documents 
                                WHERE 1=1 
                                    AND Opertype = {0} 
                                    AND Acct IN (SELECT DISTINCT Acct FROM operations WHERE Opertype = {1} AND PartnerID = ?)
                                    AND ExternalInvoiceNumber = ?", CInt(CommonModule.TOperType.Delivery), CInt(CommonModule.TOperType.Delivery))

                            ' A non-Nothing scalar means a duplicate exists. The user may still
                            ' continue; only a No answer cancels.
                            Dim duplicatedDoc As Object = m_Document.DatabaseApplication.ExecuteScalar(sql, m_Document.Details.PartnerID, tbExternalInvoiceNumber.Text)
                            If duplicatedDoc IsNot Nothing AndAlso MIMessageBox.Show(Dictionary.GetResource("strDuplicatedInvoiceNumber") & " " & Dictionary.GetResource("strContinue"), Dictionary.GetResource("strWarning"),
                                           MIMessageBoxButtons.YesNo,
                                           MIMessageBoxIcon.Asterisk) = Windows.Forms.DialogResult.No Then
                                CommonModule.Busy(False)
                                SetMDIStatus.Invoke(String.Empty)
                                Return
                            End If

                        End If
                End Select

                ' Blocks saving into a locked period. The date typed in tbDate is compared with
                ' the configured lock date, and reprints are exempt.
                If Not m_PrintAgain AndAlso m_Document.Config.OperationsLockMode <> Setup.Configuration.EnumLockModes.None AndAlso CDate(tbDate.Text) < m_Document.Config.GetOperationsLockDate() Then
                    MIMessageBox.Show(Dictionary.GetResource("strNewOperationPeriodWarning"), MyBase.Text, MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
                    CommonModule.Busy(False)
                    SetMDIStatus.Invoke(String.Empty)
                    Exit Sub
                End If

                ' Collects all values into a fresh details object, which replaces
                ' m_Document.Details once complete.
                Dim document As New TaxDocument.DocumentDetails

                Dim isOSS As Boolean = False

                ' Number formatting depends on country and numbering mode. For Greece, SRIAANKA
                ' and NA, Val drops leading zeros ("0000000123" becomes "123"). Without object
                ' numbering the text is kept as typed. With object numbering it is padded to ten
                ' digits ("123" becomes "0000000123").
                If m_Document.Config.Country = CommonModule.TCountry.GREECE Or m_Document.Config.Country = CommonModule.TCountry.SRIAANKA Or m_Document.Config.Country = CommonModule.TCountry.NA Then
                    document.Number = CStr(Val(tbNumber.Text))
                ElseIf Not m_Document.Config.DocsByObjects Then
                    document.Number = tbNumber.Text
                Else
                    document.Number = Format(CLng(tbNumber.Text), "0000000000")
                End If

                ' The date is taken from the control's Tag rather than its text, and it is left
                ' unset when the Tag is Nothing.
                If tbDate.Tag IsNot Nothing Then
                    document.Date = CDate(tbDate.Tag)
                End If

                ' gets document type
                Select Case m_Document.Details.OperType
                    ' Sales and consignment accounting become invoices unless the partner's Note2
                    ' starts with "OSS=". Because of the ^ anchor, text such as "x OSS=1" does not
                    ' match, and a NULL or missing value is tested as an empty string. A match
                    ' switches the type to OSS and sets isOSS for the steps further on.
                    Case Common.CommonModule.TOperType.Sale,
                         Common.CommonModule.TOperType.ConsignationAccounting
                        document.Type = CommonModule.TDocumentType.Invoice
                        sql = "SELECT Note2 FROM Partners WHERE ID = ?"
                        C = m_Document.DatabaseApplication.ExecuteScalar(sql, m_Document.Details.PartnerID)
                        If Regex.Match(CStr(IIf(C Is Nothing OrElse IsDBNull(C), String.Empty, C)), "^OSS\=(.*)").Success Then
                            isOSS = True
                            document.Type = CommonModule.TDocumentType.OSS
                        End If
                    ' The operation type and the document type are crossed over: a DebitNote
                    ' operation produces a CreditNote document (or OSSCreditNote for OSS
                    ' partners), and the CreditNote operation below produces a DebitNote document.
                    ' The report keys chosen later follow the same crossover.
                    Case Common.CommonModule.TOperType.DebitNote
                        document.Type = CommonModule.TDocumentType.CreditNote
                        sql = "SELECT Note2 FROM Partners WHERE ID = ?"
                        C = m_Document.DatabaseApplication.ExecuteScalar(sql, m_Document.Details.PartnerID)
                        If Regex.Match(CStr(IIf(C Is Nothing OrElse IsDBNull(C), String.Empty, C)), "^OSS\=(.*)").Success Then
                            isOSS = True
                            document.Type = CommonModule.TDocumentType.OSSCreditNote
                        End If
                    Case Common.CommonModule.TOperType.CreditNote
                        document.Type = CommonModule.TDocumentType.DebitNote
                    ' The remaining operation types go through the same OSS test in a single IIf,
                    ' whose result is narrowed to a Byte for the Type field.
                    Case Else
                        sql = "SELECT Note2 FROM Partners WHERE ID = ?"
                        C = m_Document.DatabaseApplication.ExecuteScalar(sql, m_Document.Details.PartnerID)
                        document.Type = CByte(IIf(Regex.Match(CStr(IIf(C Is Nothing OrElse IsDBNull(C), String.Empty, C)), "^OSS\=(.*)").Success,
                                CommonModule.TDocumentType.OSS, CommonModule.TDocumentType.Invoice))
                End Select

                document.ExternalInvoiceNo = tbExternalInvoiceNumber.Text

                If tbExternalInvoiceDate.Tag IsNot Nothing Then
                    document.ExternalInvoiceDate = CDate(tbExternalInvoiceDate.Tag)
                End If

                ' The selected payment type is looked up twice, once for its ID and once for its
                ' name.
                document.PaymentTypeID = m_PayTypes.GetPaymentTypeByID(cbPaymentType.SelectedValue).ID
                document.PaymentTypeName = m_PayTypes.GetPaymentTypeByID(cbPaymentType.SelectedValue).Name
                document.Recipient = cbRecipient.Text
                document.EGN = cbEGN.Text
                document.Provider = cbProvider.Text
                document.DealPlace = cbDealPlace.Text
                document.Description = cbDescription.Text
                document.Reason = cbReason.Text
                document.DealPlace = cbDealPlace.Text
                document.Description = cbDescription.Text

                If tbTaxDate.Tag IsNot Nothing Then
                    document.TaxDate = CDate(tbTaxDate.Tag)
                End If

                ' A negative type falls back to Invoice.
                If document.Type < 0 Then document.Type = CommonModule.TDocumentType.Invoice
                ' Empty text fields are stored as a single space, so later code and storage
                ' receive a one-character string instead of an empty one.
                If document.ExternalInvoiceNo = String.Empty Then document.ExternalInvoiceNo = " "
                If document.Recipient = String.Empty Then document.Recipient = " "
                If document.EGN = String.Empty Then document.EGN = " "
                If document.Provider = String.Empty Then document.Provider = " "
                If document.Reason = String.Empty Then document.Reason = " "
                If document.Description = String.Empty Then document.Description = " "
                If document.DealPlace = String.Empty Then document.DealPlace = " "

                ' The checked radio button decides the copy count. These checks run in sequence,
                ' so if more than one were checked, the last one tested would win.
                If rbCopy.Checked Then document.Copies = TaxDocument.Copies.Copy
                If rbOriginalOnly.Checked Then document.Copies = TaxDocument.Copies.Original
                If rbOriginal.Checked Then document.Copies = TaxDocument.Copies.OriginalAndCopy
                If rbOriginal2.Checked Then document.Copies = TaxDocument.Copies.OriginalAndTwoCopies

                document.Acct = m_Document.Details.Acct
                document.Accts = m_Document.Details.Accts

                ' Without a list of accounts, the document's own account becomes a one-element
                ' list, so later code can always iterate Accts.
                If document.Accts Is Nothing Then
                    document.Accts = New List(Of Long) From {document.Acct}
                End If

                document.OperType = m_Document.Details.OperType
                document.PartnerID = m_Document.Details.PartnerID

                ' From here on, every read of m_Document.Details (OperType, PartnerID, Number)
                ' sees the object built above. Anything the previous details held that was not
                ' copied into it is no longer present.
                m_Document.Details = document

                ' The transaction is begun here only when this form owns it. When
                ' m_isCommitTransaction is False, this method never begins, commits or rolls back
                ' a transaction.
                If m_isCommitTransaction Then
                    m_Document.DatabaseApplication.BeginTransaction()
                End If

                If Not m_PrintAgain Then

                    ' AndAlso binds tighter than OrElse, so the number is reserved for every
                    ' country other than Bulgaria. In Bulgaria it is reserved only for operation
                    ' types other than Delivery, ReceivedDebitNote, ReceivedCreditNote and
                    ' ReceiveConsignationAccounting.
                    If m_Document.Details.OperType <> CommonModule.TOperType.Delivery AndAlso
                            (m_Document.Details.OperType <> CommonModule.TOperType.ReceivedDebitNote AndAlso
                            m_Document.Details.OperType <> CommonModule.TOperType.ReceivedCreditNote AndAlso m_Document.Details.OperType <> CommonModule.TOperType.ReceiveConsignationAccounting) OrElse
                            m_Document.Config.Country <> CommonModule.TCountry.BULGARIA Then

                        Try
                            Dim prefix As String = "INV"
                            ' Reserves the number by inserting it with the "INV" prefix, so
                            ' "0000000123" is stored as "INV0000000123". Any exception not matched
                            ' by an earlier Catch is reported as "cannot issue invoice" for this
                            ' number, and focus returns to the number box so it can be changed.
                            sql = "INSERT INTO nextacct (NextAcct) VALUES (?)"
                            m_Document.DatabaseApplication.ExecuteNonQuery(sql, prefix & document.Number)
                        Catch ex As DatabaseConnectionException
                            If m_isCommitTransaction Then
                                m_Document.DatabaseApplication.RollBackTransaction()
                            End If
                            ErrorReport.ShowError(ex, "TaxDocumentForm.btnOK", "")
                            MIMessageBox.Show(Dictionary.GetResource("strNoConnection"), Dictionary.GetResource("strWarning"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Error)
                            CommonModule.Busy(False)
                            SetMDIStatus.Invoke(String.Empty)
                            Exit Sub
                        Catch ex As DatabaseNoSpaceException
                            If m_isCommitTransaction Then
                                m_Document.DatabaseApplication.RollBackTransaction()
                            End If
                            ErrorReport.ShowError(ex, "TaxDocumentForm.btnOK", "")
                            MIMessageBox.Show(Dictionary.GetResource("strDatabaseSpaceIsFull"), Dictionary.GetResource("strWarning"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Error)
                            CommonModule.Busy(False)
                            SetMDIStatus.Invoke(String.Empty)
                            Exit Sub
                        Catch ex As DatabaseCorruptedException
                            If m_isCommitTransaction Then
                                m_Document.DatabaseApplication.RollBackTransaction()
                            End If
                            ErrorReport.ShowError(ex, "TaxDocumentForm.btnOK", "")
                            MIMessageBox.Show(Dictionary.GetResource("strDatabaseIsCorrupted"), Dictionary.GetResource("strWarning"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Error)
                            CommonModule.Busy(False)
                            SetMDIStatus.Invoke(String.Empty)
                            Exit Sub
                        Catch ex As ReplicationIdentityRangeException
                            If m_isCommitTransaction Then
                                m_Document.DatabaseApplication.RollBackTransaction()
                            End If
                            ErrorReport.ShowError(ex, "TaxDocumentForm.btnOK", "")
                            MIMessageBox.Show(Dictionary.GetResource("strReplicationIdentityRangeException"), Dictionary.GetResource("strWarning"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Error)
                            CommonModule.Busy(False)
                            SetMDIStatus.Invoke(String.Empty)
                            Exit Sub
                        Catch ex As DatabaseTriggerMessageException
                            If m_isCommitTransaction Then
                                m_Document.DatabaseApplication.RollBackTransaction()
                            End If
                            ErrorReport.ShowError(ex, "TaxDocumentForm.btnOK", "")
                            MIMessageBox.Show(ex.Message, Dictionary.GetResource("strWarning"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Error)
                            CommonModule.Busy(False)
                            SetMDIStatus.Invoke(String.Empty)
                            Exit Sub
                        Catch ex As Exception
                            If m_isCommitTransaction Then
                                m_Document.DatabaseApplication.RollBackTransaction()
                            End If
                            MIMessageBox.Show(GetResStringWithParams(Dictionary.GetResource("strCannotIssueInvoice"), {document.Number}), Dictionary.GetResource("strWarning"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
                            tbNumber.Focus()
                            CommonModule.Busy(False)
                            SetMDIStatus.Invoke(String.Empty)
                            Exit Sub
                        End Try

                    End If

                    ' With object numbering, the number must fall inside a document range assigned
                    ' to some object. Deliveries and received consignment accounting are exempt.
                    ' Otherwise the reservation above is rolled back, if owned, and saving stops.
                    If m_Document.Config.DocsByObjects AndAlso m_Document.Details.OperType <> CommonModule.TOperType.Delivery AndAlso
                            m_Document.Details.OperType <> TOperType.ReceiveConsignationAccounting AndAlso m_Document.GetObjectIDByDocumentRange(CInt(document.Number)) = 0 Then
                        If m_isCommitTransaction Then
                            m_Document.DatabaseApplication.RollBackTransaction()
                        End If
                        MIMessageBox.Show(Dictionary.GetResource("strNonNumericInvoice"), Dictionary.GetResource("strWarning"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
                        CommonModule.Busy(False)
                        SetMDIStatus.Invoke(String.Empty)
                        Exit Sub
                    End If
                Else
                    ' On a reprint, the stored document with the same number, operation type and
                    ' document type is deleted so that SaveDocument below writes it again instead
                    ' of adding a second row.
                    sql = "DELETE FROM documents WHERE InvoiceNumber = ? AND OperType = ? AND DocumentType = ?"
                    m_Document.DatabaseApplication.ExecuteNonQuery(sql, document.Number, CInt(m_Document.Details.OperType), CInt(document.Type))
                End If

                SetMDIStatus.Invoke(Dictionary.GetResource("strSaveData"))

                ' The partner ID (from the preview label's Tag) and the partner name are passed
                ' only when the partner was changed in this dialog. Otherwise both are empty
                ' strings.
                m_Document.SaveDocument(m_PartnerChanged, IIf(m_PartnerChanged, lblPartnerPreview.Tag, String.Empty), IIf(m_PartnerChanged, lblPartnerPreview.Text, String.Empty))

                ' The Regulation18 sale number step applies only to DebitNote operations when
                ' Country is NONE.
                Dim _isCommitTransaction As Boolean = (m_Document.Details.OperType = CommonModule.TOperType.DebitNote And m_Document.Config.Country = CommonModule.TCountry.NONE)

                Dim ExternalInvoiceNumber As String = m_Document.Details.ExternalInvoiceNo
                Dim outputValue As Integer = 0
                ' The external invoice number must parse as an Integer, and OSS partners are
                ' skipped. For example, "123" qualifies while "12A" does not.
                If _isCommitTransaction And Integer.TryParse(ExternalInvoiceNumber, outputValue) AndAlso Not isOSS Then

                    ' Finds the source sale documents carrying the external number, with
                    ' DocumentType 0 and an operation type below 1000. The sort puts the lowest
                    ' account first, and only that first row is used below.
                    sql = "SELECT Acct, Opertype FROM documents WHERE InvoiceNumber = ? AND DocumentType = 0 " +
                            "AND Opertype < 1000 ORDER BY Acct ASC, Opertype ASC"
                    ' Queried through the replication database, and the table is copied out of the
                    ' returned DataSet.
                    Dim dtSourceAcct As DataTable = m_Document.DatabaseReplication.ExecuteDataset(sql, ExternalInvoiceNumber).Tables(0).Copy()

                    If dtSourceAcct.Rows.Count > 0 Then

                        ' Regulation 18
                        Dim fiscalPrinter As PrintToFiscalPrinterBase = Nothing
                        ' Chooses the fiscal printer implementation from the configured print
                        ' source. If the source matches none of these cases, fiscalPrinter stays
                        ' Nothing when it is passed to Regulation18.
                        Select Case m_Document.Config.FPPrintSource
                            Case Setup.Configuration.TPrintReceiptSource.PrintToFPServerOld
                                fiscalPrinter = New PrintToFPServerOld(m_Document.DatabaseReplication, m_Document.Config)

                            Case Setup.Configuration.TPrintReceiptSource.PrintToFPManagerNew
                                fiscalPrinter = New PrintToFPManagerNew(m_Document.DatabaseReplication, m_Document.Config)

                            Case Setup.Configuration.TPrintReceiptSource.PrintToDeviceManager
                                fiscalPrinter = New PrintToDeviceManager(m_Document.DatabaseReplication, m_Document.Config)

                            Case Setup.Configuration.TPrintReceiptSource.PrintToSmartPrinter
                                fiscalPrinter = New PrintToSmartPrinter(m_Document.DatabaseReplication, m_Document.Config)

                        End Select

                        ' The receipt links this document (its account and operation type) to the
                        ' source sale found above as its single source document.
                        Dim sourceReceipt As New ECRReceipt
                        Dim source As New ReceiptSource
                        source.Acct = m_Document.Details.Acct
                        source.OperType = m_Document.Details.OperType
                        source.SourceAcct = CInt(dtSourceAcct.Rows(0)("Acct"))
                        source.SourceOpertype = CType(CInt(dtSourceAcct.Rows(0)("Opertype")), CommonModule.TOperType)
                        sourceReceipt.SourceDocs.Add(source)

                        Dim regulation As New Regulation18(m_Document.DatabaseApplication, m_Document.Config, fiscalPrinter, sourceReceipt, 0, 0, True)
                        ' The result overwrites C, which is not read again in this method.
                        C = regulation.GetNextUniqueSaleNumber()
                    End If
                End If

                ' Committed only after the save and the Regulation18 step, so both are in the same
                ' owned transaction.
                If m_isCommitTransaction Then
                    m_Document.DatabaseApplication.CommitTransaction()
                End If

                ' The electronic invoice is generated after the commit, outside the transaction.
                If chbElectronicInvoice.Checked Then
                    m_Document.GenerateElectronicInvoice()
                End If

                ' The only difference between the two calls is the last argument, which is True on
                ' a reprint.
                If m_PrintAgain Then
                    m_Document.PrintResult = m_Document.Config.GetPrintAction(False, Dictionary.GetResource("strInvoiceToolbar"), m_Document.DatabaseApplication, True)
                Else
                    m_Document.PrintResult = m_Document.Config.GetPrintAction(False, Dictionary.GetResource("strInvoiceToolbar"), m_Document.DatabaseApplication, False)
                End If
                m_Document.Nir2 = chbDocGrouping.Checked

                'reports
                Dim pae As CommonModule.PrintAndSendEmail = CommonModule.PrintAndSendEmail.None
                Dim sendEmail As Boolean = chbSendDocByEMail.Checked
                ' The partner is loaded fully and then positioned on this document's partner, both
                ' for the email address and for the ID passed to GetInvoiceData.
                Dim partner As Partners = Nothing

                partner = New Partners(m_Document.DatabaseApplication, m_Document.DatabaseReplication, m_Document.Config)
                partner.Load()
                partner.Find(m_Document.Details.PartnerID)

                ' Repeats until the address is valid or the user gives up. Abort (marked Change)
                ' opens the partner editor and keeps sendEmail True, so the edited address is
                ' checked again on the next pass. Retry or Ignore sets sendEmail False, and the
                ' next pass leaves the loop.
                While True
                    If sendEmail Then
                        Dim partnerEmail As String = partner.Partner.email
                        If IsValidEmail(partnerEmail) = False Then
                            If MIMessageBox.Show(Dictionary.GetResource("strErrorParnerEmail"), Dictionary.GetResource("strSendEmail"), MIMessageBoxButtons.AbortRetryIgnore, MIMessageBoxIcon.Question) = Windows.Forms.DialogResult.Abort Then 'Change
                                Dim GroupPartners As New Groups(m_Document.DatabaseApplication, m_Document.DatabaseReplication, "partnersgroups", "partners")
                                GroupPartners.Load()

                                Dim frmChangePartner As New PartnersEditForm(partner, GroupPartners, True, True)
                                frmChangePartner.ShowDialog()
                                frmChangePartner.Dispose()
                                sendEmail = True
                            Else
                                sendEmail = False
                            End If
                        Else
                            Exit While
                        End If
                    Else

                        Exit While
                    End If
                End While
                ' The partner's address is stored even when no email will be sent.
                EmailProperties.To = partner.Partner.email
                EmailTo = partner.Partner.email

                ' Output mode: with PrintResult None, a chosen email gives Send and no email gives
                ' None. With Print or Preview, the result is PrintAndSend or Print depending on
                ' sendEmail. None skips the whole report block.
                If sendEmail AndAlso m_Document.PrintResult = CommonModule.PrintAction.None Then
                    pae = CommonModule.PrintAndSendEmail.Send
                End If

                If m_Document.PrintResult = CommonModule.PrintAction.Print OrElse m_Document.PrintResult = CommonModule.PrintAction.Preview Then
                    pae = If(sendEmail, CommonModule.PrintAndSendEmail.PrintAndSend, CommonModule.PrintAndSendEmail.Print)
                End If

                If pae = CommonModule.PrintAndSendEmail.Print OrElse pae = CommonModule.PrintAndSendEmail.PrintAndSend OrElse pae = CommonModule.PrintAndSendEmail.Send Then
                    Dim key As String = "Invoice"
                    ' Bulgarian deliveries and received consignment accounting use a
                    ' receive-invoice report, with a per-person variant when grouping is checked.
                    ' The GoTo skips the generic key selection.
                    If m_Document.Details.OperType = TOperType.Delivery OrElse m_Document.Details.OperType = TOperType.ReceiveConsignationAccounting Then
                        If m_Document.Config.Country = Common.CommonModule.TCountry.BULGARIA Then
                            If chbDocGrouping.Checked Then
                                key = "ReceiveInvoicePerson"
                            Else
                                key = "ReceiveInvoice"
                            End If
                            GoTo InvoiceData
                        End If
                    End If
                    ' Bulgarian received debit and credit notes use report keys of their own,
                    ' again skipping the generic selection.
                    If m_Document.Config.Country = Common.CommonModule.TCountry.BULGARIA AndAlso (m_Document.Details.OperType = TOperType.ReceivedDebitNote OrElse
                                                                                                  m_Document.Details.OperType = TOperType.ReceivedCreditNote) Then

                        Select Case m_Document.Details.OperType
                            Case TOperType.ReceivedDebitNote
                                key = "ReceivedDebitNote"
                                GoTo InvoiceData
                            Case TOperType.ReceivedCreditNote
                                key = "ReceivedCreditNote"
                                GoTo InvoiceData
                        End Select

                    End If

                    ' Crossed over in the same way as the document type: a CreditNote operation
                    ' prints with the "DebitNote" key and a DebitNote operation with "CreditNote".
                    ' Any other operation type keeps "Invoice".
                    Select Case m_Document.Details.OperType
                        Case CommonModule.TOperType.Sale
                            key = "Invoice"
                        Case CommonModule.TOperType.CreditNote
                            key = "DebitNote"
                        Case CommonModule.TOperType.DebitNote
                            key = "CreditNote"
                    End Select
InvoiceData:
                    Dim docSource As New DocumentsSource(m_Document.DatabaseApplication, m_Document.Config)
                    Dim data As DataSet = Nothing

                    ' Greece, SRIAANKA and NA print from the data set that m_Document fills
                    ' itself. The other countries query DocumentsSource.
                    If m_Document.Config.Country = CommonModule.TCountry.GREECE Or m_Document.Config.Country = CommonModule.TCountry.SRIAANKA Or m_Document.Config.Country = CommonModule.TCountry.NA Then
                        m_Document.FillPrintData()
                        data = m_Document.dsPrint
                    Else
                        Dim group As Boolean = chbDocGrouping.Checked

                        ' In Bulgaria, grouping is honoured only for sales and forced off for
                        ' every other operation type.
                        If m_Document.Config.Country = CommonModule.TCountry.BULGARIA AndAlso
                            m_Document.Details.OperType <> CommonModule.TOperType.Sale Then group = False
                        If m_Document.Config.Country = CommonModule.TCountry.BULGARIA Then
                            ' Bulgarian received notes load their data with the partner ID and
                            ' jump past the general GetInvoiceData call.
                            If m_Document.Details.OperType = TOperType.ReceivedDebitNote OrElse
                                m_Document.Details.OperType = TOperType.ReceivedCreditNote Then
                                data = docSource.GetReceivedInvoiceData(m_Document.Details.OperType, m_Document.Details.Number, m_Document.Details.PartnerID, group)
                                GoTo PrintData
                            End If
                        End If
                        data = docSource.GetInvoiceData(m_Document.Details.OperType, m_Document.Details.Number, group, partner.Partner.ID, isOSS)
                    End If
PrintData:
                    Dim pc As New PrintCenter(data, m_Document.DatabaseApplication, m_Document.Config)
                    ' Converts the copy choice to PrintCenter's own enumeration. An unset choice
                    ' leaves PrintCenter's default.
                    Select Case document.Copies
                        Case TaxDocument.Copies.Original
                            pc.DocumentCopies = PrintCenter.TDocumentCopies.Original
                        Case TaxDocument.Copies.Copy
                            pc.DocumentCopies = PrintCenter.TDocumentCopies.Copy
                        Case TaxDocument.Copies.OriginalAndCopy
                            pc.DocumentCopies = PrintCenter.TDocumentCopies.OriginalAndCopy
                        Case TaxDocument.Copies.OriginalAndTwoCopies
                            pc.DocumentCopies = PrintCenter.TDocumentCopies.OriginalAndTwoCopies
                    End Select
                    pc.Print(key, pae)
                End If

                ' The cash receipt is printed only when the checkbox is ticked and fiscal printing
                ' is enabled in the configuration, after any report output.
                If chbToCashDevice.Checked AndAlso m_Document.Config.PrintToFP Then
                    PrintCashReceipt()
                End If

            Catch ex As DatabaseConnectionException
                ErrorReport.ShowError(ex, "InvoiceParameterForm.btnOK", "")
                MIMessageBox.Show(Dictionary.GetResource("strNoConnection"), Dictionary.GetResource("strWarning"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Error)
                CommonModule.Busy(False)
                SetMDIStatus.Invoke(String.Empty)
                MyBase.Close()
                Exit Sub
            Catch ex As DatabaseNoSpaceException
                ErrorReport.ShowError(ex, "InvoiceParameterForm.btnOK", "")
                MIMessageBox.Show(Dictionary.GetResource("strDatabaseSpaceIsFull"), Dictionary.GetResource("strWarning"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Error)
                CommonModule.Busy(False)
                If m_isCommitTransaction Then
                    m_Document.DatabaseApplication.RollBackTransaction()
                End If
                SetMDIStatus.Invoke(String.Empty)
                MyBase.Close()
                Exit Sub
            Catch ex As DatabaseCorruptedException
                ErrorReport.ShowError(ex, "InvoiceParameterForm.btnOK", "")
                MIMessageBox.Show(Dictionary.GetResource("strDatabaseIsCorrupted"), Dictionary.GetResource("strWarning"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Error)
                CommonModule.Busy(False)
                If m_isCommitTransaction Then
                    m_Document.DatabaseApplication.RollBackTransaction()
                End If
                SetMDIStatus.Invoke(String.Empty)
                MyBase.Close()
                Exit Sub
            Catch ex As ReplicationIdentityRangeException
                ErrorReport.ShowError(ex, "InvoiceParameterForm.btnOK", "")
                MIMessageBox.Show(Dictionary.GetResource("strReplicationIdentityRangeException"), Dictionary.GetResource("strWarning"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Error)
                CommonModule.Busy(False)
                If m_isCommitTransaction Then
                    m_Document.DatabaseApplication.RollBackTransaction()
                End If
                SetMDIStatus.Invoke(String.Empty)
                MyBase.Close()
                Exit Sub
            Catch ex As DatabaseTriggerMessageException
                ErrorReport.ShowError(ex, "InvoiceParameterForm.btnOK", "")
                MIMessageBox.Show(ex.Message, Dictionary.GetResource("strWarning"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Error)
                CommonModule.Busy(False)
                If m_isCommitTransaction Then
                    m_Document.DatabaseApplication.RollBackTransaction()
                End If
                SetMDIStatus.Invoke(String.Empty)
                MyBase.Close()
                Exit Sub
            Catch ex As Exception
                ErrorReport.ShowError(ex, "InvoiceParameterForm.btnOK", Dictionary.GetResource("strInvoiceError"))
                CommonModule.Busy(False)
                SetMDIStatus.Invoke(String.Empty)
                If m_isCommitTransaction Then
                    m_Document.DatabaseApplication.RollBackTransaction()
                Else
                    SetMDIStatus.Invoke(String.Empty)
                    MyBase.Close()
                    Throw
                End If
                Exit Sub
            End Try

            ' Reached only when no exit above was taken: the dialog reports OK, closes, and clears
            ' the changed-partner ID held in the preview label's Tag.
            DialogResult = Windows.Forms.DialogResult.OK

            SetMDIStatus.Invoke(String.Empty)
            MyBase.Close()
            lblPartnerPreview.Tag = Nothing
        End Sub

    End Class

End Namespace
