' Shows the stored user name and password from RSGEClient.User when the page loads and, on the
' button click, passes the entered values to RSGEClient.InitializeClient, reporting an empty field
' on the status bar instead.
Imports Telbebex.Common
Imports Telbebex.Operations.ServiceRSGE.Helpers

Namespace Operations.ServiceRSGE.Pages
Public Class SettingsPage

#Region "Private methods"
  Private Sub Localize()
    Me.lblUserName.Text = Telbebex.Resources.Dictionary.GetResource("lblUserName.Text")
    Me.lblPassword.Text = Telbebex.Resources.Dictionary.GetResource("lblPassword.Text")
    Me.btnInitialize.Text = Telbebex.Resources.Dictionary.GetResource("btnInitialize.Text")
  End Sub
#End Region

#Region "Control's events"
  Private Sub BtnInitializeClient_Click(ByVal sender As Object, ByVal e As EventArgs) _
        Handles btnInitialize.Click

    ' Each check exits early, so only the first empty field is reported and the client is never
    ' initialized with blanks.
    If String.IsNullOrEmpty(Me.tbUserName.Text) Then
      StatusBarHelper.DisplayErrorMessage(Telbebex.Resources.Dictionary.GetResource("strUserNameRequired"))
      Exit Sub
    End If

    If String.IsNullOrEmpty(Me.tbPassword.Text) Then
      StatusBarHelper.DisplayErrorMessage(Telbebex.Resources.Dictionary.GetResource("strPasswordRequired"))
      Exit Sub
    End If

    RSGEClient.InitializeClient(Me.tbUserName.Text, Me.tbPassword.Text)
  End Sub

  Private Sub SettingsPage_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
    Localize()
    ' The fields are refilled from RSGEClient.User on each load, which shows the credentials
    ' currently held there.
    Me.tbUserName.Text = RSGEClient.User.UserName
    Me.tbPassword.Text = RSGEClient.User.Password
  End Sub
#End Region
End Class
End Namespace
