' Runs the touch-screen sale form. It numbers the operation's rows and updates the lblUSNTS status
' label, builds the settings grid from tempSettings, and fills the group and goods button panels
' to match the space available. On Shown, the form first re-selects a saved group. It then adds
' the group buttons, resizes, adds the goods buttons and sets the highlight rectangle. After that
' it restores a suspended or passed operation and renumbers the rows. The order matters: goods
' buttons must exist before SetGoodsRectangle and CalculateGoodsPerRow run, and the group-button
' count sets context.Groups.PerPage. m_operation.OperationTable, context, tempSettings and
' mnuPaymentsContext.Tag are shared across these steps.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Globalization
Imports System.Security.Permissions
Imports Telbebex.Common.CommonModule
Imports Telbebex.Common.OperationsModule
Imports Telbebex.Controls
Imports Telbebex.DBSetup.SetupLogic
Imports Telbebex.Nomenclatures
Imports Telbebex.Reports
Imports Telbebex.Reports.ReportTypes
Imports Telbebex.Resources
Imports Telbebex.Setup
Imports Telbebex.Setup.Configuration

Namespace Operations
    Partial Public Class TouchScreenNewForm
        Inherits OperationsForm

#Region " Variables "


#End Region

#Region " Controls "

#End Region

#Region "Methods"

        ''' <summary>
        ''' Refresh visualization of the row numbers in the grid.
        ''' </summary>
        ''' <param name="withFocus">Gets a value that indicates if the grid has focus.</param>
        ''' <remarks></remarks>
        Protected Overrides Sub RefreshRowNumberDisplay(Optional withFocus As Boolean = True)
            ' Numbering only happens in touch-screen mode and only when the operation table has a
            ' RowNumberDisplay column; otherwise the method does nothing.
            If isTouchScreen AndAlso m_operation.OperationTable.Columns.Contains("RowNumberDisplay") Then
                With CType(dgView.DataSource, BindingSource)
                    ' List-changed events are paused while every row is rewritten, so the bound
                    ' grid does not redraw once per row. The column is writable only for the
                    ' duration of the loop.
                    .RaiseListChangedEvents = False
                    m_operation.OperationTable.Columns("RowNumberDisplay").ReadOnly = False
                    ' i is the 1-based number given to each data row in table order, so after the
                    ' loop it equals the row count plus one.
                    Dim i As Integer = 1
                    Dim msg As String = Dictionary.GetResource("strNoECRConnection")
                    For Each dataRow As DataRow In m_operation.OperationTable.Rows
                        ' On the first row, the label is reset when the grid has exactly two rows
                        ' and the second has an empty Name. The first item's DisplaySum must also
                        ' equal its PriceOut (ratio 1, e.g. 5.00 / 5.00) or be zero. Finally,
                        ' either focus was requested or that item's Quantity is zero. On later
                        ' rows, the label is reset only if it still shows the strNoECRConnection
                        ' text.
                        If i = 1 AndAlso (dgView.Rows.Count = 2 AndAlso String.IsNullOrEmpty(dgView.Item("Name", 1).Value) AndAlso ((CDbl(dgView.Item("DisplaySum", 0).Value) / CDbl(dgView.Item("PriceOut", 0).Value) = 1) OrElse (CInt(dgView.Item("DisplaySum", 0).Value) = 0)) AndAlso (withFocus OrElse Not withFocus AndAlso CInt(dgView.Item("Quantity", 0).Value) = 0)) OrElse (i > 1 AndAlso Me.lblUSNTS.Text = msg) Then
                            Me.lblUSNTS.Text = Dictionary.GetResource("strIsPing")
                            Me.lblUSNTS.ForeColor = Me.lblMode.ForeColor
                            ' The text is always set, but the label only shows when the
                            ' configuration's isRegulation18 flag is on.
                            Me.lblUSNTS.Visible = m_operation.Config.isRegulation18
                            Try
                                ' BeginInvoke queues SetlblUSNTS on the form's UI thread to run
                                ' after the current work, and any exception from queuing it is
                                ' ignored.
                                Me.BeginInvoke(New MethodInvoker(AddressOf SetlblUSNTS))
                            Catch ex As Exception

                            End Try
                        End If
                        dataRow("RowNumberDisplay") = i
                        i += 1
                    Next
                    ' i equal to 2 means the table held exactly one row, and in that case
                    ' SetlblUSNTS is queued whether or not the condition above matched.
                    If i = 2 Then
                        Try
                            Me.BeginInvoke(New MethodInvoker(AddressOf SetlblUSNTS))
                        Catch ex As Exception

                        End Try
                    End If
                    m_operation.OperationTable.Columns("RowNumberDisplay").ReadOnly = True
                    .RaiseListChangedEvents = True
                    If withFocus Then
                        ' With focus requested, the cursor moves to the Name cell of the last grid
                        ' row.
                        FocusOnCell(dgView.Rows.Count - 1, "Name")
                    End If
                End With
            End If
        End Sub

        ''' <summary>
        ''' Disables the focus event of all the buttons on a given panel.
        ''' </summary>
        ''' <param name="pnl">The given panel.</param>
        ''' <remarks></remarks>
        Private Sub DisableFocus(pnl As Panel)
            ' Each child control of the panel is treated as an MIButton and passed to the
            ' single-button overload.
            If pnl IsNot Nothing AndAlso pnl.Controls IsNot Nothing Then
                For Each btn As MIButton In pnl.Controls
                    DisableFocus(btn)
                Next
            End If
        End Sub

        ''' <summary>
        ''' Disables the focus even of a given button.
        ''' </summary>
        ''' <param name="btn">The given button.</param>
        ''' <remarks></remarks>
        Private Sub DisableFocus(btn As MIButton)
            Try
                ' SetStyle is protected on Control, so it is found by reflection with Instance and
                ' NonPublic flags. Clearing ControlStyles.Selectable stops the button from
                ' receiving focus. Any reflection failure is ignored and the button keeps its
                ' style.
                Dim setStyle As Reflection.MethodInfo = btn.[GetType]().GetMethod("SetStyle", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
                If setStyle IsNot Nothing Then
                    setStyle.Invoke(btn, New Object() {ControlStyles.Selectable, False})
                End If
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Sets initialise settings options .
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub InitializeSettings()
            ' Columns and rows are cleared before being added again, so repeated calls rebuild the
            ' lookup tables instead of failing on duplicate column names.
            settingsOptions.Columns.Clear()
            settingsOptions.Rows.Clear()
            settingsOptions.Columns.Add("Index", GetType(Integer))
            settingsOptions.Columns.Add("Name", GetType(String))
            ' Index 1 stands for active and 0 for inactive, the same pairing StatusDisplay uses
            ' for True and False.
            settingsOptions.Rows.Add(1, Dictionary.GetResource("strActive"))
            settingsOptions.Rows.Add(0, Dictionary.GetResource("strNoActive"))

            printOptions.Columns.Clear()
            printOptions.Rows.Clear()
            printOptions.Columns.Add("Index", GetType(Integer))
            printOptions.Columns.Add("Name", GetType(String))
            ' The print options use TStandartPrint values as their Index, matching the cases in
            ' StatusDisplayPrint.
            printOptions.Rows.Add(TStandartPrint.Ever, Dictionary.GetResource("strEver"))
            printOptions.Rows.Add(TStandartPrint.Question, Dictionary.GetResource("strQuestion"))
            printOptions.Rows.Add(TStandartPrint.Never, Dictionary.GetResource("strNever"))
        End Sub

        Private Function StatusDisplay(settingsStatus As Boolean) As String
            ' IIf evaluates both resource lookups before it chooses, and its Object result is
            ' converted to String on return.
            Return IIf(settingsStatus, Dictionary.GetResource("strActive"), Dictionary.GetResource("strNoActive"))
        End Function


        ''' <summary>
        ''' Maps a stored print action to its display text. Any byte that is not one of the three
        ''' TStandartPrint values gives an empty string.
        ''' </summary>
        Private Function StatusDisplayPrint(settingsStatus As Byte) As String
            Dim result As String
            Select Case settingsStatus
                Case TStandartPrint.Ever
                    result = Dictionary.GetResource("strEver")
                Case TStandartPrint.Question
                    result = Dictionary.GetResource("strQuestion")
                Case TStandartPrint.Never
                    result = Dictionary.GetResource("strNever")
                Case Else
                    result = String.Empty
            End Select
            Return result
        End Function


        ''' <summary>
        ''' Initializes grid view columns.
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub InitGridViewColumns()
            Dim gridColumn As New DataGridViewColumn()
            ' The grid is cleared so each call rebuilds the rows from the current tempSettings
            ' values.
            dgViewSettings.Columns.Clear()
            dgViewSettings.Rows.Clear()

            gridColumn = New MIDataGridViewTextBoxColumn()
            gridColumn.HeaderText = "Опция"
            gridColumn.DataPropertyName = "SettingName"
            gridColumn.Name = "SettingName"
            gridColumn.MinimumWidth = 50
            gridColumn.FillWeight = 80
            gridColumn.ReadOnly = True
            dgViewSettings.Columns.Add(gridColumn)


            ' The hidden SettingValue column holds the raw setting behind each row (an ID, a
            ' Boolean or a print byte), while Status shows its text.
            gridColumn = New MIDataGridViewTextBoxColumn()
            gridColumn.DataPropertyName = "SettingValue"
            gridColumn.Name = "SettingValue"
            gridColumn.MinimumWidth = 50
            gridColumn.FillWeight = 80
            gridColumn.ReadOnly = True
            gridColumn.Visible = False
            dgViewSettings.Columns.Add(gridColumn)

            ' Status is a combo column. Rows 0 and 1 swap their Status cell for a plain text cell
            ' because they show a name, not an option list.
            gridColumn = New MIDataGridViewOperationsComboBoxColumn()
            gridColumn.HeaderText = "Статус"
            gridColumn.DataPropertyName = "Status"
            gridColumn.Name = "Status"
            gridColumn.MinimumWidth = 50
            gridColumn.FillWeight = 30
            dgViewSettings.Columns.Add(gridColumn)

            dgViewSettings.Rows.Add()
            ' In row 0, SettingValue holds tempSettings.ObjectID, but the text shown is
            ' m_objects.Object.Name, which is not looked up by that ID here.
            dgViewSettings.Rows(0).Cells("SettingName").Value = Dictionary.GetResource("strObject")
            dgViewSettings.Rows(0).Cells("SettingValue").Value = tempSettings.ObjectID
            Dim textBox As New TextBoxCell()
            textBox.Value = m_objects.Object.Name
            dgViewSettings.Rows(0).Cells(2) = textBox

            dgViewSettings.Rows.Add()
            dgViewSettings.Rows(1).Cells("SettingName").Value = Dictionary.GetResource("strDefaultCustomer")
            dgViewSettings.Rows(1).Cells("SettingValue").Value = tempSettings.PartnerID
            Dim textBoxStatus As New TextBoxCell()
            ' Find positions m_partners on the default partner, so Partner.Company shows that
            ' partner's name in row 1.
            m_partners.Find(tempSettings.PartnerID)
            textBoxStatus.Value = m_partners.Partner.Company
            dgViewSettings.Rows(1).Cells("Status") = textBoxStatus

            ' The remaining rows are added by position as SettingName, SettingValue, Status, so
            ' the argument order must match the column order. This fixes the print option at row 2
            ' and the Boolean options at rows 3 to 12.
            dgViewSettings.Rows.Add(Dictionary.GetResource("lblPrint.Text"), tempSettings.PrintAction, StatusDisplayPrint(tempSettings.PrintAction))
            dgViewSettings.Rows.Add(Dictionary.GetResource("strIsVeryUsed"), tempSettings.IsVeryUsed, StatusDisplay(tempSettings.IsVeryUsed))
            ' The label is lower-cased and then title-cased with the current culture, e.g. "ONLY
            ' IN STOCK" becomes "Only In Stock".
            dgViewSettings.Rows.Add(CultureInfo.CurrentCulture.TextInfo.ToTitleCase(Dictionary.GetResource("chbQttyOnly.Text").ToLower()), tempSettings.IsAvailable, StatusDisplay(tempSettings.IsAvailable))
            dgViewSettings.Rows.Add(Dictionary.GetResource("strGroupGoods"), tempSettings.IsGroupSimilarItems, StatusDisplay(tempSettings.IsGroupSimilarItems))
            ' The form-level isGroupSimilarItems flag takes the setting's value at the time the
            ' grid is built.
            isGroupSimilarItems = tempSettings.IsGroupSimilarItems
            dgViewSettings.Rows.Add(Dictionary.GetResource("strCode"), tempSettings.IsCode, StatusDisplay(tempSettings.IsCode))
            dgViewSettings.Rows.Add(Dictionary.GetResource("strPrice"), tempSettings.IsPrice, StatusDisplay(tempSettings.IsPrice))
            dgViewSettings.Rows.Add(Dictionary.GetResource("strPictures"), tempSettings.IsImage, StatusDisplay(tempSettings.IsImage))
            dgViewSettings.Rows.Add(Dictionary.GetResource("strSoundNotification"), tempSettings.IsSound, StatusDisplay(tempSettings.IsSound))
            dgViewSettings.Rows.Add(Dictionary.GetResource("GoodsForm.btnDelete.ToolTip"), tempSettings.IsDeleteRow, StatusDisplay(tempSettings.IsDeleteRow))
            dgViewSettings.Rows.Add(Dictionary.GetResource("strTO"), tempSettings.IsDiscount, StatusDisplay(tempSettings.IsDiscount))
            dgViewSettings.Rows.Add(Dictionary.GetResource("strHeaderStoreQtty"), tempSettings.IsStoreQuantity, StatusDisplay(tempSettings.IsStoreQuantity))
        End Sub

        ''' <summary>
        ''' Returns the gradient brush to paint on a given rectangle.
        ''' </summary>
        ''' <param name="r">The given rectangle.</param>
        ''' <param name="isMirror">Is the brush mirrored.</param>
        Private Function GetLinearGradientBrush(r As Rectangle, Optional isMirror As Boolean = False) As LinearGradientBrush
            Dim color1 As Color
            Dim color2 As Color
            ' A dark skin background (brightness below 0.5) gets a white fade; otherwise the fade
            ' is black. Either fade goes from alpha 96 to fully transparent.
            If SkinManager.ApplySkin AndAlso SkinManager.BackgroundImageColor.GetBrightness() < 0.5 Then
                color1 = Color.FromArgb(96, Color.White)
                color2 = Color.FromArgb(0, Color.Black)
            Else
                color1 = Color.FromArgb(96, Color.Black)
                color2 = Color.FromArgb(0, Color.White)
            End If
            ' Mirroring swaps the two colours, so the opaque end moves from the left edge to the
            ' right.
            If isMirror Then
                Dim tmp As Color = color1
                color1 = color2
                color2 = tmp
            End If
            ' In Horizontal mode, color1 sits at the rectangle's left edge and color2 at its right
            ' edge.
            Return New LinearGradientBrush(r, color1, color2, LinearGradientMode.Horizontal)
        End Function

        ''' <summary>
        ''' Sets the selected goods rectangle.
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub SetGoodsRectangle()
            ' The rectangle keeps the panel's width, and its height reaches the bottom of the last
            ' goods button plus that button's bottom margin, e.g. bottom 400 and margin 3 give
            ' 403. AddGoodsButtons always leaves at least one button for this to read.
            Dim tempRect As Rectangle = pnlGoods.ClientRectangle
            tempRect.Height = pnlGoods.Controls(pnlGoods.Controls.Count - 1).Bounds.Bottom + pnlGoods.Controls(pnlGoods.Controls.Count - 1).Margin.Bottom
            pnlGoods.SelectedRectangle = tempRect
            pnlGoods.Brush = GetLinearGradientBrush(tempRect)
        End Sub


        ''' <summary>
        ''' Handles the TouchScreenForm Shown event, shows the buttons.
        ''' </summary>
        ''' <param name="sender">Event's owner.</param>
        ''' <param name="e">Event's arguments.</param>
        ''' <remarks></remarks>
        Private Sub TouchScreenForm_Shown(sender As System.Object, e As EventArgs) Handles Me.Shown
            pnlTouchScreen.Visible = True

            ' When set, btnGroupsUp.Tag holds a list whose item 1 is a group ID and item 0 an
            ' index. The matching row in context.Groups.Dv becomes the selected group before any
            ' buttons are built.
            If btnGroupsUp.Tag IsNot Nothing Then
                Dim currentGroup As List(Of Object) = DirectCast(btnGroupsUp.Tag, List(Of Object))
                For Each row As DataRowView In context.Groups.Dv
                    If CInt(row(0)) = CInt(currentGroup(1)) Then
                        context.Groups.Selected = row
                        context.Groups.Index = CInt(currentGroup(0))
                        Exit For
                    End If
                Next
            End If


            ' Group buttons come first because their count sets PerPage below. Goods buttons
            ' follow the selected group's filter and must exist before SetGoodsRectangle and the
            ' goodsPerRow check.
            AddGoodsGroupsButtons()
            ResizeButtons()
            AddGoodsButtons()

            SetGoodsRectangle()

            context.Groups.PerPage = pnlGoodsGroups.Controls.Count
            RefreshGoodsGroupsButtons(0)

            InitializeSortButtons()
            SetGoodsSort(btnNameSort, False)
            SetControlsPermissions()

            splLeftRightMoved()
            SetCaption()

            ' Set navigation visibility and panel width.
            If goodsPerRow <= 2 Then
                ' goodsPerRow was counted by AddGoodsButtons; with two or fewer per row, the first
                ' navigation column is replaced by a 30 percent column.
                Me.tbNavigation.Visible = False
                Me.pnlNavigation.ColumnStyles.RemoveAt(0)
                Me.pnlNavigation.ColumnStyles.Insert(0, New ColumnStyle(SizeType.Percent, 30))
            End If

            ' The right side must fit two goods buttons and one group button, converted from
            ' millimetres, plus 18 pixels; the left side must be at least 130 millimetres wide.
            Me.splLeftRight.MinExtra = MillimetresToPixels(2 * GoodsButtonSize.Width + GroupsButtonSize.Width) + 18
            Me.splLeftRight.MinSize = MillimetresToPixels(130)

            Me.DoubleBuffered = True
            ' The operation to restore comes from btnExit.Tag, or from mnuPaymentsContext.Tag when
            ' that is Nothing. Passing it ByRef lets the restore clear only this local copy.
            Dim temp As Object = If(Me.btnExit.Tag, Me.mnuPaymentsContext.Tag)
            RestoreOperationState(temp)
            ' Renumbering after the restore gives restored rows their numbers, and the default
            ' withFocus of True puts the cursor in the last row's Name cell.
            RefreshRowNumberDisplay()

            DisableInvalidRow()

            CreateNomenclatureContextMenu(mnuNomenclatureContext)
            CreateNomenclatureGroupContextMenu(mnuNomenclatureGroupContext)

            ' btnCollapse.Tag carries the number pad's collapsed state as a Boolean.
            Me.SetNumPadState(CBool(Me.btnCollapse.Tag))
            ' The active user is loaded by the configured ID and then made current with Find.
            m_users.Load(CLng(m_operation.Config.ActiveUserID))
            m_users.Find(m_users.ActiveUserID)
            AddHandler dgView.CellContentClick, AddressOf dgView_CellContentClick
            Me.btnPaymentOthers.ContextMenuStrip = mnuPaymentsContext

            ' Group buttons are refreshed a second time, after permissions, the restore and the
            ' partner change have run.
            RefreshGoodsGroupsButtons(0)
        End Sub


        ''' <summary>
        ''' Performs the tasks for a partner change.
        ''' </summary>
        ''' <param name="partnerID">The partner's ID.</param>
        ''' <remarks></remarks>
        Private Sub PerformPartnerChange(partnerID As Integer)
            ' A partner change reloads the nomenclature for that partner, refreshes it, and
            ' reapplies the current context.Sort.
            NomenclatureChange(partnerID)
            AddAndRefreshNomenclatures(False)
            SetGoodsSort(context.Sort, True)
        End Sub


        ''' <summary>
        ''' Restores the state of a suspended operation.
        ''' </summary>
        ''' <param name="tag">The given object.</param>
        ''' <remarks></remarks>
        Private Sub RestoreOperationState(ByRef tag As Object)
            ' Any exception is logged with WriteError, and the rest of the restore is skipped.
            Try
                Dim operationTable As New DataTable()

                ' There are three cases: a suspended operation, a plain DataTable, or neither
                ' while mnuPaymentsContext.Tag is still set (a revert).
                If TypeOf tag Is SuspendedOperation Then
                    Dim suspended As SuspendedOperation = DirectCast(tag, SuspendedOperation)
                    operationTable = suspended.OperationTable

                    ' XF-75
                    m_OldPartnerID = m_operation.PartnerID
                    ' The current partner was saved in m_OldPartnerID just above so a later revert
                    ' can switch back. The partner change only runs when the suspended partner
                    ' differs.
                    If m_operation.PartnerID <> suspended.PartnerID Then
                        m_operation.PartnerID = suspended.PartnerID
                        PerformPartnerChange(suspended.PartnerID)
                    End If
                    m_operation.DocNote = suspended.DocNote
                    suspended = Nothing
                    ' tag is ByRef, so clearing it also clears the caller's variable, and saving
                    ' as suspended becomes available again.
                    tag = Nothing
                    mnuPaymentsContext.Items("mnuSaveSuspended").Enabled = True
                ElseIf TypeOf tag Is DataTable Then
                    operationTable = DirectCast(tag, DataTable)
                    ' A plain table disables saving as suspended while the menu still holds a
                    ' suspended operation.
                    If Me.mnuPaymentsContext IsNot Nothing AndAlso TypeOf Me.mnuPaymentsContext.Tag Is SuspendedOperation Then
                        mnuPaymentsContext.Items("mnuSaveSuspended").Enabled = False
                    End If
                ElseIf mnuPaymentsContext.Tag IsNot Nothing Then ' Revert-i.e. backspace click on the form after Suspended click
                    ' A revert reapplies the saved partner once, clears it, and returns early
                    ' without touching the grid or clearing the menu tag.
                    If m_OldPartnerID.HasValue Then
                        PerformPartnerChange(m_OldPartnerID.Value)
                        m_OldPartnerID = Nothing
                    End If
                    Return
                End If

                m_goods.GroupFilter = String.Empty

                ' Only a non-empty table is loaded. Rows with a Name get an editable DeleteRow
                ' cell, the Operation flag is added to state, and ClosingFlag is set.
                If operationTable IsNot Nothing AndAlso operationTable.Rows.Count > 0 Then
                    AddSelectedGoods(operationTable)
                    For Each row As DataGridViewRow In dgView.Rows
                        If Not IsDBNull(row.Cells("Name").Value) AndAlso Not String.IsNullOrEmpty(CStr(row.Cells("Name").Value)) Then
                            row.Cells("DeleteRow").ReadOnly = False
                        End If
                    Next
                    state = state Or TMode.Operation
                    Me.ClosingFlag = True
                End If

                ' An empty entry row is always appended, and the grid's own new-row line is turned
                ' off.
                m_operation.AddEmptyRow()
                dgView.AllowNewRow = False

                ' In the suspended case the menu tag is still set here, because it is only cleared
                ' at the end, so this partner reset applies to the other cases. It switches to
                ' tempSettings.OldPartnerID and stops the default partner from being set.
                If dgView.Rows.Count > 1 AndAlso mnuPaymentsContext.Tag Is Nothing Then
                    Me.setDefaultPartner = False
                    m_partners.Find(Me.tempSettings.OldPartnerID)
                    m_operation.PartnerID = tempSettings.OldPartnerID
                    PerformPartnerChange(m_operation.PartnerID)
                End If

                ' The label is reset when there are more than two rows, or when there are two rows
                ' and the second Name is empty and the first item's DisplaySum divided by PriceOut
                ' is above 1 (e.g. 15.00 / 5.00 = 3).
                If dgView.Rows.Count > 2 OrElse (dgView.Rows.Count = 2 AndAlso String.IsNullOrEmpty(dgView.Item("Name", 1).Value) AndAlso CDbl(dgView.Item("DisplaySum", 0).Value) / CDbl(dgView.Item("PriceOut", 0).Value) > 1) Then
                    Me.lblUSNTS.Text = Dictionary.GetResource("strIsPing")
                    Me.lblUSNTS.ForeColor = Me.lblMode.ForeColor
                    Me.lblUSNTS.Visible = m_operation.Config.isRegulation18
                    Try
                        Me.BeginInvoke(New MethodInvoker(AddressOf SetlblUSNTS))
                    Catch ex As Exception

                    End Try
                End If

                ' Clearing the menu tag last means a later call without an operation will not take
                ' the revert branch.
                mnuPaymentsContext.Tag = Nothing
            Catch ex As Exception
                WriteError(ex, "TouchScreenNewForm.RestoreOperationState")
            End Try

        End Sub

        ''' <summary>
        ''' Calculates the goods per row.
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub CalculateGoodsPerRow()
            ' goodsPerRow counts the buttons that share the first button's Y and stops at the
            ' first lower one, e.g. Y values 0, 0, 0, 110 give 3. With no buttons it stays 0.
            goodsPerRow = 0
            If pnlGoods.Controls.Count > 0 Then
                Dim buttonLocation As Point = pnlGoods.Controls(0).Location
                ' Each child of pnlGoods is treated as an MITouchButton.
                For Each con As MITouchButton In pnlGoods.Controls
                    If con.Location.Y > buttonLocation.Y Then
                        Return
                    End If
                    goodsPerRow += 1
                Next
            End If
        End Sub


        ''' <summary>
        ''' Checks if a button is visible vertically.
        ''' </summary>
        ''' <param name="pnl">The button's panel.</param>
        ''' <param name="isNomenclaturesPanel">Gets the button is nomenclatures panel.</param>
        ''' <returns>True/False</returns>
        ''' <remarks></remarks>
        Private Function IsButtonVisibleVertically(ByRef pnl As MIFlowLayoutPanel, Optional isNomenclaturesPanel As Boolean = False) As Boolean
            Dim buttonHeight As Integer
            ' The panel's Name chooses between the group and goods button height; any other name
            ' gets the goods height.
            If pnl.Name = "pnlGoodsGroupsButtons" Then
                buttonHeight = MillimetresToPixels(GroupsButtonSize.Height)
            Else
                buttonHeight = MillimetresToPixels(GoodsButtonSize.Height)
            End If
            ' True when a button at least one button height below the last one's top still ends 2
            ' pixels above the bound. The bound is the Height of the panel that is
            ' passed. With last Y 200, height 60 and top margin 3, it needs 326 < Height - 2.
            Return pnl.Controls(pnl.Controls.Count - 1).Location.Y + 2 * (buttonHeight + pnl.Controls(pnl.Controls.Count - 1).Margin.Top) < pnl.Height - 2
        End Function


        ''' <summary>
        ''' Checks if a button is visible horizontally.
        ''' </summary>
        ''' <param name="pnl">The button's panel.</param>
        ''' <returns>True/False</returns>
        ''' <remarks></remarks>
        Private Function IsButtonVisibleHorizontally(ByRef pnl As MIFlowLayoutPanel) As Boolean
            Dim buttonWidth As Integer
            If pnl.Name = "pnlGoodsGroupsButtons" Then
                buttonWidth = MillimetresToPixels(GroupsButtonSize.Width)
            Else
                buttonWidth = MillimetresToPixels(GoodsButtonSize.Width)
            End If
            ' This is the horizontal version of the vertical check. With last X 300, width 100 and
            ' left margin 3, another column fits only if 506 < Width - 2.
            Return pnl.Controls(pnl.Controls.Count - 1).Location.X + 2 * (buttonWidth + pnl.Controls(pnl.Controls.Count - 1).Margin.Left) < pnl.Width - 2
        End Function


        ''' <summary>
        ''' Adds the goods groups buttons to the goods groups flowPanel.
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub AddGoodsGroupsButtons()
            ' Buttons are added one at a time, with layout resumed after each, so the new button's
            ' Location is current before the check. The loop stops when another row would not fit
            ' or there is one more button than groups (5 groups give at most 6). At least one
            ' button is always added.
            pnlGoodsGroups.SuspendLayout()
            pnlGoodsGroups.Controls.Clear()
            Do
                pnlGoodsGroups.Controls.Add(GoodsButton(New MIRadioButton, String.Format("rdbGoodsGroup{0}", pnlGoodsGroups.Controls.Count), btnHeight))
                pnlGoodsGroups.ResumeLayout()
            Loop While IsButtonVisibleVertically(pnlGoodsGroups) AndAlso pnlGoodsGroups.Controls.Count < context.Groups.Dv.Count + 1
        End Sub

        ''' <summary>
        ''' Adds the goods buttons to the goods panels.
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub AddGoodsButtons()
            pnlGoods.SuspendLayout()
            pnlGoods.Controls.Clear()
            ' The selected group's row filter is applied to context.Dv before the goods buttons
            ' are created.
            context.Dv.RowFilter = GetRowFilterByGoodsGroup(context.Groups.Selected)
            Do
                pnlGoods.Controls.Add(GoodsButton(New MITouchButton, String.Format("btnGood{0}", pnlGoods.Controls.Count), btnHeight))
                pnlGoods.ResumeLayout()
            Loop While IsButtonVisibleHorizontally(pnlGoods) OrElse IsButtonVisibleVertically(pnlGoods, True)


            ' The last button's position is remembered and its LocationChanged is handled, so a
            ' later reflow of the panel can be detected; goodsPerRow is then counted from the
            ' first row.
            lastGoodsButtonLocation = pnlGoods.Controls(pnlGoods.Controls.Count - 1).Location
            AddHandler pnlGoods.Controls(pnlGoods.Controls.Count - 1).LocationChanged, AddressOf btnGoods_LocationChanged
            CalculateGoodsPerRow()
        End Sub


#End Region

    End Class
End Namespace
