' Shows a dialog for adding or editing one cash book entry. The constructor fills the
' operation-type list and up to five recent descriptions. Load then fills the controls either from
' the existing entry (Edit) or with defaults (Add). OK checks the input, writes it back into the
' CashBook object and sets FormResult. The date box shows a formatted date, but its Tag holds the
' short date string that checking and saving actually parse, so both must be changed together.
Imports System.ComponentModel
Imports Telbebex.Common.CommonModule
Imports Telbebex.Common
Imports Telbebex.Controls
Imports Telbebex.Common.Serialization
Imports Telbebex.Resources
Imports Telbebex.Controls.MIMessageBox
Imports Telbebex.Data

Namespace Operations
Public Class CashBookEditForm
    Inherits MIForm

#Region "Класови променливи"

    ''' <summary>
    ''' Read when the form loads and written by OK; its CashBookData is replaced with the edited
    ''' values.
    ''' </summary>
    Private m_CashBook As CashBook
    ''' <summary>
    ''' Stays at its default (None) unless the OK or Cancel button sets it, so closing the window
    ''' any other way leaves it unchanged.
    ''' </summary>
    Private m_FormResult As DialogResult
    Public Property FormResult() As DialogResult
        Get
            Return m_FormResult
        End Get
        Set(ByVal m_FormResult As DialogResult)
            Me.m_FormResult = m_FormResult
        End Set
    End Property
    Private m_ActionType As ActionType
    ''' <summary>
    ''' Used only to reformat the amount when it loses focus; loading and defaults use "0.00"
    ''' instead.
    ''' </summary>
    Private m_PriceFormat As String

    Private dbApplication As Database
#End Region

#Region "Константи"

    'Брой на показваните последни описания
    Private Const lastDescriptionsCount As Integer = 5

#End Region

#Region "Енумерации"
    Enum ActionType As Byte
        Add
        Edit
    End Enum
#End Region


    '''<summary>Конструктор</summary>
    Public Sub New(ByVal mCashBook As CashBook, _
                    ByVal mActionType As ActionType, _
                    ByVal PriceFormat As String, _
                    ByVal dbApp As Database)

        MyBase.New()
        m_CashBook = mCashBook
        m_ActionType = mActionType
        Me.m_PriceFormat = PriceFormat
        ' These fields are set before InitializeComponent, but FillDescriptionList needs the
        ' controls, so it must run after that call.
        dbApplication = dbApp
        InitializeComponent()

        ' The order of these items matters: btnOK_Click maps each index to an OperType, and Load
        ' maps it back with Math.Abs.
        With cbType
            .Items.Clear()
            .Items.Add(Resources.Dictionary.GetResource("strExpence0"))
            .Items.Add(Resources.Dictionary.GetResource("strExpence1"))
            .Items.Add(Resources.Dictionary.GetResource("strExpence2"))
            .Items.Add(Resources.Dictionary.GetResource("strExpence3"))
            .Items.Add(Resources.Dictionary.GetResource("strExpence4"))
            .Items.Add(Resources.Dictionary.GetResource("strExpence5"))
            .Items.Add(Resources.Dictionary.GetResource("strExpence6"))
            .Items.Add(Resources.Dictionary.GetResource("strExpence7"))
            .Items.Add(Resources.Dictionary.GetResource("strExpence8"))
            .Items.Add(Resources.Dictionary.GetResource("strExpence9"))
        End With

        'попълва комбобокса с последните операции
        FillDescriptionList()

        'Изчистване на декларираните входни полета
        m_CashBook.ClearInitialState()
    End Sub

#Region "Windows Form Designer"

    Private Sub FillDescriptionList()
        Dim sql As String
        ' Takes the five newest rows, using ID to break ties on the same date; blank descriptions
        ' are skipped, so fewer than five may appear, and repeats are kept.
        sql = "SELECT TOP " & lastDescriptionsCount & " [Desc] FROM cashbook ORDER BY [Date] DESC, ID DESC"
        Dim reader As IDataReader = dbApplication.ExecuteReader(sql)
        While reader.Read()
            Dim currentDesc As String = reader("Desc").ToString().Trim()
            If Not String.IsNullOrEmpty(currentDesc) Then
                cmbDescription.Items.Add(currentDesc)
            End If
        End While
        reader.Close()
    End Sub
#Region "Form Events"
    Private Sub CashBookEditForm_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        DoEvents()
        Busy(False)
    End Sub

    Private Sub CashBookEditForm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Saves the print-order checkbox state whether the form closes through OK, Cancel or the
        ' window.
        Save("CashBookEditForm.dat", Me, chPrintOrder)
    End Sub

    Private Sub CashBookEditForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SetHelpKeyword(Me, Dictionary.GetResource("strHelpCashBookEdit"))
        Try

            ' Restores the saved checkbox state before the fields are filled.
            Restore("CashBookEditForm.dat", Me, chPrintOrder)

            If m_ActionType = ActionType.Edit Then
                ' Text uses the system display format; Tag keeps ToShortDateString, which
                ' btnOK_Click later passes to IsDate and CDate.
                tbDate.Text = CDate(m_CashBook.CashBookData.Date).ToString("d", SystemDTFI)
                tbDate.Tag = CDate(m_CashBook.CashBookData.Date).ToShortDateString()
                cmbDescription.Text = m_CashBook.CashBookData.Desc
                tbSum.Text = Format$(m_CashBook.CashBookData.Profit, "0.00")
                ' Reverses the mapping in btnOK_Click: OperType -3 gives index 3, and 7 gives
                ' index 7.
                cbType.SelectedIndex = Math.Abs(m_CashBook.CashBookData.OperType)
            Else
                cbType.SelectedIndex = 0
                tbSum.Text = Format$(0, "0.00")
                tbDate.Text = Date.Now.ToString("d", SystemDTFI)
                tbDate.Tag = Date.Now.ToShortDateString()
            End If
        Catch ex As Exception
            ErrorReport.ShowError(ex, "CashBookEditForm_Load", "")
            Return
        End Try
        DoEvents()
    End Sub

    ''' <summary>
    ''' Enter runs the same checks as the OK button; Down and Up move focus forward and back by
    ''' sending Tab and Shift+Tab.
    ''' </summary>
    Private Sub CashBookEditForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyCode
            Case Keys.Enter
                btnOK_Click(sender, e)
            Case Keys.Down
                SendKeys.SendWait("{TAB}")
            Case Keys.Up
                SendKeys.SendWait("+{TAB}")
        End Select
    End Sub

#End Region

#Region "Date events"

    Private Sub tbDate_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbDate.DoubleClick
        Dim frmCalendar As New CalendarForm
        frmCalendar.ShowDialog()
        ' The date changes only when the calendar closes with OK; otherwise Text and Tag keep
        ' their values.
        If frmCalendar.DialogResult = DialogResult.OK Then
            tbDate.Text = frmCalendar.MyCalendar.Date.ToString("d", SystemDTFI)
            tbDate.Tag = frmCalendar.MyCalendar.Date.ToShortDateString()
            tbDate.SelectAll()
        End If
        frmCalendar.Dispose()
    End Sub

    Private Sub tbDate_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbDate.KeyDown
        If e.KeyCode = Keys.F4 Then
            ' Busy is turned on here and is expected to be turned off again in Activated when the
            ' form regains focus after the calendar.
            Busy(True)
            Select Case DirectCast(sender, Control).Name
                Case "tbDate" : tbDate_DoubleClick(sender, e)
            End Select

        End If
    End Sub

    Private Sub tbDate_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbDate.KeyPress
        ' Throws away every typed character, so the date can be set only through the calendar
        ' (double-click or F4).
        e.Handled = True
    End Sub

#End Region

#Region "Amount events"

    Private Sub tbSum_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbSum.LostFocus
        'Сумата
        Try
            ' If the text cannot be converted, an error is shown and the text is left as it is;
            ' the IsNumeric check in btnOK_Click then blocks saving.
            tbSum.Text = Format$(CDbl(tbSum.Text), m_PriceFormat)
        Catch ex As Exception
            ErrorReport.ShowError(ex, "CashBookEditForm.tbSum_LostFocus", "")
        End Try
    End Sub

#End Region

#Region "Buttons"

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Busy(True)
        'Датата да е записана
        If tbDate.Text.Trim = String.Empty Or Not IsDate(tbDate.Tag) Then
            MIMessageBox.Show(Dictionary.GetResource("strEnterDate"), _
            Dictionary.GetResource("strWarning"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
            tbDate.Focus()
            Busy(False)
            Return
        End If

        'Ако се опитват да добавят документ в заключения период, да излезе предупреждение
        If CDate(tbDate.Tag) < m_CashBook.Config.GetOperationsLockDate Then
            MIMessageBox.Show(Dictionary.GetResource("strNewOperationPeriodWarning"), _
            Dictionary.GetResource("strWarning"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Error)
            tbDate.Focus()
            Busy(False)
            Return
        End If

        'Описанието да е записано
        If cmbDescription.Text.Trim = String.Empty Then
            If MIMessageBox.Show(Dictionary.GetResource("strEnterDesc"), _
            Dictionary.GetResource("strWarning"), MIMessageBoxButtons.YesNo, _
            MIMessageBoxIcon.Exclamation) = MIMessageBox.DialogResult.No Then
                cmbDescription.Focus()
                Busy(False)
                Return
            Else
                ' When the user accepts a blank description, it is stored as a single space.
                cmbDescription.Text = " "
            End If
        End If

        'Сумата да е записана
        If tbSum.Text.Trim = String.Empty Then
            ' An empty amount counts as zero.
            tbSum.Text = "0"
        End If
        ' A non-numeric amount only moves focus back to the field; no message is shown.
        If Not IsNumeric(tbSum.Text) Then
            tbSum.Focus()
            Busy(False)
            Return
        End If

        Dim bookData As TCashBook = m_CashBook.CashBookData
        With bookData
            .Date = CDate(tbDate.Tag).ToShortDateString
            .Desc = cmbDescription.Text
            .Profit = CDbl(tbSum.Text)
            ' Both combos must have a ComboItem selected, or the cast fails.
            .ObjectID = DirectCast(cbObjects.SelectedItem, ComboItem).Value
            .UserID = DirectCast(cbUsers.SelectedItem, ComboItem).Value

            'Вида на операцията
            Select Case cbType.SelectedIndex
                ' Indices 1 to 5 are stored negated and 0 and 6 to 9 as they are; for example,
                ' index 3 gives -3. Any other index, such as -1 when nothing is selected, becomes
                ' 6.
                Case 0
                    .OperType = 0
                Case 1
                    .OperType = -1
                Case 2
                    .OperType = -2
                Case 3
                    .OperType = -3
                Case 4
                    .OperType = -4
                Case 5
                    .OperType = -5
                Case 6
                    .OperType = 6
                Case 7
                    .OperType = 7
                Case 8
                    .OperType = 8
                Case 9
                    .OperType = 9
                Case Else
                    .OperType = 6
            End Select

            'Знака на операцията
            Select Case .OperType
                ' The sign is taken from the stored type: 0 for Order or Undefined, 1 for money
                ' coming in, and -1 for everything else.
                Case TExpenceType.Order, TExpenceType.Undefined
                    .Sign = 0
                Case TExpenceType.PaidIn, TExpenceType.WithdrawnFromBank, TExpenceType.Revenue
                    .Sign = 1
                Case Else
                    .Sign = -1
            End Select

        End With

        m_CashBook.PrintOrder = chPrintOrder.Checked
        ' Assigning the edited copy back makes the changes reach the CashBook even if TCashBook is
        ' a structure.
        m_CashBook.CashBookData = bookData
        m_FormResult = DialogResult.OK

        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        m_FormResult = DialogResult.Cancel

        Me.Close()
    End Sub

    Private Sub cbType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbType.SelectedIndexChanged
        ' Index 6 cannot print an order, so the checkbox is cleared and disabled; other types only
        ' enable it again and keep its checked state.
        If cbType.SelectedIndex = 6 Then
            chPrintOrder.Enabled = False
            chPrintOrder.Checked = False
        Else
            chPrintOrder.Enabled = True
        End If
    End Sub

#End Region
#End Region

End Class
End Namespace
