Option Strict On

Imports System.IO
Imports System.Web
Imports System.Diagnostics
Imports Telbebex.Common.CommonModule

''' <summary>
''' Writes to a single log file under Config. Once the file exceeds 500000 bytes, it is recreated
''' empty before the next entry.
''' </summary>
Public Class ErrorReport

    Private Const maxSizeLogFile As Integer = 500000

    ''' <summary>
    ''' Logs the exception into log file or local computer event log system
    ''' </summary>
    ''' <param name="ex">The exception that should be logged in the event log</param>
    ''' <returns>Returns false if the logging has failed, true if the operation is succeeded</returns>
    Public Shared Function LogErrorEx(ByVal ex As Exception, ByVal Where As String) As Boolean

        Dim strPath2LogFile As String = ErrorReport.GetPath2LogFile()

        ' The file is opened outside the Try, so a failure to open it propagates out and is not
        ' sent to the event log.
        Dim streamError As New FileStream(strPath2LogFile, FileMode.Append)

        If streamError.Length > maxSizeLogFile Then
            streamError.Dispose()
            streamError = New FileStream(strPath2LogFile, FileMode.Create)
        End If

        Try
            Dim swError As New StreamWriter(streamError)

            ' "hh" is a 12-hour clock with no AM or PM marker.
            swError.WriteLine("--------------------------  " & DateTime.Now.ToString("dd.MM.yyyy hh:mm:ss") & " ----------------------")
            swError.WriteLine("WebLog: ")

            swError.WriteLine("Server OS Version: " & GetOSVersion.ToString & vbNewLine)

            swError.WriteLine("Location: " + Where)
            swError.WriteLine("")

            swError.WriteLine("Exception: " + ex.Message + vbNewLine)
            swError.WriteLine("Stack: " + ex.StackTrace + vbNewLine)

            swError.WriteLine("---------------------------------------------------------------------------------------")

            swError.Close()

        Catch exLog As Exception
            ' Failed to log error to the log file
            ' so we will log this into Event Viewer
            ' available on the computer

            Dim elError As New EventLog()
            ' Only the original message and stack go to the event log, and the call reports False.
            elError.Source = "Telbebex eCommerce Pro"

            elError.WriteEntry(ex.Message & "   " & ex.StackTrace)

            Return False

        Finally
            streamError.Dispose()

        End Try

        Return True
    End Function

    ''' <summary>
    ''' In directory mode the returned folder ends with the system's separator.
    ''' </summary>
    Public Shared Function GetPath2LogFile(Optional ByVal bDirectoryOnly As Boolean = False) As String
        Dim appPath As String = HttpContext.Current.Server.MapPath("~")
        If bDirectoryOnly Then
            Return Path.Combine(appPath, "Config") & Path.DirectorySeparatorChar
        End If

        Return Path.Combine(appPath, "Config", "Telbebex Warehouse.exe.Log")

    End Function

    Public Shared Function GetLogFileContent() As String

        Dim strContent As String = ""
        ' Reads the whole log into memory and throws if the file does not exist yet.
        Dim LogReader As New StreamReader(ErrorReport.GetPath2LogFile())
        strContent = LogReader.ReadToEnd()
        LogReader.Close()

        Return strContent
    End Function

End Class
