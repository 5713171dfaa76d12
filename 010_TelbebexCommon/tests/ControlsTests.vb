Imports System.Windows.Forms
Imports Telbebex.Controls
Imports Xunit

Namespace Controls

    ''' <summary>The rules of Telbebex.Controls the forms rely on (WinForms: run under a display).</summary>
    Public Class ControlsTests

        ''' <summary>An MITextBox that is typed into as the keyboard does.</summary>
        Private Class TypedTextBox
            Inherits MITextBox

            ''' <summary>Types a character; gives back whether the box refused it.</summary>
            Public Function Type(ByVal c As Char) As Boolean
                ' Calling OnKeyPress directly runs the box's own checks and any KeyPress handlers,
                ' as a real key would; Handled set afterwards means the box refused the character.
                Dim e As New KeyPressEventArgs(c)
                OnKeyPress(e)
                Return e.Handled
            End Function

            ''' <summary>
            ''' OnLeave is protected, so it is exposed here to run the leave rules without moving
            ''' focus.
            ''' </summary>
            Public Sub LeaveBox()
                OnLeave(EventArgs.Empty)
            End Sub
        End Class

        <Fact>
        Public Sub NumbersOnlyTextBox_RefusesALetter()
            Using box As New TypedTextBox() With {.NumbersOnly = True}
                ' Forms let every key through in their own KeyPress handlers and leave the digits
                ' to NumbersOnly.
                AddHandler box.KeyPress, Sub(sender As Object, e As KeyPressEventArgs) e.Handled = False
                ' The handler clears Handled, so for the letter to be refused, NumbersOnly must
                ' decide after the form's handlers. Digits and Backspace get through.
                Assert.True(box.Type("a"c))
                Assert.False(box.Type("5"c))
                Assert.False(box.Type(ChrW(Keys.Back)))

                ' With "12.5" in the box and the caret at the end, a second decimal point is
                ' refused.
                box.Text = "12.5"
                box.SelectionStart = box.TextLength
                Assert.True(box.Type("."c))
            End Using
        End Sub

        <Fact>
        Public Sub NumbersOnlyTextBox_LeftEmpty_GetsZeroUnlessEnableEmpty()
            Using box As New TypedTextBox() With {.NumbersOnly = True}
                ' A NumbersOnly box left empty is filled with "0". Once EnableEmpty is set, it
                ' stays empty.
                box.LeaveBox()
                Assert.Equal("0", box.Text)

                box.Text = String.Empty
                box.EnableEmpty = True
                box.LeaveBox()
                Assert.Equal(String.Empty, box.Text)
            End Using
        End Sub

        ''' <summary>Clicks a button of the next message box once it is shown, optionally ticking its check box.</summary>
        Private Shared Function Answer(ByVal result As MIMessageBox.DialogResult, Optional ByVal tick As Boolean = False) As Timer
            ' A WinForms timer ticks on the UI thread, so it keeps running inside the modal loop
            ' of MIMessageBox.Show. Every 50 ms it looks for the box.
            Dim timer As New Timer() With {.Interval = 50}
            Dim ticks As Integer = 0
            AddHandler timer.Tick,
                Sub(sender As Object, e As EventArgs)
                    ticks += 1
                    ' Until a MessageForm is open and visible, the tick returns and the next tick
                    ' looks again.
                    Dim box As MessageForm = Application.OpenForms.OfType(Of MessageForm)().FirstOrDefault()
                    If box Is Nothing OrElse Not box.Visible Then
                        Return
                    End If
                    ' The timer is stopped before clicking, so one timer answers only one box.
                    timer.Stop()
                    If tick Then DirectCast(box.Controls("chkMessage"), CheckBox).Checked = True
                    ' Buttons are found by "btn" plus the result's name, for example No gives
                    ' "btnNo". When no such button exists, the box is closed instead.
                    Dim button As Control = box.Controls("btn" & result.ToString())
                    If button Is Nothing Then
                        box.Close()
                    Else
                        DirectCast(button, Button).PerformClick()
                    End If
                End Sub
            timer.Start()
            ' The caller's Using disposes the timer once Show has returned.
            Return timer
        End Function

        <Fact>
        Public Sub MessageBox_GivesTheResultOfTheButtonClicked()
            ' Button2 is the default, but the answer comes from the timer's click on No.
            Using Answer(MIMessageBox.DialogResult.No)
                Assert.Equal(MIMessageBox.DialogResult.No,
                             MIMessageBox.Show("Delete the row?", "Warning", MIMessageBox.MIMessageBoxButtons.YesNo,
                                               MIMessageBox.MIMessageBoxIcon.Warning, MIMessageBox.MessageBoxDefaultButtonEx.Button2))
            End Using
            ' No check box was shown, so CheckBoxChecked reads False after this box.
            Assert.False(MIMessageBox.CheckBoxChecked)

            ' This overload shows a check box with the given text, starting unticked. The timer
            ' ticks it before clicking Yes, and CheckBoxChecked reports it after Show returns.
            Using Answer(MIMessageBox.DialogResult.Yes, tick:=True)
                Assert.Equal(MIMessageBox.DialogResult.Yes,
                             MIMessageBox.Show("Save a draft?", "Warning", MIMessageBox.MIMessageBoxButtons.YesNo,
                                               MIMessageBox.MIMessageBoxIcon.Question, "Don't ask me again", False))
            End Using
            Assert.True(MIMessageBox.CheckBoxChecked)

            ' The results compare alike with the WinForms ones.
            Using Answer(MIMessageBox.DialogResult.Abort)
                ' The integer values of MIMessageBox.DialogResult equal those of the WinForms
                ' DialogResult, so callers may compare across the two.
                Assert.Equal(CInt(DialogResult.Abort),
                             CInt(MIMessageBox.Show("Send again?", "E-mail", MIMessageBox.MIMessageBoxButtons.AbortRetryIgnore,
                                                    MIMessageBox.MIMessageBoxIcon.Question)))
            End Using
        End Sub

        <Fact>
        Public Sub OperationsGrid_AddsARowWhenTheFilledLastRowIsLeft()
            ' With one filled row, row 0 is the last row of the grid.
            Dim table As New DataTable()
            table.Columns.Add("Name", GetType(String))
            table.Rows.Add("Bread")
            ' AllowUserToAddRows is False, so new rows come only from the AddNewRow handler and
            ' not from the grid's own new-row line.
            Using form As New Form(), grid As New MIDataGridViewOperations() With {.Dock = DockStyle.Fill, .AllowUserToAddRows = False}
                form.Controls.Add(grid)
                grid.DataSource = table
                ' The form is shown so the grid builds its rows and a current cell can be set.
                form.Show()
                Dim added As Integer = 0
                AddHandler grid.AddNewRow,
                    Sub(sender As Object, e As EventArgs)
                        ' As the operation forms do: one empty row, no other until it is filled.
                        added += 1
                        table.Rows.Add(String.Empty)
                        ' Turning AllowNewRow off inside the handler means Enter on the empty row
                        ' raises nothing until the caller allows new rows again.
                        grid.AllowNewRow = False
                    End Sub

                ' Enter on the last row while it is filled and AllowNewRow is on raises AddNewRow
                ' once and moves the current cell to the added row, index 1.
                grid.AllowNewRow = True
                grid.CurrentCell = grid(0, 0)
                grid.ProcessDgvDialogKey(Keys.Enter)
                Assert.Equal(1, added)
                Assert.Equal(2, table.Rows.Count)
                Assert.Equal(1, grid.CurrentCell.RowIndex)

                ' The new row is empty, so leaving it adds none.
                grid.ProcessDgvDialogKey(Keys.Enter)
                Assert.Equal(2, table.Rows.Count)

                ' Leaving a row other than the last adds none either.
                grid.AllowNewRow = True
                grid.CurrentCell = grid(0, 0)
                grid.ProcessDgvDialogKey(Keys.Enter)
                ' AllowNewRow was turned on again, but row 0 is not the last row, so the count
                ' stays at 1.
                Assert.Equal(1, added)
                Assert.Equal(2, table.Rows.Count)
            End Using
        End Sub

        <Fact>
        Public Sub DateFilter_RaisesDateFilterChangedWithThePeriodChosen()
            Using filter As New MIDateFilter()
                Dim seen As New List(Of String)
                AddHandler filter.DateFilterChanged,
                    Sub(sender As Object, e As EventArgs) seen.Add(filter.FormattedDateFrom & "|" & filter.FormattedDateTo)

                ' Setting the index raises DateFilterChanged once. From starts at 00:00:00 on the
                ' first of the month, and To ends at 23:59:59 on the day before the next month
                ' begins; for February 2024 that is 2024-02-29 23:59:59.
                filter.DateRangeSelectedIndex = TFilterByDateOption.ThisMonth
                Dim first As Date = New Date(Date.Today.Year, Date.Today.Month, 1)
                Assert.Equal({first.ToString("yyyy-MM-dd") & " 00:00:00|" & first.AddMonths(1).AddDays(-1).ToString("yyyy-MM-dd") & " 23:59:59"}, seen)

                ' All dates sets no limits.
                filter.DateRangeSelectedIndex = TFilterByDateOption.AllDates
                ' Both formatted dates are empty, so the joined text is only the separator.
                Assert.Equal("|", seen.Last())

                ' In a range of chosen dates, a date chosen by the user is a change too.
                filter.DateRangeSelectedIndex = TFilterByDateOption.ByChosenRange
                ' A date set by hand raises one more change.
                filter.DateFrom_Object.Value = New Date(2024, 3, 5)
                Assert.Equal("2024-03-05 00:00:00", filter.FormattedDateFrom)
                ' The four changes are one for each of the three index settings and one for the
                ' date.
                Assert.Equal(4, seen.Count)
                Assert.StartsWith("2024-03-05 00:00:00|", seen.Last())
            End Using
        End Sub

    End Class

End Namespace
