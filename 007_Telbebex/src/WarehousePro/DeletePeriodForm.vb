' A dialog takes a cut-off date, asks for confirmation, then runs the period deletion on a
' BackgroundWorker; when the configuration's isRegulation18 flag is set, the messages speak of
' archiving instead. The date can only be picked through a calendar, opened with F4 or a
' double-click. The calendar's short-date string is kept in the date box's Tag, which validation,
' the status line and the database call use, while the displayed Text goes into the confirmation
' and the log. The worker feeds percentages to the main window's progress bar, and Cancel or
' Escape requests cancellation while it runs. On success the run is written to the application log
' and the form closes with OK.
Imports System.ComponentModel
Imports Telbebex.Common
Imports Telbebex.Controls
Imports Telbebex.Data
Imports Telbebex.Operations
Imports Telbebex.Resources
Imports Telbebex.Setup

Namespace WarehousePro
Public Class DeletePeriodForm
    ' application database object
    Private dbApplication As Database

    Private config As Configuration

    ' background worker object to execute program related database tasks
    Private deletePeriodWorker As BackgroundWorker

    ''' <summary>
    ''' Form constructor.
    ''' </summary>
    Public Sub New(ByVal db As Database,
                   ByVal cfg As Configuration)
        InitializeComponent()
        Dictionary.ApplyResources(Me)

        dbApplication = db
        config = cfg

        SetHelpKeyword(Me, Dictionary.GetResource("mnuEditAdminServiceMenuDeletePeriod.Text"))
    End Sub

    Private Sub DeletePeriodForm_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        If (e.KeyCode = Keys.Escape) Then
            ' Escape goes through the Cancel handler, so while the worker is busy it requests
            ' cancellation instead of closing the form.
            OnbtnCancelClick(sender, EventArgs.Empty)
        End If
    End Sub

    ''' <summary>
    ''' Handles the form load event
    ''' </summary>
    Private Sub DeletePeriodForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' With Lot enabled, average-price recalculation cannot be chosen, and the box is forced
        ' off so DoWork passes False for it.
        If config.Lot Then
            Me.chbRecalculateAveragePrice.Enabled = False
            Me.chbRecalculateAveragePrice.Checked = False
            Return
        End If

        Me.chbRecalculateAveragePrice.Enabled = True
    End Sub

    ''' <summary>
    ''' Handles OK button click event
    ''' </summary>
    Private Sub OnbtnOKClick(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        ' validate form data
        If Not (ValidateFormData()) Then Return

        Dim confirmationMessage As String
        ' Only the wording differs between the two modes; the same DeletePeriod call runs either
        ' way, and both messages are format strings filled with the displayed date.
        If config.isRegulation18 Then
            confirmationMessage = Dictionary.GetResource("strArchivePeriodConfirmation")
        Else
            confirmationMessage = Dictionary.GetResource("strDeletePeriodConfirmation")
        End If
        Dim response As Controls.MIMessageBox.DialogResult = MIMessageBox.Show(String.Format(confirmationMessage, tbDate.Text),
                                                                               Dictionary.GetResource("strWarning"),
                                                                               MIMessageBox.MIMessageBoxButtons.YesNo,
                                                                               MIMessageBox.MIMessageBoxIcon.Exclamation)
        ' Any answer other than Yes leaves the form open with nothing started.
        If (response = MIMessageBox.DialogResult.Yes) Then
            ExecuteDeletePeriod()
        End If
    End Sub

    ''' <summary>
    ''' Handles Cancel button click event
    ''' </summary>
    Private Sub OnbtnCancelClick(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        ' CancelAsync only sets the worker's CancellationPending flag, which DeletePeriod can see
        ' through the worker reference it receives; the form stays open until RunWorkerCompleted
        ' runs.
        If (Not deletePeriodWorker Is Nothing AndAlso deletePeriodWorker.IsBusy) Then
            deletePeriodWorker.CancelAsync()
        Else
            DialogResult = Windows.Forms.DialogResult.Cancel
            Close()
        End If
    End Sub

    Private Sub OntbDateKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles tbDate.KeyDown
        Dim currentTextBox As Controls.MITextBox = CType(sender, MITextBox)
        Select Case e.KeyCode
            Case Keys.F4
                Dim calendarForm As New Controls.CalendarForm()
                calendarForm.ShowDialog()

                If (calendarForm.DialogResult = Windows.Forms.DialogResult.OK) Then
                    ' Text shows the calendar's SystemDate, while Tag keeps the date as a short
                    ' date string, and only Tag is validated and passed to the database.
                    currentTextBox.Text = calendarForm.MyCalendar.SystemDate
                    currentTextBox.Tag = calendarForm.MyCalendar.Date.ToShortDateString
                    currentTextBox.SelectAll()
                End If

                calendarForm.Dispose()

            ' Clearing both Text and Tag makes validation fail until a new date is picked.
            Case Keys.Delete
                currentTextBox.Text = String.Empty
                currentTextBox.Tag = Nothing
                e.Handled = False
            Case Else

        End Select
    End Sub

    Private Sub tbDate_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles tbDate.KeyPress
        ' Swallowing every key press keeps typed characters out, so the date only changes through
        ' the calendar or Delete.
        e.Handled = True
    End Sub

    Private Sub tbDate_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles tbDate.DoubleClick
        ' A double-click is handled as if F4 had been pressed.
        OntbDateKeyDown(sender, New KeyEventArgs(Keys.F4))
    End Sub

    ''' <summary>
    ''' Validates form data.
    ''' </summary>
    Private Function ValidateFormData() As Boolean
        Dim WrongDate As DateTime = DateTime.MaxValue
        ' Tag is Nothing when no date was picked or it was cleared, so TryParse fails, an error is
        ' shown and focus returns to the box; the parsed value is not used.
        If Not DateTime.TryParse(tbDate.Tag, WrongDate) Then
            MIMessageBox.Show(Dictionary.GetResource("strInvalidDate"), Dictionary.GetResource("mnuEditAdminServiceMenuDeletePeriod.Text"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Error)
            tbDate.Focus()
            Return False
        End If

        Return True
    End Function

#Region "Execution Methods"

    ''' <summary>
    ''' Execute the Delete Period process.
    ''' </summary>
    Private Sub ExecuteDeletePeriod()
        ' prepare background worker for database operations
        deletePeriodWorker = New BackgroundWorker()
        deletePeriodWorker.WorkerReportsProgress = True
        ' Progress reporting feeds ProgressChanged, and cancellation support lets the Cancel
        ' handler call CancelAsync.
        deletePeriodWorker.WorkerSupportsCancellation = True

        ' add events
        AddHandler deletePeriodWorker.DoWork, AddressOf DeletePeriodWorker_DoWork
        AddHandler deletePeriodWorker.ProgressChanged, AddressOf DeletePeriodWorker_ProgressChanged
        AddHandler deletePeriodWorker.RunWorkerCompleted, AddressOf DeletePeriodWorker_RunWorkerCompleted

        ' disable OK button
        btnOK.Enabled = False

        ' run the worker in background
        Dim logMessage As String
        If config.isRegulation18 Then
            logMessage = Dictionary.GetResource("strArchivePeriodLogMessage")
        Else
            logMessage = Dictionary.GetResource("strDeletePeriodLogMessage")
        End If

        Delegates.SetMDIStatus(String.Format(logMessage, tbDate.Tag))
        ' RunWorkerAsync returns at once; OK stays disabled until RunWorkerCompleted, which keeps
        ' a second run from starting.
        deletePeriodWorker.RunWorkerAsync()
    End Sub

    ''' <summary>
    ''' DoWork event handler of the backgroundWorker object
    ''' </summary>
    Private Sub DeletePeriodWorker_DoWork(ByVal sender As Object, ByVal e As DoWorkEventArgs)
        ' DoWork runs on a thread-pool thread, so UI and formatting cultures are set there before
        ' any resources or dates are used.
        SetWorkerCulture()
        ' The timeout is set through the Database class rather than the dbApplication instance.
        Database.CommandTimeOut = 1800
        ' The keep-payments choice is inverted into a delete-payments flag; the worker goes along
        ' for progress and cancellation.
        DBLayer.Operations_DBL.DeletePeriod(deletePeriodWorker, dbApplication, config, tbDate.Tag, Not chbKeepPayments.Checked, chbRecalculateAveragePrice.Checked)
    End Sub

    ''' <summary>
    ''' ProgressChanged event handler of the backgroundWorker object
    ''' </summary>
    Private Sub DeletePeriodWorker_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs)
        Delegates.SetMDIPercent(e.ProgressPercentage)
    End Sub

    ''' <summary>
    ''' RunWorkerCompleted event handler of the backgroundWorker object
    ''' </summary>
    Private Sub DeletePeriodWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs)
        ' enable OK button
        btnOK.Enabled = True

        ' unload progress bar values
        Delegates.SetMDIPercent(-1)
        ' A percent of -1 and an empty status clear the main window's progress display before the
        ' outcome is handled.
        Delegates.SetMDIStatus(String.Empty)

        ' Any run that ends without an exception takes this branch; DoWork never sets e.Cancel, so
        ' a run stopped through CancelAsync also lands here.
        If (e.Error Is Nothing) Then
            Dim logMessage As String
            If config.isRegulation18 Then
                logMessage = Dictionary.GetResource("strArchivePeriodLogMessage")
            Else
                logMessage = Dictionary.GetResource("strDeletePeriodLogMessage")
            End If
            ' Chosen options are appended to the log text, e.g. keep payments ticked and
            ' recalculation off gives the base message, a comma and the keep-payments caption.
            If chbKeepPayments.Checked Then
                logMessage &= "," & Dictionary.GetResource("chbKeepPayments.Text")
            End If
            If chbRecalculateAveragePrice.Checked Then
                logMessage &= "," & Dictionary.GetResource("chbRecalculateAveragePrice.Text")
            End If
            ' The log entry uses the displayed Text, whereas the status line used Tag.
            dbApplication.ApplicationLog(String.Format(logMessage, tbDate.Text), 1)

            DialogResult = DialogResult.OK
            Close()
        Else
            ' On failure the form stays open with OK enabled again, so the user can retry.
            MIMessageBox.Show(e.Error.Message, Dictionary.GetResource("mnuEditAdminServiceMenuDeletePeriod.Text"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Error)
        End If
    End Sub

    ''' <summary>
    ''' Sets culture and resources of background thread to the current application culture.
    ''' </summary>
    Private Sub SetWorkerCulture()
        ' The UI culture follows config.Language, while the formatting culture always comes from
        ' CommonModule.SetCultureBG.
        Threading.Thread.CurrentThread.CurrentUICulture = CommonModule.SetUICulture(CommonModule.GetCultureName(config.Language, False))
        Threading.Thread.CurrentThread.CurrentCulture = CommonModule.SetCultureBG
    End Sub

#End Region

End Class
End Namespace
