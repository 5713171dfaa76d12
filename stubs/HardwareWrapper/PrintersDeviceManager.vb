' Stand-in for PrintersDeviceManager, the device manager library that prints the reports of the
' fiscal printer and its cash pay in and pay out. No device is driven: each report and each pay in or
' out goes to the journal file of the fiscal printer stand-in (DeviceSettings.vb), under the next
' number; the last number, its time and the serial number are read back from the journal.
Imports System.Globalization

Namespace DeviceManagerSettings

    Public Class PrintersDeviceManager

        ''' <summary>The device manager of a country's fiscal printers; the stand-in prints alike for all.</summary>
        Public Sub New(ByVal country As CommonEnums.TCountry)
        End Sub

        ''' <summary>The operator printed on the next report.</summary>
        Public Property OperatorName As String = String.Empty
        Public Property OperatorCode As String = String.Empty

        ''' <summary>The serial number of the fiscal printer.</summary>
        Public ReadOnly Property ECRID As String
            Get
                Return DeviceSettings.FPSerial()
            End Get
        End Property

        ''' <summary>The number of the last document the printer printed.</summary>
        Public ReadOnly Property ReceiptID As Integer
            Get
                Return DeviceSettings.LastReceiptID()
            End Get
        End Property

        Public ReadOnly Property ReceiptDate As Date
            Get
                Return DeviceSettings.LastReceiptDate()
            End Get
        End Property

        ''' <summary>Prints a report; from and to bound the reports by date or number.</summary>
        Public Sub PrintReport(ByVal reportType As CommonEnums.TReports, ByVal from As String, ByVal [to] As String)
            Dim lines As New List(Of String)
            If Not String.IsNullOrEmpty(from) OrElse Not String.IsNullOrEmpty([to]) Then lines.Add("FROM " & from & " TO " & [to])
            lines.Add("OPERATOR " & OperatorCode & " " & OperatorName)
            DeviceSettings.PrintDocument("REPORT " & reportType.ToString(), lines)
        End Sub

        Public Sub PayIn(ByVal sum As Double)
            DeviceSettings.PrintDocument("PAY IN", New String() {"SUM " & DeviceSettings.Amount(sum), "OPERATOR " & OperatorCode & " " & OperatorName})
        End Sub

        Public Sub PayOut(ByVal sum As Double)
            DeviceSettings.PrintDocument("PAY OUT", New String() {"SUM " & DeviceSettings.Amount(sum), "OPERATOR " & OperatorCode & " " & OperatorName})
        End Sub

        ''' <summary>Prints a copy of the last receipt, when there is one.</summary>
        Public Sub PrintAgainLastReceipt()
            Dim receipt As List(Of String) = DeviceSettings.LastReceiptText()
            If receipt IsNot Nothing Then DeviceSettings.PrintDocument("DUPLICATE", receipt)
        End Sub

    End Class

End Namespace
