Imports System.IO
Imports Telbebex.Setup

''' <summary>
''' The start of the program: reads the settings file beside the program and opens the main window.
''' </summary>
Public Module Program

    ''' <summary>
    ''' The settings file beside the program (the program's App.config), or the file named on the command line.
    ''' </summary>
    Public Function SettingsFileName(ByVal args() As String) As String
        If args IsNot Nothing AndAlso args.Length > 0 Then Return Path.GetFullPath(args(0))
        Return Path.Combine(Application.StartupPath, Path.GetFileName(Application.ExecutablePath) & ".config")
    End Function

    <STAThread>
    Public Sub Main(ByVal args() As String)
        Application.EnableVisualStyles()
        Application.SetCompatibleTextRenderingDefault(False)
        ' The program reads and writes dates as dd.MM.yyyy and numbers with a point, as the documents manager sets it.
        Threading.Thread.CurrentThread.CurrentCulture = Common.CommonModule.SetCultureBG()
        Application.Run(New MainForm(New Configuration(SettingsFileName(args))))
    End Sub

End Module
