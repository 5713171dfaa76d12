' Implements a touch-screen sale form on top of OperationsForm. The constructor marks the
' operation as touch-screen, hides every direct child control and picks a fiscal-printer output
' object from the configured print source. RefreshGoodsButtonsTouchScreen saves the goods view's
' sort and filter, reloads goods, adds an extra group row and rebuilds the views through
' SetNomenclaturesDV. It then makes sure an empty entry row exists. ShowTotals uses IsPayment to
' switch the payment panel against the user button and splitter, and F9/F11 go through the same
' payment handler as the buttons. Dispose detaches handlers and clears the context menus before
' the base disposal.
Imports Telbebex.Common
Imports Telbebex.Controls
Imports Telbebex.Nomenclatures
Imports Telbebex.Resources
Imports Telbebex.Security
Imports Telbebex.WarehousePro

Namespace Operations
Partial Public Class TouchScreenNewForm
    Inherits OperationsForm

#Region "Form's constants and variables"

    Dim NumPadButtonSize As New SizeF(16, 16)
    Dim GoodsButtonSize As New SizeF(32, 24)
    Dim GroupsButtonSize As New SizeF(40, 24)
    Dim TopButtonsSize As New SizeF(14, 12)

    ''' <summary>
    ''' Each FontSize holds Small, Medium and Large values; this one mixes a literal with shared
    ''' constants, while the sets below use literals only.
    ''' </summary>
    Private TSTotalFontSize As New FontSize With {
        .Small = 8,
        .Medium = DGVIEW_LOTS_ROWTEMPLATE_HEIGHT,
        .Large = NUMPAD_FONT_SIZE}
    Private CodeFontSize As New FontSize With {
        .Small = 2,
        .Medium = 2.5,
        .Large = 3}

    Private PriceFontSize As New FontSize With {
        .Small = 4,
        .Medium = 4.5,
        .Large = 5}

    Private NomenclatureFontSize As New FontSize With {
        .Small = PARTNER_FONT_SIZE,
        .Medium = 4,
        .Large = 4.5}

    ''' <summary>
    ''' Holds a {0} placeholder, so the real file name depends on the value formatted into it.
    ''' </summary>
    Private stateFileName As String = "TouchScreenNew_XML{0}.dat"

    ''' <summary>
    ''' Separate NomenclatureContext instances keep views and group selection apart per nomenclature
    ''' kind; contextGoods is the one rebuilt by SetNomenclaturesDV.
    ''' </summary>
    Private context As New NomenclatureContext
    Private contextGoods As New NomenclatureContext
    Private contextObjects As New NomenclatureContext
    Private contextPartners As New NomenclatureContext

    Private watch As New System.Diagnostics.Stopwatch

    Private LParamF9 As IntPtr = 4390913
    Private LParamF11 As IntPtr = 5701633
    Private m_FPSerialNumber As String = String.Empty

    ''' <summary>
    ''' MethodInvoker wrappers let these methods be passed around and invoked as delegates, for
    ''' example through Invoke or BeginInvoke.
    ''' </summary>
    Public Beep As New MethodInvoker(AddressOf MakeBeep)
    ''' <summary>
    ''' The Windows Forms timer interval is in milliseconds, so 166 fires roughly six times per
    ''' second on the UI thread.
    ''' </summary>
    Private WithEvents timerFilter As New System.Windows.Forms.Timer With {.Interval = 166}
    Private NomenclatureFilterDelegate As New MethodInvoker(AddressOf NomenclatureFilter)
    Public SaveOperationStateAsync As New MethodInvoker(AddressOf SaveOperationStateInternal)
    ''' <summary>
    ''' Created unowned and unnamed, so it is visible only inside this process.
    ''' </summary>
    Private saveOperationMutex As New System.Threading.Mutex
    Dim settingsOptions As New DataTable
    Dim printOptions As New DataTable

#End Region

#Region "Нови обекти"

    ''' <summary>
    ''' Plain accessor over m_IsToolBar with no side effects.
    ''' </summary>
    Public Property IsToolBar() As Boolean
        Get
            Return m_IsToolBar
        End Get
        Set(ByVal Value As Boolean)
            m_IsToolBar = Value
        End Set
    End Property

#End Region

    Public Sub New(ByVal op As Sale)
        MyBase.New(op)

        InitializeComponent()
        ' Both the operation object and the form carry the touch-screen flag, so code reading
        ' either one sees the same mode.
        m_operation.IsTouchScreen = True
        isTouchScreen = True
        m_sale = op

        statePersistency = New ElementStatePersistency

        dgView.TabIndex = 0
        dgView.AutoGenerateColumns = False

        ' Hides each direct child of the form; nested controls keep their own Visible value.
        For Each element As Control In Controls
            element.Visible = False
        Next

        ' Any print source not listed leaves FPPrint as Nothing.
        Select Case m_operation.Config.FPPrintSource
            Case Setup.Configuration.TPrintReceiptSource.PrintToFPServerOld
                FPPrint = New PrintToFPServerOld(m_operation.DatabaseReplication, m_operation.Config)
            Case Setup.Configuration.TPrintReceiptSource.PrintToFPManagerNew
                FPPrint = New PrintToFPManagerNew(m_operation.DatabaseReplication, m_operation.Config)
            Case Setup.Configuration.TPrintReceiptSource.PrintToDeviceManager
                FPPrint = New PrintToDeviceManager(m_operation.DatabaseReplication, m_operation.Config)
            Case Setup.Configuration.TPrintReceiptSource.PrintToSmartPrinter
                FPPrint = New PrintToSmartPrinter(m_operation.DatabaseReplication, m_operation.Config)
            Case Else
                FPPrint = Nothing
        End Select
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Released already: Mono disposes a closed MDI child twice.
        If IsDisposed Then Return
        If disposing Then

            If Not components Is Nothing Then
                components.Dispose()

                If Not m_sale Is Nothing Then
                    m_sale.Dispose()
                End If

                If Not timerFilter Is Nothing Then
                    timerFilter.Dispose()
                End If
            End If

            If Not frmNote Is Nothing Then frmNote.Dispose()
            If Not frmMixedPayment Is Nothing Then frmMixedPayment.Dispose()

            ' Detaching the grid handlers leaves the grid holding no delegates that point back
            ' into this form.
            RemoveHandler dgView.CellEnter, AddressOf dgView_CellEnter
            RemoveHandler dgView.CellLeave, AddressOf dgView_CellLeave

            RemoveHandler dgView.CellMouseEnter, AddressOf dgView_CellMouseEnter

            RemoveHandler dgView.CellContentClick, AddressOf dgView_CellContentClick

            ' Reads the last control in pnlGoods, so at least one control must be present when
            ' this runs.
            RemoveHandler pnlGoods.Controls(pnlGoods.Controls.Count - 1).LocationChanged, AddressOf btnGoods_LocationChanged

            context.Dv.RowFilter = GetRowFilterByGoodsGroup(context.Groups.Selected)

            ' Only controls whose exact runtime type is MIRadioButton count as group buttons,
            ' because the check compares types, not inheritance. Every other control, including a
            ' subclass of MIRadioButton, gets the goods-button handlers removed.
            For Each control As Control In pnlGoods.Controls
                If control.GetType Is GetType(MIRadioButton) Then
                    RemoveHandler control.Click, AddressOf GoodsGroups_Click
                    RemoveHandler control.MouseUp, AddressOf GoodsGroups_MouseUp
                    RemoveHandler control.MouseEnter, AddressOf pnlGoodsGroupsButtons_MouseEnter
                Else
                    RemoveHandler control.Click, AddressOf Goods_Click
                    RemoveHandler control.MouseUp, AddressOf Goods_MouseUp
                    RemoveHandler control.MouseEnter, AddressOf pnlGoodsButtons_MouseEnter
                End If
            Next
            ' Clearing comes after the handler loop, because the loop enumerates the same
            ' collection.
            pnlGoods.Controls.Clear()

            If Not mnuNomenclatureContext Is Nothing Then
                ' Each item gets every listed handler removed; RemoveHandler for a delegate that
                ' was never attached does nothing, so one loop covers items wired to either
                ' handler.
                For Each item As ToolStripMenuItem In mnuNomenclatureContext.Items
                    RemoveHandler item.Click, AddressOf btnNomenclatureContextMenuEdit_Click
                    RemoveHandler item.Click, AddressOf btnNomenclatureContextMenuPicture_Click
                Next
                mnuNomenclatureContext.Items.Clear()
            End If

            If Not mnuNomenclatureGroupContext Is Nothing Then
                For Each item As ToolStripMenuItem In mnuNomenclatureGroupContext.Items
                    RemoveHandler item.Click, AddressOf btnNomenclatureGroupContextMenuEdit_Click
                    RemoveHandler item.Click, AddressOf btnNomenclatureGroupContextMenuPicture_Click
                    RemoveHandler item.Click, AddressOf btnGroupUp_Click
                    RemoveHandler item.Click, AddressOf btnGroupDown_Click
                Next
                mnuNomenclatureGroupContext.Items.Clear()
            End If

            If Not mnuPaymentsContext Is Nothing Then
                For Each item As ToolStripMenuItem In mnuPaymentsContext.Items
                    RemoveHandler item.Click, AddressOf btnPayment_Click
                Next
                mnuPaymentsContext.Items.Clear()
            End If

            ' The menus are disposed only after their items were detached and cleared, and the
            ' fields are set to Nothing so later checks skip them.
            If Not mnuPaymentsContext Is Nothing Then
                mnuPaymentsContext.Dispose()
                mnuPaymentsContext = Nothing
            End If

            If Not mnuNomenclatureContext Is Nothing Then
                mnuNomenclatureContext.Dispose()
                mnuNomenclatureContext = Nothing
            End If

            If Not mnuNomenclatureGroupContext Is Nothing Then
                mnuNomenclatureGroupContext.Dispose()
                mnuNomenclatureGroupContext = Nothing
            End If

        End If
        ' Base disposal runs whether or not disposing is True.
        MyBase.Dispose(disposing)
    End Sub

    Protected Overrides Sub RefreshGoodsButtonsTouchScreen()
        ' Sort and filter are captured before LoadGoods so the rebuilt view can reuse them.
        Dim sort As String = contextGoods.Dv.Sort
        Dim filter As String = contextGoods.Dv.RowFilter

        tempSettings.IsAvailable = m_goods.ShowAvailableItems
        SetSettingsFilters()

        LoadGoods(False)

        m_goods.Nomenclature_Groups.SkipDefaultGroup = True
        ' Adds a row with the values 1, -1 and the localized goods caption to the groups table
        ' each time goods are reloaded.
        m_goods.Nomenclature_Groups.Groups.Tables(0).Rows.Add(1, -1, Dictionary.GetResource("strGoods"))

        SetNomenclaturesDV(sort, filter)

        AddAndRefreshNomenclatures(True)

        ' When the current grid row holds a real good (GoodId 57, say), an empty row is appended
        ' for the next entry and the grid's own new-row line is turned off. With GoodId 0 the
        ' current row is already blank, so nothing is added.
        If dgView.CurrentCell IsNot Nothing AndAlso CInt(m_operation.OperationTable.Rows(dgView.CurrentCell.RowIndex)("GoodId")) <> 0 Then
            m_operation.AddEmptyRow()
            dgView.AllowNewRow = False
            DisableInvalidRow()
        End If

        RefreshRowNumberDisplay(False)

        ' With no current row it falls back to the last row; on an empty grid that index is -1.
        Dim index As Integer = If(dgView.CurrentRow IsNot Nothing, dgView.CurrentRow.Index, dgView.Rows.Count - 1)
        FocusOnCell(index, "Name")
        controlOnFocus = dgView.CurrentCell
    End Sub

    Private Sub SetNomenclaturesDV(Optional ByVal sort As String = Nothing, Optional ByVal filter As String = Nothing)
        contextGoods.Groups.Dv = New DataView(m_goods.Nomenclature_Groups.Groups.Tables(0))
        ' Keeps only groups whose code is shorter than four characters: a code "01" stays, "0101"
        ' is dropped.
        contextGoods.Groups.Dv.RowFilter = "LEN(code)<4"
        contextGoods.Groups.Dv.Sort = "Name ASC"
        ' Restores the selected group index from m_goodsGroups against the new, name-sorted view.
        contextGoods.Groups.RestoreIndex(m_goodsGroups)

        contextGoods.Dv = New DataView(m_goods.NomenclatureDataSet.Tables(0))
        ' With the optional arguments left out, Nothing is passed straight into Sort and
        ' RowFilter.
        contextGoods.Dv.Sort = sort
        contextGoods.Dv.RowFilter = filter
    End Sub

    Protected Overrides Sub FixBindingContextTouchScreen()
        If Not pnlLeft.Controls.Contains(dgView) Then
            ' Controls.Add re-parents dgView onto the form itself whenever pnlLeft does not hold
            ' it.
            Controls.Add(dgView)
        End If
    End Sub

    Protected Overrides Sub SetAvailableGoods()
        m_goods.ShowAvailableItems = tempSettings.IsAvailable
    End Sub

    Protected Overrides Sub ClearControls()
        MyBase.ClearControls()
        ' The caption format receives an empty second argument, and Trim removes the leftover
        ' spacing.
        lblTSTotal.Text = String.Format(m_operation.GetResourceString("strTotalSumCaption"), Format(m_operation.TotalSum, "#0.00"), String.Empty).Trim
        lblTSTotal.Visible = True
        FocusOnCell(0, "Name")
    End Sub

    Protected Overrides Function ValidateOperationFields(Optional ByVal validateOnly As Boolean = False) As Boolean
        ' The touch-screen form does no field validation; every call passes.
        Return True
    End Function

    Protected Overrides Sub ShowTotals()
        ' The payment panel is enabled exactly when the user button and the splitter are disabled,
        ' and the reverse.
        pnlPayments.Enabled = IsPayment()
        btnUser.Enabled = Not pnlPayments.Enabled
        splLeftRight.Enabled = Not pnlPayments.Enabled
        lblTSTotal.Text = String.Format(m_operation.GetResourceString("strTotalSumCaption"), Format(m_operation.TotalSum, "#0.00"), String.Empty).Trim
        If pnlPayments.Enabled Then
            If SkinManager.ApplySkin Then
                ' With a skin applied, a dark enabled color (brightness 0.3, for example) gets
                ' LightYellow and a light one (0.7) gets DarkCyan for contrast.
                If SkinManager.EnabledColor.GetBrightness < 0.5 Then
                    lblTSTotal.BackColor = Color.LightYellow
                Else
                    lblTSTotal.BackColor = Color.DarkCyan
                End If
            Else
                lblTSTotal.BackColor = Color.LightYellow
            End If
        Else
            lblTSTotal.BackColor = Color.Transparent
        End If
        lblTSTotal.Visible = True
    End Sub

    Private Function IsPayment() As Boolean

        ' Payment is possible when the total is above zero, or when selling without price is
        ' allowed and either the grid has no data source or rows exist. For example, with no-price
        ' sales allowed, a total of 0 and a single blank row (GoodId 0), the result is False.
        Dim res As Boolean = m_operation.Config.AllowSaleWithNoPrice AndAlso dgView.DataSource Is Nothing

        res = res OrElse m_operation.TotalSum > 0.0
        ' Reading a column of a deleted row throws, so in that case only the row count is checked.
        If m_operation.OperationTable.Rows.Count > 0 AndAlso m_operation.OperationTable.Rows(0).RowState = DataRowState.Deleted Then
            res = res OrElse _
                   (m_operation.Config.AllowSaleWithNoPrice AndAlso m_operation.OperationTable.Rows.Count > 0)
        Else
            res = res OrElse _
                  (m_operation.Config.AllowSaleWithNoPrice AndAlso m_operation.OperationTable.Rows.Count > 0 _
                   AndAlso CInt(m_operation.OperationTable.Rows(0)("GoodId")) <> 0)
        End If

        Return res

    End Function

    Protected Overrides Sub SetPrintReceiptFlag()
        ' Receipt printing follows the permission on the sales print-receipt menu item; any state
        ' other than Available turns it off.
        If UserSecurity.Security.GetControlSetting("mnuOperSalesmnuPrintReceipt") = PermisionType.Available Then
            mustPrintReceipt = True
        Else
            mustPrintReceipt = False
        End If
    End Sub

    Protected Overrides Sub RequestPrintCashReceipt()
        ' A null mustPrintReceipt counts as False; without printing, the operation is still marked
        ' as having its receipt created.
        If m_operation.Config.PrintToFP AndAlso mustPrintReceipt.GetValueOrDefault() Then
            PrintCashReceipt()
        Else
            m_operation.BONCreated = True
        End If
    End Sub

    Protected Overrides Sub OnOperationsFormKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        Select Case e.KeyCode
            ' F9 is marked handled only when cash payment is enabled. F11 is always marked
            ' handled, with Ctrl+F11 going to combined payment and a plain F11 to card.
            Case Keys.F9
                If btnPaymentCash.Enabled Then
                    e.Handled = True
                    btnPayment_Click(btnPaymentCash, New EventArgs)
                End If
            Case Keys.F11
                If e.Control Then
                    If btnPaymentCombined.Enabled Then
                        btnPayment_Click(btnPaymentCombined, New EventArgs)
                    End If
                Else
                    If btnPaymentCard.Enabled Then
                        btnPayment_Click(btnPaymentCard, New EventArgs)
                    End If
                End If
                e.Handled = True
        End Select
    End Sub

    Protected Overrides Sub LogAdvancedData(Optional ByVal mustLog As Boolean = False)
        Try
            ' Unless mustLog is set, logging needs advanced logging turned on, an active editor
            ' with text and a Double cell value. A message is built only when the edited text
            ' parses to a number different from the stored value.
            If mustLog OrElse (m_operation.Config.MustLogAdvancedData AndAlso _
                               dgView.EditingControl IsNot Nothing AndAlso _
                               dgView.EditingControl.Text <> String.Empty AndAlso _
                               TypeOf dgView.CurrentCell.Value Is Double) Then
                Dim newValue As Double
                If Double.TryParse(dgView.EditingControl.Text, newValue) AndAlso _
                   CDbl(dgView.CurrentCell.Value) <> newValue Then
                    Dim message As String = Nothing
                    Select Case dgView.CurrentCell.ColumnIndex
                        Case dgView.Columns("Quantity").Index
                            Dim measure As String = Dictionary.GetResource("strMeasureNumber")
                            If dgView.Columns.Contains("Measure") Then
                                ' Name and measure come from previousRow, while the row number
                                ' shown comes from the current row.
                                measure = CStr(dgView.Rows(previousRow).Cells("Measure").Value)
                            End If
                            ' Editing row 3 to 2 gives a message like "<change caption>: 3. <name>
                            ' - 2.000 <measure>", with the quantity formatted by the configured
                            ' format string.
                            message = String.Format("{0}: {1}. {2} - {3} {4}", _
                                                    m_operation.GetResourceString("strChangeQtty"), _
                                                    dgView.CurrentRow.Index + 1, _
                                                    CStr(dgView.Rows(previousRow).Cells("Name").Value), _
                                                    Format(CDbl(dgView.EditingControl.Text), _
                                                           m_operation.Config.StringFormatQuantity), _
                                                    measure)


                        Case dgView.Columns("PriceOut").Index
                            message = String.Format("{0}: {1}. {2} - {3}", _
                                                    m_operation.GetResourceString("strChangePrice"), _
                                                    dgView.CurrentRow.Index + 1, _
                                                    CStr(dgView.Rows(previousRow).Cells("Name").Value), _
                                                    Format(CDbl(dgView.EditingControl.Text), _
                                                           m_operation.Config.StringFormatPrice))
                    End Select
                    ' The message goes to the string overload through BeginInvoke, so writing
                    ' happens on a thread-pool thread. For columns other than Quantity and
                    ' PriceOut the message stays Nothing.
                    Dim del As New LogAdvancedDataDelegate(AddressOf LogAdvancedData)
                    del.BeginInvoke(message, Nothing, Nothing)
                End If
            End If
        Catch ex As Exception
            ' Any failure here is written to the error log and never reaches the caller.
            WriteError(ex, "TouchScreenNewForm.LogAdvancedData")
        End Try
    End Sub
End Class
End Namespace
