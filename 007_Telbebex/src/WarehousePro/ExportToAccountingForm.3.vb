' Configures the accounting-export form whenever a target product is chosen, and handles input in
' its date boxes. The product handler suspends painting of the form's children and of both group
' boxes' children, then resets options to enabled and (for check boxes) checked. It then narrows
' the options for the selected product, and finally resumes painting and invalidates the controls.
' The three date handlers share the same eighteen boxes. A calendar dialog fills a box's Text with
' the chosen date and its Tag with a short date string, and boxes with a browse button refuse
' typed input.
Imports Telbebex.Controls
Imports Telbebex.Common
Imports Telbebex.Common.CommonModule

Namespace WarehousePro
Partial Public Class ExportToAccountingForm
    Inherits Telbebex.Controls.MIForm

    ''' <summary>
    ''' Runs in a fixed order: reset to a fully enabled state, apply the shared defaults, apply the
    ''' product's restrictions, then repaint. Product branches assume the reset has just run.
    ''' Without it, restrictions from the previously selected product would stay in place.
    ''' </summary>
    Private Sub cmbProduct_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbProduct.SelectedIndexChanged
        ' Only the TelbebexDelta branch below turns cmbObjects back on explicitly.
        cmbObjects.Enabled = False
        ' The C1C_2 branch relabels this check box, so its usual caption is restored first to stop
        ' that label carrying over to another product.
        Me.chbIvoiceIN.Text = Resources.Dictionary.GetResource("chbIvoiceIN.Text")

        For Each ctl As Control In Me.Controls
            Dim defProc As NativeWindow = NativeWindow.FromHandle(ctl.Handle)
            ' &HB is the Win32 WM_SETREDRAW message; a zero wParam stops the control repainting
            ' while its state changes below, avoiding flicker. The loops at the end send it again
            ' with wParam 1.
            Dim ctlMessage As Message = Message.Create(ctl.Handle, &HB, IntPtr.Zero, IntPtr.Zero)
            defProc.DefWndProc(ctlMessage)

            ' cmbProduct and lblProduct are skipped by name and buttons are left untouched. Every
            ' other control is enabled and any check box is checked, giving the state each product
            ' branch starts from.
            If TypeOf (ctl) Is ComboBox Then
                If ctl.Name <> "cmbProduct" Then
                    ctl.Enabled = True
                End If
            ElseIf TypeOf (ctl) Is Label Then
                If ctl.Name <> "lblProduct" Then
                    ctl.Enabled = True
                End If
            Else
                If Not TypeOf (ctl) Is Button Then
                    If TypeOf (ctl) Is CheckBox Then
                        DirectCast(ctl, CheckBox).Checked = True
                    End If

                    ctl.Enabled = True
                End If
            End If
        Next

        ' Children of the group boxes are not in Me.Controls, so the same reset is repeated for
        ' each group.
        For Each ctl As Control In grpPurchases.Controls
            Dim defProc As NativeWindow = NativeWindow.FromHandle(ctl.Handle)
            Dim ctlMessage As Message = Message.Create(ctl.Handle, &HB, IntPtr.Zero, IntPtr.Zero)
            defProc.DefWndProc(ctlMessage)

            If TypeOf (ctl) Is ComboBox Then
                If ctl.Name <> "cmbProduct" Then
                    ctl.Enabled = True
                End If
            ElseIf TypeOf (ctl) Is Label Then
                If ctl.Name <> "lblProduct" Then
                    ctl.Enabled = True
                End If
            Else
                If Not TypeOf (ctl) Is Button Then
                    If TypeOf (ctl) Is CheckBox Then
                        DirectCast(ctl, CheckBox).Checked = True
                    End If

                    ctl.Enabled = True
                End If
            End If
        Next

        For Each ctl As Control In grpSales.Controls
            Dim defProc As NativeWindow = NativeWindow.FromHandle(ctl.Handle)
            Dim ctlMessage As Message = Message.Create(ctl.Handle, &HB, IntPtr.Zero, IntPtr.Zero)
            defProc.DefWndProc(ctlMessage)

            If TypeOf (ctl) Is ComboBox Then
                If ctl.Name <> "cmbProduct" Then
                    ctl.Enabled = True
                End If
            ElseIf TypeOf (ctl) Is Label Then
                If ctl.Name <> "lblProduct" Then
                    ctl.Enabled = True
                End If
            Else
                If Not TypeOf (ctl) Is Button Then
                    If TypeOf (ctl) Is CheckBox Then
                        DirectCast(ctl, CheckBox).Checked = True
                    End If

                    ctl.Enabled = True
                End If
            End If
        Next

        ' These four options are off unless a product turns them on. Of the products shown, only
        ' TelbebexDelta does that fully.
        Me.chbAccountingValue.Checked = False
        Me.chbAccountingValue.Enabled = False
        Me.chbGeneralNetAsset.Checked = False
        Me.chbGeneralNetAsset.Enabled = False
        Me.chbExportPayments.Checked = False
        Me.chbExportPayments.Enabled = False
        Me.chbSalesCashStatement.Checked = False
        Me.chbSalesCashStatement.Enabled = False

        ' The selected item must be a ComboItem, or the DirectCast throws; its Value is matched
        ' against AccountingProducts members.
        Select Case DirectCast(cmbProduct.SelectedItem, ComboItem).Value
            Case AccountingProducts.TelbebexDelta
                Me.chbAccountingValue.Enabled = True
                Me.chbExportPayments.Enabled = True
                Me.chbGeneralNetAsset.Enabled = True
                Me.chbSalesCashStatement.Enabled = True
                cmbObjects.Enabled = True

            ' Both navigator variants share this branch. The first nested test reads the item's
            ' value and the second reads the list position of the selection, so the second depends
            ' on the order in which products were added to cmbProduct.
            Case AccountingProducts.Standart17_BNavigator_2, AccountingProducts.Standart17_BNavigator_3
                Me.chbDelivery.Checked = False
                Me.chbDelivery.Enabled = False
                cmbReceivedInvoicesFilter.Enabled = False

                If DirectCast(cmbProduct.SelectedItem, ComboItem).Value = 3 Then
                    chbExportPayments.Enabled = True
                End If

                Me.chbSalesReceipts.Checked = False
                Me.chbSalesReceipts.Enabled = False

                If cmbProduct.SelectedIndex = 3 Then
                    Me.chbIvoiceIN.Checked = False
                    Me.chbIvoiceIN.Enabled = False
                End If

            ' Besides delivery, receipts and the invoice filter, this product also disallows
            ' incoming invoices and both kinds of received notes.
            Case AccountingProducts.Standart17_BNavigator_4
                Me.chbDelivery.Checked = False
                Me.chbDelivery.Enabled = False
                cmbReceivedInvoicesFilter.Enabled = False
                Me.chbSalesReceipts.Checked = False
                Me.chbSalesReceipts.Enabled = False
                Me.chbIvoiceIN.Checked = False
                Me.chbIvoiceIN.Enabled = False
                Me.chbReceiveDebitNotes.Checked = False
                Me.chbReceiveDebitNotes.Enabled = False
                Me.chbReceiveCreditNotes.Checked = False
                Me.chbReceiveCreditNotes.Enabled = False

            Case AccountingProducts.Standart17_BNavigator_Partners
                ' This product allows no options: every direct child of the form except
                ' cmbProduct, lblProduct and buttons is disabled, and check boxes are cleared.
                ' Controls inside grpPurchases and grpSales are not visited here. If those group
                ' boxes are direct children of the form, they are disabled too, and WinForms
                ' reports children of a disabled container as disabled.
                For Each ctl As Control In Me.Controls
                    If TypeOf (ctl) Is ComboBox Then
                        If ctl.Name <> "cmbProduct" Then
                            ctl.Enabled = False
                        End If
                    ElseIf TypeOf (ctl) Is Label Then
                        If ctl.Name <> "lblProduct" Then
                            ctl.Enabled = False
                        End If
                    Else
                        If Not TypeOf (ctl) Is Button Then
                            If TypeOf (ctl) Is CheckBox Then
                                DirectCast(ctl, CheckBox).Checked = False
                            End If

                            ctl.Enabled = False
                        End If
                    End If
                Next

            Case AccountingProducts.AjurLSklad
                Me.chbIvoiceIN.Checked = False
                Me.chbIvoiceIN.Enabled = False
                cmbReceivedInvoicesFilter.Enabled = False
                Me.chbDelivery.Checked = False
                Me.chbDelivery.Enabled = False
                Me.chbExportPayments.Checked = False
                Me.chbExportPayments.Enabled = False
                Me.chbGeneralNetAsset.Checked = False
                Me.chbGeneralNetAsset.Enabled = False
                Me.chbSalesCashStatement.Checked = False
                Me.chbSalesCashStatement.Enabled = False
                Me.chbAccountingValue.Checked = False
                Me.chbAccountingValue.Enabled = False

            Case AccountingProducts.C1C_2
                ' For this product the incoming-invoice box is relabelled with the strExport
                ' resource and forced on, and the received-invoice filter is fixed to its first
                ' entry. Nearly every other export option is cleared and locked.
                Me.chbIvoiceIN.Text = Resources.Dictionary.GetResource("strExport")
                Me.chbIvoiceIN.Checked = True
                cmbReceivedInvoicesFilter.SelectedIndex = 0
                cmbReceivedInvoicesFilter.Enabled = False
                Me.chbDelivery.Checked = False
                Me.chbDelivery.Enabled = False
                Me.chbSalesReceipts.Checked = False
                Me.chbSalesReceipts.Enabled = False
                Me.chbSalesCashStatement.Checked = False
                Me.chbSalesCashStatement.Enabled = False
                Me.chbIvoiceOUT.Checked = False
                Me.chbIvoiceOUT.Enabled = False
                Me.chbDebitNotes.Checked = False
                Me.chbDebitNotes.Enabled = False
                Me.chbCreditNotes.Checked = False
                Me.chbCreditNotes.Enabled = False
                Me.chbAccountingValue.Checked = False
                Me.chbAccountingValue.Enabled = False
                Me.chbGeneralNetAsset.Checked = False
                Me.chbGeneralNetAsset.Enabled = False
                Me.chbExportPayments.Checked = False
                Me.chbExportPayments.Enabled = False
        End Select

        For Each ctl As Control In Me.Controls
            If ctl.Visible Then
                Dim defProc As NativeWindow = System.Windows.Forms.NativeWindow.FromHandle(ctl.Handle)
                ' Message 11 is WM_SETREDRAW again, now with wParam 1 to resume painting.
                ' Invalidate then forces a repaint, because changes made while redraw was off were
                ' not drawn. Here only visible form children are handled, while the group loops
                ' below handle all their children.
                Dim ctlMessage As Message = Message.Create(ctl.Handle, 11, New IntPtr(1), IntPtr.Zero)
                defProc.DefWndProc(ctlMessage)
                ctl.Invalidate()
            End If
        Next

        For Each ctl As Control In grpPurchases.Controls
            Dim defProc As NativeWindow = System.Windows.Forms.NativeWindow.FromHandle(ctl.Handle)
            Dim ctlMessage As Message = Message.Create(ctl.Handle, 11, New IntPtr(1), IntPtr.Zero)
            defProc.DefWndProc(ctlMessage)
            ctl.Invalidate()
        Next

        For Each ctl As Control In grpSales.Controls
            Dim defProc As NativeWindow = System.Windows.Forms.NativeWindow.FromHandle(ctl.Handle)
            Dim ctlMessage As Message = Message.Create(ctl.Handle, 11, New IntPtr(1), IntPtr.Zero)
            defProc.DefWndProc(ctlMessage)
            ctl.Invalidate()
        Next
    End Sub

    ''' <summary>
    ''' Shared by the same eighteen date boxes as the double-click and key-press handlers.
    ''' </summary>
    Private Sub tbDateAll_KeyDown(sender As Object, e As KeyEventArgs) Handles _
tbCreditNotesDateFrom.KeyDown, tbCreditNotesDateTo.KeyDown, _
tbDebitNotesDateFrom.KeyDown, tbDebitNotesDateTo.KeyDown, _
tbReceiveCreditNotesDateFrom.KeyDown, tbReceiveCreditNotesDateTo.KeyDown, _
tbReceiveDebitNotesDateFrom.KeyDown, _
tbReceiveDebitNotesDateTo.KeyDown, tbSaleDateFrom.KeyDown, tbSaleDateTo.KeyDown, _
tbInvOUTDateFrom.KeyDown, tbInvOUTDateTo.KeyDown, _
tbInvINDateFrom.KeyDown, tbInvINDateTo.KeyDown, tbDeliveryDateFrom.KeyDown, tbDeliveryDateTo.KeyDown, _
tbCashStatementFrom.KeyDown, tbCashStatementTo.KeyDown
        Dim tb As Telbebex.Controls.MITextBox = DirectCast(sender, Telbebex.Controls.MITextBox)
        Select Case e.KeyCode
            ' Delete stores DateTime.MinValue in Tag without changing the text. The early exit
            ' skips the Handled line, so the key is not suppressed.
            Case Keys.Delete
                sender.Tag = DateTime.MinValue
                Exit Sub
            Case Keys.F4
                ' The calendar opens only for boxes with a browse button. Text gets the date in
                ' the short pattern of SystemDTFI, while Tag gets ToShortDateString in the current
                ' culture. The two strings match only when those patterns agree.
                If tb.BrowseButton Then
                    Dim picker As New CalendarForm
                    If picker.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        tb.Text = picker.MyCalendar.Date.ToString("d", SystemDTFI)
                        tb.Tag = picker.MyCalendar.Date.ToShortDateString
                    End If
                    ' Disposed explicitly because a form shown with ShowDialog is not disposed
                    ' when it closes.
                    picker.Dispose()
                End If
                Exit Sub
        End Select

        ' For browse-button boxes every other key is marked handled. Together with the KeyPress
        ' handler below, this limits such boxes to values picked in the calendar or reset with
        ' Delete.
        If tb.BrowseButton Then e.Handled = True
    End Sub

    Private Sub tbDate_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
        tbCreditNotesDateFrom.DoubleClick, tbCreditNotesDateTo.DoubleClick, _
        tbDebitNotesDateFrom.DoubleClick, tbDebitNotesDateTo.DoubleClick, _
        tbReceiveCreditNotesDateFrom.DoubleClick, tbReceiveCreditNotesDateTo.DoubleClick, _
        tbReceiveDebitNotesDateFrom.DoubleClick, tbReceiveDebitNotesDateTo.DoubleClick, _
    tbSaleDateFrom.DoubleClick, tbSaleDateTo.DoubleClick, tbInvOUTDateFrom.DoubleClick, tbInvOUTDateTo.DoubleClick, _
    tbInvINDateFrom.DoubleClick, tbInvINDateTo.DoubleClick, tbDeliveryDateFrom.DoubleClick, tbDeliveryDateTo.DoubleClick, _
    tbCashStatementFrom.DoubleClick, tbCashStatementTo.DoubleClick
        Dim textBox As MITextBox = TryCast(sender, MITextBox)
        ' Boxes flagged NumbersOnly get no calendar on double-click. The others open it whether or
        ' not they have a browse button, unlike the F4 path.
        If textBox.NumbersOnly Then
            Exit Sub
        End If
        Dim picker As New CalendarForm

        picker.ShowDialog()

        ' Text here comes from the calendar's SystemDate rather than from formatting Date, as the
        ' F4 path does.
        If picker.DialogResult = Windows.Forms.DialogResult.OK Then
            sender.Text = picker.MyCalendar.SystemDate
            sender.Tag = picker.MyCalendar.Date.ToShortDateString
        End If
        picker.Dispose()
    End Sub

    Private Sub tbDateAll_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles _
tbCreditNotesDateFrom.KeyPress, tbCreditNotesDateTo.KeyPress, _
tbDebitNotesDateFrom.KeyPress, tbDebitNotesDateTo.KeyPress, _
tbSaleDateFrom.KeyPress, tbSaleDateTo.KeyPress, _
tbInvINDateFrom.KeyPress, tbInvINDateTo.KeyPress, _
tbInvOUTDateFrom.KeyPress, tbInvOUTDateTo.KeyPress, tbDeliveryDateFrom.KeyPress, tbDeliveryDateTo.KeyPress, _
tbCashStatementFrom.KeyPress, tbCashStatementTo.KeyPress, _
tbReceiveCreditNotesDateFrom.KeyPress, tbReceiveCreditNotesDateTo.KeyPress, _
tbReceiveDebitNotesDateFrom.KeyPress, tbReceiveDebitNotesDateTo.KeyPress
        ' Blocks typed characters in boxes with a browse button and lets them through in all other
        ' boxes.
        If DirectCast(sender, Telbebex.Controls.MITextBox).BrowseButton Then e.Handled = True Else e.Handled = False
    End Sub

End Class

End Namespace
