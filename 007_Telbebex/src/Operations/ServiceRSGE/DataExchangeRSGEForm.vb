' Hosts data exchange as a form that shows one full-size page at a time (uploading, downloading or
' settings) and keeps pnlStatus. The constructor wires shared helpers: DatabaseHelper gets the
' database, StatusBarHelper gets SetStatus as its status callback, and ThreadManager gets a fresh
' cancellation source, which FormClosing cancels. _downloadingMode is True while the downloading
' page, or no page yet, is showing, so the next switch goes to uploading. Settings leaves that
' flag untouched while open and flips it on close, so the switch restores whichever page was open
' before.
Option Strict On
Option Explicit On

Imports Telbebex.Data
Imports Telbebex.Operations.ServiceRSGE.AsynchronousOperating
Imports Telbebex.Operations.ServiceRSGE.Helpers
Imports Telbebex.Resources

Namespace Operations.ServiceRSGE
    Public Class DataExchangeRSGEForm
        Private _downloadingMode As Boolean = True

        Public Sub New(database As Database)
            DatabaseHelper.Initialize(database)
            StatusBarHelper.Initialize(AddressOf SetStatus)

            ' A new source is made for each form, so a token cancelled when an earlier form closed
            ' is not reused.
            ThreadManager.CancellationTokenSource = New Threading.CancellationTokenSource()

            InitializeComponent()
            Localize()
        End Sub

        Private Sub Localize()
            Me.Text = Dictionary.GetResource("DataExchangeRSGEForm.Text")
            btnSettings.Text = Dictionary.GetResource("btnSettings.Text")
            ' The first switch shows the uploading page, so the button starts out labelled for
            ' uploading.
            btnSwitch.Text = Dictionary.GetResource("btnSwitch.Text.Uploading")
        End Sub

        Public Sub SetStatus(message As String, color As Color)
            lblStatus.Text = message
            lblStatus.ForeColor = color
        End Sub

        Private Sub BtnSwitch_Click(sender As Object, e As EventArgs) Handles btnSwitch.Click
            ' Removes and disposes child controls other than pnlStatus before the next page is
            ' added.
            For Each control As Windows.Forms.Control In Me.Controls
                If Not ReferenceEquals(control, pnlStatus) Then
                    Me.Controls.Remove(control)
                    control.Dispose()
                End If
            Next

            If _downloadingMode Then
                Dim uploadingPage As New Pages.UploadingPage With {.Name = "uploadingPage", .Dock = DockStyle.Fill}
                Me.Controls.Add(uploadingPage)
                ' BringToFront puts the page last in docking order, so its Fill takes only the
                ' space that other docked controls leave.
                uploadingPage.BringToFront()
                ' The button text always names the mode the next click switches to.
                btnSwitch.Text = Dictionary.GetResource("btnSwitch.Text.Downloading")

                _downloadingMode = False
            Else
                Dim downloadingPage As New Pages.DownloadingPage With {.Name = "downloadingPage", .Dock = DockStyle.Fill}
                Me.Controls.Add(downloadingPage)
                downloadingPage.BringToFront()
                btnSwitch.Text = Dictionary.GetResource("btnSwitch.Text.Uploading")

                _downloadingMode = True
            End If
        End Sub

        Private Sub BtnSettings_Click(sender As Object, e As EventArgs) Handles btnSettings.Click
            ' Clicking settings while the settings page is open closes it instead of reopening it.
            If Me.Controls.Item("settingsPage") IsNot Nothing Then
                Dim openSettingsPage As Windows.Forms.Control = Me.Controls.Item("settingsPage")
                Me.Controls.Remove(openSettingsPage)
                openSettingsPage.Dispose()

                ' BtnSwitch_Click inverts the flag again. Example: on the downloading page the
                ' flag is True; close settings, it becomes False, and the switch shows downloading
                ' and sets it back to True.
                _downloadingMode = Not _downloadingMode

                BtnSwitch_Click(sender, e)

                ' Returns here so the settings page is not built again below.
                Return
            End If

            For Each control As Windows.Forms.Control In Me.Controls
                If Not ReferenceEquals(control, pnlStatus) Then
                    Me.Controls.Remove(control)
                    control.Dispose()
                End If
            Next

            ' The name "settingsPage" is what the lookup above uses to detect an open settings
            ' page.
            Dim settingsPage As New Pages.SettingsPage With {.Name = "settingsPage", .Dock = DockStyle.Fill}
            Me.Controls.Add(settingsPage)
            settingsPage.BringToFront()

        End Sub

        Private Sub DataExchangeRSGEForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
            ' Cancels the source set in the constructor, so code holding its token can tell the
            ' form is closing.
            ThreadManager.CancellationTokenSource.Cancel()
        End Sub
    End Class
End Namespace
