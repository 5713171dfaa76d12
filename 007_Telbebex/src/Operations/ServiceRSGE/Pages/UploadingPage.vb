' Lists waybills from the local database, lets the user pick one, shows its goods, edits
' participant and transport fields, and uploads the result through AsyncWorker. One grid shows
' either _waybillSource (the list) or _detailsSource (the goods of one waybill), and the handlers
' tell the two apart by comparing the grid's DataSource with those instances. A single click
' stores the row's key in _acct and preloads its goods. A double click shows the goods, and Escape
' returns to the list. Upload first checks the connection, the selection and the service user,
' then builds a Waybill from the controls and the goods table and serializes it.
Imports Telbebex.Operations.ServiceRSGE.Configuration
Imports Telbebex.Operations.ServiceRSGE.AsynchronousOperating
Imports Telbebex.Operations.ServiceRSGE.Models
Imports Telbebex.Operations.ServiceRSGE.Infrastructure
Imports Telbebex.Operations.ServiceRSGE.Enums
Imports Telbebex.Operations.ServiceRSGE.Enums.EnumExtensions
Imports Telbebex.Operations.ServiceRSGE.Helpers


Namespace Operations.ServiceRSGE.Pages
Public Class UploadingPage
#Region "Construction"
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

#End Region

#Region "Variables"
    ''' <summary>
    ''' Waybill list, one instance for the page's lifetime; it is cleared before each reload so rows
    ''' do not pile up.
    ''' </summary>
    Private _waybillSource As New DataTable
    ''' <summary>
    ''' Goods of the waybill whose key is in _acct. Handlers treat the grid as showing goods when
    ''' its DataSource is this instance.
    ''' </summary>
    Private _detailsSource As New DataTable
    ''' <summary>
    ''' Key of the selected waybill, read from the first cell of a clicked row. 0 means nothing has
    ''' been selected yet.
    ''' </summary>
    Private _acct As Integer = 0
    ''' <summary>
    ''' Date range passed to LoadWaybills together with _endDate.
    ''' </summary>
    Private _startDate As DateTime?
    Private _endDate As DateTime?
#End Region

#Region "Properties"
    Private ReadOnly Property IsWaybillSelected As Boolean
        Get
            Return _acct > 0
        End Get
    End Property

    ''' <summary>
    ''' Combo indexes start at 0 and the enum values start at 1, so index 0 gives value 1. The combo
    ''' list order must match the enum order.
    ''' </summary>
    Private ReadOnly Property SelectedType As WaybillTypes
        Get
            Return cmbType.SelectedIndex + 1
        End Get
    End Property

    Private ReadOnly Property SelectedTransportType As WaybillTransports
        Get
            Return cmbTransportType?.SelectedIndex + 1
        End Get
    End Property

    Private ReadOnly Property SelectedStatus As WaybillStatuses
        Get
            Return cmbStatus?.SelectedIndex + 1
        End Get
    End Property

    ''' <summary>
    ''' Builds a new Waybill on every read from the current control texts and goods table. Id, the
    ''' check flags, the cost and the payer are fixed strings. BeginDate is the current local time
    ''' in a sortable year-month-day T hour:minute:second form.
    ''' </summary>
    Private ReadOnly Property CurrentWaybill As Waybill
        Get
            Dim waybill = New Waybill With
                          {.Id = 0,
                           .GoodsList = New GoodsList(DataModelConverter.ConvertToGoods(_detailsSource)),
                           .Type = SelectedType.ToStringAsIndex,
                           .BuyerTIN = tbBuyerTIN.Text,
                           .BuyerName = tbBuyerName.Text,
                           .CheckBuyerTIN = "1",
                           .SellerUnId = RSGEClient.User.un_id.ToString,
                           .Status = SelectedStatus.ToStringAsIndex,
                           .BeginDate = Now().ToString("yyyy-MM-ddTHH:mm:ss"),
                           .StartAddress = tbTransportStart.Text,
                           .EndAddress = tbTransportEnd.Text,
                           .CheckDriverTIN = "1",
                           .TransportCost = "0",
                           .TranCostPayer = "2",
                           .Comment = tbNote.Text}

            ' Inner clears BuyerTIN and Transport keeps it. Any other type throws, so such a
            ' waybill cannot be built or uploaded.
            Select Case SelectedType
                Case WaybillTypes.Inner
                    waybill.BuyerTIN = ""
                Case WaybillTypes.Transport
                Case Else
                    Throw New ArgumentException("Unha")
            End Select

            ' Vehicle copies the driver and car boxes with TransId "1". Other sets TransId "4" and
            ' a fixed text. Any other value leaves the transport fields unset.
            Select Case SelectedTransportType
                Case WaybillTransports.Vehicle
                    waybill.TransId = "1"
                    waybill.DriverTIN = tbDriverTIN.Text
                    waybill.CarNumber = tbVehicle.Text
                    waybill.DriverName = tbDriverName.Text
                Case WaybillTransports.Other
                    waybill.TransId = "4"
                    waybill.TransTXT = "Vehicle"
                Case Else
            End Select

            Return waybill
        End Get
    End Property
#End Region

#Region "Private methods"

    ''' <summary>
    ''' The lists come from the helpers, and their order decides which enum value each index maps to
    ''' in the Selected properties.
    ''' </summary>
    Private Sub FillComboBoxes()
        Me.cmbStatus.DataSource = WaybillStatusesHelper.GetListOfStatuses()
        Me.cmbTransportType.DataSource = WaybillTransportsHelper.GetListOfStatuses
        Me.cmbType.DataSource = WaybillTypesHelper.GetListOfStatuses()
    End Sub

    ''' <summary>
    ''' Clears before loading so a reload replaces rows instead of appending them, then binds the
    ''' table to the grid.
    ''' </summary>
    Private Sub LoadWaybillsFromDatabase()
        Me._waybillSource.Clear()
        DatabaseHelper.LoadWaybills(Me._waybillSource, Me._startDate, Me._endDate)
        dataGridView.Display(Me._waybillSource)
    End Sub

    ''' <summary>
    ''' After binding, the plain Measure column is replaced at position 3 by a combo column bound to
    ''' the same Measure field, listing translated measurements. The combo column is named with the
    ''' localized strMeasure text, and the Escape handler removes it by that name.
    ''' </summary>
    Private Sub LoadWaybillDetailsFromDatabase()
        Me._detailsSource.Clear()
        DatabaseHelper.LoadWaybillDetails(Me._detailsSource, _acct)
        ApplyServiceMeasurements(Me._detailsSource)
        Me.dataGridView.Display(Me._detailsSource)
        Me.dataGridView.Columns.Remove("Measure")
        Me.dataGridView.Columns.Insert(3, New DataGridViewComboBoxColumn() With {.Name = Telbebex.Resources.Dictionary.GetResource("strMeasure"),
                                          .DataPropertyName = "Measure",
                                          .DataSource = WaybillMeasurementsHelper.GetTranslatedMeasurements()})
    End Sub

    ''' <summary>
    ''' Blanks every Measure value that IsCorrectMeasurement rejects, so the combo column never
    ''' holds a value missing from its list.
    ''' </summary>
    Private Sub ApplyServiceMeasurements(ByRef dataSource As DataTable)
        For Each row As DataRow In dataSource.Rows
            If Not DataModelConverter.IsCorrectMeasurement(row("Measure").ToString) Then
                row("Measure") = Nothing
            End If
        Next
    End Sub

    ''' <summary>
    ''' Item1 goes to the buyer TIN box and Item2 to the seller name. Setting the TIN text raises
    ''' TbTIN_TextChanged, which starts a name lookup when the text has 9 or more characters.
    ''' </summary>
    Private Sub LoadOperationParticipants()
        Dim participants = DatabaseHelper.LoadOperationParticipant(_acct)
        tbBuyerTIN.Text = participants.Item1
        tbSellerName.Text = participants.Item2
    End Sub

    ''' <summary>
    ''' Serializes whatever the controls and goods table hold at this moment; handling the upload
    ''' result is left to AsyncWorker.
    ''' </summary>
    Private Sub UploadWaybill()
        Dim serializedWaybill = WaybillSerializer.Serialize(CurrentWaybill)
        AsyncWorker.UploadWaybill(serializedWaybill)
    End Sub

    ''' <summary>
    ''' Checks run in order: connection, then selection, then the service user. The first two show a
    ''' status bar message and return False. The last returns the service's answer with no message.
    ''' </summary>
    Private Function PreProcessUploading() As Boolean
        If Not Telbebex.Common.CommonModule.TestInternetConnection() Then
            StatusBarHelper.DisplayErrorMessage(Telbebex.Resources.Dictionary.GetResource("strErrorSendingErrorReport"))
            Return False
        ElseIf Not IsWaybillSelected Then
            StatusBarHelper.DisplayErrorMessage(Telbebex.Resources.Dictionary.GetResource("strNoSelectedWaybill"))
            Return False
        Else
            Return RSGEClient.Client.chek_service_user(RSGEClient.User.UserName, RSGEClient.User.Password, RSGEClient.User.un_id, RSGEClient.User.s_user_id)
        End If
    End Function
#End Region

#Region "Handlers"
    ''' <summary>
    ''' Combos are filled even in the designer. Localization and the database load run only at
    ''' runtime.
    ''' </summary>
    Private Sub DownloadingPage_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        FillComboBoxes()
        If Not Me.DesignMode Then
            Localize()
            LoadWaybillsFromDatabase()
        End If
    End Sub

    Private Sub Localize()
        Me.lblWaybillType.Text = Telbebex.Resources.Dictionary.GetResource("lblWaybillType.Text")
        Me.lblStatus.Text = Telbebex.Resources.Dictionary.GetResource("lblWaybillStatus.Text")
        Me.lblTransportType.Text = Telbebex.Resources.Dictionary.GetResource("lblTransportType.Text")

        Me.lblSellerName.Text = Telbebex.Resources.Dictionary.GetResource("lblSellerName.Text")
        Me.lblSellerTIN.Text = Telbebex.Resources.Dictionary.GetResource("lblSellerTIN.Text")

        Me.lblDriverTIN.Text = Telbebex.Resources.Dictionary.GetResource("lblDriverTIN.Text")
        Me.lblTransportStart.Text = Telbebex.Resources.Dictionary.GetResource("lblTransportStart.Text")
        Me.lblTransportEnd.Text = Telbebex.Resources.Dictionary.GetResource("lblTransportEnd.Text")
        Me.lblDriverName.Text = Telbebex.Resources.Dictionary.GetResource("lblDriverName.Text")
        Me.lblVehicle.Text = Telbebex.Resources.Dictionary.GetResource("lblVehicle.Text")
        Me.lblNote.Text = Telbebex.Resources.Dictionary.GetResource("lblNote.Text")

        Me.lblBuyerName.Text = Telbebex.Resources.Dictionary.GetResource("lblBuyerName.Text")
        Me.lblBuyerTIN.Text = Telbebex.Resources.Dictionary.GetResource("lblBuyerTIN.Text")

        Me.lblFilters.Text = Telbebex.Resources.Dictionary.GetResource("lblFilters.Text")
        Me.lblDateFrom.Text = Telbebex.Resources.Dictionary.GetResource("lblDateFrom.Text")
        Me.lblDateTo.Text = Telbebex.Resources.Dictionary.GetResource("lblDateTo.Text")
        Me.btnUpload.Text = Telbebex.Resources.Dictionary.GetResource("btnUpload.Text")
    End Sub

    ''' <summary>
    ''' Uploads only when every check in PreProcessUploading passes.
    ''' </summary>
    Private Sub BtnUpload_Click(sender As System.Object, e As System.EventArgs) Handles btnUpload.Click
        If PreProcessUploading() Then
            UploadWaybill()
        End If
    End Sub

    ''' <summary>
    ''' Date boxes take no typed text. Enter or F4 opens a calendar; on OK, Tag gets the short date
    ''' string and Text gets the calendar's SystemDate. Delete and Backspace clear both, and any
    ''' other key is suppressed.
    ''' </summary>
    Private Sub OntbDateKeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles tbDateFrom.KeyDown, tbDateTo.KeyDown
        Dim tb = DirectCast(sender, Telbebex.Controls.MITextBox)
        Select Case e.KeyCode
            Case Keys.Enter, Keys.F4
                Dim calendar = New Telbebex.Controls.CalendarForm
                calendar.ShowDialog()
                If calendar.DialogResult = DialogResult.OK Then
                    tb.Tag = calendar.MyCalendar.Date.ToShortDateString
                    tb.Text = calendar.MyCalendar.SystemDate
                    tb.SelectAll()
                End If
                ' Disposed after each use because a new form is created on every key press.
                calendar.Dispose()
            Case Keys.Delete, Keys.Back
                tb.Text = String.Empty
                tb.Tag = Nothing
                e.Handled = False
            Case Else
                e.SuppressKeyPress = True
        End Select
    End Sub

    ''' <summary>
    ''' Runs when the name lookup for the driver TIN finishes, and writes its result into the driver
    ''' name box.
    ''' </summary>
    Private Sub HandleDriverThreadCompletion(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
        Me.tbDriverName.Text = e.Result.ToString
    End Sub

    Private Sub HandleSellerThreadCompletion(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
        Me.tbSellerName.Text = e.Result.ToString
    End Sub

    Private Sub HandleBuyerThreadCompletion(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
        Me.tbBuyerName.Text = e.Result.ToString
    End Sub

    ''' <summary>
    ''' Starts a lookup once the text reaches 9 characters and again on every later change. The
    ''' lookup is routed by control name, and an unlisted name throws.
    ''' </summary>
    Private Sub TbTIN_TextChanged(sender As System.Object, e As System.EventArgs) Handles tbBuyerTIN.TextChanged, tbSellerTIN.TextChanged, tbDriverTIN.TextChanged
        Dim tb = DirectCast(sender, Telbebex.Controls.MITextBox)
        If tb.Text.Length >= 9 Then
            Select Case tb.Name
                Case "tbBuyerTIN"
                    AsyncWorker.GetUserNameByTIN(tb.Text, AddressOf HandleBuyerThreadCompletion)
                Case "tbSellerTIN"
                    AsyncWorker.GetUserNameByTIN(tb.Text, AddressOf HandleSellerThreadCompletion)
                Case "tbDriverTIN"
                    AsyncWorker.GetUserNameByTIN(tb.Text, AddressOf HandleDriverThreadCompletion)
                Case Else
                    Throw New ArgumentException("A case for the currunt parameter is no defined!", NameOf(tb.Name))
            End Select
        End If
    End Sub

    Private Sub DataGridView_CellClick(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dataGridView.CellClick
        ' Header clicks arrive with index -1 and are ignored.
        If e.RowIndex < 0 Or e.ColumnIndex < 0 Then Exit Sub
        ' Rows of the details view are goods, not waybills.
        If dataGridView.DataSource Is _detailsSource Then Exit Sub

        ' If the same waybill is clicked again, its goods are not reloaded, but the participants
        ' are still refreshed.
        Dim clickedAcct As Integer = Me.dataGridView.Rows(e.RowIndex).Cells(0).Value
        If clickedAcct <> _acct Then
            _acct = clickedAcct
            Me._detailsSource.Clear()
            DatabaseHelper.LoadWaybillDetails(Me._detailsSource, _acct)
            ApplyServiceMeasurements(Me._detailsSource)
        End If
        LoadOperationParticipants()
    End Sub

    ''' <summary>
    ''' Switches the grid to the goods view; nothing happens if goods are already shown.
    ''' </summary>
    Private Sub DataGridView_CellDoubleClick(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dataGridView.CellDoubleClick
        If e.RowIndex < 0 Or e.ColumnIndex < 0 Then Exit Sub
        If dataGridView.DataSource IsNot _detailsSource Then
            LoadWaybillDetailsFromDatabase()
        End If
    End Sub

    ''' <summary>
    ''' Escape from the goods view removes the inserted combo column before rebinding the waybill
    ''' list.
    ''' </summary>
    Private Sub DataGridView_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles dataGridView.KeyDown
        If e.KeyCode = Keys.Escape Then
            If dataGridView.DataSource Is _detailsSource Then
                ' The Measure combo column inserted for the goods does not belong to the list of sales.
                dataGridView.Columns.Remove(Telbebex.Resources.Dictionary.GetResource("strMeasure"))
                dataGridView.Display(Me._waybillSource)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Lets only digits, control keys such as Backspace, and '.' into the TIN boxes; Handled
    ''' swallows every other character.
    ''' </summary>
    Private Sub TbOnlyDigits(sender As Object, e As KeyPressEventArgs) Handles tbBuyerTIN.KeyPress, tbSellerTIN.KeyPress, tbDriverTIN.KeyPress
        If Not Char.IsControl(e.KeyChar) _
        AndAlso Not Char.IsDigit(e.KeyChar) _
        AndAlso Not e.KeyChar.Equals("."c) Then
            e.Handled = True
        End If
    End Sub
#End Region

End Class
End Namespace
