Imports Telbebex.Common
Imports Telbebex.Data
Imports Telbebex.Nomenclatures
Imports Telbebex.Setup

''' <summary>
''' The main MDI window: opens the application and replication databases that the settings name, offers each job
''' as a menu entry that opens its form as an MDI child, and answers the status and percent delegates of the forms.
''' </summary>
Public Class MainForm
    Inherits Form

    Private ReadOnly m_config As Configuration
    Private m_dbApplication As Database
    Private m_dbReplication As Database
    Private ReadOnly mnuMain As New MenuStrip
    Private ReadOnly mnuFile As New ToolStripMenuItem("&File")
    Private ReadOnly mnuNomenclatures As New ToolStripMenuItem("&Nomenclatures")
    Private ReadOnly mnuPayments As New ToolStripMenuItem("P&ayments")
    Private ReadOnly mnuExchange As New ToolStripMenuItem("E&xchange")
    Private ReadOnly mnuDevices As New ToolStripMenuItem("&Devices")
    Private m_deviceManager As DeviceManagerForm
    Private ReadOnly stsMain As New StatusStrip
    Private ReadOnly lblStatus As New ToolStripStatusLabel With {.Spring = True, .TextAlign = ContentAlignment.MiddleLeft}
    Private ReadOnly lblDatabase As New ToolStripStatusLabel
    Private ReadOnly lblObject As New ToolStripStatusLabel
    Private ReadOnly prbPercent As New ToolStripProgressBar With {.Visible = False}

    Public Sub New(ByVal config As Configuration)
        m_config = config
        Text = "Telbebex"
        IsMdiContainer = True
        WindowState = FormWindowState.Maximized
        MinimumSize = New Size(800, 600)
        Size = New Size(1024, 768)
        AddJob(mnuFile, "&Print settings", Function() New Documents.PrintController(m_dbApplication, m_config))
        mnuFile.DropDownItems.Add("E&xit", Nothing, Sub() Close())
        AddJob(mnuNomenclatures, "&Goods", Function() New GoodsForm(New Goods(m_dbApplication, m_dbReplication, m_config), False, False))
        AddJob(mnuNomenclatures, "&Partners", Function() New PartnersForm(New Partners(m_dbApplication, m_dbReplication, m_config), False, False))
        AddJob(mnuNomenclatures, "&Objects", Function() New ObjectsForm(New Objects(m_dbApplication, m_dbReplication, m_config), False, False))
        AddJob(mnuNomenclatures, "&Users", Function() New UsersForm(New Users(m_dbApplication, m_dbReplication, m_config), False, False))
        mnuMain.Items.AddRange(New ToolStripItem() {mnuFile, mnuNomenclatures})
        mnuDevices.DropDownItems.Add("Device &manager", Nothing, Sub() ShowDeviceManager())
        mnuMain.Items.Add(mnuDevices)
        MainMenuStrip = mnuMain
        Dim mnuDocuments As ToolStripMenuItem = Operations.StockDocumentJobs.AddStockDocumentJobs(Me)
        mnuDocuments.DropDownItems.Add(New ToolStripSeparator)
        AddJob(mnuDocuments, "Documents &manager", Function() New Operations.DocumentsManagerForm(m_dbApplication, m_dbReplication, m_config))
        AddJob(mnuDocuments, "Quick &search", Function() QuickSearch(New Operations.QuickSearchForm(m_dbApplication, m_config))).Name = "mnuOpenDocQuickSearch"
        mnuDocuments.DropDownItems.Add("Touch-screen &POS", Nothing, Sub() ShowTouchScreen(True))
        mnuDocuments.DropDownItems.Add("Document &transformation", Nothing, Sub() TransformDocument(Function() New Operations.DocumentTransformationForm(m_dbApplication, m_config)))
        mnuDocuments.DropDownItems.Add("&Quick transformation", Nothing, Sub() TransformDocument(Function() New Operations.QuickTransformationForm(m_dbApplication, m_config)))
        Operations.ProductionJobs.AddProductionJobs(Me)
        AddJob(mnuPayments, "&Payments", Function() New Operations.PaymentsForm(m_dbApplication, m_dbReplication, m_config))
        AddJob(mnuPayments, "&Advance payment", Function() New AdvancePaymentForm(m_dbApplication, m_dbReplication, m_config))
        ' The bank payments import is a window: its Cancel (a dialog's DialogResult) closes it.
        AddJob(mnuPayments, "&Bank payments import", Function()
                                                          Dim import As New Operations.PaymentsImport.PaymentsImportForm(m_dbApplication, m_config)
                                                          AddHandler import.btnCancel.Click, Sub() import.Close()
                                                          Return import
                                                      End Function)
        ' The payment types are a dialog (its OK and Cancel close it).
        AddJob(mnuPayments, "Payment &types", Function()
                                                   Using types As New Operations.PaymentTypesForm(m_dbApplication, m_dbReplication)
                                                       types.ShowDialog(Me)
                                                   End Using
                                                   Return Nothing
                                               End Function)
        AddJob(mnuPayments, "&Cash book", Function() New Operations.CashBookForm(New Operations.CashBook(m_dbApplication, m_dbReplication, m_config)))
        AddJob(mnuPayments, "T&ips by operator", Function() New Operations.GetTipsByOperatorForm(m_dbApplication, m_dbReplication, m_config))
        mnuMain.Items.Add(mnuPayments)
        AddJob(mnuExchange, "Export to &accounting", Function() New WarehousePro.ExportToAccountingForm(m_dbApplication, m_config))
        AddJob(mnuExchange, "&Import/export between sites", Function() New WarehousePro.ImportExportOperations(m_dbApplication, m_config, CStr(m_dbApplication.ExecuteScalar("SELECT Name FROM users WHERE ID = ?", m_config.ActiveUserID))))
        AddJob(mnuExchange, "Import &lists (partners, items)", Function() New WarehousePro.ImportListsForm(m_dbApplication, m_config))
        AddJob(mnuExchange, "Import from &Excel", Function() ImportedDocument(New WarehousePro.ImportFromExcelForm(m_dbApplication, m_config)))
        AddJob(mnuExchange, "Auto &request", Function() ImportedDocument(New WarehousePro.AutoRequestForm(m_dbApplication, m_config)))
        AddJob(mnuExchange, "&Delete period", Function() New WarehousePro.DeletePeriodForm(m_dbApplication, m_config))
        mnuMain.Items.Add(mnuExchange)
        stsMain.Items.AddRange(New ToolStripItem() {lblStatus, prbPercent, lblObject, lblDatabase})
        Controls.Add(stsMain)
        Controls.Add(mnuMain)
        Delegates.SetMDIStatus = AddressOf SetStatus
        Delegates.SetMDIPercent = AddressOf SetPercent
        Delegates.SetMDIObject = Sub(name As String) lblObject.Text = name
        Delegates.ShowTouchScreen = AddressOf ShowTouchScreen
        Delegates.ToolBarVisibility = AddressOf ToolBarVisibility
        Delegates.ActiveUserChange = AddressOf ActiveUserChange
        Delegates.ActiveUserChangeWithPassword = AddressOf ActiveUserChangeWithPassword
        ' A form that refused to close has already kept the window open (WinForms cancels the closing of the MDI parent).
        Delegates.ExitChangeBase = Sub(cancelled As Boolean) SetStatus(If(cancelled, "Closing was cancelled.", String.Empty))
        Delegates.AutomaticRequest = Sub(objectID As Integer, operatorID As Integer, items As DataTable) _
            ShowChild(Operations.AutomaticDocuments.NewRequestForm(m_dbApplication, m_dbReplication, m_config, objectID, operatorID, items))
        Delegates.AutomaticInboundControl = Sub(acct As Integer, operType As CommonModule.TOperType) _
            ShowChild(Operations.AutomaticDocuments.NewInputControlForm(m_dbApplication, m_dbReplication, m_config, acct, operType))
        Delegates.CreateOperationFromReportResult = AddressOf OpenReportResult
    End Sub

    Public ReadOnly Property Config() As Configuration
        Get
            Return m_config
        End Get
    End Property

    Public ReadOnly Property DatabaseApplication() As Database
        Get
            Return m_dbApplication
        End Get
    End Property

    Public ReadOnly Property DatabaseReplication() As Database
        Get
            Return m_dbReplication
        End Get
    End Property

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)
        OpenDatabases()
    End Sub

    ''' <summary>
    ''' Opens both databases and reads the warehouse's configuration; a database that can't be reached gives a message
    ''' and leaves the window up with no job offered.
    ''' </summary>
    Public Function OpenDatabases() As Boolean
        Dim place As String = String.Format("{0} at {1}", m_config.DatabaseName, m_config.ServerName)
        Try
            Dim dbApplication As Database = m_config.CreateDatabase()
            If Not dbApplication.TestConnection() Then Throw New DatabaseConnectionException("The database can't be reached.")
            ' No one has signed in at the start: the first user of the warehouse (the administrator) works.
            If m_config.ActiveUserID = 0 Then m_config.ActiveUserID = CInt(dbApplication.ExecuteScalar("SELECT MIN(ID) FROM users"))
            m_config.Load(dbApplication)
            Security.UserSecurity.Security.Database = dbApplication
            Security.UserSecurity.Security.ActiveUserID = m_config.ActiveUserID
            Serialization.DatabaseName = m_config.DatabaseName
            m_dbApplication = dbApplication
            m_dbReplication = m_config.CreateDatabase()
            lblDatabase.Text = "Database: " & place
            Text = "Telbebex - " & place
            SetStatus(String.Empty)
            Return True
        Catch ex As Exception
            lblDatabase.Text = "No database"
            SetStatus(ex.Message)
            MessageBox.Show(Me, String.Format("The database {0} could not be opened:{1}{2}", place, Environment.NewLine, ex.Message),
                            Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Adds a job to the menu: its entry opens the form that createForm makes, as an MDI child (none when it makes
    ''' none, e.g. a dialog before it was cancelled).
    ''' </summary>
    Public Function AddJob(ByVal menu As ToolStripMenuItem, ByVal caption As String, ByVal createForm As Func(Of Form)) As ToolStripMenuItem
        Dim item As ToolStripMenuItem = CType(menu.DropDownItems.Add(caption), ToolStripMenuItem)
        AddHandler item.Click, Sub() OpenJob(createForm)
        Return item
    End Function

    Private Sub OpenJob(ByVal createForm As Func(Of Form))
        If m_dbApplication Is Nothing AndAlso Not OpenDatabases() Then Return
        Dim frm As Form = createForm()
        If frm IsNot Nothing Then ShowChild(frm)
    End Sub

    Private Sub ShowChild(ByVal frm As Form)
        frm.MdiParent = Me
        frm.Show()
    End Sub

    ''' <summary>
    ''' Shows an import dialog (Excel, auto request); on OK a new document of the dialog's OperType takes the dialog's
    ''' ImportTable (operations.ImportOperation), and its form is returned, to be saved; Nothing when cancelled.
    ''' </summary>
    Private Function ImportedDocument(ByVal dialog As Form) As Form
        Using dlg As Object = dialog
            If dlg.ShowDialog(Me) <> DialogResult.OK Then Return Nothing
            Dim frm As Operations.OperationsForm = Operations.StockDocumentJobs.NewDocumentForm(dlg.OperType)
            If TypeOf dialog Is WarehousePro.ImportFromExcelForm AndAlso dlg.IsCreditNoteBySum Then CType(frm.Operation, Operations.ReceiveCreditNote).BySum = True
            frm.Operation.ImportOperation(CType(dlg.ImportTable, DataTable))
            Return frm
        End Using
    End Function

    ''' <summary>
    ''' A new document from a price rule or a received RS.GE waybill: an advanced purchase where the result says so, else
    ''' the form of its OperType, takes the result's rows and their partner (operations.ImportOperation), to be saved; an
    ''' advance payment opens the advance payment window of its partner.
    ''' </summary>
    Private Sub OpenReportResult(ByVal result As CommonModule.ReportsResultStructure)
        If result Is Nothing Then Return
        If result.OperType = TOperType.AdvancePayment Then ShowChild(New AdvancePaymentForm(m_dbApplication, m_dbReplication, m_config, result.PartnerID)) : Return
        Dim frm As Operations.OperationsForm = If(result.IsAdvancedPurchase, New Operations.AdvancedPurchaseForm(New Operations.AdvancedPurchase(m_dbApplication, m_dbReplication, m_config)), Operations.StockDocumentJobs.NewDocumentForm(result.OperType))
        frm.Operation.ImportOperation(CType(result.ResultTable, ImportOperationTable))
        ShowChild(frm)
    End Sub

    ''' <summary>
    ''' The quick search's Edit, Print and Transform buttons act as the documents manager's on the document found; its
    ''' Cancel closes it (a window, not a dialog).
    ''' </summary>
    Private Function QuickSearch(ByVal search As Operations.QuickSearchForm) As Form
        AddHandler search.btnCancel.Click, Sub() search.Close()
        AddHandler search.ButtonClickEvent, Sub(buttonName As String, operTypeIndex As Integer, docNumber As Integer, ByRef curForm As Controls.MIForm)
                                                Using manager As New Operations.DocumentsManagerForm(m_dbApplication, m_dbReplication, m_config) With {.MdiParent = Me}
                                                    manager.QuickSearchButtonClick(buttonName, operTypeIndex, docNumber, curForm)
                                                End Using
                                            End Sub
        Return search
    End Function

    ''' <summary>
    ''' Shows the device manager (reports, pay in and out of the fiscal printer), a window of its own beside the main
    ''' window. Closing it only hides it, so the one window keeps its log from one use to the next.
    ''' </summary>
    Private Sub ShowDeviceManager()
        If m_dbApplication Is Nothing AndAlso Not OpenDatabases() Then Return
        If m_deviceManager Is Nothing Then m_deviceManager = New DeviceManagerForm(m_dbApplication, m_config)
        m_deviceManager.Show()
        m_deviceManager.Activate()
    End Sub

    ''' <summary>
    ''' Shows a transformation dialog; the documents manager makes the new document of the chosen kind from the chosen
    ''' documents and opens it.
    ''' </summary>
    Private Sub TransformDocument(ByVal createDialog As Func(Of Controls.MIForm))
        If m_dbApplication Is Nothing AndAlso Not OpenDatabases() Then Return
        Using manager As New Operations.DocumentsManagerForm(m_dbApplication, m_dbReplication, m_config) With {.MdiParent = Me}
            manager.TransformDocument(createDialog())
        End Using
    End Sub

    ''' <summary>
    ''' The touch-screen POS takes the whole window: True opens it as an MDI child on a new sale (or brings the open one
    ''' to the front) and hides the menu and the status bar; False, which the POS sends when it closes, shows them again.
    ''' </summary>
    Public Sub ShowTouchScreen(ByVal show As Boolean)
        If show Then
            Dim frm As Operations.TouchScreenNewForm = MdiChildren.OfType(Of Operations.TouchScreenNewForm)().FirstOrDefault()
            If frm Is Nothing Then
                If m_dbApplication Is Nothing AndAlso Not OpenDatabases() Then Return
                frm = New Operations.TouchScreenNewForm(New Operations.Sale(m_dbApplication, m_dbReplication, m_config, CommonModule.TOperType.TouchScreenSales))
                ' The POS puts the toolbar setting back as it found it when it closes.
                frm.IsToolBar = m_config.ShowToolbar
                frm.MdiParent = Me
                frm.WindowState = FormWindowState.Maximized
                frm.Show()
            End If
            frm.Activate()
        End If
        mnuMain.Visible = Not show
        stsMain.Visible = Not show
    End Sub

    ''' <summary>The window keeps no toolbar beside its menu, which ShowTouchScreen hides and shows: nothing to do.</summary>
    Private Sub ToolBarVisibility()
    End Sub

    ''' <summary>Asks for the password of the user who signs in next.</summary>
    Private Sub ActiveUserChange()
        Using dlg As New Form With {.Text = "Sign in", .FormBorderStyle = FormBorderStyle.FixedDialog, .MinimizeBox = False, .MaximizeBox = False,
                                    .StartPosition = FormStartPosition.CenterParent, .ClientSize = New Size(260, 70)}
            Dim tbPassword As New TextBox With {.UseSystemPasswordChar = True, .Bounds = New Rectangle(10, 10, 240, 20)}
            Dim btnOK As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Bounds = New Rectangle(175, 38, 75, 25)}
            dlg.Controls.AddRange(New Control() {tbPassword, btnOK})
            dlg.AcceptButton = btnOK
            If dlg.ShowDialog(Me) = DialogResult.OK Then ActiveUserChangeWithPassword(False, tbPassword.Text, False)
        End Using
    End Sub

    ''' <summary>
    ''' Signs in the user (not deleted) whose password this is; True when there is one. silent: no message for a wrong
    ''' password; checkOnly: only tells whether the password is a user's (the touch screen's settings), the active user
    ''' stays.
    ''' </summary>
    Public Function ActiveUserChangeWithPassword(ByVal silent As Boolean, ByVal password As String, ByVal checkOnly As Boolean) As Boolean
        If m_dbApplication Is Nothing AndAlso Not OpenDatabases() Then Return False
        Dim userID As Object = m_dbApplication.ExecuteScalar("SELECT ID FROM users WHERE Password = ? AND Deleted = 0", Users.EncryptText(password))
        If userID Is Nothing OrElse IsDBNull(userID) Then
            If Not silent Then MessageBox.Show(Me, "No user has this password.", Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End If
        If Not checkOnly Then
            m_config.ActiveUserID = CInt(userID)
            Security.UserSecurity.Security.ActiveUserID = m_config.ActiveUserID
        End If
        Return True
    End Function

    Public Sub SetStatus(ByVal text As String)
        lblStatus.Text = text
    End Sub

    ''' <summary>
    ''' Shows the percent of a running task; a negative value hides the bar.
    ''' </summary>
    Public Sub SetPercent(ByVal percent As Double)
        prbPercent.Visible = percent >= 0
        If percent >= 0 Then prbPercent.Value = CInt(Math.Min(100, percent))
    End Sub

End Class
