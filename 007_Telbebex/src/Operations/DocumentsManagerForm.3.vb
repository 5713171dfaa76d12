' Builds the document manager's filter panel and its two grids, and sets its keyboard shortcuts.
' The setup methods take captions from the resource Dictionary, lay out the date-range filter,
' load the operation-type combo, and add the columns of the operations grid and the items grid.
' Each column's DataPropertyName must match a field name of the data bound later. LockUser can fix
' the object filter to the configured object by keeping its ID in m_SelectedObjectID and disabling
' tbObject. OnFormResize runs after the operations columns exist and depends on their default fill
' weights of 30, 40 and 60.
Imports Telbebex.Common
Imports Telbebex.Common.CommonModule
Imports Telbebex.Controls
Imports Telbebex.Resources
Imports Telbebex.Setup
Imports Telbebex.Data

Namespace Operations

Partial Public Class DocumentsManagerForm
    Inherits MIForm

#Region " Private methods "

    ''' <summary>
    ''' Fixes the object filter to the object ID that m_config returns. The name is shown, the ID is
    ''' kept in m_SelectedObjectID and tbObject is disabled only when the ID is nonzero and the
    ''' objects query returns something. An ID of 0, or a query result of Nothing, leaves the filter
    ''' as it was.
    ''' </summary>
    Private Sub LockUser()
        Dim Obj As Object
        Dim db As Database = Nothing
        Dim ObjID As Integer = m_config.GetObjectID(db, False)
        If ObjID <> 0 Then
            Obj = dbReplication.ExecuteScalar("SELECT Name FROM objects WHERE ID = " & CStr(ObjID))
            If Obj IsNot Nothing Then
                tbObject.Text = Obj.ToString
                m_SelectedObjectID = ObjID
                tbObject.Enabled = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' Lays out the date-range filter inside filterPanel: the period combo on the first row, the
    ''' from-date picker below it, and a to-date picker on a further row. A label created here is
    ''' added to MyGrpFilter to caption that last row. Sizes are scaled by DpiXRatio and DpiYRatio.
    ''' </summary>
    Private Sub InitDateFilter()
        Const fstep As Integer = 15

        ' Set control size
        Dim miWidth As Integer = filterPanel.Width - fstep * 2
        Dim toDateLabel As New MILabel
        toDateLabel.Text = Dictionary.GetResource("strToDate")
        toDateLabel.Name = "toDateLabel"
        toDateLabel.Size = New System.Drawing.Size(CInt(70 * DpiXRatio), toDateLabel.Height)
        With dateFilter
            .isSidePanel = False
            ' The height grows by one label height to make room for the extra to-date row.
            .Size = New System.Drawing.Size(CInt(miWidth * DpiXRatio), CInt((dateFilter.Height + toDateLabel.Height) * DpiYRatio))
            .LabelPeriod.Width = 70
            .Visible = True
            .MyGrpFilter.Size = dateFilter.Size

            .LabelPeriod.Text = Dictionary.GetResource("strPeriod")
            ' The combo fills the width to the right of the 70-pixel period label. At ratio 1 with
            ' miWidth 270 it is 270 - 70 - 15 = 185 wide and starts at X = 70 + 8 = 78, because
            ' CInt(15 / 2) rounds 7.5 to the even 8.
            .MyCmbPeriod.Size = New System.Drawing.Size(CInt((miWidth - dateFilter.LabelPeriod.Width - fstep) * DpiXRatio), CInt(dateFilter.MyCmbPeriod.Height * DpiYRatio))
            .MyCmbPeriod.Location = New System.Drawing.Point(dateFilter.LabelPeriod.Width + CInt(fstep / 2), dateFilter.MyCmbPeriod.Location.Y)
            .MyCmbPeriod.Anchor = AnchorStyles.Top Or AnchorStyles.Right

            .LabelDate.Text = Dictionary.GetResource("strFromDate")
            .LabelDate.Size = New System.Drawing.Size(CInt(toDateLabel.Width * DpiXRatio), dateFilter.LabelDate.Height)
            ' New Date(0) is zero ticks, the same value as Date.MinValue.
            .DateFrom = New Date(0)
            .DateFrom_Object.Anchor = AnchorStyles.Top Or AnchorStyles.Right
            ' The picker starts after the wider of the from and to labels plus half a step, so
            ' both pickers line up in one column whatever the caption lengths.
            .DateFrom_Object.Location = New System.Drawing.Point(If(dateFilter.LabelDate.Width > toDateLabel.Width, dateFilter.LabelDate.Width, toDateLabel.Width) + CInt(fstep / 2), dateFilter.DateFrom_Object.Location.Y)
            .DateFrom_Object.Size = New System.Drawing.Size(CInt((miWidth - (If(dateFilter.LabelDate.Width > toDateLabel.Width, dateFilter.LabelDate.Width, toDateLabel.Width)) - fstep) * DpiXRatio), dateFilter.DateFrom_Object.Height)

            .MyGrpFilter.Controls.Add(toDateLabel)

            .DateTo = New Date(0)
            .DateTo_Object.Anchor = AnchorStyles.Top Or AnchorStyles.Right
            ' The to-date row sits 3 pixels below the from-date label and shares the from-date
            ' picker's X position and size.
            .DateTo_Object.Location = New System.Drawing.Point(dateFilter.DateFrom_Object.Location.X, dateFilter.LabelDate.Location.Y + dateFilter.LabelDate.Height + 3)
            .DateTo_Object.Size = dateFilter.DateFrom_Object.Size

            .MyCmbPeriod.SelectedIndex = 0
            ' The to-date label goes on the same row as DateTo_Object, aligned with LabelDate.
            toDateLabel.Location = New System.Drawing.Point(dateFilter.LabelDate.Location.X, dateFilter.LabelDate.Location.Y + dateFilter.LabelDate.Height + 3)
        End With
    End Sub

    ''' <summary>
    ''' Adds one cmbOperType entry for each value in operTypes. Each entry carries the value itself
    ''' and is captioned from the key "str" plus the value's name, so a value named X reads key
    ''' strX. Setting SelectedIndex to 0 throws unless operTypes holds at least one value.
    ''' </summary>
    Private Sub InitComboboxes()
        For Each item As TOperType In operTypes
            Dim ComboItem As New ComboItem
            ComboItem.Name = Dictionary.GetResource("str" & item.ToString)
            ComboItem.Value = item
            cmbOperType.Items.Add(ComboItem)
        Next
        cmbOperType.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Replaces the designer captions with resource strings. Some keys, such as strPartner and
    ''' strSum, are shared with grid headers, so changing one resource changes both.
    ''' </summary>
    Private Sub TranslateForm()
        Me.Text = Dictionary.GetResource("DocumentsManagerForm.Text")

        btnFilterOk.Text = Dictionary.GetResource("btnShowFiltered.Text")
        btnFilterClear.Text = Dictionary.GetResource("btnClear.Text")
        btnEdit.Text = Dictionary.GetResource("strEdit")
        btnPrint.Text = Dictionary.GetResource("strPrint")
        btnDelete.Text = Dictionary.GetResource("strAnnulment")
        btnPayment.Text = Dictionary.GetResource("strPayment")
        btnInvoice.Text = Dictionary.GetResource("strInvoice")
        btnTransform.Text = Dictionary.GetResource("btnTransform.Text")

        lblOperTypeFilter.Text = Dictionary.GetResource("strOperation")
        lblDocNumFilter.Text = Dictionary.GetResource("strDocument")
        lblGoodsFilter.Text = Dictionary.GetResource("strItem")
        lblPartnerFilter.Text = Dictionary.GetResource("strPartner")
        lblObjectFilter.Text = Dictionary.GetResource("strObject")
        lblUserFilter.Text = Dictionary.GetResource("strUser")
        lblQuantityFilter.Text = Dictionary.GetResource("strRPTQuantityLong")
        lblAmountFilter.Text = Dictionary.GetResource("strSum")
    End Sub

    ''' <summary>
    ''' Adds the operations grid columns in a fixed order. Hidden columns (OperType, PartnerID,
    ''' ObjectID, UserID) carry keys that code can read from a row without showing them, and
    ''' InvoiceNumber starts hidden. Programmatic sort mode means a header click never sorts by
    ''' itself, so any sorting must be done by the form's code.
    ''' </summary>
    Private Sub InitDataGridOperationsColumns()

        dgvOperations.RowHeadersWidth = 10
        dgvOperations.ReadOnly = True

        Dim Column As New MIDataGridViewTextBoxColumn
        Column.ReadOnly = True
        Column.Name = "Acct"
        Column.DataPropertyName = "Acct"
        Column.HeaderText = Dictionary.GetResource("strNumber")
        Column.SortMode = DataGridViewColumnSortMode.Programmatic
        Column.DefaultCellStyle.Format = m_config.StringFormatDocument
        Column.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Column.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
        ' GetColumnWeight gets a key and a default weight. The defaults 30, 40 and 60 are the only
        ' values OnFormResize treats as an unchanged layout.
        Column.FillWeight = GetColumnWeight("Acct", 30F)
        Column.MinimumWidth = 80
        dgvOperations.Columns.Add(Column)

        Column = New MIDataGridViewTextBoxColumn
        Column.ReadOnly = True
        Column.Visible = False
        Column.Name = "InvoiceNumber"
        Column.DataPropertyName = "InvoiceNumber"
        Column.HeaderText = Dictionary.GetResource("strInvoice")
        Column.SortMode = DataGridViewColumnSortMode.Programmatic
        Column.DefaultCellStyle.Format = m_config.StringFormatDocument
        Column.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Column.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
        Column.FillWeight = GetColumnWeight("InvoiceNumber", 40F)
        Column.MinimumWidth = 80
        dgvOperations.Columns.Add(Column)

        Column = New MIDataGridViewTextBoxColumn
        Column.Name = "OperType"
        Column.DataPropertyName = "OperType"
        Column.Visible = False
        dgvOperations.Columns.Add(Column)

        Column = New MIDataGridViewTextBoxColumn
        Column.ReadOnly = True
        Column.Name = "OperationDate"
        Column.DataPropertyName = "OperationDate"
        Column.HeaderText = Dictionary.GetResource("strDate")
        Column.SortMode = DataGridViewColumnSortMode.Programmatic
        Column.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Column.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
        Column.FillWeight = GetColumnWeight("OperationDate", 30F)
        Column.MinimumWidth = 80
        dgvOperations.Columns.Add(Column)

        Column = New MIDataGridViewTextBoxColumn
        Column.Name = "PartnerID"
        Column.DataPropertyName = "PartnerID"
        Column.Visible = False
        dgvOperations.Columns.Add(Column)

        Column = New MIDataGridViewTextBoxColumn
        Column.ReadOnly = True
        Column.Name = "PartnerName"
        Column.DataPropertyName = "PartnerName"
        Column.HeaderText = Dictionary.GetResource("strPartner")
        Column.SortMode = DataGridViewColumnSortMode.Programmatic
        Column.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
        Column.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
        Column.FillWeight = GetColumnWeight("PartnerName", 60F)
        dgvOperations.Columns.Add(Column)

        Column = New MIDataGridViewTextBoxColumn
        Column.Name = "ObjectID"
        Column.DataPropertyName = "ObjectID"
        Column.Visible = False
        dgvOperations.Columns.Add(Column)

        Column = New MIDataGridViewTextBoxColumn
        Column.ReadOnly = True
        Column.Name = "ObjectName"
        Column.DataPropertyName = "ObjectName"
        Column.HeaderText = Dictionary.GetResource("strObject")
        Column.SortMode = DataGridViewColumnSortMode.Programmatic
        Column.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
        Column.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
        Column.FillWeight = GetColumnWeight("ObjectName", 60F)
        dgvOperations.Columns.Add(Column)

        Column = New MIDataGridViewTextBoxColumn
        Column.Name = "UserID"
        Column.DataPropertyName = "UserID"
        Column.Visible = False
        dgvOperations.Columns.Add(Column)

        Column = New MIDataGridViewTextBoxColumn
        Column.ReadOnly = True
        Column.Name = "UserName"
        Column.DataPropertyName = "UserName"
        Column.HeaderText = Dictionary.GetResource("strUser")
        Column.SortMode = DataGridViewColumnSortMode.Programmatic
        Column.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
        Column.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
        Column.FillWeight = GetColumnWeight("UserName", 30F)
        dgvOperations.Columns.Add(Column)

        Column = New MIDataGridViewTextBoxColumn
        Column.ReadOnly = True
        Column.Name = "TotalAmount"
        Column.DataPropertyName = "TotalAmount"
        Column.HeaderText = Dictionary.GetResource("strSum")
        Column.SortMode = DataGridViewColumnSortMode.Programmatic
        Column.DefaultCellStyle.Format = m_config.StringFormatPrice
        Column.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Column.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
        Column.FillWeight = GetColumnWeight("TotalAmount", 30F)
        Column.MinimumWidth = 50
        dgvOperations.Columns.Add(Column)

        dgvOperations.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft

        ' This call must come after the columns exist, because it measures the header texts and
        ' may replace the minimum widths of 80 and 50 set above.
        OnFormResize()

    End Sub

    ''' <summary>
    ''' Adds the line-item grid columns. Their weight keys carry an Items prefix so they stay apart
    ''' from the operations grid keys, for example ItemsAmount versus TotalAmount. GoodID is hidden
    ''' and only identifies the good in each row.
    ''' </summary>
    Private Sub InitDataGridItemsColumns()

        dgvItems.RowHeadersWidth = 10
        dgvItems.ReadOnly = True

        Dim Column As New MIDataGridViewTextBoxColumn
        Column.Name = "GoodID"
        Column.DataPropertyName = "GoodID"
        Column.Visible = False
        dgvItems.Columns.Add(Column)

        Column = New MIDataGridViewTextBoxColumn
        Column.ReadOnly = True
        Column.Name = "GoodName"
        Column.DataPropertyName = "GoodName"
        Column.HeaderText = Dictionary.GetResource("strItem")
        Column.SortMode = DataGridViewColumnSortMode.Programmatic
        Column.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
        Column.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
        ' The default weights 52, 10, 12, 10 and 12 add up to 96, so the item name gets about 54
        ' percent of the width in Fill mode.
        Column.FillWeight = GetColumnWeight("ItemsGoodName", 52F)
        dgvItems.Columns.Add(Column)

        Column = New MIDataGridViewTextBoxColumn
        Column.ReadOnly = True
        Column.Name = "Measure"
        Column.DataPropertyName = "Measure"
        Column.HeaderText = Dictionary.GetResource("strMeasure")
        Column.SortMode = DataGridViewColumnSortMode.Programmatic
        Column.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
        Column.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
        Column.FillWeight = GetColumnWeight("ItemsMeasure", 10F)
        dgvItems.Columns.Add(Column)

        Column = New MIDataGridViewTextBoxColumn
        Column.ReadOnly = True
        Column.Name = "Quantity"
        Column.DataPropertyName = "Quantity"
        Column.HeaderText = Dictionary.GetResource("strRPTQuantityLong")
        Column.SortMode = DataGridViewColumnSortMode.Programmatic
        Column.DefaultCellStyle.Format = m_config.StringFormatQuantity
        Column.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Column.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
        Column.FillWeight = GetColumnWeight("ItemsQuantity", 12F)
        dgvItems.Columns.Add(Column)

        Column = New MIDataGridViewTextBoxColumn
        Column.ReadOnly = True
        Column.Name = "Price"
        Column.DataPropertyName = "Price"
        Column.HeaderText = Dictionary.GetResource("strPrice")
        Column.SortMode = DataGridViewColumnSortMode.Programmatic
        Column.DefaultCellStyle.Format = m_config.StringFormatPrice
        Column.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Column.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
        Column.FillWeight = GetColumnWeight("ItemsPrice", 10F)
        dgvItems.Columns.Add(Column)

        Column = New MIDataGridViewTextBoxColumn
        Column.ReadOnly = True
        Column.Name = "Amount"
        Column.DataPropertyName = "Amount"
        Column.HeaderText = Dictionary.GetResource("strSum")
        Column.SortMode = DataGridViewColumnSortMode.Programmatic
        Column.DefaultCellStyle.Format = m_config.StringFormatPrice
        Column.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Column.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
        Column.FillWeight = GetColumnWeight("ItemsAmount", 12F)
        dgvItems.Columns.Add(Column)
        dgvItems.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
        ' Fill mode makes the grid share its width among columns in proportion to the FillWeight
        ' values assigned above.
        dgvItems.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
    End Sub

    ''' <summary>
    ''' Fits the operations headers to their words, but only while every visible column still has
    ''' one of the default weights 30, 40 or 60. A single visible column with any other weight skips
    ''' the whole adjustment and keeps the existing minimum widths.
    ''' </summary>
    Private Sub OnFormResize()
        dgvOperations.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Dim addOrderColumns As Boolean = True
        ' The weights are saved by position. The restore loop relies on Columns listing the
        ' columns in the same order both times.
        Dim oldsizes As New List(Of Single)
        For Each column As DataGridViewColumn In dgvOperations.Columns
            oldsizes.Add(column.FillWeight)
            ' Hidden columns are skipped in this check, so the weights of the ID columns cannot
            ' block the adjustment.
            If column.FillWeight <> 30 AndAlso column.FillWeight <> 40 AndAlso column.FillWeight <> 60 AndAlso column.Visible Then
                addOrderColumns = False
            End If
        Next
        If addOrderColumns Then
            Dim w, new_w, max_w As Integer
            For Each column As DataGridViewColumn In dgvOperations.Columns
                max_w = 0
                ' Each header is split at spaces, and its widest word plus 13 pixels becomes the
                ' column's minimum width, so a header can wrap with one word per line. For a
                ' two-word header, the wider word decides. Hidden columns are measured here too.
                For Each arg As String In column.HeaderText.Split(" "c)
                    new_w = CInt(GraphicsHelper.MeasureString(arg, dgvOperations.ColumnHeadersDefaultCellStyle.Font).Width) + 13
                    If new_w > max_w Then
                        max_w = new_w
                    End If
                Next
                column.MinimumWidth = max_w
            Next
            w = 0
            For Each column As DataGridViewColumn In dgvOperations.Columns
                ' The weights are put back in the order they were read, so the values saved before
                ' this block are the ones that remain.
                column.FillWeight = oldsizes.Item(w)
                w += 1
            Next

        End If
    End Sub

#End Region
    ''' <summary>
    ''' Enter anywhere on the form clicks the filter button, and Escape closes the form, because
    ''' ProcessCmdKey sees keys before the focused control does. The key is still passed to the base
    ''' handler afterwards, and its result is returned unchanged, so other handlers may also act on
    ''' it.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        Select Case keyData
            Case Keys.Enter
                btnFilterOk.PerformClick()
            Case Keys.Escape
                Me.Close()
        End Select
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function


End Class

End Namespace
