' Shows and edits the payment rows of one Payments object, with the grid bound to its
' PaymentTable, where row 0 supplies the partner, operation, account number, current date and end
' date. The due date can be set either as a date picked from a calendar or as a number of days
' after row 0's CurrentDate. Each box updates the other, and both paths send the new date to the
' Payments object through ChangeEnddate. Editing Qtty recomputes the remaining-balance label, and
' choosing a payment type writes its ID into the row's Type field. OK commits pending edits and
' exposes the print checkbox state through PrintDocument.
Imports Telbebex.Common.Serialization
Imports Telbebex.Common.CommonModule
Imports Telbebex.Controls
Imports Telbebex.Resources

Namespace Operations
Public Class PaymentsListForm
    Inherits Telbebex.Controls.MIForm
    ''' <summary>
    ''' Set only in btnOK_Click, so it stays False when the dialog is closed any other way.
    ''' </summary>
    Private m_printDocument As Boolean
    Private editpayment As Payments
    Private dtPayTypes As DataTable
    ''' <summary>
    ''' Raised while the calendar path rewrites tbDays, so tbDays_TextChanged does not recompute and
    ''' resend the end date that was just chosen.
    ''' </summary>
    Private FromPayDate As Boolean = False
    Private FromDays As Boolean = False

    ''' <summary>
    ''' Payment types are loaded once here and reused as the data source of every PayType combo
    ''' cell. The balance label is filled before the form loads.
    ''' </summary>
    Public Sub New(ByVal currPayment As Payments)
        InitializeComponent()
        editpayment = currPayment
        dtPayTypes = editpayment.GetPaymentMethods()
        CalculateDebt()
    End Sub
    Private Sub PaymentsListForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SetHelpKeyword(Me, GetResource("strPaymentToolbar"))
        Restore("PaymentListForm.dat", Me, chbPrintDocument)
        CreateDataGridViewColumns()
        dgPayments.AutoGenerateColumns = False
        dgPayments.DataSource = editpayment.PaymentTable
        ' Row 0 is the source of the labels and dates shown above the grid, so it is locked
        ' against editing.
        dgPayments.Rows(0).ReadOnly = True
        dgPayments.Columns("CurrentDate").DefaultCellStyle.FormatProvider = SystemDTFI()
        dgPayments.Columns("CurrentDate").DefaultCellStyle.Format = SystemDTFI.ShortDatePattern
        lblPartner.Text = editpayment.PaymentTable.Rows(0)("PartnerName").ToString
        lblOperation.Text = editpayment.PaymentTable.Rows(0)("OperName").ToString
        ' A positive account number is appended zero-padded to ten digits, for example 42 becomes
        ' 0000000042.
        If CLng(editpayment.PaymentTable.Rows(0)("Acct")) > 0 Then
            lblOperation.Text &= " " & GetResource("strNo") & " " & Format(CLng(editpayment.PaymentTable.Rows(0)("Acct")), "0000000000")
        End If
        ' Text holds the date in the system display format, while Tag keeps the short-date string
        ' that is passed to ChangeEnddate.
        tbPayDate.Text = CDate(editpayment.PaymentTable.Rows(0)("EndDate")).ToString("d", SystemDTFI)
        tbPayDate.Tag = CDate(editpayment.PaymentTable.Rows(0)("EndDate")).ToShortDateString
        ' Setting the text raises tbDays_TextChanged with FromPayDate False, so the end date is
        ' derived again from the day count and sent to ChangeEnddate.
        tbDays.Text = CStr(CalculateDays())
        FitCaptionLabels()
    End Sub
    Private Sub PaymentsListForm_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        Save("PaymentListForm.dat", Me, chbPrintDocument)
    End Sub
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Commits a cell still being edited before the dialog closes.
        dgPayments.EndEdit()
        m_printDocument = chbPrintDocument.Checked
    End Sub
    Private Sub tbPayDate_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbPayDate.KeyDown
        If e.KeyCode = Keys.F4 Then
            Dim cal As New CalendarForm
            cal.ShowDialog()
            ' Nothing changes unless the calendar is confirmed with OK.
            If cal.DialogResult = System.Windows.Forms.DialogResult.OK Then
                tbPayDate.Text = cal.MyCalendar.SystemDate
                tbPayDate.Tag = cal.MyCalendar.Date.ToShortDateString
                tbPayDate.SelectAll()
                editpayment.ChangeEnddate(CStr(tbPayDate.Tag))
                FromPayDate = True
                tbDays.Text = CStr(CalculateDays())
                FromPayDate = False
            End If
            cal.Dispose()
        End If
    End Sub
    ''' <summary>
    ''' Double-click reuses the F4 path through a synthetic key event.
    ''' </summary>
    Private Sub tbPayDate_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbPayDate.DoubleClick
        Dim key As New System.Windows.Forms.KeyEventArgs(Keys.F4)
        tbPayDate_KeyDown(sender, key)
    End Sub
    Private Sub tbPayDate_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbPayDate.KeyPress
        ' Swallows every typed character, so the date can change only through the calendar or the
        ' days box.
        e.Handled = True
    End Sub
    Private Sub tbDays_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbDays.TextChanged
        Dim days As Double = 0.0#
        Dim day As Date
        If Not FromPayDate Then
            FromDays = True
            MINumericParse(tbDays.Text, days)
            ' Negative counts are clamped. Resetting the text raises this handler again, which
            ' finishes the update with 0.
            If days < 0 Then
                days = 0
                tbDays.Text = "0"
                tbDays.Focus()
            End If
            ' CInt rounds to even, so 2.5 days becomes 2. The due date is CurrentDate of row 0
            ' plus that count, for example plus 5 days for "5".
            days = CInt(days)
            day = CDate(editpayment.PaymentTable.Rows(0)("CurrentDate")).AddDays(days)
            tbPayDate.Text = day.ToString("d", SystemDTFI)
            tbPayDate.Tag = day.Date.ToShortDateString
            editpayment.ChangeEnddate(CStr(tbPayDate.Tag))
            FromDays = False
        End If
    End Sub
    Public ReadOnly Property PrintDocument() As Boolean
        Get
            Return m_printDocument
        End Get
    End Property
    Private Sub dgPayments_AddNewRow(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgPayments.AddNewRow
        editpayment.AddNew()
    End Sub
    ''' <summary>
    ''' The combo cell is rebound each time it becomes current. Removing the handler before adding
    ''' it keeps a single subscription per cell.
    ''' </summary>
    Private Sub dgPayments_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgPayments.CurrentCellChanged
        If dgPayments.CurrentCell IsNot Nothing Then
            If dgPayments.Columns("PayType").Index = dgPayments.CurrentCell.ColumnIndex Then
                With CType(CObj(dgPayments.CurrentCell), ComboBoxCell)
                    .DisplayMember = "Name"
                    .ValueMember = "ID"
                    .DataSource = dtPayTypes.DefaultView
                    RemoveHandler .SelectedIndexChanged, AddressOf PaymentTypeChanged
                    AddHandler .SelectedIndexChanged, AddressOf PaymentTypeChanged
                End With
            End If
        End If
    End Sub

    Private Sub dgPayments_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgPayments.CellValueChanged
        If dgPayments.CurrentCell IsNot Nothing Then
            Dim row As DataRowView = CType(dgPayments.Rows(e.RowIndex).DataBoundItem, DataRowView)
            Select Case e.ColumnIndex
                ' Any change to a paid amount refreshes the remaining balance.
                Case dgPayments.Columns("Qtty").Index
                    CalculateDebt()
                Case dgPayments.Columns("CurrentDate").Index
                    ' An unparsable date is replaced by row 0's CurrentDate.
                    If Not IsDate(row("CurrentDate").ToString) Then
                        row("CurrentDate") = editpayment.PaymentTable.Rows(0)("CurrentDate")
                    End If
            End Select
        End If
    End Sub

    ''' <summary>
    ''' A conversion error in Qtty resets the value to 0. Errors in other columns get no special
    ''' handling.
    ''' </summary>
    Private Sub dgPayments_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles dgPayments.DataError
        Dim colname As String = dgPayments.Columns(e.ColumnIndex).DataPropertyName
        Select Case colname
            Case "Qtty"
                CType(dgPayments.Rows(e.RowIndex).DataBoundItem, DataRowView)(dgPayments.Columns(e.ColumnIndex).DataPropertyName) = 0
                e.Cancel = False
        End Select
    End Sub
    ''' <summary>
    ''' Columns are built here because AutoGenerateColumns is off. Their Name values are the keys
    ''' used to look columns up in the other handlers.
    ''' </summary>
    Private Sub CreateDataGridViewColumns()
        Dim column As DataGridViewColumn

        column = New MIDataGridViewTextBoxColumn
        column.HeaderText = GetResource("strDate")
        column.Name = "CurrentDate"
        column.DataPropertyName = "CurrentDate"
        column.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        column.FillWeight = 25
        dgPayments.Columns.Add(column)

        column = New MIDataGridViewTextBoxColumn
        column.HeaderText = GetResource("strType")
        column.Name = "ModeName"
        column.DataPropertyName = "ModeName"
        column.FillWeight = 25
        column.ReadOnly = True
        dgPayments.Columns.Add(column)

        column = New MIDataGridViewOperationsComboBoxColumn
        column.HeaderText = GetResource("strPaymentType")
        column.Name = "PayType"
        column.DataPropertyName = "PayType"
        column.FillWeight = 30
        dgPayments.Columns.Add(column)

        column = New MIDataGridViewTextBoxColumn
        column.HeaderText = GetResource("strPaid")
        column.Name = "Qtty"
        column.DataPropertyName = "Qtty"
        column.DefaultCellStyle.Format = "N2"
        column.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        column.FillWeight = 20
        dgPayments.Columns.Add(column)
    End Sub
    Private Function CalculateDays() As Integer
        ' Whole days between the two dates, with any partial day truncated by TimeSpan.Days.
        Return (CDate(editpayment.PaymentTable.Rows(0)("EndDate")) - CDate(editpayment.PaymentTable.Rows(0)("CurrentDate"))).Days
    End Function
    ''' <summary>
    ''' The balance is the sum of -Qtty times Mode, and a DBNull Qtty counts as 0. For example, Qtty
    ''' 100 with Mode -1 adds 100 and Qtty 40 with Mode 1 subtracts 40, giving 60.00.
    ''' </summary>
    Private Sub CalculateDebt()
        Dim debt As Double = 0
        Dim value As Double
        For Each row As DataRow In editpayment.PaymentTable.Rows
            If IsDBNull(row("Qtty")) Then
                value = 0
            Else
                value = CDbl(row("Qtty"))
            End If
            debt = debt + value * CInt(row("Mode")) * -1
        Next
        lblRemaining.Text = GetResource("strSortRemaining") & ":  " & Format(debt, "0.00")
    End Sub
    Private Sub FitCaptionLabels()
        Dim i As Integer
        lblPartner.Text &= " "
        ' A partner name wider than 95% of the form is switched to a fixed width and given two
        ' lines of height so that it wraps.
        If lblPartner.Width > CInt(0.95 * Me.Width) Then
            lblPartner.AutoSize = False
            lblPartner.Top = 0
            lblPartner.Width = CInt(0.95 * Me.Width)
            lblPartner.Height = 2 * lblPartner.Height
        End If
        i = 0
        lblPartner.Left = CInt((Me.Width - lblPartner.Width) / 2)
        ' The space above tbPayDate is split into three equal gaps. With tbPayDate.Top 90 and
        ' label heights 20 and 10, i is 20, so the partner label sits at 20 and the operation
        ' label at 60.
        i = CInt((tbPayDate.Top - lblPartner.Height - lblOperation.Height) / 3)
        lblPartner.Top = i
        lblOperation.Top = 2 * i + lblPartner.Height
    End Sub
    ''' <summary>
    ''' Stores the selected combo value in the Type field of the current row. This runs only on
    ''' cells wired up in dgPayments_CurrentCellChanged.
    ''' </summary>
    Private Sub PaymentTypeChanged(ByVal sender As Object, ByVal e As ComboBoxEventArgs)
        Dim row As DataRowView = CType(dgPayments.CurrentRow.DataBoundItem, DataRowView)
        If row IsNot Nothing Then
            row("Type") = e.ComboValue
        End If
    End Sub
End Class
End Namespace
