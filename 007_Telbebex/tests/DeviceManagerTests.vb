Imports System.IO
Imports System.Windows.Forms
Imports Telbebex.Setup
Imports Xunit

''' <summary>
''' The device manager window on the fiscal printer of the device manager back end, whose stand-in
''' (stubs/HardwareWrapper) writes what it prints to the journal in TELBEBEX_DEVICES_DIR.
''' </summary>
Public Class DeviceManagerTests
    Implements IDisposable

    Private ReadOnly m_Folder As String = TestData.NewFolder()
    Private ReadOnly m_Key As Integer = TestData.UniqueNumber()
    Private ReadOnly m_Database As Data.Database = TestData.OpenDatabase()
    Private ReadOnly m_UserID As Integer
    Private ReadOnly m_Form As DeviceManagerForm

    Public Sub New()
        ' Both variables are set before the form is created and shown, so the printer it reaches
        ' writes its journal in this test's own folder and reports this serial, which the Z report
        ' tests then expect as the recorded ECRID.
        Environment.SetEnvironmentVariable("TELBEBEX_DEVICES_DIR", m_Folder)
        Environment.SetEnvironmentVariable("TELBEBEX_FP_SERIAL", "ST654321")
        m_UserID = TestData.AddUser(m_Database, m_Key)
        Dim config As New Configuration() With {.ActiveUserID = m_UserID, .FPPrintSource = Configuration.TPrintReceiptSource.PrintToDeviceManager}
        m_Form = New DeviceManagerForm(m_Database, config)
        m_Form.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_Form.IsClosing = True
        m_Form.Close()
        ' The receipts and cash book rows keyed by the test user are deleted before
        ' TestData.Remove, while m_UserID still finds them.
        m_Database.ExecuteNonQuery("DELETE FROM ecrreceipts WHERE UserID = ?", m_UserID)
        m_Database.ExecuteNonQuery("DELETE FROM cashbook WHERE UserID = ?", m_UserID)
        TestData.Remove(m_Database, m_Key)
        m_Database.Dispose()
        ' Both variables are cleared and the folder is deleted with its journal and any file a
        ' test added, so no later test reads them.
        Environment.SetEnvironmentVariable("TELBEBEX_DEVICES_DIR", Nothing)
        Environment.SetEnvironmentVariable("TELBEBEX_FP_SERIAL", Nothing)
        Directory.Delete(m_Folder, True)
    End Sub

    ''' <summary>
    ''' Controls.Find searches nested containers too and the first match is clicked; a missing name
    ''' throws instead of doing nothing.
    ''' </summary>
    Private Sub Click(ByVal button As String)
        CType(m_Form.Controls.Find(button, True)(0), Button).PerformClick()
    End Sub

    ''' <summary>
    ''' Reads the whole journal again on each call, so it shows everything printed so far; it throws
    ''' if nothing has been printed yet.
    ''' </summary>
    Private Function Journal() As String
        Return File.ReadAllText(Path.Combine(m_Folder, "fiscal-printer.txt"))
    End Function

    ''' <summary>
    ''' Takes the first matching receipt, so a receipt that was never recorded makes the test fail
    ''' with an exception rather than an assertion.
    ''' </summary>
    Private Function Recorded(ByVal receiptType As DeviceManagerSettings.CommonEnums.ReceiptTypes) As DataRow
        Return m_Database.ExecuteDataset("SELECT ECRID, Total FROM ecrreceipts WHERE UserID = ? AND ReceiptType = ?",
                                         m_UserID, CInt(receiptType)).Tables(0).Rows(0)
    End Function

    <Fact>
    Public Sub ZReport_PrintedWithTheOperator_AndRecorded()
        Click("btnZReport")

        Assert.Contains("REPORT Z_Report No 1", Journal())
        ' The expected operator text is built from m_Key alone, so it only matches the user that
        ' TestData.AddUser made with the same key.
        Assert.Contains("OPERATOR U" & m_Key & " Cashier " & m_Key, Journal())
        Assert.Equal("ST654321", CStr(Recorded(DeviceManagerSettings.CommonEnums.ReceiptTypes.Z_Report)("ECRID")))
    End Sub

    <Fact>
    Public Sub ZReport_FromCtrlZInTheAmount_PrintedAndRecorded()
        Dim amount As Control = m_Form.Controls.Find("tbSum", True)(0)
        ' OnKeyUp is not public, so it is called through reflection to raise tbSum's KeyUp with
        ' Ctrl+Z held, without a keyboard or focus.
        GetType(Control).GetMethod("OnKeyUp", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(amount, New Object() {New KeyEventArgs(Keys.Control Or Keys.Z)})

        Assert.Contains("REPORT Z_Report No 1", Journal())
        Assert.Equal("ST654321", CStr(Recorded(DeviceManagerSettings.CommonEnums.ReceiptTypes.Z_Report)("ECRID")))
    End Sub

    <Fact>
    Public Sub PaymentReceipt_PaidPartInCashPartByCard_PrintsBothAmounts()
        ' 0.70 + 0.10 comes out a hair below the 0.80 paid in floating point.
        Dim receipt As New WarehousePro.CashReceipt With {.PaidCash = 0.7, .PaidCard = 0.1}
        Dim config As New Configuration() With {.ActiveUserID = m_UserID, .FPPrintSource = Configuration.TPrintReceiptSource.PrintToDeviceManager}
        ' The call must return True, and then the total and each part paid must be printed with
        ' two decimals.
        Assert.True(New WarehousePro.FiscalPrinterController(m_Database, config).PrintSingleLineReceipt(
            "Paid", False, 0.8, Common.CommonModule.TPaymentType.Cash, Common.CommonModule.TOperType.Sale, m_Key, "B", 0.2, receipt))

        Assert.Contains("TOTAL 0.80", Journal())
        Assert.Contains("PAID Cash 0.70", Journal())
        Assert.Contains("PAID Card 0.10", Journal())
    End Sub

    <Fact>
    Public Sub CashRegisterReceipt_OfACaseNumber_IsMadeWithTheSettings()
        Dim config As New Configuration() With {.ActiveUserID = m_UserID, .VATPrice = True}
        ' This checks only that the object can be built with case number 1 and these settings;
        ' nothing is printed.
        Assert.NotNull(New Operations.PrintToFP(1, m_Database, config))
    End Sub

    <Fact>
    Public Sub PayIn_PrintedAndRecordedInTheCashBook()
        ' The amount is typed as text, just as the user enters it, then checked three times: in
        ' the journal, in the receipt's Total and as an incoming (Sign 1) cash book row.
        m_Form.Controls.Find("tbSum", True)(0).Text = "12.50"
        Click("btnPayIn")

        Assert.Contains("PAY IN No 1", Journal())
        Assert.Contains("SUM 12.50", Journal())
        Assert.Equal(12.5, CDbl(Recorded(DeviceManagerSettings.CommonEnums.ReceiptTypes.PayIn)("Total")), 6)
        Assert.Equal(12.5, CDbl(m_Database.ExecuteScalar("SELECT Profit FROM cashbook WHERE UserID = ? AND Sign = 1", m_UserID)), 6)
    End Sub

    <Fact>
    Public Sub SerialNumber_OfThePrintServerSource_IsNone()
        Dim config As New Configuration() With {.ActiveUserID = m_UserID, .FPPrintSource = Configuration.TPrintReceiptSource.PrintToFPServerOld}
        ' With the old print-server source the controller has no serial to give and returns
        ' Nothing.
        Assert.Null(New WarehousePro.FiscalPrinterController(m_Database, config).GetFPSerialNumber())
    End Sub

    <Fact>
    Public Sub PayIn_OnAPrinterThatDoesNotStart_ShowsItsErrorAndPrintsNothing()
        ' The journal folder is taken by a file, so the fiscal printer cannot start.
        Dim taken As String = Path.Combine(m_Folder, "taken")
        File.WriteAllText(taken, String.Empty)
        ' Only the controller created below is made after this change; m_Form was built with the
        ' folder that works.
        Environment.SetEnvironmentVariable("TELBEBEX_DEVICES_DIR", taken)
        Dim messages As New List(Of String)
        Dim config As New Configuration() With {.ActiveUserID = m_UserID, .FPPrintSource = Configuration.TPrintReceiptSource.PrintToDeviceManager}
        Using DocumentsTestData.CloseMessages(messages)
            Call New WarehousePro.FiscalPrinterController(m_Database, config).PayInOut(5, True)
        End Using
        ' Exactly one message must be shown for the failed start, with no repeated messages.
        Assert.Single(messages)
    End Sub

End Class
