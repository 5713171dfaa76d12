' Switches paired From/To range fields on the import/export form between a numeric range and a
' calendar-picked date range, and adjusts button sizes and captions for the interface language. A
' document-or-date combo box sets the mode for its pair of boxes. Index 0 puts both boxes into
' numbers-only entry seeded with "0", and any other index clears them and turns on BrowseButton.
' The key and double-click handlers treat that BrowseButton flag as shared state: in date mode
' they block typing, and F4 or a double-click opens a calendar dialog whose chosen date fills the
' box. The key handlers never change the flag themselves; only the combo handler flips it.
Imports Telbebex.Common
Imports Telbebex.Controls

Namespace WarehousePro
Partial Public Class ImportExportOperations
    Inherits MIForm

#Region "Private Event Handlers"

#Region "ComboBox Events"
    ''' <summary>
    ''' One handler serves all thirteen combo boxes and dispatches on the control's Name string. A
    ''' combo added to the Handles list also needs a Case with exactly the same Name; otherwise it
    ''' falls through to Case Else.
    ''' </summary>
    Private Sub ComboBoxes_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbDeliveryDocorDate.SelectedIndexChanged, cmbProformDocorDate.SelectedIndexChanged, cmbOfferDocorDate.SelectedIndexChanged, cmbRequestDocorDate.SelectedIndexChanged, cmbSaleDocorDate.SelectedIndexChanged, cmbTransferDocorDate.SelectedIndexChanged, cmbWasteDocorDate.SelectedIndexChanged, cmbWriteOutDocorDate.SelectedIndexChanged, cmbSaleInvoiceDocOrDate.SelectedIndexChanged, cmbDeliveryInvoiceDocOrDate.SelectedIndexChanged, cmbCreditNoteDocOrDate.SelectedIndexChanged, cmbDebitNoteDocOrDate.SelectedIndexChanged, cmbRefundDocOrDate.SelectedIndexChanged
        ' DirectCast requires sender to be an MIComboBox, so any other control type wired to this
        ' handler throws InvalidCastException.
        Dim Value As MIComboBox = DirectCast(sender, MIComboBox)

        Select Case Value.Name
            Case "cmbDeliveryDocorDate"
                ' Index 0 selects numeric mode. Any other index, not just index 1, is treated as
                ' date mode by the Else branch.
                If Value.SelectedIndex = 0 Then
                    ' Both ends start at "0" so the numeric range is never empty after switching.
                    ' With BrowseButton off, the key handlers let typing through to the box.
                    tbDeliveryFrom.Text = "0"
                    tbDeliveryTo.Text = "0"
                    tbDeliveryFrom.BrowseButton = False
                    tbDeliveryTo.BrowseButton = False
                    tbDeliveryFrom.NumbersOnly = True
                    tbDeliveryTo.NumbersOnly = True
                    ' Focus lands on the From box so the lower bound can be typed straight away.
                    ' In this branch focus is set before the alignment changes; in the Else branch
                    ' it is set after them.
                    tbDeliveryFrom.Focus()
                    ' Right alignment and NumbersOnly are switched on together here and reverted
                    ' together in the Else branch, so both settings need to change in each branch
                    ' to keep a pair consistent.
                    tbDeliveryFrom.TextAlign = HorizontalAlignment.Right
                    tbDeliveryTo.TextAlign = HorizontalAlignment.Right
                Else
                    ' Date mode clears both ends instead of keeping "0", since the boxes now take
                    ' their values only from the calendar dialog via F4 or double-click.
                    tbDeliveryFrom.Text = String.Empty
                    tbDeliveryTo.Text = String.Empty
                    ' BrowseButton True is the flag that TextBoxes_KeyDown and TextBoxes_KeyPress
                    ' check before blocking keys, so setting it here is what makes the pair
                    ' read-only to the keyboard.
                    tbDeliveryFrom.BrowseButton = True
                    tbDeliveryTo.BrowseButton = True
                    tbDeliveryFrom.NumbersOnly = False
                    tbDeliveryTo.NumbersOnly = False
                    tbDeliveryFrom.TextAlign = HorizontalAlignment.Left
                    tbDeliveryTo.TextAlign = HorizontalAlignment.Left
                    tbDeliveryFrom.Focus()
                End If
            ' The Case order differs from the Handles list, which is harmless because matching is
            ' by Name and not by position.
            Case "cmbOfferDocorDate"
                If Value.SelectedIndex = 0 Then
                    tbOfferFrom.Text = "0"
                    tbOfferTo.Text = "0"
                    tbOfferFrom.BrowseButton = False
                    tbOfferTo.BrowseButton = False
                    tbOfferFrom.NumbersOnly = True
                    tbOfferTo.NumbersOnly = True
                    tbOfferFrom.Focus()
                    tbOfferFrom.TextAlign = HorizontalAlignment.Right
                    tbOfferTo.TextAlign = HorizontalAlignment.Right
                Else
                    tbOfferFrom.Text = String.Empty
                    tbOfferTo.Text = String.Empty
                    tbOfferFrom.BrowseButton = True
                    tbOfferTo.BrowseButton = True
                    tbOfferFrom.NumbersOnly = False
                    tbOfferTo.NumbersOnly = False
                    tbOfferFrom.TextAlign = HorizontalAlignment.Left
                    tbOfferTo.TextAlign = HorizontalAlignment.Left
                    tbOfferFrom.Focus()
                End If
            ' The proform, request, sale, transfer, waste and write-out pairs repeat the delivery
            ' logic line for line with their own box names. A change to either mode's settings has
            ' to be copied into every Case to keep all pairs behaving alike.
            Case "cmbProformDocorDate"
                If Value.SelectedIndex = 0 Then
                    tbProformFrom.Text = "0"
                    tbProformTo.Text = "0"
                    tbProformFrom.BrowseButton = False
                    tbProformTo.BrowseButton = False
                    tbProformFrom.NumbersOnly = True
                    tbProformTo.NumbersOnly = True
                    tbProformFrom.Focus()
                    tbProformFrom.TextAlign = HorizontalAlignment.Right
                    tbProformTo.TextAlign = HorizontalAlignment.Right
                Else
                    tbProformFrom.Text = String.Empty
                    tbProformTo.Text = String.Empty
                    tbProformFrom.BrowseButton = True
                    tbProformTo.BrowseButton = True
                    tbProformFrom.NumbersOnly = False
                    tbProformTo.NumbersOnly = False
                    tbProformFrom.TextAlign = HorizontalAlignment.Left
                    tbProformTo.TextAlign = HorizontalAlignment.Left
                    tbProformFrom.Focus()
                End If
            Case "cmbRequestDocorDate"
                If Value.SelectedIndex = 0 Then
                    tbRequestFrom.Text = "0"
                    tbRequestTo.Text = "0"
                    tbRequestFrom.BrowseButton = False
                    tbRequestTo.BrowseButton = False
                    tbRequestFrom.NumbersOnly = True
                    tbRequestTo.NumbersOnly = True
                    tbRequestFrom.Focus()
                    tbRequestFrom.TextAlign = HorizontalAlignment.Right
                    tbRequestTo.TextAlign = HorizontalAlignment.Right
                Else
                    tbRequestFrom.Text = String.Empty
                    tbRequestTo.Text = String.Empty
                    tbRequestFrom.BrowseButton = True
                    tbRequestTo.BrowseButton = True
                    tbRequestFrom.NumbersOnly = False
                    tbRequestTo.NumbersOnly = False
                    tbRequestFrom.TextAlign = HorizontalAlignment.Left
                    tbRequestTo.TextAlign = HorizontalAlignment.Left
                    tbRequestFrom.Focus()
                End If
            Case "cmbSaleDocorDate"
                If Value.SelectedIndex = 0 Then
                    tbSaleFrom.Text = "0"
                    tbSaleTo.Text = "0"
                    tbSaleFrom.BrowseButton = False
                    tbSaleTo.BrowseButton = False
                    tbSaleFrom.NumbersOnly = True
                    tbSaleTo.NumbersOnly = True
                    tbSaleFrom.Focus()
                    tbSaleFrom.TextAlign = HorizontalAlignment.Right
                    tbSaleTo.TextAlign = HorizontalAlignment.Right
                Else
                    tbSaleFrom.Text = String.Empty
                    tbSaleTo.Text = String.Empty
                    tbSaleFrom.BrowseButton = True
                    tbSaleTo.BrowseButton = True
                    tbSaleFrom.NumbersOnly = False
                    tbSaleTo.NumbersOnly = False
                    tbSaleFrom.TextAlign = HorizontalAlignment.Left
                    tbSaleTo.TextAlign = HorizontalAlignment.Left
                    tbSaleFrom.Focus()
                End If
            Case "cmbTransferDocorDate"
                If Value.SelectedIndex = 0 Then
                    tbTransferFrom.Text = "0"
                    tbTransferTo.Text = "0"
                    tbTransferFrom.BrowseButton = False
                    tbTransferTo.BrowseButton = False
                    tbTransferFrom.NumbersOnly = True
                    tbTransferTo.NumbersOnly = True
                    tbTransferFrom.Focus()
                    tbTransferFrom.TextAlign = HorizontalAlignment.Right
                    tbTransferTo.TextAlign = HorizontalAlignment.Right
                Else
                    tbTransferFrom.Text = String.Empty
                    tbTransferTo.Text = String.Empty
                    tbTransferFrom.BrowseButton = True
                    tbTransferTo.BrowseButton = True
                    tbTransferFrom.NumbersOnly = False
                    tbTransferTo.NumbersOnly = False
                    tbTransferFrom.TextAlign = HorizontalAlignment.Left
                    tbTransferTo.TextAlign = HorizontalAlignment.Left
                    tbTransferFrom.Focus()
                End If
            ' Waste uses tbWasteFrom and tbWasteTo. Only the boxes named in its own Case change,
            ' so other pairs keep their current mode.
            Case "cmbWasteDocorDate"
                If Value.SelectedIndex = 0 Then
                    tbWasteFrom.Text = "0"
                    tbWasteTo.Text = "0"
                    tbWasteFrom.BrowseButton = False
                    tbWasteTo.BrowseButton = False
                    tbWasteFrom.NumbersOnly = True
                    tbWasteTo.NumbersOnly = True
                    tbWasteFrom.Focus()
                    tbWasteFrom.TextAlign = HorizontalAlignment.Right
                    tbWasteTo.TextAlign = HorizontalAlignment.Right
                Else
                    tbWasteFrom.Text = String.Empty
                    tbWasteTo.Text = String.Empty
                    tbWasteFrom.BrowseButton = True
                    tbWasteTo.BrowseButton = True
                    tbWasteFrom.NumbersOnly = False
                    tbWasteTo.NumbersOnly = False
                    tbWasteFrom.TextAlign = HorizontalAlignment.Left
                    tbWasteTo.TextAlign = HorizontalAlignment.Left
                    tbWasteFrom.Focus()
                End If
            Case "cmbWriteOutDocorDate"
                If Value.SelectedIndex = 0 Then
                    tbWriteOutFrom.Text = "0"
                    tbWriteOutTo.Text = "0"
                    tbWriteOutFrom.BrowseButton = False
                    tbWriteOutTo.BrowseButton = False
                    tbWriteOutFrom.NumbersOnly = True
                    tbWriteOutTo.NumbersOnly = True
                    tbWriteOutFrom.Focus()
                    tbWriteOutFrom.TextAlign = HorizontalAlignment.Right
                    tbWriteOutTo.TextAlign = HorizontalAlignment.Right
                Else
                    tbWriteOutFrom.Text = String.Empty
                    tbWriteOutTo.Text = String.Empty
                    tbWriteOutFrom.BrowseButton = True
                    tbWriteOutTo.BrowseButton = True
                    tbWriteOutFrom.NumbersOnly = False
                    tbWriteOutTo.NumbersOnly = False
                    tbWriteOutFrom.TextAlign = HorizontalAlignment.Left
                    tbWriteOutTo.TextAlign = HorizontalAlignment.Left
                    tbWriteOutFrom.Focus()
                End If
            ' The invoice and note combos spell the suffix DocOrDate with a capital O, unlike the
            ' combos above, and the Case strings must match that spelling exactly.
            Case "cmbSaleInvoiceDocOrDate"
                If Value.SelectedIndex = 0 Then
                    tbSaleInvoiceFrom.Text = "0"
                    tbSaleInvoiceTo.Text = "0"
                    tbSaleInvoiceFrom.BrowseButton = False
                    tbSaleInvoiceTo.BrowseButton = False
                    tbSaleInvoiceFrom.NumbersOnly = True
                    tbSaleInvoiceTo.NumbersOnly = True
                    tbSaleInvoiceFrom.Focus()
                    tbSaleInvoiceFrom.TextAlign = HorizontalAlignment.Right
                    tbSaleInvoiceTo.TextAlign = HorizontalAlignment.Right
                Else
                    tbSaleInvoiceFrom.Text = String.Empty
                    tbSaleInvoiceTo.Text = String.Empty
                    tbSaleInvoiceFrom.BrowseButton = True
                    tbSaleInvoiceTo.BrowseButton = True
                    tbSaleInvoiceFrom.NumbersOnly = False
                    tbSaleInvoiceTo.NumbersOnly = False
                    tbSaleInvoiceFrom.TextAlign = HorizontalAlignment.Left
                    tbSaleInvoiceTo.TextAlign = HorizontalAlignment.Left
                    tbSaleInvoiceFrom.Focus()
                End If
            ' The delivery invoice pair is separate from the delivery pair earlier: it has its own
            ' combo and its own tbDeliveryInvoice boxes, so each can be in a different mode.
            Case "cmbDeliveryInvoiceDocOrDate"
                If Value.SelectedIndex = 0 Then
                    tbDeliveryInvoiceFrom.Text = "0"
                    tbDeliveryInvoiceTo.Text = "0"
                    tbDeliveryInvoiceFrom.BrowseButton = False
                    tbDeliveryInvoiceTo.BrowseButton = False
                    tbDeliveryInvoiceFrom.NumbersOnly = True
                    tbDeliveryInvoiceTo.NumbersOnly = True
                    tbDeliveryInvoiceFrom.Focus()
                    tbDeliveryInvoiceFrom.TextAlign = HorizontalAlignment.Right
                    tbDeliveryInvoiceTo.TextAlign = HorizontalAlignment.Right
                Else
                    tbDeliveryInvoiceFrom.Text = String.Empty
                    tbDeliveryInvoiceTo.Text = String.Empty
                    tbDeliveryInvoiceFrom.BrowseButton = True
                    tbDeliveryInvoiceTo.BrowseButton = True
                    tbDeliveryInvoiceFrom.NumbersOnly = False
                    tbDeliveryInvoiceTo.NumbersOnly = False
                    tbDeliveryInvoiceFrom.TextAlign = HorizontalAlignment.Left
                    tbDeliveryInvoiceTo.TextAlign = HorizontalAlignment.Left
                    tbDeliveryInvoiceFrom.Focus()
                End If
            Case "cmbCreditNoteDocOrDate"
                If Value.SelectedIndex = 0 Then
                    tbCreditNoteFrom.Text = "0"
                    tbCreditNoteTo.Text = "0"
                    tbCreditNoteFrom.BrowseButton = False
                    tbCreditNoteTo.BrowseButton = False
                    tbCreditNoteFrom.NumbersOnly = True
                    tbCreditNoteTo.NumbersOnly = True
                    tbCreditNoteFrom.Focus()
                    tbCreditNoteFrom.TextAlign = HorizontalAlignment.Right
                    tbCreditNoteTo.TextAlign = HorizontalAlignment.Right
                Else
                    tbCreditNoteFrom.Text = String.Empty
                    tbCreditNoteTo.Text = String.Empty
                    tbCreditNoteFrom.BrowseButton = True
                    tbCreditNoteTo.BrowseButton = True
                    tbCreditNoteFrom.NumbersOnly = False
                    tbCreditNoteTo.NumbersOnly = False
                    tbCreditNoteFrom.TextAlign = HorizontalAlignment.Left
                    tbCreditNoteTo.TextAlign = HorizontalAlignment.Left
                    tbCreditNoteFrom.Focus()
                End If
            Case "cmbDebitNoteDocOrDate"
                If Value.SelectedIndex = 0 Then
                    tbDebitNoteFrom.Text = "0"
                    tbDebitNoteTo.Text = "0"
                    tbDebitNoteFrom.BrowseButton = False
                    tbDebitNoteTo.BrowseButton = False
                    tbDebitNoteFrom.NumbersOnly = True
                    tbDebitNoteTo.NumbersOnly = True
                    tbDebitNoteFrom.Focus()
                    tbDebitNoteFrom.TextAlign = HorizontalAlignment.Right
                    tbDebitNoteTo.TextAlign = HorizontalAlignment.Right
                Else
                    tbDebitNoteFrom.Text = String.Empty
                    tbDebitNoteTo.Text = String.Empty
                    tbDebitNoteFrom.BrowseButton = True
                    tbDebitNoteTo.BrowseButton = True
                    tbDebitNoteFrom.NumbersOnly = False
                    tbDebitNoteTo.NumbersOnly = False
                    tbDebitNoteFrom.TextAlign = HorizontalAlignment.Left
                    tbDebitNoteTo.TextAlign = HorizontalAlignment.Left
                    tbDebitNoteFrom.Focus()
                End If
            ' Refund is the last mapped combo. In date mode its boxes, like the others, are filled
            ' only through the calendar dialog.
            Case "cmbRefundDocOrDate"
                If Value.SelectedIndex = 0 Then
                    tbRefundFrom.Text = "0"
                    tbRefundTo.Text = "0"
                    tbRefundFrom.BrowseButton = False
                    tbRefundTo.BrowseButton = False
                    tbRefundFrom.NumbersOnly = True
                    tbRefundTo.NumbersOnly = True
                    tbRefundFrom.Focus()
                    tbRefundFrom.TextAlign = HorizontalAlignment.Right
                    tbRefundTo.TextAlign = HorizontalAlignment.Right
                Else
                    tbRefundFrom.Text = String.Empty
                    tbRefundTo.Text = String.Empty
                    tbRefundFrom.BrowseButton = True
                    tbRefundTo.BrowseButton = True
                    tbRefundFrom.NumbersOnly = False
                    tbRefundTo.NumbersOnly = False
                    tbRefundFrom.TextAlign = HorizontalAlignment.Left
                    tbRefundTo.TextAlign = HorizontalAlignment.Left
                    tbRefundFrom.Focus()
                End If
            ' Reaching this branch means a combo was wired in Handles without a matching Case.
            ' Debugger.Break stops an attached debugger there, and no boxes change.
            Case Else
                Debugger.Break()
        End Select
    End Sub
#End Region

#Region "TextBox Events"
    ''' <summary>
    ''' One key handler serves every From/To box, including the cash-book and auditor export date
    ''' boxes. Those boxes are not switched by the combo handler and keep whatever BrowseButton
    ''' state they already have. What this handler does depends only on the sender's BrowseButton
    ''' flag.
    ''' </summary>
    Private Sub TextBoxes_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbDeliveryFrom.KeyDown, tbDeliveryTo.KeyDown, tbOfferFrom.KeyDown, tbOfferTo.KeyDown, tbProformFrom.KeyDown, tbProformTo.KeyDown, tbRequestFrom.KeyDown, tbRequestTo.KeyDown, tbSaleFrom.KeyDown, tbSaleTo.KeyDown, tbTransferFrom.KeyDown, tbTransferTo.KeyDown, tbWasteFrom.KeyDown, tbWasteTo.KeyDown, tbWriteOutFrom.KeyDown, tbWriteOutTo.KeyDown, tbDeliveryInvoiceFrom.KeyDown, tbDeliveryInvoiceTo.KeyDown, tbSaleInvoiceFrom.KeyDown, tbSaleInvoiceTo.KeyDown, tbCreditNoteFrom.KeyDown, tbCreditNoteTo.KeyDown, tbDebitNoteFrom.KeyDown, tbDebitNoteTo.KeyDown, tbRefundFrom.KeyDown, tbRefundTo.KeyDown, tbCashBookFrom.KeyDown, tbCashBookTo.KeyDown, tbAuditorExportDateFrom.KeyDown, tbAuditorExportDateTo.KeyDown
        ' CType throws if a control that is not an MITextBox is ever wired here, because the
        ' BrowseButton flag is read from the cast result.
        Dim Value As MITextBox = CType(sender, MITextBox)
        Dim CalendarFrm As CalendarForm

        Select Case e.KeyCode

            ' F4 opens the calendar only in date mode. In numeric mode the key is ignored here and
            ' not marked handled.
            Case Keys.F4
                If Value.BrowseButton Then
                    CalendarFrm = New CalendarForm
                    ' A dialog closed without OK leaves Text and Tag untouched, so a previously
                    ' picked date stays in place.
                    If CalendarFrm.ShowDialog() = DialogResult.OK Then
                        ' Two forms of the date are stored. Text holds the "d" short-date pattern
                        ' of SystemDTFI, and Tag holds ToShortDateString in the current culture.
                        ' The two strings can differ, so code that reads the value back has to use
                        ' the one it expects.
                        Value.Text = CalendarFrm.MyCalendar.Date.ToString("d", SystemDTFI)
                        Value.Tag = CalendarFrm.MyCalendar.Date.ToShortDateString()
                    End If
                End If

            ' Delete is never marked handled, so in date mode it is the one editing key still
            ' allowed through, letting a picked date be cleared. In numeric mode the early Return
            ' has the same result, because nothing follows the Select.
            Case Keys.Delete
                If Not Value.BrowseButton Then
                    Return
                End If

            ' In date mode every other key, Backspace included, is marked handled so the text
            ' cannot be edited by hand. In numeric mode these keys pass on to the text box
            ' unchanged.
            Case Else
                If Value.BrowseButton Then
                    e.Handled = True
                End If

        End Select
    End Sub

    ''' <summary>
    ''' Character keys still raise KeyPress even after KeyDown has set Handled, so this second
    ''' handler is what stops typed characters, Backspace included, from entering a date-mode box.
    ''' Numeric-mode boxes are left alone.
    ''' </summary>
    Private Sub TextBoxes_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbDeliveryFrom.KeyPress, tbDeliveryTo.KeyPress, tbOfferFrom.KeyPress, tbOfferTo.KeyPress, tbProformFrom.KeyPress, tbProformTo.KeyPress, tbRequestFrom.KeyPress, tbRequestTo.KeyPress, tbSaleFrom.KeyPress, tbSaleTo.KeyPress, tbTransferFrom.KeyPress, tbTransferTo.KeyPress, tbWasteFrom.KeyPress, tbWasteTo.KeyPress, tbWriteOutFrom.KeyPress, tbWriteOutTo.KeyPress, tbDeliveryInvoiceFrom.KeyPress, tbDeliveryInvoiceTo.KeyPress, tbSaleInvoiceFrom.KeyPress, tbSaleInvoiceTo.KeyPress, tbCreditNoteFrom.KeyPress, tbCreditNoteTo.KeyPress, tbDebitNoteFrom.KeyPress, tbDebitNoteTo.KeyPress, tbRefundFrom.KeyPress, tbRefundTo.KeyPress, tbCashBookFrom.KeyPress, tbCashBookTo.KeyPress, tbAuditorExportDateFrom.KeyPress, tbAuditorExportDateTo.KeyPress
        If CType(sender, MITextBox).BrowseButton Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' A double-click reuses the F4 path by passing a synthetic KeyEventArgs, so it opens the
    ''' calendar only when BrowseButton is set. Any change to the F4 logic also changes double-click
    ''' behaviour.
    ''' </summary>
    Private Sub tbDeliveryFrom_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbDeliveryFrom.DoubleClick, tbDeliveryTo.DoubleClick, tbOfferFrom.DoubleClick, tbOfferTo.DoubleClick, tbProformFrom.DoubleClick, tbProformTo.DoubleClick, tbRequestFrom.DoubleClick, tbRequestTo.DoubleClick, tbSaleFrom.DoubleClick, tbSaleTo.DoubleClick, tbTransferFrom.DoubleClick, tbTransferTo.DoubleClick, tbWasteFrom.DoubleClick, tbWasteTo.DoubleClick, tbWriteOutFrom.DoubleClick, tbWriteOutTo.DoubleClick, tbDeliveryInvoiceFrom.DoubleClick, tbDeliveryInvoiceTo.DoubleClick, tbSaleInvoiceFrom.DoubleClick, tbSaleInvoiceTo.DoubleClick, tbCreditNoteFrom.DoubleClick, tbCreditNoteTo.DoubleClick, tbDebitNoteFrom.DoubleClick, tbDebitNoteTo.DoubleClick, tbRefundFrom.DoubleClick, tbRefundTo.DoubleClick, tbCashBookFrom.DoubleClick, tbCashBookTo.DoubleClick, tbAuditorExportDateFrom.DoubleClick, tbAuditorExportDateTo.DoubleClick
        TextBoxes_KeyDown(sender, New KeyEventArgs(Keys.F4))
    End Sub
#End Region

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Widens and shifts the two daily-export buttons for languages whose captions need more room,
    ''' then sets button and label captions. Positions move relative to the current Location, so
    ''' calling this twice shifts the buttons twice as far.
    ''' </summary>
    Private Sub LocalizeControlsByLanguage()

        ' Languages other than English, German and Spanish keep their existing button width and
        ' position.
        Select Case config.Language
            Case TLanguage.English
                ' English gets width 170 and a 60-pixel shift left. For example, a button at X =
                ' 500 ends at X = 440 with width 170, so the extra width grows mostly leftwards.
                btnDailyExport.Width = 170
                btnDailyExportInvoices.Width = 170
                btnDailyExport.Location = New Point(btnDailyExport.Location.X - 60, btnDailyExport.Location.Y)
                btnDailyExportInvoices.Location = New Point(btnDailyExportInvoices.Location.X - 60, btnDailyExportInvoices.Location.Y)
            Case TLanguage.German, TLanguage.Spanish
                ' German and Spanish get a smaller change: width 120 and a 10-pixel shift left, so
                ' X = 500 becomes 490.
                btnDailyExport.Width = 120
                btnDailyExportInvoices.Width = 120
                btnDailyExport.Location = New Point(btnDailyExport.Location.X - 10, btnDailyExport.Location.Y)
                btnDailyExportInvoices.Location = New Point(btnDailyExportInvoices.Location.X - 10, btnDailyExportInvoices.Location.Y)
        End Select

        ' All four OK buttons share the one dictionary key, so changing the "btnOK.Text" resource
        ' updates the OK caption on every tab together.
        btnOKtbpExport1.Text = Resources.Dictionary.GetResource("btnOK.Text")
        btnOKtbpExportInvoices1.Text = Resources.Dictionary.GetResource("btnOK.Text")
        btnOKtbpMWPLightExchange1.Text = Resources.Dictionary.GetResource("btnOK.Text")
        btnOKtbpImport1.Text = Resources.Dictionary.GetResource("btnOK.Text")
        ' The auditor export and import captions are fixed literals rather than dictionary
        ' lookups. They show the same text whatever config.Language is, unlike the OK buttons
        ' above.
        btnAuditorExport.Text = "Експорт"
        btnAuditorImport.Text = "Импорт"
        lblAuditorExportFirm.Text = "Сайт"
        lblAuditorExportObject.Text = "Обект"
        lblAuditorExportPeriodFrom.Text = "Период"
        lblAuditorExportPeriodTo.Text = "-"
        lblAuditorExportTypeSite.Text = "Тип на сайта"
        lblAuditorImportObject.Text = "Обект"
        lblAuditorImportOperator.Text = "Оператор"
        lblAuditorImportPartner.Text = "Партньор"
        lblAuditorImportTypeOperation.Text = "Тип на операция"
    End Sub


#End Region


End Class
End Namespace
