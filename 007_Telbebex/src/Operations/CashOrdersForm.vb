' A dialog for two kinds of cash order, chosen by matching the form's caption against two resource
' strings. A credit order shows the credit panel. An expense order shows the expense panel in the
' credit panel's place and resizes the form. Load calls Restore with a per-kind .dat file,
' advances the order number and copies the credit reason and sum into the expense boxes, and
' Closing calls Save with the same file. OK checks the number and date, copies expense values back
' into the credit boxes, puts placeholders in blank fields and sets FormResult before closing.
Imports System.ComponentModel
Imports Telbebex.Common
Imports Telbebex.Common.CommonModule
Imports Telbebex.Common.Serialization
Imports Telbebex.Controls
Imports Telbebex.Controls.MIMessageBox
Imports Telbebex.Resources

Namespace Operations
Public Class CashOrdersForm

    Public Sub New()
        InitializeComponent()
    End Sub

#Region "Properties"

    ''' <summary>
    ''' Holds the default DialogResult.None unless btnOK_Click sets it to OK, so closing by any
    ''' other route leaves it unchanged.
    ''' </summary>
    Private m_FormResult As DialogResult

    ''' <summary>
    ''' Контрола в която се връща резултатът от формата.
    ''' </summary>
    Public Property FormResult() As DialogResult
        Get
            Return m_FormResult
        End Get
        Set(ByVal value As DialogResult)
            m_FormResult = value
        End Set
    End Property

#End Region

#Region "Form events"


    Private Sub CashOrdersForm_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Activated
        ' Clears the busy state set by the F4 handler once the form is active again after the
        ' calendar dialog.
        Busy(False)
        DoEvents()
    End Sub

    Private Sub CashOrdersForm_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles MyBase.Closing
        ' The file names must match those used in Load; a caption matching neither resource saves
        ' nothing.
        Select Case Me.Text
            Case Dictionary.GetResource("strHelpCreditOrder")
                Save("CashCreditOrdersForm.dat", Me, tbNumber)

            Case Dictionary.GetResource("strHelpExpenseOrder")
                Save("CashExpenseOrdersForm.dat", Me, tbNumber)
        End Select
    End Sub

    Private Sub CashOrdersForm_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles MyBase.KeyDown

        ' Enter runs the same checks as the OK button, and Down and Up move focus forward and back
        ' by sending Tab and Shift+Tab.
        Select Case e.KeyCode

            Case Keys.Enter
                btnOK_Click(sender, e)

            Case Keys.Down
                SendKeys.SendWait("{TAB}")

            Case Keys.Up
                SendKeys.SendWait("+{TAB}")

        End Select

    End Sub

    Private Sub CashOrdersForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

        Try

            Dim i As Integer
            Dim j As Integer

            lblCashOrderCaption.Text = Me.Text

            Select Case Me.Text

                Case Dictionary.GetResource("strHelpCreditOrder")
                    SetHelpKeyword(Me, Dictionary.GetResource("strHelpCreditOrder"))
                    pnlCredit.Visible = True
                    Restore("CashCreditOrdersForm.dat", Me, tbNumber)

                Case Dictionary.GetResource("strHelpExpenseOrder")
                    SetHelpKeyword(Me, Dictionary.GetResource("strHelpExpenseOrder"))
                    pnlExpense.Visible = True
                    ' Swaps the two panels' Top values so the expense panel takes the credit
                    ' panel's position. The buttons then go 9 scaled pixels below it, and the form
                    ' height follows with a 66 scaled pixel margin.
                    i = pnlExpense.Top
                    pnlExpense.Top = pnlCredit.Top
                    pnlCredit.Top = i
                    btnOK.Top = pnlExpense.Top + pnlExpense.Height + CInt(9 * DpiYRatio)
                    btnCancel.Top = btnOK.Top
                    Me.Height = pnlExpense.Top + pnlExpense.Height + CInt(66 * DpiYRatio)
                    Restore("CashExpenseOrdersForm.dat", Me, tbNumber)

            End Select

            ' A numeric saved number is advanced by one; anything else, including an empty box,
            ' starts the sequence at 1.
            If IsNumeric(tbNumber.Text) Then
                ' A restored "000041" becomes 42; a value beyond Integer range makes CInt throw,
                ' which the Catch reports.
                j = CInt(tbNumber.Text) + 1
            Else
                j = 1
            End If

            ' Pads to six digits, so 42 becomes "000042"; a seven-digit 1234567 is kept without
            ' padding.
            If j.ToString.Length <= 6 Then
                tbNumber.Text = StrDup(6 - j.ToString.Length, "0") & j.ToString
            Else
                tbNumber.Text = j.ToString
            End If

            ' Only numeric text is formatted; empty or non-numeric text is left as it is.
            ' A stored 12.5 is shown as "12.50".
            If IsNumeric(tbCreditSum.Text) Then
                tbCreditSum.Text = Format(CDbl(tbCreditSum.Text), "0.00")
            End If
            ' The credit boxes carry reason and sum for both kinds: they are copied here to the
            ' expense boxes and copied back in btnOK_Click for expense orders.
            tbExpenseReason.Text = tbCreditReason.Text
            tbExpenseSum.Text = tbCreditSum.Text

        Catch exc As Exception
            ErrorReport.ShowError(exc, "CashOrdersForm_Load", "")
            ' Leaving here skips the closing DoEvents.
            Exit Sub
        End Try
        DoEvents()

    End Sub

    Private Sub tbDate_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles tbDate.DoubleClick, tbIdentityDocDate.DoubleClick

        Dim frmCalendar As New CalendarForm

        frmCalendar.ShowDialog()

        If frmCalendar.DialogResult = Windows.Forms.DialogResult.OK Then
            ' The shown text uses the "d" pattern of SystemDTFI, while Tag keeps the short date
            ' string of the current culture.
            DirectCast(sender, MITextBox).Text = frmCalendar.MyCalendar.Date.ToString("d", SystemDTFI)
            DirectCast(sender, MITextBox).Tag = frmCalendar.MyCalendar.Date.ToShortDateString
            DirectCast(sender, TextBox).SelectAll()
        End If
        frmCalendar.Dispose()

    End Sub

    Private Sub tbDate_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles _
        tbDate.KeyDown, tbIdentityDocDate.KeyDown

        ''' КАЛЕНДАР: При натискане на [F4] се показва календар.
        If e.KeyCode = Keys.F4 Then
            ' The busy state set here is cleared by the Activated handler when the calendar
            ' closes.
            Busy(True)
            Select Case DirectCast(sender, Control).Name
                Case "tbDate", "tbIdentityDocDate" : tbDate_DoubleClick(sender, e)
            End Select
        End If

    End Sub

    Private Sub tbDate_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles tbDate.KeyPress, tbIdentityDocDate.KeyPress
        ' Discards every typed character, so the date boxes are filled through the calendar.
        e.Handled = True
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click

        ''' Не се приема празен Номер
        If tbNumber.Text.Trim.Length = 0 Then
            ' Answering Yes accepts the empty number and carries on; No returns focus to the box.
            If MIMessageBox.Show(Dictionary.GetResource("strEnterOrderNumber"), Dictionary.GetResource("strAttention"), _
                     MIMessageBoxButtons.YesNo, MIMessageBoxIcon.Exclamation) = MIMessageBox.DialogResult.No Then
                tbNumber.Focus()
                Exit Sub
            End If
        End If

        ''' Не се приема празна Дата
        If tbDate.Text.Trim.Length = 0 Or Not IsDate(tbDate.Text.Trim) Then
            ' An empty or unparsable date can likewise be accepted with Yes.
            If MIMessageBox.Show(Dictionary.GetResource("strEnterOrderDate"), Dictionary.GetResource("strAttention"), _
                      MIMessageBoxButtons.YesNo, MIMessageBoxIcon.Exclamation) = MIMessageBox.DialogResult.No Then
                tbDate.Focus()
                Exit Sub
            End If
        End If

        If Me.Text = Dictionary.GetResource("strHelpExpenseOrder") Then
            tbCreditReason.Text = tbExpenseReason.Text
            tbCreditSum.Text = tbExpenseSum.Text
        End If

        ' Blank fields get a single space, and the sum gets "0.00", so no field is left empty
        ' after OK; number and date get a space only if their warnings were answered Yes.
        If tbAcceptedBy.Text.Trim = String.Empty Then
            tbAcceptedBy.Text = " "
        End If

        If tbCreditReason.Text.Trim = String.Empty Then
            tbCreditReason.Text = " "
        End If

        If tbAddress.Text.Trim = String.Empty Then
            tbAddress.Text = " "
        End If

        If tbCountingTo.Text.Trim = String.Empty Then
            tbCountingTo.Text = " "
        End If

        If tbCreditSum.Text.Trim = String.Empty Then
            tbCreditSum.Text = "0.00"
        End If

        If tbDate.Text.Trim = String.Empty Then
            tbDate.Text = " "
        End If

        If tbIdentityDoc.Text.Trim = String.Empty Then
            tbIdentityDoc.Text = " "
        End If

        If tbIdentityDocDate.Text.Trim = String.Empty Then
            tbIdentityDocDate.Text = " "
        End If

        If tbIdentityDocPublishedBy.Text.Trim = String.Empty Then
            tbIdentityDocPublishedBy.Text = " "
        End If

        If tbNumber.Text.Trim = String.Empty Then
            tbNumber.Text = " "
        End If

        ' Set before Close, whose Closing handler then saves the fields.
        m_FormResult = DialogResult.OK
        Me.Close()

    End Sub

#End Region

End Class
End Namespace
