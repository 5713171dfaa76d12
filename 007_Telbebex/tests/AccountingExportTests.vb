Imports System.Globalization
Imports System.IO
Imports System.Text
Imports System.Xml.Linq
Imports Telbebex.Common.CommonModule
Imports Telbebex.WarehousePro
Imports Xunit

''' <summary>
''' The exports to accounting programs that the export form (ExportToAccountingForm) drives: each exporter is
''' filled with the sales invoices of a day and writes its file, which is read back field by field. The day
''' (far in the past, one of its own) holds two saved sales invoices with prices without VAT, each to a partner
''' of its own and paid in cash:
''' invoice key: 2 x Bread at 1.50 (VAT 0.30 each; bought at 1.00) = 3.00 + 0.60 = 3.60;
''' invoice key + 1: 1 x Cheese at 4.20 (VAT 0.84; bought at 3.00) = 4.20 + 0.84 = 5.04.
''' </summary>
Public Class AccountingExportTests
    Implements IDisposable

    ''' <summary>
    ''' Key that ties together every row this instance creates: partners P and goods G with key +
    ''' offset, object O and user U with the key. Invoice numbers are key + offset, padded.
    ''' </summary>
    Private ReadOnly m_Key As Integer = TestData.UniqueNumber()
    ''' <summary>
    ''' Each instance opens its own database. Dispose deletes the rows it created and then disposes
    ''' it.
    ''' </summary>
    Private ReadOnly m_Database As Data.Database = TestData.OpenDatabase()
    ''' <summary>
    ''' Folder for the output files whose names a test can set. Dispose deletes it with its
    ''' contents. The BusinessNavigator and AjurLSklad exports write under GetApplicationDataPath
    ''' instead.
    ''' </summary>
    Private ReadOnly m_Folder As String = TestData.NewFolder()
    Private ReadOnly m_Day As Date
    ''' <summary>
    ''' Field initializers run before the constructor body, so this holds the culture from before
    ''' the switch in New. Dispose puts it back.
    ''' </summary>
    Private ReadOnly m_Culture As CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
    ''' <summary>
    ''' IDs of the goods in the order AddInvoice adds them. Index 0 is the bread, which AddBreadRow
    ''' reuses.
    ''' </summary>
    Private ReadOnly m_Goods As New List(Of Integer)

    ''' <summary>
    ''' Runs once per test. It switches the culture first, then builds the day and the shared user
    ''' and object, then adds both invoices.
    ''' </summary>
    Public Sub New()
        ' The files write dates and amounts in the thread's culture: the program's for files (dd.MM.yyyy, a point).
        Threading.Thread.CurrentThread.CurrentCulture = SetCultureBG()
        ' Base day plus key mod 3000 days, so each key keeps within about eight years. For
        ' example, key 12345 gives 345 days after the base day. The date has no time part, so the
        ' operations fall at midnight.
        m_Day = New Date(1991, 1, 1).AddDays(m_Key Mod 3000)
        ' The user is later found again by its code "U" & key, in AddBreadRow and Dispose.
        Dim user As Integer = TestData.AddUser(m_Database, m_Key)
        m_Database.ExecuteNonQuery("INSERT INTO objects (Code, Name) VALUES (?, ?)", "O" & m_Key, "Shop " & m_Key)
        ' Reads the object's ID back by its code, so the code must be unique to the key.
        Dim location As Integer = CInt(m_Database.ExecuteScalar("SELECT ID FROM objects WHERE Code = ?", "O" & m_Key))
        ' Offsets 0 and 1 give the bread and cheese invoices numbered key and key + 1. The prices
        ' match the figures in the class summary.
        AddInvoice(0, user, location, "Bread", 2, 1.5, 0.3, 1.0)
        AddInvoice(1, user, location, "Cheese", 1, 4.2, 0.84, 3.0)
    End Sub

    ''' <summary>
    ''' Offset 0 is the bread invoice and offset 1 the cheese one. Offset 2 is used by the tests
    ''' that add an extra document of their own.
    ''' </summary>
    Private Function Number(ByVal offset As Integer) As Integer
        Return m_Key + offset
    End Function

    Private Function InvoiceNumber(ByVal offset As Integer) As String
        ' Pads to ten digits, e.g. key 12345 with offset 1 gives "0000012346". Most exports write
        ' this padded form, while EDK and 1C match the bare number.
        Return Number(offset).ToString("0000000000")
    End Function

    ''' <summary>A sale (OperType 2, number key + offset) of one good with its invoice and its payment in cash.</summary>
    Private Sub AddInvoice(ByVal offset As Integer, ByVal user As Integer, ByVal location As Integer, ByVal goodName As String,
                           ByVal qtty As Double, ByVal priceOut As Double, ByVal vatOut As Double, ByVal priceIn As Double)
        ' The same number serves as Acct for the operation, the document and the payment, which is
        ' how those rows belong together.
        Dim acct As Integer = Number(offset)
        ' Each partner gets distinct values, so the tests can find them in the output: MOL "Ivan
        ' n", Bulstat "B n" and TaxNo "BGB n".
        m_Database.ExecuteNonQuery("INSERT INTO partners (Code, Company, MOL, City, Address, Address2, Bulstat, TaxNo) VALUES (?, ?, ?, ?, ?, ?, ?, ?)",
                                   "P" & acct, "Client " & acct, "Ivan " & acct, "Sofia", "Main " & offset, "Main " & offset, "B" & acct, "BGB" & acct)
        Dim partner As Integer = CInt(m_Database.ExecuteScalar("SELECT ID FROM partners WHERE Code = ?", "P" & acct))
        ' PriceIn is the purchase price that Delta reports as the goods value. PriceOut2 and
        ' TaxGroup 1 are stored with the good.
        m_Database.ExecuteNonQuery("INSERT INTO goods (Code, Name, Name2, Measure1, PriceIn, PriceOut2, TaxGroup) VALUES (?, ?, ?, ?, ?, ?, ?)",
                                   "G" & acct, goodName, goodName, "pcs", priceIn, priceOut, 1)
        Dim good As Integer = CInt(m_Database.ExecuteScalar("SELECT ID FROM goods WHERE Code = ?", "G" & acct))
        m_Goods.Add(good)
        ' Sign -1 takes the goods out. VATIn and Discount are 0, currency 1 has rate 1, and the
        ' entry time is 10:00 of the day.
        m_Database.ExecuteNonQuery("INSERT INTO operations (OperType, Acct, GoodID, PartnerID, ObjectID, OperatorID, Qtty, Sign, PriceIn, PriceOut, " &
                                   "VATIn, VATOut, Discount, CurrencyID, CurrencyRate, [Date], Lot, LotID, [Note], SrcDocID, UserID, UserRealTime) " &
                                   "VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)",
                                   CInt(TOperType.Sale), acct, good, partner, location, user, qtty, -1, priceIn, priceOut,
                                   0, vatOut, 0, 1, 1, m_Day, " ", 1, String.Empty, 0, user, m_Day.AddHours(10))
        ' PaymentType 1 is what the exports write as payment method "1" and the 1C export names
        ' "Cash". The invoice and tax dates are both the day.
        m_Database.ExecuteNonQuery("INSERT INTO documents (Acct, OperType, InvoiceNumber, InvoiceDate, DocumentType, PaymentType, TaxDate, Place) VALUES (?, ?, ?, ?, ?, ?, ?, ?)",
                                   acct, CInt(TOperType.Sale), InvoiceNumber(offset), m_Day, 0, 1, m_Day, "Sofia")
        ' Amount paid is qtty × (price + VAT): bread 2 × (1.50 + 0.30) = 3.60, cheese 1 × (4.20 +
        ' 0.84) = 5.04. These are the amounts the tests expect.
        m_Database.ExecuteNonQuery("INSERT INTO payments (Acct, OperType, PartnerID, Qtty, Mode, Sign, [Date], UserID, ObjectID, Type, EndDate, UserRealTime) " &
                                   "VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)",
                                   acct, CInt(TOperType.Sale), partner, qtty * (priceOut + vatOut), 1, 1, m_Day, user, location, 1, m_Day, m_Day.AddHours(10))
    End Sub

    ''' <summary>A row of the bread (1.00 in, 1.50 out, VAT 0.30 out) for the first client, at the given hour of the day.</summary>
    Private Sub AddBreadRow(ByVal operType As TOperType, ByVal acct As Integer, ByVal qtty As Double, ByVal sign As Integer, ByVal vatIn As Double, ByVal hour As Integer)
        ' Looks up the partner, object and user by their codes, so it only works after the
        ' constructor has created them. The row always uses the first client and the bread.
        Dim partner As Integer = CInt(m_Database.ExecuteScalar("SELECT ID FROM partners WHERE Code = ?", "P" & Number(0)))
        Dim location As Integer = CInt(m_Database.ExecuteScalar("SELECT ID FROM objects WHERE Code = ?", "O" & m_Key))
        Dim user As Integer = CInt(m_Database.ExecuteScalar("SELECT ID FROM users WHERE Code = ?", "U" & m_Key))
        ' Prices are fixed to the bread's (1.00 in, 1.50 out, VAT 0.30). The caller picks the
        ' type, number, quantity, sign, VATIn and hour. Dispose deletes only Sale rows, so callers
        ' must delete these rows themselves.
        m_Database.ExecuteNonQuery("INSERT INTO operations (OperType, Acct, GoodID, PartnerID, ObjectID, OperatorID, Qtty, Sign, PriceIn, PriceOut, " &
                                   "VATIn, VATOut, Discount, CurrencyID, CurrencyRate, [Date], Lot, LotID, [Note], SrcDocID, UserID, UserRealTime) " &
                                   "VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)",
                                   CInt(operType), acct, m_Goods(0), partner, location, user, qtty, sign, 1.0, 1.5,
                                   vatIn, 0.3, 0, 1, 1, m_Day, " ", 1, String.Empty, 0, user, m_Day.AddHours(hour))
    End Sub

    ''' <summary>
    ''' Restores the culture first, so it is put back even if a later delete throws.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Threading.Thread.CurrentThread.CurrentCulture = m_Culture
        ' Removes only what the constructor added, Sale rows with offsets 0 and 1. The dependent
        ' rows are deleted before their partners and goods, and the object and user go after the
        ' loop.
        For offset As Integer = 0 To 1
            m_Database.ExecuteNonQuery("DELETE FROM operations WHERE OperType = ? AND Acct = ?", CInt(TOperType.Sale), Number(offset))
            m_Database.ExecuteNonQuery("DELETE FROM documents WHERE OperType = ? AND Acct = ?", CInt(TOperType.Sale), Number(offset))
            m_Database.ExecuteNonQuery("DELETE FROM payments WHERE OperType = ? AND Acct = ?", CInt(TOperType.Sale), Number(offset))
            m_Database.ExecuteNonQuery("DELETE FROM partners WHERE Code = ?", "P" & Number(offset))
            m_Database.ExecuteNonQuery("DELETE FROM goods WHERE Code = ?", "G" & Number(offset))
        Next
        m_Database.ExecuteNonQuery("DELETE FROM objects WHERE Code = ?", "O" & m_Key)
        m_Database.ExecuteNonQuery("DELETE FROM users WHERE Code = ?", "U" & m_Key)
        ' The database is closed before the folder is removed. The recursive delete takes any
        ' files written into it.
        m_Database.Dispose()
        Directory.Delete(m_Folder, True)
    End Sub

    Private Function OutputFile(ByVal name As String) As String
        Return Path.Combine(m_Folder, name)
    End Function

    ''' <summary>The lines of a file in Windows-1251 (the exporters' code page), each split at the separator.</summary>
    Private Shared Function ReadRecords(ByVal fileName As String, ByVal separator As Char, Optional ByVal encoding As Encoding = Nothing) As List(Of String())
        ' Blank lines are dropped before splitting, so a trailing empty line does not become a
        ' record. Windows-1251 is the default, and BusinessNavigator 3 passes UTF-8 for its sales
        ' file.
        Return File.ReadAllLines(fileName, If(encoding, Encoding.GetEncoding(1251))).Where(Function(line) line.Length > 0).
            Select(Function(line) line.Split(separator)).ToList()
    End Function

    ''' <summary>The one record whose field at index equals value.</summary>
    Private Shared Function RecordOf(ByVal records As List(Of String()), ByVal index As Integer, ByVal value As String) As String()
        ' Records too short to have the field are skipped rather than throwing. Assert.Single
        ' fails when a value is missing or repeated, so each invoice must appear exactly once.
        Return Assert.Single(records.Where(Function(fields) fields.Length > index AndAlso fields(index) = value))
    End Function

    Private Shared Sub AssertAmount(ByVal expected As Double, ByVal actual As String)
        ' Parses with the invariant culture, so the field must use a decimal point. Both sides are
        ' compared rounded to two decimals, so "3.6000" matches 3.6.
        Assert.Equal(expected, Double.Parse(actual, CultureInfo.InvariantCulture), 2)
    End Sub

    <Fact>
    Public Sub DeltaWritesEachInvoiceWithTotalsPaymentAndGoodsValue()
        ' The file goes into the test folder. The exporter is filled with the day's invoices first
        ' and writes only on ExportData.
        Dim export As New DeltaExport(m_Database, False, True, False, True) With {.ExportFileName = OutputFile("Delta.txt")}
        export.FillSaleInvoiceData(m_Day, m_Day)
        export.ExportData()

        Dim records As List(Of String()) = ReadRecords(export.ExportFileName, ControlChars.Tab)
        ' Field 1 holds the invoice number, which picks the record.
        Dim bread As String() = RecordOf(records, 1, InvoiceNumber(0))
        ' Fields 0 to 7 in order: "SI", the number, the day, the object's name, then the partner's
        ' code, company, Bulstat and tax number.
        Assert.Equal({"SI", InvoiceNumber(0), m_Day.ToString("dd.MM.yyyy"), "Shop " & m_Key, "P" & Number(0), "Client " & Number(0), "B" & Number(0), "BGB" & Number(0)}, bread.Take(8))
        ' Net 2 × 1.50 = 3.00, VAT 2 × 0.30 = 0.60, total 3.60.
        AssertAmount(3.0, bread(8))
        AssertAmount(0.6, bread(9))
        AssertAmount(3.6, bread(10))
        ' The accounting value: the goods at their purchase price.
        AssertAmount(2.0, bread(11))
        ' Cheese total is 4.20 + 0.84 = 5.04, and its goods value at purchase price is 1 × 3.00.
        Dim cheese As String() = RecordOf(records, 1, InvoiceNumber(1))
        AssertAmount(5.04, cheese(10))
        AssertAmount(3.0, cheese(11))
        ' The payment follows its invoice.
        Dim payment As String() = records(records.IndexOf(bread) + 1)
        ' The PAY record names the type and number of its invoice. Its amount is the 3.60 stored
        ' in payments.
        Assert.Equal({"PAY", "SI", InvoiceNumber(0), m_Day.ToString("dd.MM.yyyy")}, payment.Take(4))
        AssertAmount(3.6, payment(4))
    End Sub

    <Fact>
    Public Sub BusinessNavigatorWritesEachSoldLine()
        ' No file name is set. This export writes BNOutgoing.txt under the application data path,
        ' which is read below.
        Dim export As New BusinessNavigatorExport(m_Database, False)
        export.FillSaleInvoiceData(m_Day, m_Day)
        export.ExportData()

        ' ItemCode, ItemName, Measure, PartnerCode, Name, MOL, TaxNo, Bulstat, City, Address, DocType, DocNo, DocDate, DocTotal, Qtty, Price, PaymentMethod
        Dim records As List(Of String()) = ReadRecords(Path.Combine(GetApplicationDataPath(), "BNOutgoing.txt"), ControlChars.Tab)
        ' Field 11 holds the document number. Each sold line is its own record, and each invoice
        ' here has one line.
        Dim bread As String() = RecordOf(records, 11, InvoiceNumber(0))
        Assert.Equal({"G" & Number(0), "Bread", "pcs", "P" & Number(0), "Client " & Number(0)}, bread.Take(5))
        ' Fields 10 to 12 are the document type "1", the number and the date.
        Assert.Equal({"1", InvoiceNumber(0), m_Day.ToString("dd.MM.yyyy")}, bread.Skip(10).Take(3))
        ' DocTotal here is the net amount, 2 × 1.50 = 3.00, without the VAT.
        AssertAmount(3.0, bread(13))
        ' Quantity 2 and unit price 1.50 follow the total.
        AssertAmount(2, bread(14))
        AssertAmount(1.5, bread(15))
        ' Payment method "1" comes from the document's PaymentType.
        Assert.Equal("1", bread(16))
        ' Cheese net total is 4.20.
        AssertAmount(4.2, RecordOf(records, 11, InvoiceNumber(1))(13))
    End Sub

    <Fact>
    Public Sub BusinessNavigator2WritesEachInvoiceToTheSalesFile()
        ' Only the sales file name is set, inside the test folder.
        Dim export As New ExportToBN_v2(m_Database, False) With {.SalesFileName = OutputFile("PRODAJBI.TXT")}
        export.FillSaleInvoiceData(m_Day, m_Day)
        export.ExportData()

        ' DocType|DocNo|DocDate|UserCode|Bulstat|SubTotal|VAT|Total
        Dim records As List(Of String()) = ReadRecords(export.SalesFileName, "|"c)
        Dim bread As String() = RecordOf(records, 1, InvoiceNumber(0))
        ' Type "01", the date as yyyyMMdd, the user's code "U" & key, and the partner's Bulstat
        ' rather than its tax number.
        Assert.Equal({"01", InvoiceNumber(0), m_Day.ToString("yyyyMMdd"), "U" & m_Key, "B" & Number(0)}, bread.Take(5))
        ' Net 3.00, VAT 0.60 and total 3.60 in fields 5 to 7.
        AssertAmount(3.0, bread(5))
        AssertAmount(0.6, bread(6))
        AssertAmount(3.6, bread(7))
        AssertAmount(5.04, RecordOf(records, 1, InvoiceNumber(1))(7))
    End Sub

    <Fact>
    Public Sub BusinessNavigator3WritesHeaderAndLinesOfEachInvoice()
        ' Sales and payments go to two files, both in the test folder.
        Dim export As New ExportToBN_v3(m_Database, True) With {.SalesFileName = OutputFile("PRODAJBI.TXT"), .PaymentsFileName = OutputFile("PAYMENTS.TXT")}
        export.FillSaleInvoiceData(m_Day, m_Day)
        export.ExportData()

        ' H|InvoiceNo|Date|UserCode|Bulstat|SubTotal|Discount|DocumentType, then its lines:
        ' D|InvoiceNo|UserCode|ItemCode|Quantity|Price|SubTotal|Discount %|Discount
        Dim records As List(Of String()) = ReadRecords(export.SalesFileName, "|"c, Encoding.UTF8)
        ' Only H records are searched, because each D line also carries the invoice number in
        ' field 1. Over all records, each number would match twice.
        Dim header As String() = RecordOf(records.Where(Function(fields) fields(0) = "H").ToList(), 1, InvoiceNumber(0))
        ' The whole header is compared. Amounts have four decimals, and the subtotal is net: 2 ×
        ' 1.50 = 3.0000.
        Assert.Equal({"H", InvoiceNumber(0), m_Day.ToString("yyyyMMdd"), "U" & m_Key, "B" & Number(0), "3.0000", "0.0000", "1"}, header)
        ' The invoice's line comes right after its header.
        Dim line As String() = records(records.IndexOf(header) + 1)
        ' Quantity has three decimals ("2.000") and prices four. There is no discount, so both the
        ' percent "0" and the amount "0.0000" are zero.
        Assert.Equal({"D", InvoiceNumber(0), "U" & m_Key, "G" & Number(0), "2.000", "1.5000", "3.0000", "0", "0.0000"}, line)
        ' Cheese header subtotal is net 4.20.
        Assert.Equal("4.2000", RecordOf(records.Where(Function(fields) fields(0) = "H").ToList(), 1, InvoiceNumber(1))(5))
        ' The payments of the invoices, in their own file: the amount paid and the invoice.
        Dim payment As String() = RecordOf(ReadRecords(export.PaymentsFileName, "|"c), 1, InvoiceNumber(1))
        ' The payments file, read as Windows-1251, has the date in field 2 and the amount paid in
        ' field 6: 4.20 + 0.84 = 5.0400.
        Assert.Equal(m_Day.ToString("yyyyMMdd"), payment(2))
        Assert.Equal("5.0400", payment(6))
    End Sub

    <Fact>
    Public Sub BusinessNavigator4WritesEachInvoiceWithThePartner()
        ' Sales file only, in the test folder.
        Dim export As New ExportToBN_v4(m_Database, False) With {.SalesFileName = OutputFile("PRODAJBI.TXT")}
        export.FillSaleInvoiceData(m_Day, m_Day)
        export.ExportData()

        ' DocNo|DocDate|Company|VAT registration (BG for a registered partner)|Bulstat|SubTotal|VAT|Total|PayType
        Dim records As List(Of String()) = ReadRecords(export.SalesFileName, "|"c)
        ' In this format the invoice number is field 0.
        Dim cheese As String() = RecordOf(records, 0, InvoiceNumber(1))
        ' The cheese client has a tax number, so field 3 is "BG", followed by its Bulstat.
        Assert.Equal({InvoiceNumber(1), m_Day.ToString("yyyyMMdd"), "Client " & Number(1), "BG", "B" & Number(1)}, cheese.Take(5))
        ' Net 4.20, VAT 0.84, total 5.04. Field 8 is payment type "1".
        AssertAmount(4.2, cheese(5))
        AssertAmount(0.84, cheese(6))
        AssertAmount(5.04, cheese(7))
        Assert.Equal("1", cheese(8))
        ' Called only for its Assert.Single, which checks that the bread invoice is also written
        ' exactly once.
        RecordOf(records, 0, InvoiceNumber(0))
    End Sub

    <Fact>
    Public Sub BusinessNavigator4WritesAPartnerWithoutTaxNumberAndBulstatWithEmptyFields()
        ' Clears both numbers of the cheese client only. Dispose deletes the partner by code, so
        ' the change does not outlast the test.
        m_Database.ExecuteNonQuery("UPDATE partners SET TaxNo = NULL, Bulstat = NULL WHERE Code = ?", "P" & Number(1))
        Dim export As New ExportToBN_v4(m_Database, False) With {.SalesFileName = OutputFile("PRODAJBI.TXT")}
        export.FillSaleInvoiceData(m_Day, m_Day)
        export.ExportData()

        Dim cheese As String() = RecordOf(ReadRecords(export.SalesFileName, "|"c), 0, InvoiceNumber(1))
        ' Without a tax number, field 3 is empty instead of "BG", and the Bulstat field is empty
        ' too.
        Assert.Equal({InvoiceNumber(1), m_Day.ToString("yyyyMMdd"), "Client " & Number(1), "", ""}, cheese.Take(5))
        ' The amounts do not depend on the partner's numbers.
        AssertAmount(5.04, cheese(7))
    End Sub

    <Fact>
    Public Sub BusinessNavigatorPartnersWritesEachPartner()
        ' No day range is given: this export is not filled and writes its partners on ExportData.
        Dim export As New ExportToBN_partners(m_Database) With {.ExportFileName = OutputFile("KONTRAG.TXT")}
        export.ExportData()

        Dim text As String = File.ReadAllText(export.ExportFileName, Encoding.GetEncoding(1251))
        For offset As Integer = 0 To 1
            ' Splits on CRLF or LF. Exactly one line must name each client.
            Dim line As String = Assert.Single(text.Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries).Where(Function(l) l.Contains("Client " & Number(offset))))
            ' Only presence in the line is checked, not the field order.
            Assert.Contains("BGB" & Number(offset), line)
            Assert.Contains("B" & Number(offset), line)
            Assert.Contains("Ivan " & Number(offset), line)
        Next
    End Sub

    <Fact>
    Public Sub EDKWritesEachInvoiceWithItsAmount()
        ' File goes to the test folder. This is the export by date.
        Dim export As New EDKSoftwareExport(m_Database, False) With {.ExportFileName = OutputFile("EDK.txt")}
        export.FillSaleInvoiceData(m_Day, m_Day)
        export.ExportData()

        ' DocumentType; Number; Date; Bulstat; VAT number; Name; PaymentType; ItemCode; Qtty; Price; Amount
        Dim records As List(Of String()) = ReadRecords(export.ExportFileName, ";"c)
        ' Field 1 holds the bare number without padding.
        Dim bread As String() = RecordOf(records, 1, CStr(Number(0)))
        ' Document type is "1", and field 2 is the date in dd.MM.yyyy.
        Assert.Equal("1", bread(0))
        Assert.Equal(m_Day.ToString("dd.MM.yyyy"), bread(2))
        ' Fields 3 to 6 are Bulstat, VAT number, name and payment type "1".
        Assert.Equal({"B" & Number(0), "BGB" & Number(0), "Client " & Number(0), "1"}, bread.Skip(3).Take(4))
        ' The amount is net: 2 × 1.50 = 3.00 for bread and 4.20 for cheese.
        AssertAmount(3.0, bread(10))
        AssertAmount(4.2, RecordOf(records, 1, CStr(Number(1)))(10))
    End Sub

    <Fact>
    Public Sub EDKWritesTheNetAmountOfInvoicesChosenByNumberWithVATIncluded()
        Dim export As New EDKSoftwareExport(m_Database, True) With {.ExportFileName = OutputFile("EDK.txt")}
        ' Filled by operation number instead of date. The range from key to key covers only the
        ' bread invoice.
        export.FillSaleInvoiceData(Number(0), Number(0))
        export.ExportData()

        ' With VAT in the price, the amount is 2 x (1.50 - 0.30) = 2.40, as the export by date gives.
        AssertAmount(2.4, RecordOf(ReadRecords(export.ExportFileName, ";"c), 1, CStr(Number(0)))(10))
    End Sub

    <Fact>
    Public Sub AjurLWritesEachInvoiceAsATabSeparatedLine()
        ' Tab-separated file in the test folder.
        Dim export As New AjurLExport(m_Database, False) With {.ExportFileName = OutputFile("Ajur-L.txt")}
        export.FillSaleInvoiceData(m_Day, m_Day)
        export.ExportData()

        ' StockReceiptType, StockReceiptNo, StockReceiptDate, InvoiceNo, InvoiceDate, DocumentType, DocTotal, VATTotal, NetAssetTotal, ...
        Dim records As List(Of String()) = ReadRecords(export.ExportFileName, ControlChars.Tab)
        ' Field 3 holds the invoice number.
        Dim bread As String() = RecordOf(records, 3, InvoiceNumber(0))
        ' Receipt type "2", then the same number padded as the receipt number, then the date.
        Assert.Equal({"2", Number(0).ToString("0000000000"), m_Day.ToString("dd.MM.yyyy")}, bread.Take(3))
        ' The invoice date in field 4 is also the day.
        Assert.Equal(m_Day.ToString("dd.MM.yyyy"), bread(4))
        ' DocTotal includes VAT: 3.60, with 0.60 VAT.
        AssertAmount(3.6, bread(6))
        AssertAmount(0.6, bread(7))
        ' The client's name is checked anywhere in the record.
        Assert.Contains("Client " & Number(0), bread)
        AssertAmount(5.04, RecordOf(records, 3, InvoiceNumber(1))(6))
    End Sub

    <Fact>
    Public Sub AjurLSkladWritesEachInvoiceToTheInvoicesFile()
        ' The export reads the payment types the user may use.
        Telbebex.Security.UserSecurity.Security.Database = m_Database
        ' No file name is set. The totals and detail files are written under the application data
        ' path with the names this class exposes.
        Dim export As New AjurLSkladExport(m_Database, False)
        export.FillSaleInvoiceData(m_Day, m_Day)
        export.ExportData()

        ' Records end with ";", fields are separated by "|": InvoiceNo|0|InvoiceDate|TaxDate|Currency|Rate|InvoiceType|...|PartnerCode|PartnerName|...
        Dim totals As List(Of String()) = ReadInvoiceRecords(AjurLSkladExport.RTOTALFILENAME)
        ' Field 0 is the invoice number.
        Dim bread As String() = RecordOf(totals, 0, InvoiceNumber(0))
        ' Fields 2 to 4 are the invoice date, the tax date and currency "BGN".
        Assert.Equal({m_Day.ToString("dd.MM.yyyy"), m_Day.ToString("dd.MM.yyyy"), "BGN"}, bread.Skip(2).Take(3))
        ' Fields 8 and 9 are the partner's code and name.
        Assert.Equal({"P" & Number(0), "Client " & Number(0)}, bread.Skip(8).Take(2))
        ' Contains on the array matches a whole field, so the total must be written as "3.6" with
        ' no trailing zeros.
        Assert.Contains("3.6", bread)
        Assert.Contains("5.04", RecordOf(totals, 0, InvoiceNumber(1)))
        ' The lines: InvoiceNo|...|ObjectCode|ItemCode|...|ItemName|Measure|Qtty|...
        Dim line As String() = RecordOf(ReadInvoiceRecords(AjurLSkladExport.RDETAILFILENAME), 0, InvoiceNumber(1))
        ' Fields 3 and 4 of a detail record are the object code and the item code.
        Assert.Equal({"O" & m_Key, "G" & Number(1)}, line.Skip(3).Take(2))
        ' Fields 9 to 11 are name, measure and quantity "1".
        Assert.Equal({"Cheese", "pcs", "1"}, line.Skip(9).Take(3))
    End Sub

    <Fact>
    Public Sub AjurLSkladWritesTheVATOfACreditNoteAsMinusTheVAT()
        Telbebex.Security.UserSecurity.Security.Database = m_Database
        ' A credit note of its own number for the bread: 2 x 1.50 (VAT 0.30 each) = 3.00 + 0.60 = 3.60.
        Dim acct As Integer = Number(2)
        ' Sign 1 brings the goods back, the opposite of a sale's -1. The credit note uses number
        ' key + 2, 2 pieces, VATIn 0 and 10:00.
        AddBreadRow(TOperType.CreditNote, acct, 2, 1, 0, 10)
        ' The credit note needs a document row of its own type and padded number.
        m_Database.ExecuteNonQuery("INSERT INTO documents (Acct, OperType, InvoiceNumber, InvoiceDate, DocumentType, PaymentType, TaxDate, Place) VALUES (?, ?, ?, ?, ?, ?, ?, ?)",
                                   acct, CInt(TOperType.CreditNote), InvoiceNumber(2), m_Day, 0, 1, m_Day, "Sofia")
        ' Dispose deletes only Sale rows, so these rows are removed in Finally even when an
        ' assertion fails.
        Try
            Dim export As New AjurLSkladExport(m_Database, False)
            ' Filled with the day's credit notes instead of its sales.
            export.FillCreditNoteData(m_Day, m_Day)
            export.ExportData()

            ' ...|CurrencyVATTotal (39th field)|...|SubTotal|VATTotal (45th)|...|SubTotal20VAT|VatAmount20VAT (53rd)|...
            Dim creditNote As String() = RecordOf(ReadInvoiceRecords(AjurLSkladExport.RTOTALFILENAME), 0, InvoiceNumber(2))
            ' Indexes are zero-based, one less than the field positions above. The subtotal is -(2
            ' × 1.50) = -3.00.
            AssertAmount(-3.0, creditNote(43))
            ' Every VAT field carries -(2 × 0.30) = -0.60, including the currency and 20% rate
            ' fields.
            AssertAmount(-0.6, creditNote(44))
            AssertAmount(-0.6, creditNote(38))
            AssertAmount(-0.6, creditNote(52))
        Finally
            m_Database.ExecuteNonQuery("DELETE FROM operations WHERE OperType = ? AND Acct = ?", CInt(TOperType.CreditNote), acct)
            m_Database.ExecuteNonQuery("DELETE FROM documents WHERE OperType = ? AND Acct = ?", CInt(TOperType.CreditNote), acct)
        End Try
    End Sub

    ''' <summary>
    ''' Each record ends in ";" plus a line break, so splitting on that pair drops the terminator
    ''' before the fields are split on "|".
    ''' </summary>
    Private Shared Function ReadInvoiceRecords(ByVal name As String) As List(Of String())
        Return File.ReadAllText(Path.Combine(GetApplicationDataPath(), name), Encoding.GetEncoding(1251)).
            Split({";" & vbCrLf, ";" & vbLf}, StringSplitOptions.RemoveEmptyEntries).Select(Function(record) record.Split("|"c)).ToList()
    End Function

    <Fact>
    Public Sub GenericXMLWritesEachInvoiceAsAnElement()
        ' XML file in the test folder.
        Dim export As New GenericXMLExport(m_Database, False) With {.ExportFileName = OutputFile("WarehouseProExport.xml")}
        export.FillSaleInvoiceData(m_Day, m_Day)
        export.ExportData()

        ' The root element is named Telbebex, with one ExportData element per invoice.
        Dim root As XElement = XDocument.Load(export.ExportFileName).Root
        Assert.Equal("Telbebex", root.Name.LocalName)
        ' Each invoice is found by its InvoiceNo child, which must be unique.
        Dim bread As XElement = Assert.Single(root.Elements("ExportData").Where(Function(e) e.Element("InvoiceNo").Value = InvoiceNumber(0)))
        Assert.Equal(m_Day.ToString("dd.MM.yyyy"), bread.Element("InvoiceDate").Value)
        ' The date is in dd.MM.yyyy and DocumentType is "1".
        Assert.Equal("1", bread.Element("DocumentType").Value)
        ' Total 3.60 and VAT 0.60 come from the operation. PaymentAmount 3.60 comes from the
        ' payments row.
        AssertAmount(3.6, bread.Element("DocTotal").Value)
        AssertAmount(0.6, bread.Element("VATTotal").Value)
        AssertAmount(3.6, bread.Element("PaymentAmount").Value)
        ' PartnerTaxID carries the Bulstat "B n", not the TaxNo.
        Assert.Equal("B" & Number(0), bread.Element("PartnerTaxID").Value)
        Assert.Single(root.Elements("ExportData").Where(Function(e) e.Element("InvoiceNo").Value = InvoiceNumber(1)))
    End Sub

    <Fact>
    Public Sub OneC2WritesTheDaysDocumentsGoodsAndPartners()
        ' Output goes to the test folder as XML.
        Dim export As New ExportTo1C_v2(m_Database, False, True, 1) With {.ExportFileName = OutputFile("whpro.xml")}
        ' Filled over the one day. The assertions find the day's two sales in the file.
        export.FillPurchaseInvoiceData(m_Day, m_Day)
        export.ExportData()

        Dim root As XElement = XDocument.Load(export.ExportFileName).Root
        Dim partnerIDs As New List(Of String)
        For offset As Integer = 0 To 1
            ' Goods, partners and operations are separate sections, found by code.
            Dim item As XElement = Assert.Single(root.Element("Items").Elements("Item").Where(Function(e) e.Element("Code").Value = "G" & Number(offset)))
            Dim partner As XElement = Assert.Single(root.Element("Partners").Elements("Partner").Where(Function(e) e.Element("Code").Value = "P" & Number(offset)))
            Assert.Equal("Client " & Number(offset), partner.Element("Company").Value)
            ' A sale is matched by its bare number.
            Dim sale As XElement = Assert.Single(root.Element("Operations").Elements("Sale").Where(Function(e) e.Element("Number").Value = CStr(Number(offset))))
            ' The date is written in ISO form. The day has no time part, so the time is midnight.
            Assert.Equal(m_Day.ToString("yyyy-MM-ddTHH:mm:ss"), sale.Element("Date").Value)
            ' The sale refers to its partner and good by the ID elements written in their
            ' sections, which links the sections together.
            Assert.Equal(partner.Element("ID").Value, sale.Element("PartnerID").Value)
            Assert.Equal(item.Element("ID").Value, sale.Element("Items").Element("Row").Element("GoodID").Value)
        Next
        ' Prices are written with their VAT; the payment with the name of its type.
        Assert.Equal("1.8", root.Element("Operations").Elements("Sale").First(Function(e) e.Element("Number").Value = CStr(Number(0))).Element("Items").Element("Row").Element("PriceOut").Value)
        ' Payments are searched at any depth. Acct key + 1 is the cheese invoice's payment.
        Dim payment As XElement = Assert.Single(root.Descendants("Payment").Where(Function(e) e.Element("Acct").Value = CStr(Number(1))))
        ' Type is written as "Sale" and the amount is 4.20 + 0.84 = 5.04. Payment type 1 is
        ' written as "Cash", while the bread's PriceOut above is 1.50 + 0.30 = 1.8.
        Assert.Equal({"Sale", "5.04", "Cash"}, {payment.Element("OperType").Value, payment.Element("Qtty").Value, payment.Element("Type").Value})
    End Sub

    <Fact>
    Public Sub OneC2WithVATIncludedSkipsAConsignationAccountingOfTheDay()
        ' A consignation accounting (OperType 42) of the bread on the same day, which the export with VAT included loads.
        Dim acct As Integer = Number(2)
        ' Consignation row for the bread with number key + 2: quantity 1, sign 0, VATIn 0.20, at
        ' 11:00.
        AddBreadRow(TOperType.ReceiveConsignationAccounting, acct, 1, 0, 0.2, 11)
        ' Dispose does not delete this type, so the row is removed in Finally.
        Try
            ' The first True gives the export with VAT included.
            Dim export As New ExportTo1C_v2(m_Database, True, True, 1) With {.ExportFileName = OutputFile("whpro.xml")}
            export.FillPurchaseInvoiceData(m_Day, m_Day)
            export.ExportData()

            ' Operations holds only whole documents, the two sales, and the payments, which follow them inside it.
            Dim operations As XElement = XDocument.Load(export.ExportFileName).Root.Element("Operations")
            ' The exact child sequence is asserted: two sales, then one Payments element, and
            ' nothing written for the consignation row.
            Assert.Equal({"Sale", "Sale", "Payments"}, operations.Elements().Select(Function(e) e.Name.LocalName))
            ' The sales keep their number order, key then key + 1.
            Assert.Equal({CStr(Number(0)), CStr(Number(1))}, operations.Elements("Sale").Select(Function(e) e.Element("Number").Value))
        Finally
            ' Only the added consignation row is deleted. The sales stay for Dispose.
            m_Database.ExecuteNonQuery("DELETE FROM operations WHERE OperType = ? AND Acct = ?", CInt(TOperType.ReceiveConsignationAccounting), acct)
        End Try
    End Sub

End Class
