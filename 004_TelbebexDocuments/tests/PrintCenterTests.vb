Imports System.IO
Imports System.Xml.Linq
Imports Telbebex.Common.CommonModule
Imports Telbebex.Setup
Imports Xunit

''' <summary>
''' Each test points CRYSTAL_REPORTS_OUTPUT and XDG_CONFIG_HOME at fresh folders and inspects the
''' XML records and settings files written there. These are process-wide environment variables, so
''' they must be set before a PrintCenter is created.
''' </summary>
Public Class PrintCenterTests

    ''' <summary>The records the report engine stand-in wrote for printed documents, oldest first.</summary>
    Private Shared Function Printed(ByVal folder As String) As List(Of XElement)
        ' All matching files sit in one folder, so ordering by the full path orders by file name.
        Return Directory.GetFiles(folder, "*-print-*.xml").OrderBy(Function(f) f).Select(Function(f) XElement.Load(f)).ToList()
    End Function

    Private Shared Function IsOriginal(ByVal record As XElement) As String
        ' Single() throws if the record's Data holds no IsOriginal element or more than one. The
        ' text is "1" for an original and "0" for a copy.
        Return record.Element("Data").Descendants("IsOriginal").Single().Value
    End Function

    <Fact>
    Public Sub Print_PrintsTheDocumentsSetUpForTheKeyAndTheActiveUser()
        Dim output As String = NewFolder()
        ' Print records land in this folder, and Printed() reads them back from it.
        Environment.SetEnvironmentVariable("CRYSTAL_REPORTS_OUTPUT", output)
        ' A fresh settings folder means no print-center settings from another test or from the
        ' user are read.
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", NewFolder())
        ' User 7 decides the filter: the document for user 8 is left out, and user 7's own
        ' document has Action -1, so it is not printed.
        Dim config As New Configuration() With {.Country = TCountry.Bulgaria, .ActiveUserID = 7}

        Dim source As New DataSet()
        source.Tables.Add("OperationHeader").Columns.Add("InvoiceNo")
        ' The one header value is checked again in the printed record's data.
        source.Tables("OperationHeader").Rows.Add("0000000042")

        ' Entry 19 is "Invoice", entry 2 "Sale" (EntryPoints.xml). For the invoice: a document for all
        ' users, one for another user and one of this user's that is not to be printed.
        Dim setup As New XElement("PrintCenter",
            Document(19, "InvoiceClassic.rpt", 0, 0, "Invoices", 2),
            Document(19, "DebitCreditNoteClassic.rpt", 0, 8, "Invoices", 1),
            Document(19, "OfferClassic.rpt", -1, 7, "Invoices", 1),
            Document(2, "SaleClassic.rpt", 0, 0, "Receipts", 1),
            New XElement("Properties", New XElement("Version", Telbebex.Documents.Conversion.AssemblyVersion())))

        ' CloseMessages fills this list with the text of any message box, so an error report shows
        ' up as a failed Assert.Empty instead of a hang.
        Dim shown As New List(Of String)
        Using CloseMessages(shown)
            ' This first instance is used only to learn where its settings file lives. The
            ' prepared setup is written there before the second instance reads it.
            Using first As New Telbebex.Documents.PrintCenter(source, Nothing, config)
                setup.Save(first.ConfigFileName)
            End Using

            Using printCenter As New Telbebex.Documents.PrintCenter(source, Nothing, config)
                ' With PrintAndSendEmail.None, one record is still expected below.
                printCenter.Print("Invoice", PrintAndSendEmail.None)
            End Using

            Dim records As List(Of XElement) = Printed(output)
            Assert.Empty(shown)
            Dim record As XElement = Assert.Single(records)
            ' The FilePath "InvoiceClassic.rpt" from the settings is resolved under the
            ' application's Documents folder.
            Assert.Equal(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Documents", "InvoiceClassic.rpt"), record.@File)
            Assert.Equal("Invoices", record.@Printer)
            ' Two copies arrive as one record with Copies "2", not as two records.
            Assert.Equal("2", record.@Copies)
            Assert.Equal("0000000042", record.Element("Data").Descendants("InvoiceNo").Single().Value)
            Assert.Equal("1", IsOriginal(record))

            ' An original and a copy: the copy is marked for the layout.
            Using printCenter As New Telbebex.Documents.PrintCenter(source, Nothing, config)
                ' The copy mode must be set before Print to take effect in this run.
                printCenter.DocumentCopies = Telbebex.Documents.PrintCenter.TDocumentCopies.OriginalAndCopy
                printCenter.Print("Invoice", PrintAndSendEmail.Print)
            End Using
            records = Printed(output)
            ' One record from the first run plus an original and a copy from this one make 3.
            Assert.Equal(3, records.Count)
            ' records(1) and records(2) are the two records of this run, in file-name order.
            Assert.Equal("1", IsOriginal(records(1)))
            Assert.Equal("0", IsOriginal(records(2)))
            Assert.Empty(shown)
        End Using
    End Sub

    <Fact>
    Public Sub FirstLoad_APrinterListedTwiceInTheOldSettings_EndsWithThatPrinterForTheSale()
        ' Nothing is printed here, so only a settings folder is needed.
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", NewFolder())
        ' Entry 2 "Sale" takes node 2 of the old print settings, where the same printer is listed twice.
        Dim config As New Configuration() With {.Country = TCountry.Bulgaria, .ActiveUserID = 7,
                                                .PrintController = "<2><Receipts>2</Receipts><Receipts>2</Receipts></2>"}
        Dim configFile As String = Nothing

        ' The first load runs on a worker thread so that a load which never returns fails the
        ' 30-second wait instead of blocking the test run. configFile is written inside the lambda
        ' and read only after Wait succeeds.
        Dim firstLoad As Threading.Tasks.Task = Threading.Tasks.Task.Run(Sub()
                                                                               Using printCenter As New Telbebex.Documents.PrintCenter(New DataSet(), Nothing, config)
                                                                                   configFile = printCenter.ConfigFileName
                                                                               End Using
                                                                           End Sub)

        Assert.True(firstLoad.Wait(TimeSpan.FromSeconds(30)), "The first load did not end.")
        ' First throws if the settings hold no Document with EntryID 2.
        Dim sale As XElement = XElement.Load(configFile).Elements("Document").First(Function(d) d.Element("EntryID").Value = "2")
        ' NotEmpty rules out passing over an empty list. All then requires every Printer entry of
        ' the sale to be Receipts with 2 copies, however many entries there are.
        Assert.NotEmpty(sale.Elements("Printer"))
        Assert.All(sale.Elements("Printer"), Sub(printer)
                                                 Assert.Equal("Receipts", printer.Element("Path").Value)
                                                 Assert.Equal("2", printer.Element("Copies").Value)
                                             End Sub)
    End Sub

    <Fact>
    Public Sub UserReportPrint_FilterDialogCancelled_RunsNoQueryAndPrintsNothing()
        Dim output As String = NewFolder()
        Environment.SetEnvironmentVariable("CRYSTAL_REPORTS_OUTPUT", output)
        ' The definition file goes in a folder of its own, with the .rpt layout under the same
        ' base name beside it.
        Dim definition As String = Path.Combine(NewFolder(), "Sales.xml")
        Dim report As New DataSet("UserReport")
        report.Tables.Add("Report").Columns.Add("Caption")
        report.Tables("Report").Columns.Add("SQL")
        ' The definition has a caption and SQL but no Filter table, so the filter dialog has no
        ' rows to ask for.
        report.Tables("Report").Rows.Add("Sales", "SELECT 1 AS Total")
        report.WriteXml(definition)
        ' The .rpt only has to exist here; it is written empty.
        File.WriteAllText(Path.ChangeExtension(definition, "rpt"), String.Empty)

        ' The user closes the filter dialog without OK.
        Dim shown As New List(Of String)
        ' Both timers are WinForms timers. They tick while the modal filter dialog pumps messages:
        ' cancel closes that dialog after about 50 ms, and messages collects any message box.
        Using messages As Windows.Forms.Timer = CloseMessages(shown), cancel As New Windows.Forms.Timer() With {.Interval = 50, .Enabled = True}, db As Telbebex.Data.Database = OpenDatabase()
            AddHandler cancel.Tick, Sub()
                                        ' ToList copies the open forms first, so closing one does
                                        ' not change the collection being walked.
                                        For Each dialog As Windows.Forms.Form In Windows.Forms.Application.OpenForms.OfType(Of Telbebex.Reports.UsersReports.UsersReportsFilterForm)().ToList()
                                            ' Only a visible dialog is closed, so the timer does
                                            ' not act before the dialog is shown.
                                            If dialog.Visible Then dialog.Close()
                                        Next
                                    End Sub
            Dim document As New Telbebex.Documents.UserReportsDocument(definition, New Configuration(), db)
            ' Print returns once the dialog is closed without OK. No query should run and nothing
            ' should be printed.
            document.Print("Reports", 1)
        End Using

        ' An empty list means no error report or other message box was shown.
        Assert.Empty(shown)
        ' An empty output folder shows that nothing reached the printer path.
        Assert.Empty(Printed(output))
    End Sub

    Private Shared Function Document(ByVal entryID As Integer, ByVal filePath As String, ByVal action As Integer, ByVal userID As Integer,
                                     ByVal printer As String, ByVal copies As Integer) As XElement
        ' Type is always 0 here. Each document gets exactly one Printer element with its path and
        ' copies.
        Return New XElement("Document",
                            New XElement("EntryID", entryID), New XElement("FilePath", filePath), New XElement("Type", 0),
                            New XElement("Action", action), New XElement("UserID", userID),
                            New XElement("Printer", New XElement("Path", printer), New XElement("Copies", copies)))
    End Function

End Class
