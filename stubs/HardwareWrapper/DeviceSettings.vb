' Stand-in for the devices behind the driver assemblies HardwareWrapper and PrintersDeviceManager:
' the fiscal printer keeps a journal file of everything it is sent to print, the customer display a
' file of what it shows, the scale a weight. The settings are environment variables:
'   TELBEBEX_DEVICES_DIR   folder of the files (default: "devices" beside the program)
'   TELBEBEX_FP_SERIAL     serial number of the fiscal printer (default ST000001)
'   TELBEBEX_FP_FMID       number of its fiscal memory (default 50000001)
'   TELBEBEX_SCALE_WEIGHT  weight on the scale, in kg with a point (default 0)
Imports System.Globalization
Imports System.IO
Imports System.Text

Friend Module DeviceSettings

    Private ReadOnly journalLock As New Object

    Private Function Setting(ByVal name As String, ByVal defaultValue As String) As String
        Dim value As String = Environment.GetEnvironmentVariable(name)
        Return If(String.IsNullOrEmpty(value), defaultValue, value)
    End Function

    ''' <summary>The folder of the device files; made when missing.</summary>
    Public Function Folder() As String
        Dim path As String = Setting("TELBEBEX_DEVICES_DIR", IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "devices"))
        Directory.CreateDirectory(path)
        Return path
    End Function

    Public Function FPSerial() As String
        Return Setting("TELBEBEX_FP_SERIAL", "ST000001")
    End Function

    Public Function FPFiscalMemory() As String
        Return Setting("TELBEBEX_FP_FMID", "50000001")
    End Function

    Public Function ScaleWeight() As Double
        Return Double.Parse(Setting("TELBEBEX_SCALE_WEIGHT", "0"), CultureInfo.InvariantCulture)
    End Function

    Public Function JournalPath() As String
        Return Path.Combine(Folder(), "fiscal-printer.txt")
    End Function

    Public Function DisplayPath() As String
        Return Path.Combine(Folder(), "display.txt")
    End Function

    Private Function LastReceiptPath() As String
        Return Path.Combine(Folder(), "fiscal-printer.last")
    End Function

    Public Function Amount(ByVal value As Double) As String
        Return value.ToString("0.00", CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Prints a document on the fiscal printer: it takes the next number, and its heading and lines
    ''' go to the end of the journal, a blank line after them. Returns the number.
    ''' </summary>
    Public Function PrintDocument(ByVal heading As String, ByVal lines As IEnumerable(Of String)) As Integer
        SyncLock journalLock
            Dim number As Integer = LastReceiptID() + 1
            Dim printed As Date = Now
            Dim text As New StringBuilder
            text.AppendLine(String.Format(CultureInfo.InvariantCulture, "{0} No {1} | {2:yyyy-MM-dd HH:mm:ss} | FP {3}", heading, number, printed, FPSerial()))
            For Each line As String In lines
                text.AppendLine("  " & line)
            Next
            text.AppendLine()
            File.AppendAllText(JournalPath(), text.ToString(), Encoding.UTF8)
            File.WriteAllText(LastReceiptPath(), number.ToString(CultureInfo.InvariantCulture) & "|" & printed.ToString("o", CultureInfo.InvariantCulture))
            Return number
        End SyncLock
    End Function

    ''' <summary>The number of the last document printed; 0 before the first.</summary>
    Public Function LastReceiptID() As Integer
        If Not File.Exists(LastReceiptPath()) Then Return 0
        Return Integer.Parse(File.ReadAllText(LastReceiptPath()).Split("|"c)(0), CultureInfo.InvariantCulture)
    End Function

    ''' <summary>When the last document was printed; Date.MinValue before the first.</summary>
    Public Function LastReceiptDate() As Date
        If Not File.Exists(LastReceiptPath()) Then Return Date.MinValue
        Return Date.Parse(File.ReadAllText(LastReceiptPath()).Split("|"c)(1), CultureInfo.InvariantCulture, DateTimeStyles.RoundtripKind)
    End Function

    ''' <summary>The lines of the last receipt in the journal (heading first); Nothing when there is none.</summary>
    Public Function LastReceiptText() As List(Of String)
        If Not File.Exists(JournalPath()) Then Return Nothing
        Dim result As List(Of String) = Nothing
        Dim current As List(Of String) = Nothing
        For Each line As String In File.ReadAllLines(JournalPath(), Encoding.UTF8)
            If line.StartsWith("RECEIPT ") OrElse line.StartsWith("PARTIAL RECEIPT ") Then
                current = New List(Of String) From {line}
                result = current
            ElseIf line.Length = 0 OrElse Not line.StartsWith("  ") Then
                current = Nothing
            ElseIf current IsNot Nothing Then
                current.Add(line.Substring(2))
            End If
        Next
        Return result
    End Function

    Public Sub Show(ByVal line As String)
        File.AppendAllText(DisplayPath(), line & Environment.NewLine, Encoding.UTF8)
    End Sub

End Module
