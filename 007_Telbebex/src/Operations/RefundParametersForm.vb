' Collects and checks the details of an original fiscal receipt before a refund, and hands them to
' the caller through RefundParameters once the dialog closes with OK. For Bulgaria, Load pre-fills
' fields from the sale's stored receipt rows through LoadExistingUSN. After that, every edit,
' calendar pick or printer query runs CombineUSN, which pads the parts, builds the unique sale
' number label, flags bad fields through WrongValues and enables OK only when all checks pass. For
' Hungary and Poland the form shrinks to one receipt-number box, checked by
' CheckOnlyReceiptNumber. The loaded flag keeps all of this validation off until Load has
' finished.
Imports System.Text.RegularExpressions
Imports Telbebex.Common.CommonModule
Imports System.Windows.Forms
Imports Telbebex.Resources.Dictionary

Namespace Operations
Friend Class RefundParametersForm
    Inherits Controls.MIForm

    ''' <summary>
    ''' Filled in place by CombineUSN (Bulgaria) or CheckOnlyReceiptNumber (other countries), and
    ''' returned as-is by the RefundParameters property.
    ''' </summary>
    Private m_RefundParameters As New RefundParameters
    ''' <summary>
    ''' Sale account whose receipt rows LoadExistingUSN looks up; zero makes it skip the stored data
    ''' and use the operator code instead.
    ''' </summary>
    Private m_SaleAcct As Integer
    ''' <summary>
    ''' Fallback operator code that LoadExistingUSN pads to four digits when no stored receipt is
    ''' found. Only the four-argument constructor sets it.
    ''' </summary>
    Private m_OperatorCode As String
    Private dbRefundApplication As Data.Database

    Private m_Config As Setup.Configuration
    Private m_Database As Data.Database
    ''' <summary>
    ''' Set only at the end of Load. CombineUSN returns at once while it is False, so the
    ''' TextChanged events raised while Load clears and pre-fills the boxes do no validation.
    ''' </summary>
    Private loaded As Boolean
    ''' <summary>
    ''' Re-entry guard for tbFMID_KeyDown, so a second F4 or double-click while a printer query is
    ''' running is ignored.
    ''' </summary>
    Private m_Busy As Boolean = False
    ''' <summary>
    ''' Used by btnXReport_Click to read the printer serial and print the X report; only the
    ''' four-argument constructor creates it.
    ''' </summary>
    Private printController As WarehousePro.FiscalPrinterController

    Public Sub New(ByVal db As Data.Database, ByVal cfg As Setup.Configuration)
        MyBase.new()

        Me.InitializeComponent()
        Me.m_Config = cfg
        Me.m_Database = db
    End Sub

    ''' <summary>
    ''' Use this overload when a sale is being refunded: it supplies the account for
    ''' LoadExistingUSN, the fallback operator code and the fiscal printer controller.
    ''' </summary>
    Public Sub New(ByVal db As Data.Database, ByVal cfg As Setup.Configuration, ByVal acct As Integer, ByVal opCode As String)
        MyBase.new()

        Me.InitializeComponent()
        m_SaleAcct = acct
        m_OperatorCode = opCode
        Me.m_Config = cfg
        Me.m_Database = db
        Me.printController = New WarehousePro.FiscalPrinterController(m_Database, m_Config)
    End Sub

    Private Sub RefundParametersForm_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        Busy(False)
    End Sub

    Private Sub RefundParametersForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Only Bulgaria and Hungary/Poland get a layout here; any other country keeps the designer
        ' layout with no pre-fill.
        Select Case m_Config.Country
            Case TCountry.Bulgaria
                Me.tbFMID.Text = ""
                Me.tbOperatorCode.Text = ""
                Me.tbReceiptNumber.Text = ""
                Me.tbSaleNumber.Text = ""
                Me.tbSerialFP.Text = ""
                Me.tbDate.Text = ""
                Me.tbTime.Text = "00:00:00"
                Me.lblUSN.Text = ""
                ' Each entry maps a display name to a TRefundReason value. CombineUSN copies the
                ' selected item's Value into RefundParameters.Reason.
                Me.cmbReason.Items.Clear()

                Dim itemStorno As New Common.ComboItem
                itemStorno.Name = "Връщане/рекламация"
                itemStorno.Value = TRefundReason.Refund
                Me.cmbReason.Items.Add(itemStorno)

                itemStorno = New Common.ComboItem
                itemStorno.Name = "Операторска грешка"
                itemStorno.Value = TRefundReason.Other
                Me.cmbReason.Items.Add(itemStorno)

                itemStorno = New Common.ComboItem
                itemStorno.Name = "Намаляване на данъчна основа"
                itemStorno.Value = TRefundReason.ReduceBase
                Me.cmbReason.Items.Add(itemStorno)

                ' Index 1 preselects the TRefundReason.Other entry. The handler this fires does
                ' nothing yet, because loaded is still False.
                Me.cmbReason.SelectedIndex = 1
                SetHelpKeyword(Me, Title)
                ' Pre-fills the fields from the database before TranslateControls sets the
                ' Bulgarian labels.
                LoadExistingUSN()

                TranslateControls()

            Case TCountry.Hungary, TCountry.Poland
                grpInformation.Visible = False
                ' The receipt label and box are taken out of the hidden group and re-parented to
                ' the form, so they stay visible while everything else is hidden.
                grpInformation.Controls.Remove(lblReceiptNumber)
                grpInformation.Controls.Remove(tbReceiptNumber)
                grpBase.Visible = False

                lblReceiptNumber.Parent = Me
                lblReceiptNumber.Left = grpInformation.Left
                lblReceiptNumber.Top = grpInformation.Top + tbReceiptNumber.Height \ 4

                tbReceiptNumber.Parent = Me
                tbReceiptNumber.Top = grpInformation.Top
                tbReceiptNumber.MaxLength = 16
                ' Receipt numbers here may hold non-digits, up to 16 characters;
                ' CheckOnlyReceiptNumber decides what is accepted per country.
                tbReceiptNumber.NumbersOnly = False

                btnXReport.Visible = False

                ' Centers OK and Cancel with a 15-pixel gap. For example, a 400-wide form with
                ' 75-wide buttons puts OK at (400-75-75-15)\2 = 117 and Cancel at 117+75+15 = 207.
                btnOK.Left = (MyBase.Width - btnOK.Width - btnCancel.Width - 15) \ 2
                btnCancel.Left = btnOK.Left + btnOK.Width + 15

                ' Shrinks the form to end 15 pixels below the buttons, which sit 30 pixels under
                ' the receipt box.
                Me.Height = tbReceiptNumber.Top + tbReceiptNumber.Height + 30 + btnOK.Height + 15

                Me.InitSkin()

        End Select
        Me.Text = Title
        ' OK starts disabled. It becomes enabled only after a later edit or printer query makes
        ' CombineUSN or CheckOnlyReceiptNumber pass.
        btnOK.Enabled = False
        loaded = True
    End Sub

    Private Overloads Sub TranslateControls()
        lblHeader.Text = "УНП" 'NOT TRANSLATED
        lblSerialFP.Text = "Сериен номер на принтер" 'NOT TRANSLATED
        lblFMID.Text = "Номер на фискална памет" 'NOT TRANSLATED
        lblRefundReason.Text = "Причина" 'NOT TRANSLATED
        lblReceiptNumber.Text = "Номер на фискален бон" 'NOT TRANSLATED
        lblSaleNumber.Text = "Номер на продажба" 'NOT TRANSLATED
        lblOperatorCode.Text = "Номер на оператор" 'NOT TRANSLATED
        lblReceiptDate.Text = "Дата на бележката" 'NOT TRANSLATED
        lblReceiptTime.Text = "Час на бележката" 'NOT TRANSLATED
        grpBase.Text = "Основни" 'NOT TRANSLATED
        grpInformation.Text = "Информация" 'NOT TRANSLATED
        btnXReport.Text = "X-Отчет"
        btnOK.Text = "OK"
        btnCancel.Text = "Отказ"
    End Sub

    Private Sub RefundParametersForm_Closed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Closed

    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Try
            Busy(True)

            ' Logs the chosen reason text only when one is shown. The caller reads
            ' RefundParameters after seeing DialogResult.OK.
            If Me.cmbReason.Text.Length > 0 Then
                Me.m_Database.ApplicationLog(Resources.Dictionary.GetResource("strRefund") & " : " & Me.cmbReason.Text, m_Config.ActiveUserID)
            End If

            Me.DialogResult = DialogResult.OK
            Me.Close()
        Catch ex As Exception
            Telbebex.Controls.ErrorReport.ShowError(ex, "RefundParametersForm.btnOK", Resources.Dictionary.GetResource("strError"))
        Finally
            Busy(False)
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Busy(False)
        Me.Close()
        ' The form is disposed right after closing on Cancel.
        Me.Dispose()
    End Sub

    Private Sub btnXReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnXReport.Click
        ' A Nothing serial is treated as no printer connection; no report is printed and nothing
        ' is logged.
        Dim ECRID As String = Me.printController.GetFPSerialNumber
        If ECRID Is Nothing Then
            Telbebex.Controls.MIMessageBox.Show(Resources.Dictionary.GetResource("strNoECRConnection"), Resources.Dictionary.GetResource("strWarning"), Telbebex.Controls.MIMessageBox.MIMessageBoxButtons.OK, Telbebex.Controls.MIMessageBox.MIMessageBoxIcon.Stop)
        Else
            Me.printController.PrintReport(DeviceManagerSettings.CommonEnums.TReports.X_Report, String.Empty, String.Empty)

            Dim sql As String

            ' Records the X report as an ecrreceipts row of ReceiptType 7 with zero operation,
            ' account, receipt and total. The ? placeholders bind positionally to _params, and the
            ' server clock fills UserRealTime.
            sql = "INSERT INTO ecrreceipts (OperType, Acct, ReceiptID, ReceiptDate, ReceiptType, ECRID, [Description], [Total], UserID, UserRealTime) " &
                  "VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, GETDATE())"

            Dim _params(0 To 8) As Object
            _params(0) = 0
            _params(1) = 0
            _params(2) = 0
            ' The report date is stored as yyyy-MM-dd text built from the local clock.
            _params(3) = Now.ToString("yyyy-MM-dd")
            _params(4) = 7
            _params(5) = ECRID
            _params(6) = ""
            _params(7) = 0
            _params(8) = m_Config.ActiveUserID
            Me.m_Database.ExecuteNonQuery(sql, _params)
        End If
    End Sub

    Private Sub TimeBox_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles tbTime.LostFocus
        ' Rewriting the box with the normalized time raises TextChanged, so CombineUSN
        ' re-validates right away.
        tbTime.Text = ValidateTime(tbTime.Text)
    End Sub

    ''' <summary>
    ''' Normalizes an H:MM:SS string by clamping hours to 0–23 and minutes and seconds to 0–59, then
    ''' zero-padding each to two digits. For example, "9:30:45" gives "09:30:45" and "25:61:00"
    ''' gives "23:59:00". Seconds are read four characters after the first colon, so the minutes
    ''' part is assumed to be two characters. CombineUSN accepts a time only if it already equals
    ''' this normalized form.
    ''' </summary>
    Private Function ValidateTime(ByVal time As String) As String
        Dim returnedTime As String = String.Empty
        Dim _hr As String
        Dim _min As String
        Dim _sec As String
        ' A trailing colon, or a colon one character from the end, gets spaces appended so that
        ' the fixed-width Substring calls below stay in range.
        If time.Chars(time.Length - 1) = ":" Then
            time &= "  "
        ElseIf time.Chars(time.Length - 2) = ":" Then
            time &= " "
        End If
        If time.Length > 0 Then
            _hr = time.Substring(0, time.IndexOf(":")).Trim
            _min = time.Substring(time.IndexOf(":") + 1, 2).Trim
            _sec = time.Substring(time.IndexOf(":") + 4, 2).Trim
            If Val(_hr) <= 0 Then _hr = "00"
            If Val(_hr) > 23 Then _hr = "23"
            If Val(_min) <= 0 Then _min = "00"
            If Val(_min) > 59 Then _min = "59"
            If Val(_sec) <= 0 Then _sec = "00"
            If Val(_sec) > 59 Then _sec = "59"
            _hr = Format(Val(_hr), "00")
            _min = Format(Val(_min), "00")
            _sec = Format(Val(_sec), "00")
            returnedTime = _hr & ":" & _min & ":" & _sec
        End If
        Return returnedTime
    End Function

    ''' <summary>
    ''' Delete clears both the shown text and the Tag. F4 opens a calendar. Text holds the display
    ''' form and Tag the short-date string that CombineUSN parses.
    ''' </summary>
    Private Sub OntbDateKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbDate.KeyDown
        Dim tb As Controls.MITextBox = CType(sender, Controls.MITextBox)
        Select Case e.KeyCode
            Case Keys.Delete
                tb.Text = String.Empty
                tb.Tag = Nothing
                e.Handled = False
            Case Keys.F4
                Dim frm As New Controls.CalendarForm

                frm.ShowDialog()
                If frm.DialogResult = DialogResult.OK Then
                    tb.Text = frm.MyCalendar.SystemDate
                    tb.Tag = frm.MyCalendar.Date.ToShortDateString
                    tb.SelectAll()
                    ' Validates only once the Tag holds a parseable date; an empty Tag keeps the
                    ' date error set.
                    If IsDate(tbDate.Tag) Then
                        CombineUSN()
                    End If
                End If
                frm.Dispose()
        End Select
    End Sub

    Private Sub tbDate_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbDate.KeyPress
        ' Swallowing every key press stops free typing, so the date can change only through the
        ' calendar or Delete.
        e.Handled = True
    End Sub

    Private Sub tbDate_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbDate.DoubleClick
        Me.OntbDateKeyDown(sender, New KeyEventArgs(Keys.F4))
    End Sub

    Private Sub tbFMID_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbFMID.LostFocus
    End Sub

    ''' <summary>
    ''' Double-clicking either printer box acts like pressing F4 in it.
    ''' </summary>
    Private Sub tbFMID_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tbFMID.MouseDoubleClick, tbSerialFP.MouseDoubleClick
        tbFMID_KeyDown(sender, New KeyEventArgs(Keys.F4))
    End Sub

    Private Sub tbFMID_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbFMID.KeyDown, tbSerialFP.KeyDown
        If Not m_Busy Then
            m_Busy = True

            Try

                Dim Printer As WarehousePro.PrintToFiscalPrinterBase
                Select Case e.KeyCode
                    Case Keys.F4
                        ' Chooses the printer access class from the configured print source; any
                        ' other source leaves Printer as Nothing, so nothing is fetched.
                        Select Case m_Config.FPPrintSource
                            Case Setup.Configuration.TPrintReceiptSource.PrintToFPServerOld
                                Printer = New WarehousePro.PrintToFPServerOld(m_Database, m_Config)
                            Case Setup.Configuration.TPrintReceiptSource.PrintToFPManagerNew
                                Printer = New WarehousePro.PrintToFPManagerNew(m_Database, m_Config)
                            Case Setup.Configuration.TPrintReceiptSource.PrintToDeviceManager
                                Printer = New WarehousePro.PrintToDeviceManager(m_Database, m_Config)
                            Case Setup.Configuration.TPrintReceiptSource.PrintToSmartPrinter
                                Printer = New WarehousePro.PrintToSmartPrinter(m_Database, m_Config)
                            Case Else
                                Printer = Nothing
                        End Select

                        If Printer IsNot Nothing Then
                            ' Filling these two boxes also raises their TextChanged handlers; the
                            ' explicit CombineUSN call afterwards validates once more with both
                            ' values in place.
                            tbSerialFP.Text = Printer.GetFPSerial
                            tbFMID.Text = Printer.GetFiscalMemory
                            CombineUSN()
                        End If

                End Select
            Catch ex As Exception
                Telbebex.Controls.ErrorReport.ShowError(ex, "RefundParametersForm.tbFMID_KeyDown", "Грешка при получаване на данни от фискално устройство")
            Finally
                m_Busy = False
            End Try
        End If
    End Sub

    Private Sub tbOperatorCode_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbOperatorCode.LostFocus

    End Sub

    Private Sub tbFMID_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbFMID.TextChanged
        CombineUSN()
    End Sub

    Private Sub tbSerialFP_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbSerialFP.TextChanged
        CombineUSN()
    End Sub

    Private Sub tbOperatorCode_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbOperatorCode.TextChanged
        CombineUSN()
    End Sub

    Private Sub tbSaleNumber_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbSaleNumber.TextChanged
        CombineUSN()
    End Sub

    ''' <summary>
    ''' Only Bulgaria builds a unique sale number; every other country checks the receipt number on
    ''' its own.
    ''' </summary>
    Private Sub tbReceiptNumber_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbReceiptNumber.TextChanged
        Select Case m_Config.Country
            Case TCountry.Bulgaria
                CombineUSN()
            Case Else
                CheckOnlyReceiptNumber()
        End Select
    End Sub

    Private Sub tbDate_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbDate.TextChanged
        CombineUSN()
    End Sub

    Private Sub tbTime_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbTime.TextChanged
        CombineUSN()
    End Sub

    Private Sub cmbReason_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbReason.SelectedIndexChanged
        CombineUSN()
    End Sub

    ''' <summary>
    ''' Pre-fills the Bulgarian fields from the sale's stored receipts. The ReceiptType 8 row's
    ''' Description is split on "-", with part 1 taken as the operator code and part 2 as the sale
    ''' number; its ReceiptDate gives the date and time. The ReceiptType 1 row's ReceiptID gives the
    ''' receipt number. For example, a Description of "AB123456-12-345" yields operator "0012" and
    ''' sale "0000345".
    ''' </summary>
    Private Sub LoadExistingUSN()
        Dim _source As New DataTable
        Dim _row As DataRow
        Dim _ECRID As String
        Dim _operatorCode As String
        Dim _counter As Object
        Dim saleNum As String
        Dim fiscalReceiptNum As String

        _operatorCode = String.Empty
        _counter = 1
        saleNum = String.Empty
        fiscalReceiptNum = String.Empty

        _source = m_Database.ExecuteDataset("SELECT ECRID, ReceiptID, u.Code AS OperatorCode, u.ID AS UserID, ecr.Description, ecr.ReceiptDate " &
                                            "FROM ecrreceipts ecr LEFT JOIN users u ON u.ID = ecr.UserID " &
                                            "WHERE OperType IN (2, 16) AND Acct = ? AND ReceiptType = 8", m_SaleAcct).Tables(0).Copy
        ' The query runs even for account 0, but its rows are used only when a sale account was
        ' given.
        If m_SaleAcct <> 0 AndAlso _source.Rows.Count > 0 Then
            _row = _source.Rows(0)
            fiscalReceiptNum = _row("Description").ToString

            _ECRID = _row("ECRID").ToString

            _operatorCode = fiscalReceiptNum.Split("-")(1)
            _operatorCode = If(TypeOf _operatorCode Is String, _operatorCode, "1")
            saleNum = fiscalReceiptNum.Split("-")(2)
            ' Operator codes are forced to exactly four characters, keeping the rightmost four or
            ' left-padding with zeros.
            If _operatorCode.Length > 4 Then
                _operatorCode = Strings.Right(_operatorCode, 4)
            ElseIf _operatorCode.Length < 4 Then
                _operatorCode = StrDup(4 - _operatorCode.Length, "0") & _operatorCode
            End If
            If saleNum.Length > 7 Then
                saleNum = Strings.Right(saleNum, 7)
            ElseIf saleNum.Length < 7 Then
                saleNum = StrDup(7 - saleNum.Length, "0") & saleNum
            End If
            If saleNum.Length > 7 Then
                saleNum = Strings.Right(saleNum, 7)
            ElseIf saleNum.Length < 7 Then
                saleNum = StrDup(7 - saleNum.Length, "0") & saleNum
            End If
            Me.tbOperatorCode.Text = _operatorCode
            Me.tbSaleNumber.Text = saleNum
            ' Text takes the display format from SystemDTFI, while Tag keeps the current-culture
            ' short date that CombineUSN checks with IsDate and parses.
            Me.tbDate.Text = CDate(_row("ReceiptDate")).ToString("d", SystemDTFI)
            Me.tbDate.Tag = CDate(_row("ReceiptDate")).ToString("d")
            Me.tbTime.Text = CDate(_row("ReceiptDate")).ToString("HH:mm:ss")

            _counter = m_Database.ExecuteScalar("SELECT ReceiptID FROM ecrreceipts ecr " &
                                                "WHERE OperType IN(?, ?) AND Acct = ? AND ReceiptType = 1", 2, 16, m_SaleAcct)

            ' Any scalar result that is not an Integer, including no row, becomes 0, so the
            ' receipt number and serial are left untouched.
            _counter = If(TypeOf _counter Is Integer, _counter, 0)

            ' The receipt number is cut or zero-padded to seven digits, the same width CombineUSN
            ' validates.
            If CLng(_counter) > 0 Then
                If CStr(_counter).Length > 7 Then
                    _counter = Strings.Right(CStr(_counter), 7)
                ElseIf CStr(_counter).Length < 7 Then
                    _counter = StrDup(7 - CStr(_counter).Length, "0") & CStr(_counter)
                End If
                Me.tbReceiptNumber.Text = CStr(_counter)
                Me.tbSerialFP.Text = _ECRID
            End If

        Else
            ' No stored receipt: only the padded fallback operator code is filled in, and the date
            ' and time boxes are enabled for manual entry.
            _operatorCode = Me.m_OperatorCode
            If _operatorCode.Length > 4 Then
                _operatorCode = Strings.Right(_operatorCode, 4)
            ElseIf _operatorCode.Length < 4 Then
                _operatorCode = StrDup(4 - _operatorCode.Length, "0") & _operatorCode
            End If
            Me.tbOperatorCode.Text = _operatorCode
            Me.tbSaleNumber.Text = ""

            Me.tbDate.Enabled = True
            Me.tbTime.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Normalizes each part, writes "serial-operator-sale" into lblUSN and sets or clears a
    ''' WrongValues error per field. Only when the label is 21 characters and every check passed
    ''' does it fill m_RefundParameters and enable OK. For example, serial "AB123456", operator "12"
    ''' and sale "345" give "AB123456-0012-0000345", which is 8+1+4+1+7 = 21 characters.
    ''' </summary>
    Private Sub CombineUSN()
        If loaded Then
            Dim _operatorCode As String, _saleNumber As String, _receiptNumber As String
            Dim blnOK As Boolean

            blnOK = True

            ' The exact serial OO000000 forces zero operator, fiscal memory and sale values, and
            ' it is exempted from the non-zero sale-number rule below.
            If Me.tbSerialFP.Text = "OO000000" Then
                Me.tbOperatorCode.Text = "0000" : Me.tbFMID.Text = "00000000" : Me.tbSaleNumber.Text = "0000000"
                lblUSN.Text = Me.tbOperatorCode.Text & "-" & Me.tbOperatorCode.Text & "-" & Me.tbSaleNumber.Text
            End If

            _operatorCode = tbOperatorCode.Text
            If Len(_operatorCode) > 4 Then
                _operatorCode = _operatorCode.Substring(_operatorCode.Length - 4, 4)
            Else
                ' An empty operator code is written back into the box as "0001" before padding.
                If Len(_operatorCode) = 0 Then
                    Me.tbOperatorCode.Text = "0001"
                    _operatorCode = "0001"
                End If
                If Len(_operatorCode) < 4 Then
                    _operatorCode = StrDup(4 - _operatorCode.Length, "0") & _operatorCode
                End If
            End If

            _saleNumber = GetDigitsOnly(tbSaleNumber.Text)

            ' The CLng call is reached only when there are more than seven characters, so an empty
            ' sale number never gets there. Over-long non-zero values keep their last seven
            ' digits.
            If Len(_saleNumber) > 7 AndAlso CLng(_saleNumber) <> 0 Then
                _saleNumber = _saleNumber.Substring(_saleNumber.Length - 7, 7)
            Else
                ' An empty or all-zero sale number becomes "0000001", unless the serial is the
                ' special OO000000 value.
                If (Len(_saleNumber) = 0 OrElse CLng(_saleNumber) = 0) And Me.tbSerialFP.Text <> "OO000000" Then
                    _saleNumber = "0000001"
                End If
                If Len(_saleNumber) < 7 Then
                    _saleNumber = StrDup(7 - _saleNumber.Length, "0") & _saleNumber
                End If
            End If

            _receiptNumber = GetDigitsOnly(Me.tbReceiptNumber.Text)

            If Len(_receiptNumber) > 7 Then
                _receiptNumber = _receiptNumber.Substring(_receiptNumber.Length - 7, 7)
            Else
                ' An empty receipt number defaults to "0000001"; a short one is left-padded, so
                ' "123" becomes "0000123".
                If Len(_receiptNumber) = 0 Then
                    _receiptNumber = "0000001"
                End If
                If Len(_receiptNumber) < 7 Then
                    _receiptNumber = StrDup(7 - _receiptNumber.Length, "0") & _receiptNumber
                End If
            End If

            ' The label uses the serial text as typed, so the 21-character check below also needs
            ' the serial to be exactly eight characters.
            lblUSN.Text = Me.tbSerialFP.Text & "-" & _operatorCode & "-" & _saleNumber

            ' The fiscal memory number is accepted only when GetDigitsOnly returns exactly eight
            ' characters for it.
            If Len(GetDigitsOnly(tbFMID.Text)) = 8 Then
                Me.WrongValues.SetError(tbFMID, String.Empty)
            Else
                blnOK = False
                Me.WrongValues.SetError(tbFMID, "Грешен номер на фискалната памет") 'NOT TRANSLATED
            End If

            If Len(Me.tbSerialFP.Text) = 8 Then
                ' For Bulgaria this needs two characters from the class [A-Z|a-z] followed by six
                ' digits; with the length already fixed at 8, the match covers the whole serial.
                If CheckForAlphaCharacters(Me.tbSerialFP.Text) Then
                    Me.WrongValues.SetError(Me.tbSerialFP, String.Empty)
                Else
                    blnOK = False
                    Me.WrongValues.SetError(Me.tbSerialFP, "Грешен номер на принтера")
                End If
            Else
                blnOK = False
                Me.WrongValues.SetError(Me.tbSerialFP, "Грешен номер на принтера") 'NOT TRANSLATED
            End If

            If Len(_saleNumber) = 7 AndAlso CLng(_saleNumber) <> 0 Then
                Me.WrongValues.SetError(Me.tbSaleNumber, String.Empty)
            ElseIf Me.tbSerialFP.Text <> "OO000000" Then
                blnOK = False
                Me.WrongValues.SetError(Me.tbSaleNumber, "Грешен номер на продажбата")
            Else
                Me.WrongValues.SetError(Me.tbSaleNumber, String.Empty)
            End If

            If Len(_receiptNumber) = 7 AndAlso CLng(_receiptNumber) <> 0 Then
                Me.WrongValues.SetError(Me.tbReceiptNumber, String.Empty)
            Else
                blnOK = False
                Me.WrongValues.SetError(Me.tbReceiptNumber, WrongValueReceiptNumber)
            End If

            If IsDate(tbDate.Tag) Then
                Me.WrongValues.SetError(Me.tbDate, String.Empty)
            Else
                blnOK = False
                Me.WrongValues.SetError(Me.tbDate, "Грешна дата")
            End If

            ' A time passes only if ValidateTime would leave it unchanged, so "9:30:45" fails
            ' while "09:30:45" passes.
            If tbTime.Text.Equals(ValidateTime(tbTime.Text)) Then
                WrongValues.SetError(tbTime, String.Empty)
            Else
                blnOK = False
                WrongValues.SetError(tbTime, "Грешен час") 'NOT TRANSLATED
            End If

            Dim storno As Common.ComboItem = cmbReason.SelectedItem
            If Len(lblUSN.Text) = 21 And blnOK Then
                m_RefundParameters.FMID = tbFMID.Text
                ' The receipt date is rebuilt from the Tag's short date plus the time text, not
                ' from the displayed date text.
                m_RefundParameters.ReceiptDate = Convert.ToDateTime(CStr(tbDate.Tag) & " " & tbTime.Text)
                m_RefundParameters.ReceiptID = _receiptNumber
                m_RefundParameters.UniqueSaleNumber = lblUSN.Text
                m_RefundParameters.Reason = storno.Value
                btnOK.Enabled = True
            Else
                btnOK.Enabled = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Receipt-number check for the non-Bulgarian layouts. Hungary accepts any non-blank text.
    ''' Other countries need 1–10 digits that are not all zeros. On success only ReceiptID is set in
    ''' m_RefundParameters.
    ''' </summary>
    Private Sub CheckOnlyReceiptNumber()
        Dim blnIsTrue As Boolean
        Select Case m_Config.Country
            Case TCountry.Hungary
                blnIsTrue = tbReceiptNumber.Text.Trim.Length > 0
            Case Else
                blnIsTrue = tbReceiptNumber.Text.Trim.Length <> 0 AndAlso
                    CheckForAlphaCharacters(tbReceiptNumber.Text) AndAlso
                    GetDigitsOnly(tbReceiptNumber.Text).Replace("0", "") <> ""
        End Select

        If blnIsTrue Then
            WrongValues.SetError(tbReceiptNumber, String.Empty)
            btnOK.Enabled = True
            m_RefundParameters.ReceiptID = tbReceiptNumber.Text
        Else
            btnOK.Enabled = False
            WrongValues.SetError(tbReceiptNumber, WrongValueReceiptNumber)
        End If
    End Sub

    ''' <summary>
    ''' Despite the name, it returns True when the string matches the country's expected pattern.
    ''' Bulgaria's pattern is unanchored, Hungary's allows digits or three dot-separated digit
    ''' groups, and the rest require 1–10 digits only.
    ''' </summary>
    Private Function CheckForAlphaCharacters(ByVal StringToCheck As String) As Boolean
        Dim _result As Boolean
        Select Case m_Config.Country
            Case TCountry.Bulgaria
                _result = Regex.IsMatch(StringToCheck, "[A-Z|a-z]{2}[0-9]{6}")
            Case TCountry.Hungary
                _result = Regex.IsMatch(StringToCheck, "^(\d{1,10}\.\d{1,10}\.\d{1,10})$|^(\d{1,10})$")
            Case Else
                _result = Regex.IsMatch(StringToCheck, "^(\d{1,10})$")
        End Select
        Return _result
    End Function

    Public ReadOnly Property RefundParameters As RefundParameters
        Get
            Return Me.m_RefundParameters
        End Get
    End Property
    ''' <summary>
    ''' Error text shown on the receipt box by both CombineUSN and CheckOnlyReceiptNumber.
    ''' </summary>
    Friend Property WrongValueReceiptNumber As String = "Грешен номер на фискален бон"
    ''' <summary>
    ''' Used as the form caption and, for Bulgaria, as the help keyword.
    ''' </summary>
    Friend Property Title As String = "Параметри за сторно"
End Class
End Namespace
