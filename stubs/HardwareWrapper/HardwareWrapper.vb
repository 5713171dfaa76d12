' Stand-in for the hardware wrapper library that drives the fiscal printer, the scale and the customer
' display on the local machine. No device is driven: the fiscal printer writes each receipt it is sent
' to its journal file and answers with the receipt number, the time and its serial number; the scale
' returns the weight set in the settings; the display writes what it is to show to its file
' (DeviceSettings.vb names the settings and files). Receipts come from the program as objects of its
' own (WarehousePro.CashReceipt, ECRReceipt) and are read by their member names.
Imports System.Globalization
Imports Telbebex.Common.CommonModule

Public Class HardwareWrapper
    Implements IDisposable

    Private Shared ReadOnly PaymentNames() As String = {"Cash", "Card", "Bank", "Voucher", "ElectronicPoints",
                                                        "Other1", "Other2", "Other3", "Other4", "Advanced"}

    Public Sub New(ByVal cfg As Setup.Configuration)
    End Sub

    Public Sub New(ByVal db As Data.Database, ByVal cfg As Setup.Configuration)
        Me.New(cfg)
    End Sub

    ''' <summary>Extra text printed at the end of the receipt.</summary>
    Public Property Message As String = String.Empty

    Public Sub InitFiscalPrinter(ByVal cfg As Setup.Configuration)
        DeviceSettings.Folder()
    End Sub

    Public Sub InitScale()
    End Sub

#Region "Fiscal printer"
    Public Function PrintReceipt(ByVal receipt As Object, ByVal ecrData As Object, ByVal dontPrintReceipt As Boolean) As PrintResult
        Return Print("RECEIPT", receipt, ecrData, dontPrintReceipt, Nothing)
    End Function

    Public Function PrintPartialReceipt(ByVal receipt As Object, ByVal ecrData As Object, ByVal isLastPayment As Boolean) As PrintResult
        Return Print("PARTIAL RECEIPT", receipt, ecrData, False, If(isLastPayment, "LAST PAYMENT", "PAYMENT"))
    End Function

    ''' <summary>
    ''' Prints the receipt: its source documents, its lines (text lines as text), the total, each
    ''' amount paid and the message. Then the receipt data gets the number, time and device of the
    ''' printed receipt. A receipt not to be printed is only given the time and device.
    ''' </summary>
    Private Function Print(ByVal heading As String, ByVal receipt As Object, ByVal ecrData As Object, ByVal dontPrintReceipt As Boolean, ByVal note As String) As PrintResult
        Try
            Dim lines As New List(Of String)
            lines.Add("TYPE " & ecrData.ReceiptType.ToString())
            For Each source As Object In ecrData.SourceDocs
                lines.Add(String.Format(CultureInfo.InvariantCulture, "DOCUMENT {0} {1}", source.OperType.ToString(), source.Acct))
            Next
            If note IsNot Nothing Then lines.Add(note)
            For Each line As Object In receipt.ReceiptLines
                Dim name As String = If(String.IsNullOrEmpty(line.PrintName), line.Name, line.PrintName)
                If line.IsText Then
                    lines.Add("TEXT " & name)
                Else
                    lines.Add(String.Format(CultureInfo.InvariantCulture, "ITEM {0} | {1:0.000} x {2:0.00} = {3:0.00} | VAT {4} {5:0.##}%",
                                            name, CDbl(line.Quantity), CDbl(line.Price), CDbl(line.Quantity) * CDbl(line.Price), line.VATCode, CDbl(line.VATValue) * 100))
                End If
            Next
            lines.Add("TOTAL " & Amount(CDbl(receipt.Total)))
            For Each payment As String In PaymentNames
                Dim paid As Double = CDbl(CallByName(receipt, "Paid" & payment, CallType.Get))
                If paid <> 0 Then lines.Add("PAID " & payment & " " & Amount(paid))
            Next
            If Not String.IsNullOrEmpty(Message) Then lines.Add("MESSAGE " & Message)

            If Not dontPrintReceipt Then ecrData.ReceiptID = DeviceSettings.PrintDocument(heading, lines)
            ecrData.ReceiptDate = Now
            ecrData.ECRID = DeviceSettings.FPSerial()
            Return PrintResult.Printed
        Catch ex As Exception
            Message = ex.Message
            Return PrintResult.Error
        End Try
    End Function

    ''' <summary>The printer is there when its journal folder can be written.</summary>
    Public Function IsConnectedFP() As Boolean
        Try
            DeviceSettings.Folder()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Function IsKKMToolDriver() As Boolean
        Return False
    End Function

    Public Function IsMerckuryDriver() As Boolean
        Return False
    End Function

    Public Function IsPrintServerDriver() As Boolean
        Return False
    End Function

    Public Function GetFPSerial() As String
        Return DeviceSettings.FPSerial()
    End Function

    Public Function GetFiscalMemory() As String
        Return DeviceSettings.FPFiscalMemory()
    End Function
#End Region

#Region "Scale"
    ''' <summary>The weight on the scale.</summary>
    Public Function GetQuantity(ByVal price As Double, ByVal description As String, ByVal groupCode As String) As Double
        Return DeviceSettings.ScaleWeight()
    End Function
#End Region

#Region "Customer display"
    ''' <summary>The customer displays attached: the one whose file the stand-in writes.</summary>
    Public Function GetAvailableDisplays() As List(Of String)
        Return New List(Of String) From {DeviceSettings.DisplayPath()}
    End Function

    Public Sub DisplaySendItem(ByVal name As String, ByVal price As Decimal, ByVal quantity As Decimal, ByVal discount As Decimal)
        DeviceSettings.Show(String.Format(CultureInfo.InvariantCulture, "ITEM {0} | {1:0.000} x {2:0.00} | DISCOUNT {3:0.00}", name, quantity, price, discount))
    End Sub

    Public Sub DisplaySendTotal(ByVal total As Double)
        DeviceSettings.Show("TOTAL " & Amount(total))
    End Sub

    Public Sub DisplaySetText(ByVal text As String)
        DeviceSettings.Show("TEXT " & text)
    End Sub

    Public Sub DisplayClearText()
        DeviceSettings.Show("CLEAR")
    End Sub
#End Region

    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub
End Class
