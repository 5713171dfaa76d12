' Modal dialog that edits the email and password kept in a Configuration object. On load the text
' boxes are filled from that object. Save writes them back only when the email parses as a mail
' address and the password is not blank, then sets DialogResult to OK for the caller. Cancel
' writes nothing back.
Imports Telbebex.Setup
Imports Telbebex.Data
Imports Telbebex.Common.CommonModule

Namespace Operations
Public Class MelsatixSettingsForm

    Private dbApplication As Database
    Private config As Configuration

    Public Sub New(dbApp As Database, currentConfig As Configuration)

        ' Ця дія потрібна для дизайнера форм Windows Forms.
        InitializeComponent()

        dbApplication = dbApp
        config = currentConfig
    End Sub

    Private Sub MelsatixSettingsForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        FillControls()
    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        ' When validation fails, the text is selected and the dialog stays open so the user can
        ' correct it.
        If Not IsEmailValid(tbEmail.Text) Then
            tbEmail.SelectAll()
            Return
        End If
        If IsNullOrWhiteSpace(tbPassword.Text) Then
            tbPassword.Select()
            Return
        End If
        config.MelsatixEmail = tbEmail.Text
        config.MelsatixPassword = tbPassword.Text
        ' Setting DialogResult on a modal form closes it without an explicit Close call.
        DialogResult = DialogResult.OK
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        DialogResult = DialogResult.Cancel
        Close()
    End Sub

    Private Sub FillControls()
        tbEmail.Text = config.MelsatixEmail
        tbPassword.Text = config.MelsatixPassword
    End Sub

    Public Function IsEmailValid(email As String) As Boolean
        Try
            If Not IsNullOrWhiteSpace(email) Then
                ' MailAddress throws on malformed input, which the Catch turns into False; the
                ' instance itself is never used.
                Dim m As New Net.Mail.MailAddress(email)
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public ReadOnly Property Email As String
    Public ReadOnly Property Password As String

    Private Function NumberToDate(dateNumber As Integer, startDate As Date) As Date
        ' Adds dateNumber days to startDate, so a negative number moves the date backwards.
        Return DateAdd("d", dateNumber, startDate)
    End Function

    ''' <summary>
    ''' Converts a column letter to its 1-based number: "C" gives 3, "AB" gives 26*1+2 = 28, and
    ''' blank input gives 0.
    ''' </summary>
    Private Function GetColumnNumber(colLetter As String) As Integer
        Dim res As Integer
        Dim pLetter As String = colLetter.ToUpperInvariant
        If colLetter.Trim <> String.Empty Then
            If pLetter.Length > 0 And pLetter.Length < 2 Then
                res = Asc(CChar(pLetter)) - 64
            Else
                res = 26 * (Asc(pLetter.Substring(0, 1)) - 64) + (Asc(pLetter.Substring(1, 1)) - 64)
            End If
        Else
            res = 0
        End If
        Return res
    End Function

End Class
End Namespace
