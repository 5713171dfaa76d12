Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Xml.Linq
Imports Telbebex.Common.CommonModule
Imports Telbebex.Setup
Imports Telbebex.WarehousePro
Imports Xunit

Public Class SmartPrinterTests

    ''' <summary>
    ''' The smart printer stand-in (stubs/SmartPrinter) on a free port of 127.0.0.1, its records in a
    ''' folder of its own; stopped on Dispose.
    ''' </summary>
    Friend Class SmartPrinterServer
        Implements IDisposable

        ''' <summary>
        ''' Each server writes to a folder of its own, and Dispose deletes that folder with its
        ''' contents.
        ''' </summary>
        Public ReadOnly Folder As String = TestData.NewFolder()
        Public ReadOnly Address As String
        Private ReadOnly m_Process As Process

        Public Sub New()
            ' Port 0 lets the system pick a free port; the listener is stopped once that port is
            ' known, so the server process can bind to it.
            Dim listener As New TcpListener(IPAddress.Loopback, 0)
            listener.Start()
            Dim port As Integer = CType(listener.LocalEndpoint, IPEndPoint).Port
            listener.Stop()
            Address = "http://127.0.0.1:" & port
            Dim script As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "smart_printer.py")
            ' The serial SP123456 is what the tests later expect as ECRID. Standard output is
            ' redirected, which requires UseShellExecute = False.
            m_Process = Process.Start(New ProcessStartInfo("python3", String.Format("""{0}"" --port {1} --dir ""{2}"" --serial SP123456", script, port, Folder)) With {
                                          .UseShellExecute = False, .RedirectStandardOutput = True})
            ' Blocks until the script writes its first line, so no receipt is sent before the
            ' server has started.
            m_Process.StandardOutput.ReadLine()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            If Not m_Process.HasExited Then m_Process.Kill()
            ' The process is waited for after Kill, so it has exited before its folder is deleted.
            m_Process.WaitForExit()
            Directory.Delete(Folder, True)
        End Sub
    End Class

    ''' <summary>Adds a user and a sale of key by that user; the settings of that user with the receipts sent to the server.</summary>
    Private Shared Function SaleForTheSmartPrinter(ByVal db As Data.Database, ByVal key As Integer, ByVal server As SmartPrinterServer) As Configuration
        Dim userID As Integer = TestData.AddUser(db, key)
        TestData.AddSale(db, key, userID)
        ' The receipts go to this server's address, with VAT-inclusive prices and Bulgaria as the
        ' country.
        Return New Configuration() With {.ActiveUserID = userID, .VATPrice = True, .Country = TCountry.Bulgaria,
                                         .FPPrintSource = Configuration.TPrintReceiptSource.PrintToSmartPrinter,
                                         .SmartPrinterAddress = server.Address}
    End Function

    ''' <summary>The first receipt the server was sent: its body is UTF-8 under the utf-16 declaration that serializing to a StringWriter writes.</summary>
    Private Shared Function FirstReceipt(ByVal server As SmartPrinterServer) As XElement
        Return XDocument.Parse(File.ReadAllText(Path.Combine(server.Folder, "000001.xml"), Text.Encoding.UTF8)).Root
    End Function

    <Fact>
    Public Sub SaleReceipt_GoesToTheSmartPrinterAsReceiptXml_AndIsRecorded()
        Dim key As Integer = TestData.UniqueNumber()
        Using db = TestData.OpenDatabase(), server As New SmartPrinterServer()
            Try
                Dim config As Configuration = SaleForTheSmartPrinter(db, key, server)

                Dim printer As New PrintToSmartPrinter(db, config)
                ' The receipt and the ECR data are built from the same sale, chosen by its key.
                Dim receipt As CashReceipt = printer.GetReceiptData(TOperType.Sale, {CLng(key)}, config)
                ' 5.00 cash + 2.20 card = 7.20, which matches the lines: 2 x 1.50 + 1 x 4.20.
                receipt.PaidCash = 5
                receipt.PaidCard = 2.2
                Dim ecrData As ECRReceipt = printer.GetECRReceiptsData(TOperType.Sale, {CLng(key)}, config)
                Assert.True(printer.PrintReceipt(receipt, ecrData))

                Dim sent As XElement = FirstReceipt(server)
                Assert.Equal("Receipt", sent.Name.LocalName)
                Assert.Equal("1", sent.Element("ReceiptType").Value)
                Assert.Equal(key.ToString(), sent.Element("Acct").Value)
                Assert.Equal("2", sent.Element("Opertype").Value)
                Assert.Equal(7.2D, CDec(sent.Element("Total")))
                Dim items = sent.Element("Items").Elements("Item").ToList()
                Assert.Equal({"Bread", "Cheese"}, items.Select(Function(i) i.Element("Name").Value).ToArray())
                Assert.Equal({2D, 1D}, items.Select(Function(i) CDec(i.Element("Quantity"))).ToArray())
                Assert.Equal({1.5D, 4.2D}, items.Select(Function(i) CDec(i.Element("Price"))).ToArray())
                Assert.All(items, Sub(i) Assert.Equal("B", i.Element("TaxGroup").Value))
                Assert.All(items, Sub(i) Assert.Equal(20D, CDec(i.Element("TaxPercent"))))
                Assert.Equal(5D, CDec(sent.Element("Payment").Element("Cash")))
                Assert.Equal(2.2D, CDec(sent.Element("Payment").Element("Card")))
                ' The Common script line begins with the key padded to ten digits, so key 42 gives
                ' "0000000042|".
                Assert.StartsWith(key.ToString("0000000000") & "|", sent.Element("ScriptInfo").Element("Common").Value)

                ' The printer's answer is recorded with the document.
                Dim row As DataRow = db.ExecuteDataset("SELECT ReceiptID, ECRID, ReceiptType, Total FROM ecrreceipts WHERE OperType = ? AND Acct = ?",
                                                       CInt(TOperType.Sale), key).Tables(0).Rows(0)
                ' ReceiptID 1 matches the file 000001.xml, and ECRID is the serial the server was
                ' started with.
                Assert.Equal(1, CInt(row("ReceiptID")))
                Assert.Equal("SP123456", CStr(row("ECRID")))
                Assert.Equal(7.2, CDbl(row("Total")), 6)
            Finally
                ' The sale and the user added under the key are removed even when an assertion
                ' fails.
                TestData.Remove(db, key)
            End Try
        End Using
    End Sub

    ''' <summary>Prints the sale of key as a partial payment of the given total and gives the receipt the printer was sent.</summary>
    Private Shared Function PrintPartial(ByVal db As Data.Database, ByVal key As Integer, ByVal server As SmartPrinterServer,
                                         ByVal total As Double, ByVal isLastPayment As Boolean) As XElement
        Dim config As Configuration = SaleForTheSmartPrinter(db, key, server)
        Dim printer As New PrintToSmartPrinter(db, config)
        Dim receipt As CashReceipt = printer.GetReceiptData(TOperType.Sale, {CLng(key)}, config)
        ' The receipt's total is replaced by the payment, and the whole payment is made in cash.
        receipt.Total = total
        receipt.PaidCash = total
        Assert.True(printer.PrintPartialReceipt(receipt, printer.GetECRReceiptsData(TOperType.Sale, {CLng(key)}, config), isLastPayment))
        Return FirstReceipt(server)
    End Function

    <Fact>
    Public Sub LastPartialPayment_AboveTheLineSum_AddsTheDifferenceAsALine_WithNoDiscount()
        Dim key As Integer = TestData.UniqueNumber()
        Using db = TestData.OpenDatabase(), server As New SmartPrinterServer()
            Try
                ' The lines sum 7.20; the payment closes 7.25.
                Dim sent As XElement = PrintPartial(db, key, server, 7.25, True)
                ' The difference 7.25 - 7.20 = 0.05 becomes the price of the last line, rather
                ' than being passed as a discount.
                Assert.Equal(0.05D, CDec(sent.Element("Items").Elements("Item").Last().Element("Price")))
                Assert.Equal(0D, CDec(sent.Element("Discount")))
            Finally
                TestData.Remove(db, key)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub PartialPayment_NotTheLast_SendsTheVATRateAsAPercent()
        Dim key As Integer = TestData.UniqueNumber()
        Using db = TestData.OpenDatabase(), server As New SmartPrinterServer()
            Try
                Dim sent As XElement = PrintPartial(db, key, server, 5, False)
                ' On a partial payment that is not the last, the first item carries tax group B at
                ' a rate of 20, a percent rather than 0.2.
                Dim payment As XElement = sent.Element("Items").Elements("Item").First()
                Assert.Equal("B", payment.Element("TaxGroup").Value)
                Assert.Equal(20D, CDec(payment.Element("TaxPercent")))
            Finally
                TestData.Remove(db, key)
            End Try
        End Using
    End Sub

End Class
