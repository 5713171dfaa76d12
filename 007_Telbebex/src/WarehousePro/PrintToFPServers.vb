Imports Telbebex.Data
Imports Telbebex.Setup

Namespace WarehousePro

    ''' <summary>
    ''' Stand-in for the fiscal printer server back ends (the FP manager service and the old FP
    ''' server) that the program reaches outside itself. No such server runs here: the back end
    ''' reports that no device is connected, prints nothing and says so in Message. The receipt
    ''' records in the database (PrintToFiscalPrinterBase) work as usual. PrintToFPServerOld prints
    ''' its receipts through the FP-2000 helper program.
    ''' </summary>
    Public MustInherit Class PrintToFPServerStandIn
        Inherits PrintToFiscalPrinterBase

        Protected Sub New(ByVal dbApp As Database, ByVal currentConfig As Configuration)
            MyBase.New(dbApp, currentConfig)
        End Sub

        Private Function NoDevice() As Boolean
            m_Message = Resources.Dictionary.GetResource("strNoECRConnection")
            Return False
        End Function

        Public Overrides Function PrintReceipt(ByVal receipt As CashReceipt, ByVal ecrData As ECRReceipt, Optional ByVal dontPrintReceipt As Boolean = False) As Boolean
            Return NoDevice()
        End Function

        Public Overrides Function PrintPartialReceipt(ByVal receipt As CashReceipt, ByVal ecrData As ECRReceipt, ByVal isLastPayment As Boolean) As Boolean
            Return NoDevice()
        End Function

        Public Overrides Function IsConnected() As Boolean
            Return False
        End Function

        Public Overrides Function GetFPSerial() As String
            Return String.Empty
        End Function

        Public Overrides Function GetFiscalMemory() As String
            Return String.Empty
        End Function

        Public Overrides Sub ExecuteReport(ByVal reportType As DeviceManagerSettings.CommonEnums.TReports, ByVal from As String, ByVal [to] As String)
            NoDevice()
        End Sub

        Public Overrides Sub ExecutePayIn(ByVal sum As Double)
            NoDevice()
        End Sub

        Public Overrides Sub ExecutePayOut(ByVal sum As Double)
            NoDevice()
        End Sub
    End Class

    ''' <summary>Stand-in for the FP manager service back end (see PrintToFPServerStandIn).</summary>
    Public Class PrintToFPManagerNew
        Inherits PrintToFPServerStandIn

        Public Sub New(ByVal dbApp As Database, ByVal currentConfig As Configuration)
            MyBase.New(dbApp, currentConfig)
        End Sub
    End Class

    ''' <summary>
    ''' The old FP server back end: the receipt goes line by line to the FP-2000 helper program
    ''' (FPDetector, started from the FPServer entry of win.ini) through window messages
    ''' (Operations.PrintToFP), which needs Windows. The helper gives no receipt number back, so the
    ''' printed receipt is recorded under the document's number. Reports, pay in/out and the device's
    ''' numbers are not offered by this back end (PrintToFPServerStandIn).
    ''' </summary>
    Public Class PrintToFPServerOld
        Inherits PrintToFPServerStandIn

        Public Sub New(ByVal dbApp As Database, ByVal currentConfig As Configuration)
            MyBase.New(dbApp, currentConfig)
        End Sub

        Public Overrides Function PrintReceipt(ByVal receipt As CashReceipt, ByVal ecrData As ECRReceipt, Optional ByVal dontPrintReceipt As Boolean = False) As Boolean
            If Not dontPrintReceipt AndAlso Not SendToFPServer(receipt, ecrData) Then Return False
            ecrData.ReceiptID = ecrData.SourceDocs(0).Acct
            ecrData.ReceiptDate = Now
            SaveReceiptInDatabase(ecrData)
            Return True
        End Function

        Public Overrides Function PrintPartialReceipt(ByVal receipt As CashReceipt, ByVal ecrData As ECRReceipt, ByVal isLastPayment As Boolean) As Boolean
            Return PrintReceipt(receipt, ecrData)
        End Function

        ''' <summary>
        ''' Sends the lines of the receipt, paid by the payment type that took the most of it.
        ''' </summary>
        Private Function SendToFPServer(ByVal receipt As CashReceipt, ByVal ecrData As ECRReceipt) As Boolean
            Dim lines As New ArrayList
            For Each line As ReceiptLine In receipt.ReceiptLines
                Dim element As New Common.CommonModule.BONElement
                element.GoodCode = line.Code
                element.GoodName = If(String.IsNullOrEmpty(line.PrintName), line.Name, line.PrintName)
                element.Quantity = line.Quantity
                element.Price = line.Price
                lines.Add(element)
            Next

            Dim paid As New SortedList(Of Common.CommonModule.TPaymentType, Double) From {
                {Common.CommonModule.TPaymentType.Cash, receipt.PaidCash}, {Common.CommonModule.TPaymentType.Bank, receipt.PaidBank},
                {Common.CommonModule.TPaymentType.Card, receipt.PaidCard}, {Common.CommonModule.TPaymentType.Voucher, receipt.PaidVoucher},
                {Common.CommonModule.TPaymentType.ElectronicPoints, receipt.PaidElectronicPoints}, {Common.CommonModule.TPaymentType.Other1, receipt.PaidOther1},
                {Common.CommonModule.TPaymentType.Other2, receipt.PaidOther2}, {Common.CommonModule.TPaymentType.Other3, receipt.PaidOther3},
                {Common.CommonModule.TPaymentType.Other4, receipt.PaidOther4}}
            Dim paymentType As Common.CommonModule.TPaymentType = paid.OrderByDescending(Function(p) p.Value).First().Key

            If New Operations.PrintToFP(dbApplication, config).CreateBON(ecrData.SourceDocs(0).Acct, paymentType, lines) Then Return True
            m_Message = Resources.Dictionary.GetResource("strNoECRConnection")
            Return False
        End Function
    End Class

End Namespace
