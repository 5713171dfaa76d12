Imports System.IO
Imports System.Windows.Forms
Imports Telbebex.Controls
Imports Telbebex.Data

''' <summary>
''' The warehouse database as .ci/db.sh makes it (MariaDB, schema loaded); the environment variables
''' TELBEBEX_DB_HOST/_USER/_PASSWORD/_NAME point elsewhere. Also the folders the print center and the
''' report engine stand-in write to, kept apart from the user's.
''' </summary>
Friend Module TestEnvironment

    Public Function Setting(ByVal name As String, ByVal defaultValue As String) As String
        Dim value As String = Environment.GetEnvironmentVariable(name)
        Return If(String.IsNullOrEmpty(value), defaultValue, value)
    End Function

    Public Function OpenDatabase() As Database
        Return New Database(Setting("TELBEBEX_DB_HOST", "127.0.0.1"), Setting("TELBEBEX_DB_USER", "telbebex"),
                            Setting("TELBEBEX_DB_PASSWORD", "telbebex"), Setting("TELBEBEX_DB_NAME", "telbebex"),
                            Database.DatabaseTypes.MySQL)
    End Function

    ''' <summary>A number no other test run uses, for the rows a test writes.</summary>
    Public Function UniqueNumber() As Integer
        Return 100000000 + New Random().Next(0, 900000000)
    End Function

    ''' <summary>A new empty folder; the settings (XDG_CONFIG_HOME) and the printed records go into such folders.</summary>
    Public Function NewFolder() As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), "telbebex-documents-tests", Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    ''' <summary>
    ''' Closes every message box the code under test shows (an error report would otherwise wait for a
    ''' click) and keeps its text.
    ''' </summary>
    Public Function CloseMessages(ByVal shown As List(Of String)) As Timer
        Dim timer As New Timer() With {.Interval = 50}
        AddHandler timer.Tick,
            Sub(sender As Object, e As EventArgs)
                For Each box As MessageForm In Application.OpenForms.OfType(Of MessageForm)().ToList()
                    If box.Visible Then
                        shown.Add(String.Join(" ", box.Controls.Cast(Of Control)().Select(Function(c) c.Text)))
                        box.Close()
                    End If
                Next
            End Sub
        timer.Start()
        Return timer
    End Function

End Module
