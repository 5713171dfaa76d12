' Collects export options for accounting documents and hands the selected periods to one of
' several export classes. Six document types each have a checkbox, a filter combo box (index 0
' filters by date, index 1 by document number) and a from/to pair of text boxes. In date mode the
' chosen date is kept in each text box's Tag and the text is only for display. In number mode the
' text itself is read as an integer. Load restores the previous control state from
' "DeltaExport2.dat" and Closing writes it back, while serializationFlag stops the filter handler
' from wiping restored values. On OK the form validates the input, builds the exporter that
' matches cmbProduct, fills it once per checked document type and then runs the export.
Imports Telbebex.Common.CommonModule
Imports Telbebex.Common.Serialization
Imports Telbebex.Resources.Dictionary
Imports Telbebex.Controls

Namespace WarehousePro
Public Class DeltaExportForm
    Inherits MIForm

#Region "Fields"
    ''' <summary>
    ''' Only ever holds its initial False in the code here, and it is exposed through Result.
    ''' </summary>
    Private m_Result As Boolean = False
    ''' <summary>
    ''' Shared, so all instances of the form use one connection, and each new instance replaces it
    ''' in its constructor.
    ''' </summary>
    Private Shared dbAppl As Telbebex.Data.Database
    Private m_ExportFileName As String = String.Empty
    ''' <summary>
    ''' Supplies the VAT price setting passed to every exporter and the culture used to decide
    ''' whether chbAccountingValue is shown.
    ''' </summary>
    Dim config As Telbebex.Setup.Configuration
    ''' <summary>
    ''' True only while Restore runs in Load. FilterComboBoxes_SelectedIndexChanged then keeps the
    ''' restored text instead of resetting it to "0" or empty.
    ''' </summary>
    Dim serializationFlag As Boolean
#End Region

#Region "Constructor"
    ''' <summary>
    ''' Only stores the two arguments after the designer controls exist. The combo boxes are filled
    ''' later, in Load.
    ''' </summary>
    Public Sub New(ByVal dbApplication As Telbebex.Data.Database, _
                   ByVal currentConfig As Telbebex.Setup.Configuration)
        InitializeComponent()
        dbAppl = dbApplication
        config = currentConfig
    End Sub
#End Region

#Region "Event Handlers"

    ''' <summary>
    ''' Closing still fires, so the current options are saved even when the user cancels.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

#Region "DeltaExportForm Event Handlers"

    ''' <summary>
    ''' The order of steps matters here. Both kinds of combo box are filled before Restore runs, so
    ''' the saved selections have items to select. The flag is raised around Restore so that
    ''' restored filter changes keep the restored text.
    ''' </summary>
    Private Sub DeltaExportForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SetHelpKeyword(Me, GetResource("strHelpDeltaExp"))

        ' These four are cleared in code. The invoice checkboxes keep their designer state until
        ' Restore.
        chbDelivery.Checked = False
        chbSales.Checked = False

        chbDebitNotes.Checked = False
        chbCreditNotes.Checked = False

        ' Defaults to checked. The value only reaches DeltaExport (product index 0) and is hidden
        ' for cultures other than "BG".
        chbAccountingValue.Checked = True

        FillProducts()
        ' Setting each filter's SelectedIndex to 0 here raises SelectedIndexChanged while
        ' serializationFlag is still False. That switches every date box to calendar mode with
        ' empty text before Restore runs.
        FillFilterComboboxes()

        ' Any SelectedIndexChanged raised by Restore now keeps the restored text and only changes
        ' the mode settings of the boxes.
        serializationFlag = True
        Restore("DeltaExport2.dat", Me, chbDelivery, chbIvoiceIN, _
                chbIvoiceOUT, chbSales, chbDebitNotes, chbCreditNotes, _
                tbDeliveryDateFrom, tbDeliveryDateTo, tbInvINDateFrom, tbInvINDateTo, _
                tbInvOUTDateFrom, tbInvOUTDateTo, tbSaleDateFrom, tbSaleDateTo, tbDebitNotesDateFrom, tbDebitNotesDateTo, _
                tbCreditNotesDateFrom, tbCreditNotesDateTo, chbAccountingValue, cmbProduct, chbExportPayments, _
                cmbReceivedInvoicesFilter, cmbPurchasesFilter, cmbIssuedInvoicesFilter, cmbSalesFilter, cmbDebitNotesFilter, _
                cmbCreditNotesFilter)
        serializationFlag = False

        ' Only the visibility changes. A hidden box that was left checked is still passed as
        ' checked to DeltaExport.
        If config.CultureAbbreviation(False) <> "BG" Then
            chbAccountingValue.Visible = False
        End If

        Busy(False)
    End Sub

    ''' <summary>
    ''' Saves the same controls, in the same order, that Load restores from the same file name. A
    ''' control added to one list must be added to the other.
    ''' </summary>
    Private Sub DeltaExportForm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Save("DeltaExport2.dat", Me, chbDelivery, chbIvoiceIN, _
                chbIvoiceOUT, chbSales, chbDebitNotes, chbCreditNotes, _
                tbDeliveryDateFrom, tbDeliveryDateTo, tbInvINDateFrom, tbInvINDateTo, _
                tbInvOUTDateFrom, tbInvOUTDateTo, tbSaleDateFrom, tbSaleDateTo, tbDebitNotesDateFrom, tbDebitNotesDateTo, _
                tbCreditNotesDateFrom, tbCreditNotesDateTo, chbAccountingValue, cmbProduct, chbExportPayments, _
                cmbReceivedInvoicesFilter, cmbPurchasesFilter, cmbIssuedInvoicesFilter, cmbSalesFilter, cmbDebitNotesFilter, _
                cmbCreditNotesFilter)
    End Sub

    ''' <summary>
    ''' Clears the busy state when the form regains focus and lets pending messages run.
    ''' </summary>
    Private Sub DeltaExportForm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        Busy(False)
        DoEvents()
    End Sub

#End Region

#Region "tbDateAll_KeyDown"

    ''' <summary>
    ''' Date-mode boxes (BrowseButton True) accept input only from the calendar. F4 opens it, Delete
    ''' sets the Tag to Date.MinValue, and any other key is marked handled. In number mode the keys
    ''' pass through.
    ''' </summary>
    Private Sub tbDateAll_KeyDown(ByVal sender As System.Object, _
                                  ByVal e As System.Windows.Forms.KeyEventArgs) _
        Handles tbInvINDateFrom.KeyDown, tbInvINDateTo.KeyDown, tbDeliveryDateTo.KeyDown, tbDeliveryDateFrom.KeyDown, _
        tbInvOUTDateTo.KeyDown, tbInvOUTDateFrom.KeyDown, tbSaleDateTo.KeyDown, tbSaleDateFrom.KeyDown, _
        tbDebitNotesDateTo.KeyDown, tbDebitNotesDateFrom.KeyDown, tbCreditNotesDateTo.KeyDown, tbCreditNotesDateFrom.KeyDown

        ' An implicit narrowing cast from Object. It relies on every handled sender being an
        ' MITextBox.
        Dim textBox As MITextBox = sender

        Select Case e.KeyCode
            Case Keys.F4
                If textBox.BrowseButton Then

                    Dim frm As New Telbebex.Controls.CalendarForm

                    If frm.ShowDialog() = DialogResult.OK Then
                        ' The text is formatted with the short date pattern "d" of SystemDTFI. The
                        ' Tag gets a separate ToShortDateString copy, which ValidateForm and btnOK
                        ' later read back with CDate.
                        DirectCast(sender, Telbebex.Controls.MITextBox).Text = frm.MyCalendar.Date.ToString("d", SystemDTFI())
                        DirectCast(sender, Telbebex.Controls.MITextBox).Tag = frm.MyCalendar.Date.ToShortDateString()
                    End If

                End If
            Case Keys.Delete
                ' Date.MinValue is what ValidateDates rejects, so after Delete this box fails
                ' validation until a date is picked again.
                sender.Tag = Date.MinValue
            Case Else
                If textBox.BrowseButton Then e.Handled = True
        End Select
    End Sub
#End Region

#Region "tbDateAll_KeyPress"
    ''' <summary>
    ''' Works with tbDateAll_KeyDown: in date mode every typed character is discarded, so the Text
    ''' and the Tag can't drift apart through typing.
    ''' </summary>
    Private Sub tbDateAll_KeyPress(ByVal sender As Object, _
                                   ByVal e As System.Windows.Forms.KeyPressEventArgs) _
        Handles tbInvINDateFrom.KeyPress, tbInvINDateTo.KeyPress, tbDeliveryDateTo.KeyPress, tbDeliveryDateFrom.KeyPress, _
        tbInvOUTDateTo.KeyPress, tbInvOUTDateFrom.KeyPress, tbSaleDateTo.KeyPress, tbSaleDateFrom.KeyPress, _
        tbDebitNotesDateTo.KeyPress, tbDebitNotesDateFrom.KeyPress, tbCreditNotesDateTo.KeyPress, tbCreditNotesDateFrom.KeyPress

        If DirectCast(sender, MITextBox).BrowseButton Then
            e.Handled = True
        Else
            e.Handled = False
        End If

    End Sub
#End Region

#Region "tbDate_DoubleClick"
    ''' <summary>
    ''' Another way to open the calendar in date mode. The calls on sender are late-bound, and on OK
    ''' the whole displayed text is selected.
    ''' </summary>
    Private Sub tbDate_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles tbInvINDateFrom.DoubleClick, tbInvINDateTo.DoubleClick, tbDeliveryDateTo.DoubleClick, tbDeliveryDateFrom.DoubleClick, _
        tbInvOUTDateTo.DoubleClick, tbInvOUTDateFrom.DoubleClick, tbSaleDateTo.DoubleClick, tbSaleDateFrom.DoubleClick, _
        tbDebitNotesDateTo.DoubleClick, tbDebitNotesDateFrom.DoubleClick, tbCreditNotesDateTo.DoubleClick, tbCreditNotesDateFrom.DoubleClick

        If DirectCast(sender, MITextBox).BrowseButton Then
            Dim picker As New CalendarForm
            picker.ShowDialog()
            If picker.DialogResult = DialogResult.OK Then
                ' Here the text comes from MyCalendar.SystemDate, while the F4 path formats
                ' MyCalendar.Date. Both paths store the same ToShortDateString value in the Tag.
                sender.Text = picker.MyCalendar.SystemDate
                sender.Tag = picker.MyCalendar.Date.ToShortDateString
                sender.SelectAll()
            End If
        End If

    End Sub
#End Region

    ''' <summary>
    ''' Runs in this order: validate, create the exporter, fill one data set per checked document
    ''' type, then export. Cancelling the save dialog leaves the form open with the exporter
    ''' discarded.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        If Not ValidateForm() Then Exit Sub

        Busy(True)

        ' Product indexes follow the order in which FillProducts adds the items. Reordering that
        ' list changes which exporter each entry creates.
        Dim ExportInstance As IAccountingExport

        Select Case cmbProduct.SelectedIndex
            Case 0
                ' Only DeltaExport receives the accounting-value and export-payments options.
                ExportInstance = New DeltaExport(dbAppl, config.VATPrice, chbAccountingValue.Checked, chbExportPayments.Checked)
            Case 1
                ExportInstance = New BusinessNavigatorExport(dbAppl, config.VATPrice)
            Case 2
                ExportInstance = New EDKSoftwareExport(dbAppl, config.VATPrice)
            Case 3
                ExportInstance = New AjurLExport(dbAppl, config.VATPrice)
            ' Both of the last two product entries create the same GenericXMLExport.
            Case 4, 5
                ExportInstance = New GenericXMLExport(dbAppl, config.VATPrice)
            Case Else
                ExportInstance = Nothing
        End Select

        ' Each block below uses filter index 1 (document number) to pass the integers typed in the
        ' Text, and otherwise passes the Tag dates checked by ValidateForm. For example, a number
        ' range of 0 to 0 is the default right after switching to number mode.
        If chbIvoiceIN.Checked Then
            If cmbReceivedInvoicesFilter.SelectedIndex = 1 Then
                ' In number mode ValidateForm skips the section, so CInt is the only conversion
                ' applied to the text. NumbersOnly limits what can be typed.
                ExportInstance.FillPurchaseInvoiceData(CInt(tbInvINDateFrom.Text), _
                                                       CInt(tbInvINDateTo.Text))
            Else
                ExportInstance.FillPurchaseInvoiceData(CDate(tbInvINDateFrom.Tag), _
                                                       CDate(tbInvINDateTo.Tag))
            End If
        End If

        If chbDelivery.Checked Then
            If cmbPurchasesFilter.SelectedIndex = 1 Then
                ExportInstance.FillPurchaseReceiptData(CInt(tbDeliveryDateFrom.Text), _
                                                       CInt(tbDeliveryDateTo.Text))
            Else
                ExportInstance.FillPurchaseReceiptData(CDate(tbDeliveryDateFrom.Tag), _
                                                       CDate(tbDeliveryDateTo.Tag))
            End If
        End If

        If chbIvoiceOUT.Checked Then
            If cmbIssuedInvoicesFilter.SelectedIndex = 1 Then
                ExportInstance.FillSaleInvoiceData(CInt(tbInvOUTDateFrom.Text), _
                                                   CInt(tbInvOUTDateTo.Text))
            Else
                ExportInstance.FillSaleInvoiceData(CDate(tbInvOUTDateFrom.Tag), _
                                                   CDate(tbInvOUTDateTo.Tag))
            End If
        End If

        If chbSales.Checked Then
            If cmbSalesFilter.SelectedIndex = 1 Then
                ExportInstance.FillSaleReceiptData(CInt(tbSaleDateFrom.Text), _
                                                   CInt(tbSaleDateTo.Text))
            Else
                ExportInstance.FillSaleReceiptData(CDate(tbSaleDateFrom.Tag), _
                                                   CDate(tbSaleDateTo.Tag))
            End If
        End If

        If chbDebitNotes.Checked Then
            If cmbDebitNotesFilter.SelectedIndex = 1 Then
                ExportInstance.FillDebitNoteData(CInt(tbDebitNotesDateFrom.Text), _
                                                   CInt(tbDebitNotesDateTo.Text))
            Else
                ExportInstance.FillDebitNoteData(CDate(tbDebitNotesDateFrom.Tag), _
                                                   CDate(tbDebitNotesDateTo.Tag))
            End If
        End If

        If chbCreditNotes.Checked Then
            If cmbCreditNotesFilter.SelectedIndex = 1 Then
                ExportInstance.FillCreditNoteData(CInt(tbCreditNotesDateFrom.Text), _
                                                   CInt(tbCreditNotesDateTo.Text))
            Else
                ExportInstance.FillCreditNoteData(CDate(tbCreditNotesDateFrom.Tag), _
                                                   CDate(tbCreditNotesDateTo.Tag))
            End If
        End If

        ' Business Navigator (index 1) skips the save dialog. Every other product asks for a file
        ' name first.
        If cmbProduct.SelectedIndex <> 1 Then
            Dim FileDialog As New MIFileDialog(MIFileDialog.WindowType.SaveFileDialog, GetResource("strHelpDeltaExp"), _
                                               GetApplicationDataPath())
            ' The same two patterns are offered for every product. The dialog's default name comes
            ' from the exporter itself.
            FileDialog.FileTypes = New String() {"*.txt", "*.xml"}

            FileDialog.DefaultFileName = ExportInstance.ExportFileName

            If FileDialog.ShowDialog = DialogResult.OK Then
                ' The chosen path replaces the exporter's default name before ExportData, and the
                ' success message shows that path.
                ExportInstance.ExportFileName = FileDialog.FileName
                ExportInstance.ExportData()
                MIMessageBox.Show(GetResource("strDeltaExpOK") & ExportInstance.ExportFileName & ".", _
                                  GetResource("strWarning"), _
                                  MIMessageBox.MIMessageBoxButtons.OK, _
                                  MIMessageBox.MIMessageBoxIcon.Information)
                Me.DialogResult = DialogResult.OK
                Me.Close()
            End If
        Else
            ' No file name is set for this product. The message that follows names
            ' "BNIncoming.txt" and "BNOutgoing.txt" in the application data folder.
            ExportInstance.ExportData()
            MIMessageBox.Show(String.Format(GetResource("strBusinessNavigatorExportSuccessful"), "BNIncoming.txt", _
                                            "BNOutgoing.txt", GetApplicationDataPath()), _
                              GetResource("strWarning"))
            ' DialogResult is set before Close so the caller can tell a finished export from a
            ' cancel.
            Me.DialogResult = DialogResult.OK
            Me.Close()
        End If

        ' Reached only when the save dialog was cancelled, because both success paths close the
        ' form first.
        Busy(False)
    End Sub

    ''' <summary>
    ''' Each document type's filter and its two boxes are enabled only while that type's checkbox is
    ''' checked. The sender's Name picks the group, so renaming a checkbox breaks its case here.
    ''' </summary>
    Private Sub CheckBoxesAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
        chbIvoiceIN.CheckedChanged, chbDelivery.CheckedChanged, chbIvoiceOUT.CheckedChanged, _
        chbSales.CheckedChanged, chbCreditNotes.CheckedChanged, chbDebitNotes.CheckedChanged

        Select Case DirectCast(sender, MICheckBox).Name
            Case "chbIvoiceIN"
                cmbReceivedInvoicesFilter.Enabled = chbIvoiceIN.Checked
                tbInvINDateFrom.Enabled = chbIvoiceIN.Checked
                tbInvINDateTo.Enabled = chbIvoiceIN.Checked
            Case "chbIvoiceOUT"
                cmbIssuedInvoicesFilter.Enabled = chbIvoiceOUT.Checked
                tbInvOUTDateFrom.Enabled = chbIvoiceOUT.Checked
                tbInvOUTDateTo.Enabled = chbIvoiceOUT.Checked
            Case "chbDelivery"
                cmbPurchasesFilter.Enabled = chbDelivery.Checked
                tbDeliveryDateFrom.Enabled = chbDelivery.Checked
                tbDeliveryDateTo.Enabled = chbDelivery.Checked
            Case "chbSales"
                cmbSalesFilter.Enabled = chbSales.Checked
                tbSaleDateFrom.Enabled = chbSales.Checked
                tbSaleDateTo.Enabled = chbSales.Checked
            Case "chbDebitNotes"
                cmbDebitNotesFilter.Enabled = chbDebitNotes.Checked
                tbDebitNotesDateFrom.Enabled = chbDebitNotes.Checked
                tbDebitNotesDateTo.Enabled = chbDebitNotes.Checked
            Case "chbCreditNotes"
                cmbCreditNotesFilter.Enabled = chbCreditNotes.Checked
                tbCreditNotesDateFrom.Enabled = chbCreditNotes.Checked
                tbCreditNotesDateTo.Enabled = chbCreditNotes.Checked
            Case Else
        End Select

    End Sub

    ''' <summary>
    ''' Switches a from/to pair between date mode (calendar, empty text, left-aligned) and number
    ''' mode (digits only, text "0", right-aligned). The text reset is skipped while
    ''' serializationFlag is set. The cases are matched on the sender's Name.
    ''' </summary>
    Private Sub FilterComboBoxes_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
        cmbReceivedInvoicesFilter.SelectedIndexChanged, cmbPurchasesFilter.SelectedIndexChanged, _
        cmbIssuedInvoicesFilter.SelectedIndexChanged, cmbSalesFilter.SelectedIndexChanged, _
        cmbDebitNotesFilter.SelectedIndexChanged, cmbCreditNotesFilter.SelectedIndexChanged

        Dim cmb As MIComboBox = sender

        Select Case cmb.Name
            Case "cmbReceivedInvoicesFilter"
                ' Index 1 is the document-number item added by FillFilterComboboxes. btnOK uses
                ' the same index to choose CInt over CDate.
                If cmb.SelectedIndex = 1 Then
                    If Not serializationFlag Then
                        ' "0" gives CInt in btnOK a valid integer even if the user types nothing.
                        tbInvINDateFrom.Text = "0"
                        tbInvINDateTo.Text = "0"
                    End If
                    ' BrowseButton False also removes these boxes from the date checks in
                    ' ValidateForm, which test the From box's BrowseButton.
                    tbInvINDateFrom.BrowseButton = False
                    tbInvINDateTo.BrowseButton = False
                    tbInvINDateFrom.NumbersOnly = True
                    tbInvINDateTo.NumbersOnly = True

                    tbInvINDateFrom.Focus()

                    tbInvINDateFrom.TextAlign = HorizontalAlignment.Right
                    tbInvINDateTo.TextAlign = HorizontalAlignment.Right
                Else
                    If Not serializationFlag Then
                        ' The Tag is not cleared here, so a date picked earlier stays in the Tag
                        ' and can still pass validation after switching back to date mode.
                        tbInvINDateFrom.Text = String.Empty
                        tbInvINDateTo.Text = String.Empty
                    End If
                    tbInvINDateFrom.BrowseButton = True
                    tbInvINDateTo.BrowseButton = True
                    tbInvINDateFrom.NumbersOnly = False
                    tbInvINDateTo.NumbersOnly = False

                    tbInvINDateFrom.TextAlign = HorizontalAlignment.Left
                    tbInvINDateTo.TextAlign = HorizontalAlignment.Left

                    tbInvINDateFrom.Focus()
                End If
            Case "cmbPurchasesFilter"
                If cmb.SelectedIndex = 1 Then
                    If Not serializationFlag Then
                        tbDeliveryDateFrom.Text = "0"
                        tbDeliveryDateTo.Text = "0"
                    End If
                    tbDeliveryDateFrom.BrowseButton = False
                    tbDeliveryDateTo.BrowseButton = False
                    tbDeliveryDateFrom.NumbersOnly = True
                    tbDeliveryDateTo.NumbersOnly = True

                    tbDeliveryDateFrom.Focus()

                    tbDeliveryDateFrom.TextAlign = HorizontalAlignment.Right
                    tbDeliveryDateTo.TextAlign = HorizontalAlignment.Right
                Else
                    If Not serializationFlag Then
                        tbDeliveryDateFrom.Text = String.Empty
                        tbDeliveryDateTo.Text = String.Empty
                    End If
                    tbDeliveryDateFrom.BrowseButton = True
                    tbDeliveryDateTo.BrowseButton = True
                    tbDeliveryDateFrom.NumbersOnly = False
                    tbDeliveryDateTo.NumbersOnly = False

                    tbDeliveryDateFrom.TextAlign = HorizontalAlignment.Left
                    tbDeliveryDateTo.TextAlign = HorizontalAlignment.Left

                    tbDeliveryDateFrom.Focus()
                End If
            Case "cmbIssuedInvoicesFilter"
                If cmb.SelectedIndex = 1 Then
                    If Not serializationFlag Then
                        tbInvOUTDateFrom.Text = "0"
                        tbInvOUTDateTo.Text = "0"
                    End If
                    tbInvOUTDateFrom.BrowseButton = False
                    tbInvOUTDateTo.BrowseButton = False
                    tbInvOUTDateFrom.NumbersOnly = True
                    tbInvOUTDateTo.NumbersOnly = True

                    tbInvOUTDateFrom.Focus()

                    tbInvOUTDateFrom.TextAlign = HorizontalAlignment.Right
                    tbInvOUTDateTo.TextAlign = HorizontalAlignment.Right
                Else
                    If Not serializationFlag Then
                        tbInvOUTDateFrom.Text = String.Empty
                        tbInvOUTDateTo.Text = String.Empty
                    End If
                    tbInvOUTDateFrom.BrowseButton = True
                    tbInvOUTDateTo.BrowseButton = True
                    tbInvOUTDateFrom.NumbersOnly = False
                    tbInvOUTDateTo.NumbersOnly = False

                    tbInvOUTDateFrom.TextAlign = HorizontalAlignment.Left
                    tbInvOUTDateTo.TextAlign = HorizontalAlignment.Left

                    tbInvOUTDateFrom.Focus()
                End If
            Case "cmbSalesFilter"
                If cmb.SelectedIndex = 1 Then
                    If Not serializationFlag Then
                        tbSaleDateFrom.Text = "0"
                        tbSaleDateTo.Text = "0"
                    End If
                    tbSaleDateFrom.BrowseButton = False
                    tbSaleDateTo.BrowseButton = False
                    tbSaleDateFrom.NumbersOnly = True
                    tbSaleDateTo.NumbersOnly = True

                    tbSaleDateFrom.Focus()

                    tbSaleDateFrom.TextAlign = HorizontalAlignment.Right
                    tbSaleDateTo.TextAlign = HorizontalAlignment.Right
                Else
                    If Not serializationFlag Then
                        tbSaleDateFrom.Text = String.Empty
                        tbSaleDateTo.Text = String.Empty
                    End If
                    tbSaleDateFrom.BrowseButton = True
                    tbSaleDateTo.BrowseButton = True
                    tbSaleDateFrom.NumbersOnly = False
                    tbSaleDateTo.NumbersOnly = False

                    tbSaleDateFrom.TextAlign = HorizontalAlignment.Left
                    tbSaleDateTo.TextAlign = HorizontalAlignment.Left

                    tbSaleDateFrom.Focus()
                End If
            Case "cmbDebitNotesFilter"
                If cmb.SelectedIndex = 1 Then
                    If Not serializationFlag Then
                        tbDebitNotesDateFrom.Text = "0"
                        tbDebitNotesDateTo.Text = "0"
                    End If
                    tbDebitNotesDateFrom.BrowseButton = False
                    tbDebitNotesDateTo.BrowseButton = False
                    tbDebitNotesDateFrom.NumbersOnly = True
                    tbDebitNotesDateTo.NumbersOnly = True

                    tbDebitNotesDateFrom.Focus()

                    tbDebitNotesDateFrom.TextAlign = HorizontalAlignment.Right
                    tbDebitNotesDateTo.TextAlign = HorizontalAlignment.Right
                Else
                    If Not serializationFlag Then
                        tbDebitNotesDateFrom.Text = String.Empty
                        tbDebitNotesDateTo.Text = String.Empty
                    End If
                    tbDebitNotesDateFrom.BrowseButton = True
                    tbDebitNotesDateTo.BrowseButton = True
                    tbDebitNotesDateFrom.NumbersOnly = False
                    tbDebitNotesDateTo.NumbersOnly = False

                    tbDebitNotesDateFrom.TextAlign = HorizontalAlignment.Left
                    tbDebitNotesDateTo.TextAlign = HorizontalAlignment.Left

                    tbDebitNotesDateFrom.Focus()
                End If
            Case "cmbCreditNotesFilter"
                If cmb.SelectedIndex = 1 Then
                    If Not serializationFlag Then
                        tbCreditNotesDateFrom.Text = "0"
                        tbCreditNotesDateTo.Text = "0"
                    End If
                    tbCreditNotesDateFrom.BrowseButton = False
                    tbCreditNotesDateTo.BrowseButton = False
                    tbCreditNotesDateFrom.NumbersOnly = True
                    tbCreditNotesDateTo.NumbersOnly = True

                    tbCreditNotesDateFrom.Focus()

                    tbCreditNotesDateFrom.TextAlign = HorizontalAlignment.Right
                    tbCreditNotesDateTo.TextAlign = HorizontalAlignment.Right
                Else
                    If Not serializationFlag Then
                        tbCreditNotesDateFrom.Text = String.Empty
                        tbCreditNotesDateTo.Text = String.Empty
                    End If
                    tbCreditNotesDateFrom.BrowseButton = True
                    tbCreditNotesDateTo.BrowseButton = True
                    tbCreditNotesDateFrom.NumbersOnly = False
                    tbCreditNotesDateTo.NumbersOnly = False

                    tbCreditNotesDateFrom.TextAlign = HorizontalAlignment.Left
                    tbCreditNotesDateTo.TextAlign = HorizontalAlignment.Left

                    tbCreditNotesDateFrom.Focus()
                End If
            Case Else
        End Select

    End Sub

#End Region

#Region "Properties"

    Public ReadOnly Property Result() As Boolean
        Get
            Return m_Result
        End Get
    End Property

    Public ReadOnly Property ExportFileName() As String
        Get
            Return m_ExportFileName
        End Get
    End Property

#End Region

#Region "Methods"

    ''' <summary>
    ''' The order of these items defines the indexes tested in btnOK's Select Case, and index 0 (the
    ''' Delta exporter) is the default.
    ''' </summary>
    Private Sub FillProducts()
        cmbProduct.Items.Add(GetResource("strMIDelta"))
        cmbProduct.Items.Add(GetResource("strCFBusinessNavigator"))
        cmbProduct.Items.Add(GetResource("strEDKSoftware"))
        cmbProduct.Items.Add(GetResource("strBSAjurL"))
        cmbProduct.Items.Add(GetResource("str1C"))
        cmbProduct.Items.Add(GetResource("strXMLExport"))

        cmbProduct.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Finds the filters by type and by a Name ending in "Filter". Only direct children of the form
    ''' are scanned, so a filter placed inside a container would get no items.
    ''' </summary>
    Private Sub FillFilterComboboxes()
        Dim TheControl As Control

        For Each TheControl In MyBase.Controls
            If TypeOf TheControl Is MIComboBox AndAlso _
               CType(TheControl, MIComboBox).Name.EndsWith("Filter") Then
                ' Index 0 means a date filter and index 1 a document-number filter. btnOK and the
                ' filter handler both depend on this order.
                DirectCast(TheControl, MIComboBox).Items.Add(GetResource("strHeaderTextDate"))
                DirectCast(TheControl, MIComboBox).Items.Add(GetResource("strDocNum"))
                DirectCast(TheControl, MIComboBox).SelectedIndex = 0
            End If
        Next
    End Sub

    ''' <summary>
    ''' For each checked type in date mode, checks the From Tag, then the To Tag, then that From is
    ''' not later than To. It focuses the failing box and stops at the first failure. The check that
    ''' at least one type is selected runs last.
    ''' </summary>
    Private Function ValidateForm() As Boolean
        ' BrowseButton on the From box stands for the mode of the pair. Number-mode ranges get no
        ' check here, not even that From is not greater than To.
        If chbIvoiceIN.Checked AndAlso tbInvINDateFrom.BrowseButton Then
            If Not ValidateDates(tbInvINDateFrom.Tag) Then
                tbInvINDateFrom.Focus()
                Return False
            End If
            If Not ValidateDates(tbInvINDateTo.Tag) Then
                tbInvINDateTo.Focus()
                Return False
            End If
            ' The Tags are compared as dates, not as text. A From date one day after its To date
            ' shows the warning and focuses From.
            If CDate(tbInvINDateFrom.Tag) > CDate(tbInvINDateTo.Tag) Then
                MIMessageBox.Show(GetResource("strEndDateLessStar"), _
                                GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, _
                                MIMessageBox.MIMessageBoxIcon.Exclamation)
                tbInvINDateFrom.Focus()
                Return False
            End If
        End If
        If chbDelivery.Checked AndAlso tbDeliveryDateFrom.BrowseButton Then
            If Not ValidateDates(tbDeliveryDateFrom.Tag) Then
                tbDeliveryDateFrom.Focus()
                Return False
            End If
            If Not ValidateDates(tbDeliveryDateTo.Tag) Then
                tbDeliveryDateTo.Focus()
                Return False
            End If
            If CDate(tbDeliveryDateFrom.Tag) > CDate(tbDeliveryDateTo.Tag) Then
                MIMessageBox.Show(GetResource("strEndDateLessStar"), _
                                GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, _
                                MIMessageBox.MIMessageBoxIcon.Exclamation)
                tbDeliveryDateFrom.Focus()
                Return False
            End If
        End If

        If chbIvoiceOUT.Checked AndAlso tbInvOUTDateFrom.BrowseButton Then
            If Not ValidateDates(tbInvOUTDateFrom.Tag) Then
                tbInvOUTDateFrom.Focus()
                Return False
            End If
            If Not ValidateDates(tbInvOUTDateTo.Tag) Then
                tbInvOUTDateTo.Focus()
                Return False
            End If
            If CDate(tbInvOUTDateFrom.Tag) > CDate(tbInvOUTDateTo.Tag) Then
                MIMessageBox.Show(GetResource("strEndDateLessStar"), _
                                GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, _
                                MIMessageBox.MIMessageBoxIcon.Exclamation)
                tbInvOUTDateFrom.Focus()
                Return False
            End If
        End If

        If chbSales.Checked AndAlso tbSaleDateFrom.BrowseButton Then
            If Not ValidateDates(tbSaleDateFrom.Tag) Then
                tbSaleDateFrom.Focus()
                Return False
            End If
            If Not ValidateDates(tbSaleDateTo.Tag) Then
                tbSaleDateTo.Focus()
                Return False
            End If
            If CDate(tbSaleDateFrom.Tag) > CDate(tbSaleDateTo.Tag) Then
                MIMessageBox.Show(GetResource("strEndDateLessStar"), _
                                GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, _
                                MIMessageBox.MIMessageBoxIcon.Exclamation)
                tbSaleDateFrom.Focus()
                Return False
            End If
        End If

        If chbDebitNotes.Checked AndAlso tbDebitNotesDateFrom.BrowseButton Then
            If Not ValidateDates(tbDebitNotesDateFrom.Tag) Then
                tbDebitNotesDateFrom.Focus()
                Return False
            End If
            If Not ValidateDates(tbDebitNotesDateTo.Tag) Then
                tbDebitNotesDateTo.Focus()
                Return False
            End If
            If CDate(tbDebitNotesDateFrom.Tag) > CDate(tbDebitNotesDateTo.Tag) Then
                MIMessageBox.Show(GetResource("strEndDateLessStar"), _
                                GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, _
                                MIMessageBox.MIMessageBoxIcon.Exclamation)
                tbDebitNotesDateFrom.Focus()
                Return False
            End If
        End If

        If chbCreditNotes.Checked AndAlso tbCreditNotesDateFrom.BrowseButton Then
            If Not ValidateDates(tbCreditNotesDateFrom.Tag) Then
                tbCreditNotesDateFrom.Focus()
                Return False
            End If
            If Not ValidateDates(tbCreditNotesDateTo.Tag) Then
                tbCreditNotesDateTo.Focus()
                Return False
            End If
            If CDate(tbCreditNotesDateFrom.Tag) > CDate(tbCreditNotesDateTo.Tag) Then
                MIMessageBox.Show(GetResource("strEndDateLessStar"), _
                                GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, _
                                MIMessageBox.MIMessageBoxIcon.Exclamation)
                tbCreditNotesDateFrom.Focus()
                Return False
            End If
        End If

        ' The non-short-circuit And evaluates every checkbox. The result is True only when none of
        ' the six is checked.
        If Not chbDelivery.Checked And Not chbIvoiceIN.Checked And Not chbIvoiceOUT.Checked And _
           Not chbSales.Checked And Not chbDebitNotes.Checked And Not chbCreditNotes.Checked Then
            MIMessageBox.Show(GetResource("strNotSelectedDocType"), _
                            GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, _
                            MIMessageBox.MIMessageBoxIcon.Exclamation)
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' The Tag passed in is converted to Date on the call. A Nothing Tag becomes Date.MinValue, and
    ''' a date string is parsed with the current culture. Only a value not later than Date.MinValue
    ''' fails, which is the state set by the Delete key or left by an unset box. Each failure shows
    ''' the same warning.
    ''' </summary>
    Private Function ValidateDates(ByVal TheDate As Date) As Boolean
        If TheDate > Date.MinValue Then
            ' The argument is already a Date here, so this inner check does not reject any value
            ' that passed the outer comparison.
            If Not IsDate(TheDate) Then
                MIMessageBox.Show(GetResource("strNotValidDate"), _
                                                           GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, _
                                                           MIMessageBox.MIMessageBoxIcon.Exclamation)
                Return False
            End If
        Else
            MIMessageBox.Show(GetResource("strNotValidDate"), _
                              GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, _
                              MIMessageBox.MIMessageBoxIcon.Exclamation)
            Return False
        End If
        
        Return True
    End Function

#End Region

End Class
End Namespace
