' Implements a cash-register window that drives a fiscal printer through FiscalPrinterController
' and records what it does both in the tbState log and in the database. Buttons and keyboard
' shortcuts in tbSum start X and Z reports, electronic-journal reports over a date range, a
' reprint of the last receipt, and cash pay-in or pay-out of the sum typed in tbSum. Most
' operations print first and then append a text block through UpdateTextBox, built from the
' receipt field's total and the numbers held by printManager. X and Z reports and pay-ins or
' pay-outs then insert an ecrreceipts row, with an optional cashbook row for pay-ins and pay-outs.
' Database failures go to CommonModule.WriteError, and most of them also raise a localized
' warning. Closing only hides the form until IsClosing is set to True.
Imports Telbebex.Data
Imports Telbebex.Common
Imports Telbebex.Resources
Imports Telbebex.WarehousePro

''' <summary>
''' This class responds for the cash register.
''' </summary>
Partial Public Class DeviceManagerForm
    Inherits Telbebex.Controls.MIForm

#Region "Members"

    ''' <summary>
    ''' Object for controlling Devices.
    ''' </summary>
    Private printManager As DeviceManagerSettings.PrintersDeviceManager
    ''' <summary>
    ''' All printer work goes through this controller: the connection check, the serial number,
    ''' report printing and cash pay-in or pay-out. printManager only supplies the ECRID, ReceiptID
    ''' and ReceiptDate shown in the log.
    ''' </summary>
    Private printController As FiscalPrinterController
    ''' <summary>
    ''' Set through IsClosing. While it is False, FormClosing cancels every close and hides the
    ''' form, so the same instance can be shown again.
    ''' </summary>
    Private m_IsClosing As Boolean

    ''' <summary>
    ''' Used for every insert in this class and for loading the objects list.
    ''' </summary>
    Private m_Database As Database
    Private m_Config As Setup.Configuration
    ''' <summary>
    ''' Created empty in the constructor. Its Total is what the X, Z and journal-report log entries
    ''' show.
    ''' </summary>
    Private receipt As WarehousePro.ReceiptResult

    ''' <summary>
    ''' The owner must set this to True before calling Close if the form is really to close.
    ''' Otherwise Escape, the close box and Close() all just hide it.
    ''' </summary>
    Public Property IsClosing() As Boolean
        Get
            Return m_IsClosing
        End Get
        Set(ByVal value As Boolean)
            m_IsClosing = value
        End Set
    End Property
#End Region

#Region "Constructors and Form Events"
    ''' <summary>
    ''' InitializeComponent must run before ApplyResources, because the localized texts are applied
    ''' to controls that it creates.
    ''' </summary>
    Public Sub New(ByVal dbApp As Database, ByVal currentConfig As Setup.Configuration)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        m_Database = dbApp
        m_Config = currentConfig

        Dictionary.ApplyResources(Me)

        ' The country from the configuration is mapped to a device-manager country ID, and the
        ' printer manager is built for that country.
        printManager = New DeviceManagerSettings.PrintersDeviceManager(CommonModule.GetDeviceManagerCountryID(currentConfig.Country))
        printController = New FiscalPrinterController(m_Database, m_Config)
        receipt = New WarehousePro.ReceiptResult
    End Sub

    ''' <summary>
    ''' Cancelling the event keeps the form and its state alive. The tbState log, the tbSum value
    ''' and the chosen object all survive between showings.
    ''' </summary>
    Private Sub DeviceManagerForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Not m_IsClosing Then
            e.Cancel = True
            Me.Hide()
        End If
    End Sub

    ''' <summary>
    ''' Focusing tbSum and selecting all of its text lets the user type an amount straight away,
    ''' replacing the previous one.
    ''' </summary>
    Private Sub DeviceManagerForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        tbSum.Focus()
        tbSum.SelectAll()
    End Sub

    ''' <summary>
    ''' Escape goes through Close, so it is also subject to the hide-instead-of-close rule in
    ''' FormClosing.
    ''' </summary>
    Private Sub DeviceManagerForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyData = Keys.Escape Then Me.Close()
    End Sub

#End Region

#Region "Cash register actions"

    ''' <summary>
    ''' The order is: check the connection, read the serial number, print the Z report, log it, then
    ''' store a ecrreceipts row. A missing printer stops everything before anything is printed or
    ''' stored.
    ''' </summary>
    Private Sub btnZReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnZReport.Click
        If Not printController.IsConnected Then
            Telbebex.Controls.MIMessageBox.Show(Dictionary.GetResource("strNoECRConnection"), Dictionary.GetResource("strWarning"), Telbebex.Controls.MIMessageBox.MIMessageBoxButtons.OK, Telbebex.Controls.MIMessageBox.MIMessageBoxIcon.EXCLAMATION)
            Return
        End If

        Dim cmdText As String
        Dim fpSerialNumber As String = printController.GetFPSerialNumber()
        ' The serial number is stored as ECRID, so a Nothing value becomes an empty string before
        ' the insert.
        If fpSerialNumber Is Nothing Then fpSerialNumber = String.Empty

        ' Empty from and to strings are passed because the X and Z reports take no range.
        PrintXZReports(DeviceManagerSettings.CommonEnums.TReports.Z_Report, String.Empty, String.Empty)
        PrintReport(DeviceManagerSettings.CommonEnums.TReports.Z_Report, DeviceManagerSettings.CommonEnums.ReceiptTypes.Z_Report)

        ' The row carries zeros for the operation, account, receipt ID and total. Only the date,
        ' the receipt type, the printer serial and the user identify it. The server supplies
        ' UserRealTime through GETDATE().
        cmdText = "INSERT INTO ecrreceipts (OperType, Acct, ReceiptID, ReceiptDate, ReceiptType, ECRID, [Description], [Total], UserID, UserRealTime) VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, GETDATE())"
        Try
            m_Database.ExecuteNonQuery(cmdText, _
                                       0, _
                                       0, _
                                       0, _
                                       Now.ToString("yyyy-MM-dd"), _
                                       CInt(DeviceManagerSettings.CommonEnums.ReceiptTypes.Z_Report), _
                                       fpSerialNumber, _
                                       "", _
                                       0, _
                                       m_Config.ActiveUserID)
        Catch db_con_ex As DatabaseConnectionException
            CommonModule.WriteError(db_con_ex, "btnZReport_Click")
            Telbebex.Controls.MIMessageBox.Show(Dictionary.GetResource("strNoConnection"), Dictionary.GetResource("strWarning"), Telbebex.Controls.MIMessageBox.MIMessageBoxButtons.OK, Telbebex.Controls.MIMessageBox.MIMessageBoxIcon.WARNING)
        Catch db_ch_ex As DatabaseWrongLanguageException
            CommonModule.WriteError(db_ch_ex, "btnZReport_Click")
            Telbebex.Controls.MIMessageBox.Show(Dictionary.GetResource("strWrongServerLocalization"), Dictionary.GetResource("strWarning"), Telbebex.Controls.MIMessageBox.MIMessageBoxButtons.OK, Telbebex.Controls.MIMessageBox.MIMessageBoxIcon.WARNING)
        Catch db_ns_ex As DatabaseNoSpaceException
            CommonModule.WriteError(db_ns_ex, "btnZReport_Click")
            Telbebex.Controls.MIMessageBox.Show(Dictionary.GetResource("strDatabaseSpaceIsFull"), Dictionary.GetResource("strWarning"), Telbebex.Controls.MIMessageBox.MIMessageBoxButtons.OK, Telbebex.Controls.MIMessageBox.MIMessageBoxIcon.WARNING)
        Catch db_corr_ex As DatabaseCorruptedException
            CommonModule.WriteError(db_corr_ex, "btnZReport_Click")
            Telbebex.Controls.MIMessageBox.Show(Dictionary.GetResource("strDatabaseIsCorrupted"), Dictionary.GetResource("strWarning"), Telbebex.Controls.MIMessageBox.MIMessageBoxButtons.OK, Telbebex.Controls.MIMessageBox.MIMessageBoxIcon.WARNING)
        Catch repl_ex As ReplicationIdentityRangeException
            CommonModule.WriteError(repl_ex, "btnZReport_Click")
            Telbebex.Controls.MIMessageBox.Show(Dictionary.GetResource("strReplicationIdentityRangeException"), Dictionary.GetResource("strWarning"), Telbebex.Controls.MIMessageBox.MIMessageBoxButtons.OK, Telbebex.Controls.MIMessageBox.MIMessageBoxIcon.WARNING)
        Catch trigg_ex As DatabaseTriggerMessageException
            CommonModule.WriteError(trigg_ex, "btnZReport_Click")
            Telbebex.Controls.MIMessageBox.Show(trigg_ex.Message, Dictionary.GetResource("strWarning"), Telbebex.Controls.MIMessageBox.MIMessageBoxButtons.OK, Telbebex.Controls.MIMessageBox.MIMessageBoxIcon.WARNING)
        Catch ex As Exception
            ' Exceptions of other types are only written to the error log, with no message to the
            ' user. The report has already been printed at this point, so a failed insert leaves a
            ' printed report with no row.
            CommonModule.WriteError(ex, "btnZReport_Click")
        End Try
    End Sub

    ''' <summary>
    ''' This follows the same steps as btnZReport_Click, but prints and stores an X report instead.
    ''' </summary>
    Private Sub btnXReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnXReport.Click
        If Not printController.IsConnected Then
            Telbebex.Controls.MIMessageBox.Show(Dictionary.GetResource("strNoECRConnection"), Dictionary.GetResource("strWarning"), Telbebex.Controls.MIMessageBox.MIMessageBoxButtons.OK, Telbebex.Controls.MIMessageBox.MIMessageBoxIcon.EXCLAMATION)
            Return
        End If

        Dim cmdText As String
        Dim fpSerialNumber As String = printController.GetFPSerialNumber()
        If fpSerialNumber Is Nothing Then fpSerialNumber = String.Empty

        PrintXZReports(DeviceManagerSettings.CommonEnums.TReports.X_Report, String.Empty, String.Empty)
        PrintReport(DeviceManagerSettings.CommonEnums.TReports.X_Report, DeviceManagerSettings.CommonEnums.ReceiptTypes.X_Report)

        cmdText = "INSERT INTO ecrreceipts (OperType, Acct, ReceiptID, ReceiptDate, ReceiptType, ECRID, [Description], [Total], UserID, UserRealTime) VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, GETDATE())"
        Try
            m_Database.ExecuteNonQuery(cmdText, _
                                       0, _
                                       0, _
                                       0, _
                                       Now.ToString("yyyy-MM-dd"), _
                                       CInt(DeviceManagerSettings.CommonEnums.ReceiptTypes.X_Report), _
                                       fpSerialNumber, _
                                       "", _
                                       0, _
                                       m_Config.ActiveUserID)
        Catch db_con_ex As DatabaseConnectionException
            CommonModule.WriteError(db_con_ex, "btnXReport_Click")
            Telbebex.Controls.MIMessageBox.Show(Dictionary.GetResource("strNoConnection"), Dictionary.GetResource("strWarning"), Telbebex.Controls.MIMessageBox.MIMessageBoxButtons.OK, Telbebex.Controls.MIMessageBox.MIMessageBoxIcon.WARNING)
        Catch db_ch_ex As DatabaseWrongLanguageException
            CommonModule.WriteError(db_ch_ex, "btnXReport_Click")
            Telbebex.Controls.MIMessageBox.Show(Dictionary.GetResource("strWrongServerLocalization"), Dictionary.GetResource("strWarning"), Telbebex.Controls.MIMessageBox.MIMessageBoxButtons.OK, Telbebex.Controls.MIMessageBox.MIMessageBoxIcon.WARNING)
        Catch db_ns_ex As DatabaseNoSpaceException
            CommonModule.WriteError(db_ns_ex, "btnXReport_Click")
            Telbebex.Controls.MIMessageBox.Show(Dictionary.GetResource("strDatabaseSpaceIsFull"), Dictionary.GetResource("strWarning"), Telbebex.Controls.MIMessageBox.MIMessageBoxButtons.OK, Telbebex.Controls.MIMessageBox.MIMessageBoxIcon.WARNING)
        Catch db_corr_ex As DatabaseCorruptedException
            CommonModule.WriteError(db_corr_ex, "btnXReport_Click")
            Telbebex.Controls.MIMessageBox.Show(Dictionary.GetResource("strDatabaseIsCorrupted"), Dictionary.GetResource("strWarning"), Telbebex.Controls.MIMessageBox.MIMessageBoxButtons.OK, Telbebex.Controls.MIMessageBox.MIMessageBoxIcon.WARNING)
        Catch repl_ex As ReplicationIdentityRangeException
            CommonModule.WriteError(repl_ex, "btnXReport_Click")
            Telbebex.Controls.MIMessageBox.Show(Dictionary.GetResource("strReplicationIdentityRangeException"), Dictionary.GetResource("strWarning"), Telbebex.Controls.MIMessageBox.MIMessageBoxButtons.OK, Telbebex.Controls.MIMessageBox.MIMessageBoxIcon.WARNING)
        Catch trigg_ex As DatabaseTriggerMessageException
            CommonModule.WriteError(trigg_ex, "btnXReport_Click")
            Telbebex.Controls.MIMessageBox.Show(trigg_ex.Message, Dictionary.GetResource("strWarning"), Telbebex.Controls.MIMessageBox.MIMessageBoxButtons.OK, Telbebex.Controls.MIMessageBox.MIMessageBoxIcon.WARNING)
        Catch ex As Exception
            CommonModule.WriteError(ex, "btnXReport_Click")
        End Try
    End Sub

    ''' <summary>
    ''' A text that is empty or made only of dots becomes "0". Any value that parses is rewritten
    ''' with two decimals, so "12.5" becomes "12.50". Both steps use the current culture's number
    ''' format.
    ''' </summary>
    Private Sub tbSum_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles tbSum.Validating
        If tbSum.Text.Trim("."c).Equals(String.Empty) Then tbSum.Text = "0"
        Dim parsedSum As Double
        ' Text that does not parse is left as it is. PayIn and PayOut then reject it through
        ' IsNumeric.
        If Double.TryParse(tbSum.Text, parsedSum) Then
            tbSum.Text = Convert.ToDouble(tbSum.Text).ToString("0.00")
        End If
    End Sub

    ''' <summary>
    ''' Filters typing in tbSum so that only digits and a single decimal point get in. Setting
    ''' e.Handled drops the key.
    ''' </summary>
    Private Sub tbSum_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbSum.KeyPress
        ' Character 8 is Backspace, which always gets through.
        If Asc(e.KeyChar) <> 8 Then
            ' And binds tighter than Or here. A key is rejected if it is a non-digit other than
            ' ".". A "." is also rejected when the text already has one that is not inside the
            ' selection, since typing replaces the selection. For example, typing "." into "12.5"
            ' with nothing selected is rejected, but it is accepted when "2.5" is selected.
            If (Asc(e.KeyChar) < 48 Or Asc(e.KeyChar) > 57) And Not (e.KeyChar = ".") Or (e.KeyChar = ".") And (Me.CountCharacter(TryCast(sender, Telbebex.Controls.MITextBox).Text, "."c) > 0 And Me.CountCharacter(TryCast(sender, Telbebex.Controls.MITextBox).SelectedText, "."c) = 0) Then
                e.Handled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' tbSum is disabled while PayOut runs so that the amount cannot change between printing and
    ''' storing it.
    ''' </summary>
    Private Sub btnPayOut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPayOut.Click
        If Not printController.IsConnected Then
            Telbebex.Controls.MIMessageBox.Show(Dictionary.GetResource("strNoECRConnection"), Dictionary.GetResource("strWarning"), Telbebex.Controls.MIMessageBox.MIMessageBoxButtons.OK, Telbebex.Controls.MIMessageBox.MIMessageBoxIcon.EXCLAMATION)
            Return
        End If

        Dim fpSerialNumber As String = printController.GetFPSerialNumber()
        tbSum.Enabled = False
        PayOut()
        tbSum.Enabled = True
    End Sub

    Private Sub btnPayIn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPayIn.Click
        If Not printController.IsConnected Then
            Telbebex.Controls.MIMessageBox.Show(Dictionary.GetResource("strNoECRConnection"), Dictionary.GetResource("strWarning"), Telbebex.Controls.MIMessageBox.MIMessageBoxButtons.OK, Telbebex.Controls.MIMessageBox.MIMessageBoxIcon.EXCLAMATION)
            Return
        End If

        Dim fpSerialNumber As String = printController.GetFPSerialNumber()
        tbSum.Enabled = False
        PayIn()
        tbSum.Enabled = True
    End Sub

    ''' <summary>
    ''' Clears only the on-screen log. Nothing stored in the database is affected.
    ''' </summary>
    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        tbState.Text = String.Empty
    End Sub

    ''' <summary>
    ''' Prints the journal report picked in cmbReportType for the range in tbDateFrom and tbDateTo,
    ''' then logs it. No database row is written for this report.
    ''' </summary>
    Private Sub btnPrintReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        If Not printController.IsConnected Then
            Telbebex.Controls.MIMessageBox.Show(Dictionary.GetResource("strNoECRConnection"), Dictionary.GetResource("strWarning"), Telbebex.Controls.MIMessageBox.MIMessageBoxButtons.OK, Telbebex.Controls.MIMessageBox.MIMessageBoxIcon.EXCLAMATION)
            Return
        End If

        Dim fpSerialNumber As String = printController.GetFPSerialNumber()

        ' Each date box shows a dd.MM.yyyy Text, while its Tag holds the short-date string that is
        ' actually parsed below. An invalid or empty Text resets both to today, so the Tags can be
        ' converted.
        If Not IsDate(tbDateFrom.Text) Then
            tbDateFrom.Text = Now.ToString("dd.MM.yyyy")
            tbDateFrom.Tag = Now.ToShortDateString()
        End If
        If Not IsDate(tbDateTo.Text) Then
            tbDateTo.Text = Now.ToString("dd.MM.yyyy")
            tbDateTo.Tag = Now.ToShortDateString()
        End If

        ' Typing into the date boxes is blocked, so the Tags are only set by the calendar, cleared
        ' by Delete, or filled by the reset above.
        Dim dateFrom As Date = CDate(tbDateFrom.Tag)
        Dim dateTo As Date = CDate(tbDateTo.Tag)
        Dim total As Double = 0.0R
        Dim error_message As String = String.Empty

        ' The indexes follow the order in which DeviceManagerForm_Load adds the items. With no
        ' selection (-1) nothing is printed, but a line with a zero total is still logged.
        Select Case cmbReportType.SelectedIndex
            Case 0 'Кратък отчет по дата
                PrintXZReports(DeviceManagerSettings.CommonEnums.TReports.EJ_ReportByDateShort, dateFrom.ToString, dateTo.ToString)
                total = receipt.Total
            Case 1 'Дълъг отчет по дата
                PrintXZReports(DeviceManagerSettings.CommonEnums.TReports.EJ_ReportByDateFull, dateFrom.ToString, dateTo.ToString)
                total = receipt.Total
            Case 2 'Кратък отчет по номер на bon
                PrintXZReports(DeviceManagerSettings.CommonEnums.TReports.EJ_ReportByNumShort, dateFrom.ToString, dateTo.ToString)
                total = receipt.Total
            Case 3 'Дълъг отчет по номер на bon
                PrintXZReports(DeviceManagerSettings.CommonEnums.TReports.EJ_ReportByNumLong, dateFrom.ToString, dateTo.ToString)
                total = receipt.Total
        End Select

        ' Passing a description skips the lookup by report type in UpdateTextBox. The line reads,
        ' for example, "<report name>: 01.03.2024 - 05.03.2024".
        UpdateTextBox(New WarehousePro.ReceiptResult With {.Total = total, .ReceiptType = DeviceManagerSettings.CommonEnums.ReceiptTypes.PrintReport, .ECRID = printManager.ECRID, .ReceiptID = printManager.ReceiptID.ToString(), .ReceiptDate = printManager.ReceiptDate}, cmbReportType.Text & ": " & tbDateFrom.Text & " - " & tbDateTo.Text)
    End Sub

    ''' <summary>
    ''' Asks the printer for a duplicate of the last receipt. Nothing is logged or stored for it.
    ''' </summary>
    Private Sub btnPrintAgain_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrintAgain.Click
        If Not printController.IsConnected Then
            Telbebex.Controls.MIMessageBox.Show(Dictionary.GetResource("strNoECRConnection"), Dictionary.GetResource("strWarning"), Telbebex.Controls.MIMessageBox.MIMessageBoxButtons.OK, Telbebex.Controls.MIMessageBox.MIMessageBoxIcon.EXCLAMATION)
            Return
        End If

        Dim fpSerialNumber = printController.GetFPSerialNumber()
        PrintXZReports(DeviceManagerSettings.CommonEnums.TReports.LastReceiptDuplicate, String.Empty, String.Empty)
    End Sub

    Private Sub tbSum_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbSum.KeyUp
        If e.Control Then
            If e.KeyCode = Keys.I Then
                PayIn()
            ElseIf e.KeyCode = Keys.Enter Or e.KeyCode = Keys.O Then
                PayOut()
            ElseIf e.KeyCode = Keys.X Then
                ' Ctrl+X calls the two print steps directly, so it goes without the connection
                ' check and the ecrreceipts row of btnXReport_Click.
                PrintXZReports(DeviceManagerSettings.CommonEnums.TReports.X_Report, String.Empty, String.Empty)
                PrintReport(DeviceManagerSettings.CommonEnums.TReports.X_Report, DeviceManagerSettings.CommonEnums.ReceiptTypes.X_Report)
            ElseIf e.KeyCode = Keys.Z Then
                ' Ctrl+Z goes through the button handler, so it gets that handler's connection
                ' check and database row.
                btnZReport_Click(btnZReport, System.EventArgs.Empty)
            End If
        ElseIf e.KeyCode = Keys.Enter Then
            ' Validating has not necessarily run at this point, so PayIn sees the text exactly as
            ' it was typed.
            PayIn()
        End If
    End Sub

    ''' <summary>
    ''' The four items must be added in this order, because btnPrintReport_Click maps each index to
    ''' a report type.
    ''' </summary>
    Private Sub DeviceManagerForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        With cmbReportType.Items
            .Clear()
            .Add(Dictionary.GetResource("btnReportbyDateShort"))
            .Add(Dictionary.GetResource("btnReportbyDateFull"))
            .Add(Dictionary.GetResource("btnReportbyNumberShort"))
            .Add(Dictionary.GetResource("btnReportbyNumberFull"))
        End With

        cmbReportType.SelectedIndex = 0

        ' The objects list is loaded on Load rather than in the constructor, after the form's
        ' controls and resources are ready.
        LoadObjectsList()
    End Sub

#End Region

#Region "Private methods"
    ''' <summary>
    ''' Binds cmbObject to the non-deleted objects. If the configuration fixes an object, that
    ''' object is selected and the box is locked.
    ''' </summary>
    Private Sub LoadObjectsList()
        Dim dtObjectsList As DataTable = CreateAndFillObjectsTable()

        cmbObject.DisplayMember = "Name"
        cmbObject.ValueMember = "ID"
        cmbObject.DataSource = dtObjectsList

        ' The configured object ID decides whether the choice is fixed. A value of 0 or less means
        ' no object is fixed.
        Dim objectID As Integer = m_Config.GetObjectID(m_Database, True)

        If objectID > 0 Then
            cmbObject.SelectedValue = objectID
            cmbObject.Enabled = False
        End If

        ' The ID is kept in Tag for cbSaveToCashBook_CheckedChanged, which re-enables the box only
        ' when no object is fixed.
        cmbObject.Tag = objectID
    End Sub

    ''' <summary>
    ''' Copies the reader's rows into a detached DataTable, so the reader can be closed before the
    ''' combo box binds to the data.
    ''' </summary>
    Private Function CreateAndFillObjectsTable() As DataTable
        Dim dtObjectsList As New DataTable("Objects")

        dtObjectsList.Columns.Add("ID", GetType(Integer))
        dtObjectsList.Columns.Add("Name", GetType(String))

        ' Ordering by IsVeryUsed and then by Name sets the order in which objects appear in
        ' cmbObject.
        Dim cmdText As String = "SELECT ID, Name FROM objects WHERE [Deleted] = 0 ORDER BY IsVeryUsed, Name"
        Dim reader As IDataReader = m_Database.ExecuteReader(cmdText)

        Do While reader.Read()
            Dim row As DataRow = dtObjectsList.NewRow()
            row("ID") = reader("ID")
            row("Name") = reader("Name")

            dtObjectsList.Rows.Add(row)
        Loop

        reader.Close()
        reader.Dispose()

        Return dtObjectsList
    End Function

    ''' <summary>
    ''' Counts how often ch occurs in value with a linear scan. For example, CountCharacter("1.2.",
    ''' "."c) returns 2, and an empty string gives 0.
    ''' </summary>
    Private Function CountCharacter(ByVal value As String, ByVal ch As Char) As Integer
        Dim cnt As Integer = 0
        For Each c As Char In value
            If c = ch Then cnt += 1
        Next
        Return cnt
    End Function

    ''' <summary>
    ''' Logs a report from the receipt field's Total and printManager's current ECRID, ReceiptID and
    ''' ReceiptDate. With no description passed, UpdateTextBox labels the entry by receiptType.
    ''' </summary>
    Private Sub PrintReport(ByVal reportType As DeviceManagerSettings.CommonEnums.TReports, ByVal receiptType As DeviceManagerSettings.CommonEnums.ReceiptTypes)
        Dim total As Double = receipt.Total
        UpdateTextBox(New WarehousePro.ReceiptResult With {.Total = total, .ReceiptType = receiptType, .ECRID = printManager.ECRID, .ReceiptID = printManager.ReceiptID.ToString(), .ReceiptDate = printManager.ReceiptDate})
    End Sub

    ''' <summary>
    ''' This wrapper is the single point where reports reach the printer. Empty range strings are
    ''' used for reports that take no range.
    ''' </summary>
    Private Sub PrintXZReports(ByVal reportType As DeviceManagerSettings.CommonEnums.TReports, ByVal from As String, ByVal [to] As String)
        printController.PrintReport(reportType, from, [to])
    End Sub

    ''' <summary>
    ''' Appends one timestamped block to tbState: either a receipt summary or, when result.Error is
    ''' set, an error block.
    ''' </summary>
    Private Sub UpdateTextBox(ByVal result As WarehousePro.ReceiptResult, Optional ByVal description As String = "")
        Dim state As String
        Dim formatError As String = " ---------- {0}  ---------- " & vbCrLf & " Error: {1} " & vbCrLf & " " & vbCrLf
        Dim formatMessage As String = " ---------- {0}  ----------" & vbCrLf & " Receipt Type: {1} " & vbCrLf & " Receipt No:   {2} " & vbCrLf & " ECR No:       {3} " & vbCrLf & " Receipt Date: {4} " & vbCrLf & " Total:        {5} " & vbCrLf & " " & vbCrLf
        ' A description passed in by the caller wins. Otherwise the label comes from the receipt
        ' type, and for PrintReport from ExtendedReportType. Unmatched types leave it empty.
        If String.IsNullOrEmpty(result.Error) Then
            If String.IsNullOrEmpty(description) Then
                Select Case result.ReceiptType
                    Case DeviceManagerSettings.CommonEnums.ReceiptTypes.Z_Report
                        description = Dictionary.GetResource("btnZReport.Text")
                    Case DeviceManagerSettings.CommonEnums.ReceiptTypes.X_Report
                        description = Dictionary.GetResource("btnXReport.Text")
                    Case DeviceManagerSettings.CommonEnums.ReceiptTypes.Refund
                        description = Dictionary.GetResource("strPOSRefund")
                    Case DeviceManagerSettings.CommonEnums.ReceiptTypes.Fiscal
                        description = Dictionary.GetResource("btnPrintFiscal")
                    Case DeviceManagerSettings.CommonEnums.ReceiptTypes.NonFiscal
                        description = Dictionary.GetResource("btnNonFiscalUnofficial")
                    Case DeviceManagerSettings.CommonEnums.ReceiptTypes.PayIn
                        description = Dictionary.GetResource("btnPayIn.Text")
                    Case DeviceManagerSettings.CommonEnums.ReceiptTypes.PayOut
                        description = Dictionary.GetResource("btnPayOut.Text")
                    Case DeviceManagerSettings.CommonEnums.ReceiptTypes.PrintReport
                        Select Case result.ExtendedReportType
                            Case DeviceManagerSettings.CommonEnums.TReports.EJ_Report
                                description = Dictionary.GetResource("btnEJReport")
                            Case DeviceManagerSettings.CommonEnums.TReports.EJ_ReportByDateShort
                                description = Dictionary.GetResource("btnReportbyDateShort")
                            Case DeviceManagerSettings.CommonEnums.TReports.EJ_ReportByDateFull
                                description = Dictionary.GetResource("btnReportbyDateFull")
                            Case DeviceManagerSettings.CommonEnums.TReports.EJ_ReportByNumShort
                                description = Dictionary.GetResource("btnReportbyNumberShort")
                            Case DeviceManagerSettings.CommonEnums.TReports.EJ_ReportByNumLong
                                description = Dictionary.GetResource("btnReportbyNumberFull")
                        End Select
                End Select
            End If
            ' The total is formatted with the configured price format, for example 25 shown as
            ' "25.00" when that format has two decimals.
            state = String.Format(formatMessage, DateTime.Now.ToLongTimeString(), description, result.ReceiptID, result.ECRID, result.ReceiptDate, Format(result.Total, m_Config.StringFormatPrice), description)
        Else
            state = String.Format(formatError, DateTime.Now.ToLongTimeString(), result.Error)
        End If
        tbState.AppendText(state)
        ' Moving the caret to the last character keeps the newest entry in view.
        tbState.SelectionStart = tbState.Text.Length - 1
    End Sub

    ''' <summary>
    ''' Pays in the amount from tbSum: it prints on the device, logs the entry, then stores an
    ''' optional cashbook row and a ecrreceipts row with a positive total.
    ''' </summary>
    Private Sub PayIn()
        ' The comparison is textual, so only the exact text "0.00" counts as zero. Validating and
        ' the reset below both produce that text.
        If IsNumeric(tbSum.Text) AndAlso tbSum.Text <> "0.00" Then
            ' The device gets Val(tbSum.Text), which reads "." as the decimal separator. The log
            ' and the database get CDbl, which follows the current culture.
            printController.PayInOut(Val(tbSum.Text), True)
            UpdateTextBox(New WarehousePro.ReceiptResult With {.Total = CDbl(tbSum.Text), .ReceiptType = 0, .ECRID = printManager.ECRID, .ReceiptID = printManager.ReceiptID.ToString(), .ReceiptDate = printManager.ReceiptDate}, btnPayIn.Text)

            Dim cmdText As String
            Dim fpSerialNumber As String = printController.GetFPSerialNumber()
            Try
                ' The cashbook row is written only when cbSaveToCashBook is checked. It is linked
                ' to the object selected in cmbObject.
                If cbSaveToCashBook.Checked Then
                    cmdText = "INSERT INTO cashbook ([Date], [Desc], OperType, Sign, Profit, ObjectID, UserID, UserRealTime) VALUES (?, ?, ?, ?, ?, ?, ?, GETDATE())"
                    ' For a pay-in the row has Sign 1 and the amount in Profit, with the printer
                    ' serial appended to the description.
                    m_Database.ExecuteNonQuery(cmdText, _
                                               Now.ToString("yyyy-MM-dd"), _
                                               Dictionary.GetResource("strPayIn") & " - " & fpSerialNumber, _
                                               Math.Abs(7), _
                                               1, _
                                               CDbl(tbSum.Text), _
                                               cmbObject.SelectedValue, _
                                               m_Config.ActiveUserID)
                End If

                ' This row is inserted even when the cashbook insert is skipped. A failure in the
                ' cashbook insert jumps to the handlers and skips this one.
                cmdText = "INSERT INTO ecrreceipts (OperType, Acct, ReceiptID, ReceiptDate, ReceiptType, ECRID, [Description], [Total], UserID, UserRealTime) VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, GETDATE())"
                m_Database.ExecuteNonQuery(cmdText, _
                                           0, _
                                           0, _
                                           0, _
                                           Now.ToString("yyyy-MM-dd"), _
                                           CInt(DeviceManagerSettings.CommonEnums.ReceiptTypes.PayIn), _
                                           fpSerialNumber, _
                                           "", _
                                           CDbl(tbSum.Text), _
                                           m_Config.ActiveUserID)
            Catch db_con_ex As DatabaseConnectionException
                CommonModule.WriteError(db_con_ex, "btnPayIn_Click")
                Telbebex.Controls.MIMessageBox.Show(Dictionary.GetResource("strNoConnection"), Dictionary.GetResource("strWarning"), Telbebex.Controls.MIMessageBox.MIMessageBoxButtons.OK, Telbebex.Controls.MIMessageBox.MIMessageBoxIcon.WARNING)
            Catch db_ch_ex As DatabaseWrongLanguageException
                CommonModule.WriteError(db_ch_ex, "btnPayIn_Click")
                Telbebex.Controls.MIMessageBox.Show(Dictionary.GetResource("strWrongServerLocalization"), Dictionary.GetResource("strWarning"), Telbebex.Controls.MIMessageBox.MIMessageBoxButtons.OK, Telbebex.Controls.MIMessageBox.MIMessageBoxIcon.WARNING)
            Catch db_ns_ex As DatabaseNoSpaceException
                CommonModule.WriteError(db_ns_ex, "btnPayIn_Click")
                Telbebex.Controls.MIMessageBox.Show(Dictionary.GetResource("strDatabaseSpaceIsFull"), Dictionary.GetResource("strWarning"), Telbebex.Controls.MIMessageBox.MIMessageBoxButtons.OK, Telbebex.Controls.MIMessageBox.MIMessageBoxIcon.WARNING)
            Catch db_corr_ex As DatabaseCorruptedException
                CommonModule.WriteError(db_corr_ex, "btnPayIn_Click")
                Telbebex.Controls.MIMessageBox.Show(Dictionary.GetResource("strDatabaseIsCorrupted"), Dictionary.GetResource("strWarning"), Telbebex.Controls.MIMessageBox.MIMessageBoxButtons.OK, Telbebex.Controls.MIMessageBox.MIMessageBoxIcon.WARNING)
            Catch repl_ex As ReplicationIdentityRangeException
                CommonModule.WriteError(repl_ex, "btnPayIn_Click")
                Telbebex.Controls.MIMessageBox.Show(Dictionary.GetResource("strReplicationIdentityRangeException"), Dictionary.GetResource("strWarning"), Telbebex.Controls.MIMessageBox.MIMessageBoxButtons.OK, Telbebex.Controls.MIMessageBox.MIMessageBoxIcon.WARNING)
            Catch trigg_ex As DatabaseTriggerMessageException
                CommonModule.WriteError(trigg_ex, "btnPayIn_Click")
                Telbebex.Controls.MIMessageBox.Show(trigg_ex.Message, Dictionary.GetResource("strWarning"), Telbebex.Controls.MIMessageBox.MIMessageBoxButtons.OK, Telbebex.Controls.MIMessageBox.MIMessageBoxIcon.WARNING)
            Catch ex As Exception
                CommonModule.WriteError(ex, "btnPayIn_Click")
            End Try
            ' The amount is reset whether or not the inserts succeeded, so the same sum is not
            ' paid in twice by a repeated Enter.
            tbSum.Text = "0.00"
        End If
    End Sub

    ''' <summary>
    ''' Mirrors PayIn for cash paid out. The cashbook row gets Sign -1 with a positive amount, while
    ''' the ecrreceipts total is stored negated.
    ''' </summary>
    Private Sub PayOut()
        If IsNumeric(tbSum.Text) AndAlso tbSum.Text <> "0.00" Then
            printController.PayInOut(Val(tbSum.Text), False)
            UpdateTextBox(New WarehousePro.ReceiptResult With {.Total = Val(tbSum.Text), .ReceiptType = 0, .ECRID = printManager.ECRID, .ReceiptID = printManager.ReceiptID.ToString(), .ReceiptDate = printManager.ReceiptDate}, btnPayOut.Text)

            Dim cmdText As String
            Dim fpSerialNumber As String = printController.GetFPSerialNumber()
            Try
                If cbSaveToCashBook.Checked Then
                    cmdText = "INSERT INTO cashbook ([Date], [Desc], OperType, Sign, Profit, ObjectID, UserID, UserRealTime) VALUES (?, ?, ?, ?, ?, ?, ?, GETDATE())"
                    ' For example, paying out 25.00 writes Profit 25 with Sign -1 here and Total
                    ' -25 in ecrreceipts.
                    m_Database.ExecuteNonQuery(cmdText, _
                                               Now.ToString("yyyy-MM-dd"), _
                                               Dictionary.GetResource("strPayOut") & " - " & fpSerialNumber, _
                                               Math.Abs(-5), _
                                               -1, _
                                               CDbl(tbSum.Text), _
                                               cmbObject.SelectedValue, _
                                               m_Config.ActiveUserID)
                End If

                cmdText = "INSERT INTO ecrreceipts (OperType, Acct, ReceiptID, ReceiptDate, ReceiptType, ECRID, [Description], [Total], UserID, UserRealTime) VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, GETDATE())"
                ' The negated total lets pay-ins and pay-outs be summed directly in ecrreceipts.
                m_Database.ExecuteNonQuery(cmdText, _
                                           0, _
                                           0, _
                                           0, _
                                           Now.ToString("yyyy-MM-dd"), _
                                           CInt(DeviceManagerSettings.CommonEnums.ReceiptTypes.PayOut), _
                                           fpSerialNumber, _
                                           "", _
                                           -CDbl(tbSum.Text), _
                                           m_Config.ActiveUserID)
            Catch db_con_ex As DatabaseConnectionException
                CommonModule.WriteError(db_con_ex, "btnPayOut_Click")
                Telbebex.Controls.MIMessageBox.Show(Dictionary.GetResource("strNoConnection"), Dictionary.GetResource("strWarning"), Telbebex.Controls.MIMessageBox.MIMessageBoxButtons.OK, Telbebex.Controls.MIMessageBox.MIMessageBoxIcon.WARNING)
            Catch db_ch_ex As DatabaseWrongLanguageException
                CommonModule.WriteError(db_ch_ex, "btnPayOut_Click")
                Telbebex.Controls.MIMessageBox.Show(Dictionary.GetResource("strWrongServerLocalization"), Dictionary.GetResource("strWarning"), Telbebex.Controls.MIMessageBox.MIMessageBoxButtons.OK, Telbebex.Controls.MIMessageBox.MIMessageBoxIcon.WARNING)
            Catch db_ns_ex As DatabaseNoSpaceException
                CommonModule.WriteError(db_ns_ex, "btnPayOut_Click")
                Telbebex.Controls.MIMessageBox.Show(Dictionary.GetResource("strDatabaseSpaceIsFull"), Dictionary.GetResource("strWarning"), Telbebex.Controls.MIMessageBox.MIMessageBoxButtons.OK, Telbebex.Controls.MIMessageBox.MIMessageBoxIcon.WARNING)
            Catch db_corr_ex As DatabaseCorruptedException
                CommonModule.WriteError(db_corr_ex, "btnPayOut_Click")
                Telbebex.Controls.MIMessageBox.Show(Dictionary.GetResource("strDatabaseIsCorrupted"), Dictionary.GetResource("strWarning"), Telbebex.Controls.MIMessageBox.MIMessageBoxButtons.OK, Telbebex.Controls.MIMessageBox.MIMessageBoxIcon.WARNING)
            Catch repl_ex As ReplicationIdentityRangeException
                CommonModule.WriteError(repl_ex, "btnPayOut_Click")
                Telbebex.Controls.MIMessageBox.Show(Dictionary.GetResource("strReplicationIdentityRangeException"), Dictionary.GetResource("strWarning"), Telbebex.Controls.MIMessageBox.MIMessageBoxButtons.OK, Telbebex.Controls.MIMessageBox.MIMessageBoxIcon.WARNING)
            Catch trigg_ex As DatabaseTriggerMessageException
                CommonModule.WriteError(trigg_ex, "btnPayOut_Click")
                Telbebex.Controls.MIMessageBox.Show(trigg_ex.Message, Dictionary.GetResource("strWarning"), Telbebex.Controls.MIMessageBox.MIMessageBoxButtons.OK, Telbebex.Controls.MIMessageBox.MIMessageBoxIcon.WARNING)
            Catch ex As Exception
                CommonModule.WriteError(ex, "btnPayOut_Click")
            End Try
            tbSum.Text = "0.00"
        End If
    End Sub

    ''' <summary>
    ''' Blocks all typing in the date boxes, so their Text and Tag only change together through
    ''' TextBoxes_KeyDown or btnPrintReport_Click.
    ''' </summary>
    Private Sub tbDate_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbDateFrom.KeyPress, tbDateTo.KeyPress
        e.Handled = True
    End Sub

    ''' <summary>
    ''' F4 opens a modal calendar and Delete clears the date. The double-click handler reuses the F4
    ''' path.
    ''' </summary>
    Private Sub TextBoxes_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbDateFrom.KeyDown, tbDateTo.KeyDown
        If e.KeyCode = Keys.F4 Then
            Dim calendar As New Telbebex.Controls.CalendarForm
            calendar.ShowDialog()

            ' Ако е избрана дата 
            If calendar.DialogResult = Windows.Forms.DialogResult.OK Then
                ' Text gets the calendar's display date, while Tag gets the short-date string that
                ' btnPrintReport_Click converts with CDate.
                CType(sender, Telbebex.Controls.MITextBox).Text = calendar.MyCalendar.SystemDate
                CType(sender, Telbebex.Controls.MITextBox).Tag = calendar.MyCalendar.Date.ToShortDateString
                CType(sender, Telbebex.Controls.MITextBox).SelectAll()
            End If

            calendar.Dispose()
        End If

        ' Откриване на събитието при избор на першона отстраняване
        If e.KeyCode = Keys.Delete Then
            ' Clearing both Text and Tag makes btnPrintReport_Click fall back to today's date for
            ' this box.
            Select Case CType(sender, Windows.Forms.Control).Name
                Case "tbDateFrom", "tbDateTo"
                    CType(sender, Telbebex.Controls.MITextBox).Text = String.Empty
                    CType(sender, Windows.Forms.Control).Tag = Nothing

                    e.Handled = False
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Sends a synthetic F4 key so that a double-click opens the same calendar.
    ''' </summary>
    Private Sub TextBoxes_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbDateFrom.DoubleClick, tbDateTo.DoubleClick
        Call TextBoxes_KeyDown(sender, New System.Windows.Forms.KeyEventArgs(Windows.Forms.Keys.F4))
    End Sub

    ''' <summary>
    ''' The object matters only for the cash book row, so unchecking the box disables the choice.
    ''' Checking it enables the choice again only when no object is fixed by the configuration (Tag
    ''' 0 or less).
    ''' </summary>
    Private Sub cbSaveToCashBook_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbSaveToCashBook.CheckedChanged
        If cbSaveToCashBook.Checked Then
            ' If this fires before Load has set the Tag, CInt(Nothing) gives 0 and the box is
            ' enabled.
            cmbObject.Enabled = (CInt(cmbObject.Tag) <= 0)
        Else
            cmbObject.Enabled = False
        End If
    End Sub
#End Region

End Class
