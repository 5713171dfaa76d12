' Fills and pages the touch-screen buttons for goods (or partners) and their groups, and handles
' clicks and right-clicks on them. A shared context object holds the current data view, its row
' filter, the page start index and the selected group. Group buttons call RefreshGoodsButtons,
' which filters the view by group code prefix and fills one row per button through SetGoodsButton,
' storing that row in the button's Tag. Goods_Click then reads the Tag to add the good to the
' operation grid or to change the partner, depending on the state flags. Button images come from
' jpg files named after the row code under pathImages.
Imports Telbebex.Common
Imports Telbebex.Controls
Imports Telbebex.DatabaseManager.Database
Imports Telbebex.Nomenclatures
Imports Telbebex.Resources
Imports Telbebex.Security.UserSecurity
Imports System.Drawing
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions

Namespace Operations
Partial Public Class TouchScreenNewForm
    Inherits OperationsForm

#Region "Variables"

#Region "Goods buttons helper vars"
    'Размер кнопок с товарами/группами

    'в сколько раз надо увеличить шрифт кодов и цен кнопок с товарами
    '(0 - не изменяем; +1 - в два раза больше; -1 - в два раза меньше)
    'Количество выведенных на экран кнопок
#End Region

#End Region 'Variables

#Region "Nomenclature Methods"

#Region "Goods"

#Region "Goods buttons"
#Region "Groups"

    ''' <summary>
    ''' Заполнение кнопок групп товаров
    ''' </summary>
    Private Sub RefreshGoodsGroupsButtons(Optional tempIndex As Integer = 0)
        ' The "All" button is kept in step with the selection on every call, even when the rest of
        ' the strip is not redrawn below.
        CType(pnlGoodsGroups.Controls("rdbGoodsGroup0"), MIRadioButton).Checked = context.Groups.Selected Is Nothing
        ' The strip is rebuilt only when the start index differs from tempIndex. Goods_Click
        ' passes the previous index so that an unchanged strip is not reloaded. The default of 0
        ' forces a redraw unless Index is itself 0.
        If tempIndex <> context.Groups.Index Then
            ' Index is 1-based and i is the view position shown on the first group button. The
            ' "All" button takes one slot, so Controls.Count - 1 buttons show groups.
            Dim i As Integer = context.Groups.Index - 1
            'Если на последней странице менее полного количества кнопок показываем последнюю страницу полностью
            If context.Groups.Dv.Count <= i + pnlGoodsGroups.Controls.Count - 1 Then
                ' Pulls the start back so the last page is full. For example, with 10 groups and 5
                ' controls (4 group buttons), Index 9 gives i = 8; since 10 <= 12, i becomes 6 and
                ' Index 7, showing rows 6 to 9.
                i = context.Groups.Dv.Count - pnlGoodsGroups.Controls.Count + 1
                context.Groups.Index = i + 1
            End If

            ' Up and page-up buttons are enabled only when groups lie before the first shown one.
            btnGroupsUp.Enabled = context.Groups.Index > 1
            btnGroupsPageUp.Enabled = context.Groups.Index > 1
            ' The last start that still fills the strip is Count - Controls.Count + 2. With 10
            ' groups and 5 controls that is 7, so down is enabled only while Index < 7.
            btnGroupsDown.Enabled = context.Groups.Index < context.Groups.Dv.Count - pnlGoodsGroups.Controls.Count + 2
            btnGroupsPageDown.Enabled = context.Groups.Index < context.Groups.Dv.Count - pnlGoodsGroups.Controls.Count + 2

            ' Clears the highlight first; it is set again only if one of the buttons below ends up
            ' checked.
            pnlGoodsGroups.SelectedRectangle = Nothing

            Dim imageFileName As New StringBuilder

            For Each c As MIRadioButton In pnlGoodsGroups.Controls
                If c.Name = "rdbGoodsGroup0" Then
                    c.Text = Dictionary.GetResource("strAll")
                    c.Tag = Nothing
                Else
                    ' The StringBuilder is reused for each button by resetting its length. The "P"
                    ' prefix separates non-goods images from goods images that have the same code.
                    imageFileName.Length = 0
                    imageFileName.Append(IO.Path.Combine(pathImages, String.Format("{0}{1}.jpg", If(context Is contextGoods, "", "P"), context.Groups.Dv(i)("code").ToString())))
                    If tempSettings.IsImage AndAlso IO.File.Exists(imageFileName.ToString()) Then
                        Dim oldImage As Image = c.Image
                        ' Drawing from a scaled copy lets the Using block release the source
                        ' bitmap and its file at once. The old image is disposed only after the
                        ' new one is assigned, so the button never holds a disposed image.
                        Using source As New Bitmap(imageFileName.ToString())
                            c.Image = New Bitmap(source, c.Width - 6, c.Height - 6)
                        End Using
                        If oldImage IsNot Nothing Then oldImage.Dispose()
                        c.Text = String.Empty
                    Else
                        c.Image = Nothing
                        c.Text = context.Groups.Dv(i)("name").ToString()
                    End If

                    ' A group is checked when it is the same row object as the selection or when
                    ' its Code matches. The second test still matches after the view has given out
                    ' new DataRowView instances.
                    c.Checked = context.Groups.Selected Is context.Groups.Dv(i) OrElse (Not context.Groups.Selected Is Nothing AndAlso context.Groups.Selected.Row("Code").ToString() = context.Groups.Dv(i).Row("Code").ToString())
                    c.Tag = context.Groups.Dv(i)
                    ' i advances only for group buttons; the "All" button takes no row.
                    i += 1
                End If
                If c.Checked Then SetGoodsGroupsRectangle(c)
            Next
            pnlGoodsGroups.Invalidate()
        End If
    End Sub

    Private Sub SetGoodsGroupsRectangle(btn As MIRadioButton)
        Dim r As Rectangle = btn.Bounds
        ' Grows the button bounds by half the margin on each side, then adds 3 px of width, so the
        ' highlight fills the gap around the checked button.
        r.Inflate(btn.Margin.Horizontal / 2, btn.Margin.Vertical / 2)
        r.Width += 3
        pnlGoodsGroups.SelectedRectangle = r
        pnlGoodsGroups.Brush = GetLinearGradientBrush(r, True)
    End Sub
#End Region 'Groups

#Region "Goods"
    Private Sub RefreshGoodsButtons(ByVal code As DataRowView, Optional ByVal isFilter As Boolean = False)

        pnlGoods.SuspendLayout()
        ' Clamps the start index to the first item of the last page. For example, 23 items on 10
        ' buttons give 3 pages, so Index is capped at 20. The page count here comes from the view
        ' before any new filter below is applied.
        If context.Index > ((GetPagesCount() - 1) * pnlGoods.Controls.Count) Then
            context.Index = (GetPagesCount() - 1) * pnlGoods.Controls.Count
        End If

        ' Refiltering happens only when a different group arrives or isFilter forces it. Repeated
        ' clicks on the same group keep the current filter.
        If context.Groups.Selected IsNot code OrElse isFilter Then
            context.Groups.Selected = code
            context.Dv.RowFilter = GetRowFilterByGoodsGroup(code)
        End If

        Dim index As Integer = context.Index
        Dim imageFileName As New StringBuilder
        ' Takes the reverse fill when the previous page's item count no longer fits the view or
        ' the start index is within that count of the end. Both branches give button i the row
        ' Index + i and reset goodsOnCurrentPage, which SetGoodsButton recounts.
        If goodsOnCurrentPage > context.Dv.Count OrElse context.Index > context.Dv.Count - goodsOnCurrentPage Then
            'очищаем неполностью заполненную последнюю страницу
            goodsOnCurrentPage = 0
            For i As Integer = pnlGoods.Controls.Count - 1 To 0 Step -1
                index = context.Index + i

                'Устанавливаем кнопки на последней странице
                Dim button As MITouchButton = CType(pnlGoods.Controls(i), MITouchButton)
                SetGoodsButton(button, index, imageFileName)
            Next
        Else
            goodsOnCurrentPage = 0
            For Each c As MITouchButton In pnlGoods.Controls
                SetGoodsButton(c, index, imageFileName)
                index += 1
            Next
        End If
        btnPrevious.Enabled = context.Index > 0
        ' Next is enabled while a full page of buttons still lies beyond the start. With 23 items
        ' and 10 buttons, Index 10 keeps it on and Index 20 turns it off.
        btnNext.Enabled = context.Index < context.Dv.Count - pnlGoods.Controls.Count
        ' Moves focus away from a disabled Next button, unless the user is typing a page number or
        ' working in the goods panel.
        If Not btnNext.Enabled AndAlso Not tbNavigation.Focused AndAlso Not pnlGoods.Focused Then
            btnPrevious.Select()
        End If
        tbNavigation.Enabled = GetPagesCount() > 1
        ' GetPage is 0-based, so 1 is added for display. Index 20 with 10 buttons shows "3/3".
        ' Text is not replaced while the box has focus, so a page number being typed survives.
        If Not tbNavigation.Focused Then tbNavigation.Text = (GetPage() + 1).ToString() & "/" & GetPagesCount().ToString()
        pnlGoods.ResumeLayout()
    End Sub

    Private Function GetRowFilterByGoodsGroup(ByVal code As DataRowView) As String

        If code IsNot Nothing Then
            'Выбрана группа
            Dim filter As String = GetFilters()
            Dim sb As New StringBuilder
            Dim id As Integer
            sb.Append("groupid IN (")
            ' Collects the selected group and every group whose code starts with its code.
            ' Selecting "01" therefore includes "0103" but not "02". Group ID 1 is written as -1
            ' in the filter.
            For Each gr As DataRow In context.Groups.Dv.Table.Rows
                If gr("code").ToString().StartsWith(code("code").ToString()) Then
                    id = If(CInt(gr("ID")) = 1, -1, CInt(gr("ID")))
                    sb.AppendFormat("{0}, ", id)
                End If
            Next
            ' Removes the trailing ", " left by the loop. For IDs 5 and 1 the result is "groupid
            ' IN (5, -1)", then " AND " and the extra filters if GetFilters returned any.
            sb.Length -= 2
            sb.Append(")")
            If filter <> String.Empty Then
                sb.Append(" AND ")
                sb.Append(filter)
            End If
            Return sb.ToString()
        Else
            ' With no group selected, only the general filters apply.
            Return GetFilters()
        End If
    End Function

    Private Sub SetGoodsButton(ByVal btn As MITouchButton, ByVal index As Integer, ByRef imageFileName As StringBuilder)
        ' Positions past the end of the filtered view hide their button, which leaves a short last
        ' page with blank slots.
        If index > context.Dv.Count - 1 Then
            btn.Visible = False
        Else
            btn.Visible = True
            ' Counts the buttons that are actually shown, which RefreshGoodsButtons uses on its
            ' next call to pick its fill branch.
            goodsOnCurrentPage += 1
            Dim codeField As MITouchButton.TextField = btn.Field1
            Dim priceField As MITouchButton.TextField = btn.Field2
            Dim code As String = context.Dv(index)("code").ToString()
            Dim invalidChars As String = New String(Path.GetInvalidFileNameChars()) + New String(Path.GetInvalidPathChars())

            ' Removes characters that Windows forbids in file and path names from the code before
            ' it becomes part of the image file name. The blank-code test below still uses the raw
            ' code.
            Dim invalidCharsRegex As Regex = New Regex(String.Format("[{0}]", Regex.Escape(invalidChars)))
            code = invalidCharsRegex.Replace(code, "")

            imageFileName.Length = 0
            imageFileName.Append(IO.Path.Combine(pathImages, String.Format("{0}{1}.jpg", If(context Is contextGoods, "", "P"), code)))
            ' Image mode needs the option on, a non-blank code and an existing file. It hides the
            ' code and price fields so only the picture shows.
            If tempSettings.IsImage AndAlso IsNullOrWhiteSpace(context.Dv(index)("code").ToString()) = False AndAlso IO.File.Exists(imageFileName.ToString()) Then
                Dim oldImage As Image = btn.Image
                Using source As New Bitmap(imageFileName.ToString())
                    btn.Image = New Bitmap(source, btn.Width - 6, btn.Height - 6)
                End Using
                If oldImage IsNot Nothing Then oldImage.Dispose()
                codeField.Visible = False
                priceField.Visible = False
                btn.Text = String.Empty
            Else

                btn.Image = Nothing

                ' Partner rows show the company name and set no price field. Goods rows show the
                ' name and a price formatted with two decimals, so 12.5 appears as 12.50 at the
                ' bottom edge.
                If context.Dv.Table.TableName.ToLowerInvariant() = "partners" Then
                    btn.Text = context.Dv(index)("company").ToString()
                Else
                    btn.Text = context.Dv(index)("name").ToString()

                    priceField.Visible = tempSettings.IsPrice
                    priceField.Text = Format(CDbl(context.Dv(index)(GetPriceOutColumnName())), "#0.00")
                    priceField.Font = New System.Drawing.Font(btn.Font.FontFamily, MillimetresToPoints(PriceFontSize.Medium), FontStyle.Bold)
                    priceField.Gravity = CommonModule.TGravity.Bottom
                End If

                ' The code field is shown at the top when the code option is on; its font size
                ' comes from the code font setting.
                codeField.Visible = tempSettings.IsCode
                codeField.Text = context.Dv(index)("code").ToString()
                codeField.Font = New System.Drawing.Font(btn.Font.FontFamily, MillimetresToPoints(CodeFontSize.Medium), FontStyle.Bold)
                codeField.Gravity = CommonModule.TGravity.Top
            End If
            ' The fields were read into locals at the start and are assigned back after editing.
            ' The Tag holds the row that Goods_Click and the context menus read.
            btn.Field1 = codeField
            btn.Field2 = priceField
            btn.Tag = context.Dv(index)
        End If
    End Sub

    Private Function GoodsButton(ByRef btn As ButtonBase, ByVal name As String, ByVal height As Integer) As ButtonBase
        ' The exact runtime type decides the role. Radio buttons become group buttons with group
        ' handlers and group width; any other type gets goods handlers and goods width. Height is
        ' always the value passed in.
        If btn.GetType Is GetType(MIRadioButton) Then
            DirectCast(btn, MIRadioButton).Appearance = Appearance.Button
            AddHandler btn.Click, AddressOf GoodsGroups_Click
            AddHandler btn.MouseUp, AddressOf GoodsGroups_MouseUp
            AddHandler btn.MouseEnter, AddressOf pnlGoodsGroupsButtons_MouseEnter
            btn.Size = New Size(CommonModule.MillimetresToPixels(GroupsButtonSize.Width), height)
        Else
            AddHandler btn.Click, AddressOf Goods_Click
            AddHandler btn.MouseUp, AddressOf Goods_MouseUp
            AddHandler btn.MouseEnter, AddressOf pnlGoodsButtons_MouseEnter
            btn.Size = New Size(CommonModule.MillimetresToPixels(GoodsButtonSize.Width), height)
        End If

        btn.FlatStyle = FlatStyle.Standard
        btn.Name = name
        btn.Padding = New Padding(3)
        btn.TextAlign = ContentAlignment.MiddleCenter
        btn.Visible = True
        btn.Font = New Font(btn.Font.FontFamily, btn.Font.Size, FontStyle.Bold)
        btn.PerformLayout()
        Return btn
    End Function

    Private Function GetPagesCount() As Integer
        ' An empty view still counts as one page, so the indicator reads 1/1 and the clamp in
        ' RefreshGoodsButtons gives 0. Otherwise pages round up: 23 items on 10 buttons gives 3.
        Return If(context.Dv.Count = 0, 1, CInt(Math.Ceiling(context.Dv.Count / pnlGoods.Controls.Count)))
    End Function

    Private Function GetPage() As Integer
        ' Rounds up so a start index not on a page boundary counts as the following page.
        Return CInt(Math.Ceiling(context.Index / pnlGoods.Controls.Count))
    End Function
#End Region 'Goods

    ''' <summary>
    ''' Обработчик нажатия на кнопку группы тоаров
    ''' </summary>
    Private Sub GoodsGroups_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' A group click always starts at the first page of goods. The "All" button's Tag is
        ' Nothing, which clears the group filter in RefreshGoodsButtons.
        context.Index = 0
        SetGoodsGroupsRectangle(CType(sender, MIRadioButton))
        pnlGoodsGroups.Invalidate()
        Try
            RefreshGoodsButtons(CType(CType(sender, MIRadioButton).Tag, DataRowView))
        Catch ex As Exception
            CommonModule.WriteError(ex, "TouchScreenNewForm.GoodsGroups_Click")
        End Try
        ' The caption is refreshed even when loading the goods fails and the error is logged.
        SetCaption()
    End Sub

    Private Sub btnPaymentsAll_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
            Handles btnPaymentOthers.MouseClick
        Try
            'hide/show advanced payment button
            Dim db As New PaymentsDBLayer(m_operation.DatabaseApplication)
            ' The menu item whose tagged row has ID -1 is shown only when the current partner has
            ' an advanced payment balance above zero. The loop stops at the first such item.
            For Each item As MIToolStripMenuItem In mnuPaymentsContext.Items
                If CInt(CType(item.Tag, DataRow)("ID")) = -1 Then
                    item.Visible = db.GetAdvancedPayment(m_operation.PartnerID) > 0
                    Exit For
                End If
            Next

            Dim pt As Point = btnPaymentOthers.PointToScreen(btnPaymentOthers.Location)

            ' pt.X minus Location.X is the button's left edge on screen. Adding the button width
            ' and subtracting the menu width aligns the right edges of the menu and the button.
            btnPaymentOthers.ContextMenuStrip.Show(pt.X - btnPaymentOthers.Location.X + btnPaymentOthers.Width - mnuPaymentsContext.Width - 1, pt.Y + e.Y)

        Catch ex As Exception
            CommonModule.WriteError(ex, "TouchScreenNewForm.btnPaymentsAll_MouseClick")
        End Try
    End Sub

    Private Sub MakeBeep()
        ' Plays a 2000 Hz tone for 150 ms; Console.Beep blocks its caller for that time.
        Console.Beep(2000, 150)
    End Sub

    Private Sub Goods_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Try
                ' The pressed button keeps mouse capture, so the release point is mapped into the
                ' parent panel to find the button actually under the pointer. The menu acts on
                ' that button's row.
                Dim temp As Control = CType(sender, Control).Parent.GetChildAtPoint((CType(sender, Control).Parent.PointToClient(CType(sender, Control). _
                    PointToScreen(e.Location))))
                mnuNomenclatureContext.Items("mnuEdit").Tag = temp.Tag
                mnuNomenclatureContext.Items("mnuEdit").Text = Dictionary.GetResource(If(context Is contextGoods, "strHelpEditGood", "PartnersEditForm.Text"))
                ' Editing depends on the active user's permission for "mnuEditGoodsbtnEdit".
                mnuNomenclatureContext.Items("mnuEdit").Enabled = (Telbebex.Security.UserSecurity.Security.GetControlSetting(Telbebex.Security.UserSecurity.Security.ActiveUserID, "mnuEditGoodsbtnEdit") = PermisionType.Available)

                mnuNomenclatureContext.Items("mnuPicture").Tag = temp.Tag
                ' The picture item follows the edit permission when it is granted. Without it, the
                ' item stays enabled only for a row with a non-blank code whose button shows no
                ' image yet.
                mnuNomenclatureContext.Items("mnuPicture").Enabled = _
                If(mnuNomenclatureContext.Items("mnuEdit").Enabled, True, _
                    Not IsNullOrWhiteSpace(CType(temp.Tag, DataRowView)("Code").ToString()) AndAlso CType(temp, MITouchButton).Image Is Nothing)

                Dim pt As Point = temp.PointToScreen(e.Location)

                ' The menu's right edge lines up with the target button's right edge. Because
                ' sender and target share a parent, the Y offset places the menu at the pointer's
                ' height.
                mnuNomenclatureContext.Show(pt.X + temp.Width - mnuNomenclatureContext.Width - e.X - 1,
                                pt.Y + CType(sender, Control).Location.Y - temp.Location.Y)
            Catch ex As Exception
                CommonModule.WriteError(ex, "TouchScreenNewForm.Goods_MouseUp")
            End Try
        End If
    End Sub

    Private Sub GoodsGroups_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Try
                Dim temp As Control = CType(sender, Control).Parent.GetChildAtPoint((CType(sender, Control).Parent.PointToClient(CType(sender, Control). _
                    PointToScreen(e.Location))))
                ' The "All" button has no row in its Tag, so no menu opens for it.
                If temp.Tag Is Nothing Then Exit Try
                mnuNomenclatureGroupContext.Items("mnuEdit").Tag = temp.Tag
                mnuNomenclatureGroupContext.Items("mnuEdit").Text = Dictionary.GetResource("GroupEditForm.Text")
                mnuNomenclatureGroupContext.Items("mnuEdit").Enabled = (Telbebex.Security.UserSecurity.Security.GetControlSetting(Telbebex.Security.UserSecurity.Security.ActiveUserID, "mnuEditGoodsbtnEdit") = PermisionType.Available)

                mnuNomenclatureGroupContext.Items("mnuPicture").Tag = temp.Tag
                mnuNomenclatureGroupContext.Items("mnuPicture").Enabled = _
                If(mnuNomenclatureGroupContext.Items("mnuEdit").Enabled, True, _
                        Not IsNullOrWhiteSpace(CType(temp.Tag, DataRowView)("Code").ToString()) AndAlso CType(temp, MIRadioButton).Image Is Nothing)

                ' Up and down items get the group row so their handlers know which group to move.
                mnuNomenclatureGroupContext.Items("mnuUp").Tag = temp.Tag
                mnuNomenclatureGroupContext.Items("mnuDown").Tag = temp.Tag

                Dim pt As Point = temp.PointToScreen(e.Location)

                mnuNomenclatureGroupContext.Show(pt.X + temp.Width - mnuNomenclatureGroupContext.Width - e.X - 1,
                                pt.Y + CType(sender, Control).Location.Y - temp.Location.Y)
            Catch ex As Exception
                CommonModule.WriteError(ex, "TouchScreenNewForm.GoodsGroups_MouseUp")
            End Try
        End If
    End Sub

    Private Sub Goods_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Select Case state
                ' Matches only when state has no flag other than Operation, because the case
                ' value is Operation masked by state itself. A state of zero also matches here.
                Case TMode.Operation And state 'Добавление товара в накладную
                    ' Sets the Operation flag, so a state of zero that matched the case above
                    ' becomes Operation.
                    state = state Or TMode.Operation
                    ClosingFlag = True
                    ' The group filter is cleared before Find looks up the good by the ID stored
                    ' in the button's row.
                    DirectCast(m_goods, Nomenclature).GroupFilter = String.Empty 'нужно для заполнения полей (group figures)
                    DirectCast(m_goods, Nomenclature).Find(CLng(CType(CType(sender, MITouchButton).Tag, DataRowView)("ID")))
                    'quantity from the dgView.CurrentRow
                    Dim quantity As Double = 1
                    ' Quantity comes from the grid only when the current cell is in the Name
                    ' column. Text typed into the cell overrides the stored value. For example,
                    ' "3" adds three units, while "250" or "0" falls back to 1.
                    If dgView.CurrentCell IsNot Nothing AndAlso dgView.CurrentCell.OwningColumn.Name = "Name" Then
                        If Not IsDBNull(dgView.CurrentCell.Value) Then
                            MINumericParse(CStr(dgView.CurrentCell.Value), quantity)
                        End If

                        If currentCellText IsNot Nothing AndAlso Not IsNullOrWhiteSpace(currentCellText) Then
                            MINumericParse(currentCellText, quantity)
                        End If

                        If quantity > 100 Then quantity = 1
                        If quantity = 0 Then quantity = 1
                    End If
                    AddSelectedGoods(m_goods.Good, quantity, True)

                    'group all row with same id (if option set)
                    If tempSettings.IsGroupSimilarItems Then
                        m_operation.GroupSimilarItems()
                    End If

                    If tempSettings.IsSound Then
                        Beep.BeginInvoke(Nothing, Nothing)
                    End If

                    Dim allowNewRow As Boolean = dgView.AllowNewRow
                    ' If the current last grid row or the last operation row already holds a good,
                    ' an empty row is added for the next item. The operation table is indexed by
                    ' the grid's row index here.
                    If (dgView.CurrentCell.RowIndex = dgView.Rows.Count - 1 AndAlso CInt(m_operation.OperationTable.Rows(dgView.CurrentCell.RowIndex)("GoodId")) <> 0) OrElse CInt(m_operation.OperationTable.Rows(m_operation.OperationTable.Rows.Count - 1)("GoodId")) <> 0 Then
                        m_operation.AddEmptyRow()
                        dgView.AllowNewRow = False
                        RefreshSummaryLabels()
                        RefreshRowNumberDisplay(True)
                    ElseIf allowNewRow Then
                        ' Add Enter key press to get check current cell and add new row in the dgView
                        SendKeys.SendWait("{ENTER}")
                        SendKeys.SendWait("{ENTER}")
                        SendKeys.SendWait("{ENTER}")
                        dgView.AllowNewRow = allowNewRow
                    Else
                        dgView.AllowNewRow = False
                        RefreshRowNumberDisplay(True)
                    End If

                    DisableInvalidRow()

                    FocusOnCell(dgView.Rows.Count - 1, "Name")

                    Dim index As Integer = context.Groups.Index

                    ' Moves the group strip start relative to the selected group's position.
                    ' Passing the old index to RefreshGoodsGroupsButtons means the strip is
                    ' redrawn only if the start changed.
                    context.Groups.Index = GetSelectedGroup() - 1

                    RefreshGoodsGroupsButtons(index)

                    pnlPayments.Enabled = IsPayment()

                    ' The operation is saved after every added good.
                    SaveOperationState()

                ' Reached when state holds Partner, with or without Operation, and nothing else.
                ' An Operation-only state is taken by the case above.
                Case (TMode.Partner Or TMode.Operation) And state 'Изменение плательщика
                    Dim partnerId As Integer = CType(CType(sender, MITouchButton).Tag, DataRowView)("ID")
                    ' The partner changes only when a different partner is picked and
                    ' ValidatePartnerChoice accepts it. The current paging context is kept in
                    ' contextPartners before NomenclatureChange runs.
                    If m_operation.PartnerID <> partnerId AndAlso ValidatePartnerChoice(m_operation.PartnerID, partnerId) Then
                        contextPartners = context
                        NomenclatureChange(partnerId)
                        RestoreFromPartnerPanel()
                    End If
            End Select

        Catch ex As Exception
            CommonModule.WriteError(ex, "TouchScreenNewForm.Goods_Click")
        End Try
    End Sub

    Private Function GetSelectedGroup() As Integer
        Dim index As Integer
        ' Returns the 0-based position of the selected group in the view, matched by ID, or 0 when
        ' nothing is selected. If the ID is not found, the loop ends with the view's count.
        If context.Groups.Selected Is Nothing Then
            index = 0
        Else
            index = 0
            For Each v As DataRowView In context.Groups.Dv
                If CInt(v("ID")) = CInt(context.Groups.Selected("ID")) Then
                    Exit For
                Else
                    index += 1
                End If
            Next
        End If
        Return index
    End Function

#End Region 'Goods buttons
#End Region 'Goods

#End Region 'Nomenclature Methods
End Class
End Namespace
