' Lets the user split a quantity of one good across its lots. It binds a view of the caller's lots
' table, filtered to that good and sorted by RowNumber, to a grid whose LotQtty column is the one
' left editable, and shows the total and its difference from the starting sum. The constructors
' capture that starting sum before the form loads. Load builds the columns with restored weights.
' Edits and Alt+Up/Down moves recompute the total and report it through Action. Typing on
' read-only columns drives a search by lot name or serial number, and in barcode mode a scan finds
' a lot and writes the weighed quantity into it.
Option Explicit On

Imports Telbebex.Resources
Imports Telbebex.Common
Imports Telbebex.Setup
Imports Telbebex.Controls

Namespace Operations
Public Class LotForm
    Inherits Telbebex.Controls.MIForm

#Region "Declarations"
    ''' <summary>
    ''' View over the caller's table, filtered to this good and sorted by RowNumber, so quantity
    ''' edits land in the caller's rows. Find depends on the RowNumber sort.
    ''' </summary>
    Private dvgoodLots As DataView
    Private goodName As String
    ''' <summary>
    ''' Set only by the constructor that takes a weight; it changes how scans, Enter and Escape are
    ''' handled.
    ''' </summary>
    Private barcodeScanMode As Boolean
    ''' <summary>
    ''' Quantity written into whichever lot a barcode scan locates.
    ''' </summary>
    Private weightQtty As Double
    Private config As Setup.Configuration
    Private itemID As Integer
    Private m_goodMeasure As String
    ''' <summary>
    ''' Sum of LotQtty at construction; the fixed reference for the difference label.
    ''' </summary>
    Private baseQuantity As Double
    ''' <summary>
    ''' Maps a column's DataPropertyName to its FillWeight; read from dgView.Tag on load and rebuilt
    ''' on close.
    ''' </summary>
    Private columnsWidthCollection As Hashtable
    ''' <summary>
    ''' Quantity carried by Alt+Up/Down from one LotQtty cell until CellEnter adds it to the next.
    ''' </summary>
    Private previousCellValue As Double
    ''' <summary>
    ''' Optional callback that receives the new total each time CalculateLotsQuantity runs.
    ''' </summary>
    Public Action As Action(Of Double)
    Private m_IsTouchScreen As Boolean
    Public Property IsTouchScreen() As Boolean
        Get
            Return m_IsTouchScreen
        End Get
        Set(ByVal value As Boolean)
            m_IsTouchScreen = value
        End Set
    End Property
    ''' <summary>
    ''' Last typed character captured in ProcessKeyPreview; dgView_KeyPress reads it instead of the
    ''' event's own key char.
    ''' </summary>
    Private m_Char As String
    Public Property [Char]() As String
        Get
            Return m_Char
        End Get
        Set(ByVal value As String)
            m_Char = value
        End Set
    End Property
    ''' <summary>
    ''' Prefix for the total label; defaults to a resource string, and callers can replace it
    ''' through the write-only Total.
    ''' </summary>
    Private m_Total As String = Dictionary.GetResource("strTotal")
    Public WriteOnly Property Total() As String
        Set(ByVal value As String)
            m_Total = value
        End Set
    End Property
#End Region

#Region "Constructor"
    ''' <summary>
    ''' The row filter embeds gID as an integer, so it needs no quoting. AllowNew and AllowDelete
    ''' off keep the grid from adding or removing lots.
    ''' </summary>
    Public Sub New(ByRef dtLots As DataTable, ByVal gID As Integer, ByVal gName As String, _
                   ByVal currentConfig As Configuration, ByVal goodMeasure As String)
        InitializeComponent()
        itemID = gID
        dvgoodLots = New DataView(dtLots)
        dvgoodLots.RowFilter = "GoodID = " & gID
        dvgoodLots.AllowDelete = False
        dvgoodLots.AllowNew = False
        dvgoodLots.Sort = "RowNumber"
        goodName = gName
        config = currentConfig
        m_goodMeasure = goodMeasure

        Dim drv As DataRowView
        ' Every matching row needs a numeric LotQtty, since CDbl fails on DBNull; lots of 2 and 3
        ' give a base of 5.
        For Each drv In dvgoodLots
            baseQuantity += CDbl(drv("LotQtty"))
        Next drv
        lblBase.Text = Dictionary.GetResource("strBaseQuantityShort") & ": " & _
            Format(baseQuantity, config.StringFormatQuantity)
    End Sub

    ''' <summary>
    ''' Barcode-mode form: runs the plain constructor, then records the weight a scan should write.
    ''' </summary>
    Public Sub New(ByRef dtLots As DataTable, ByVal gID As Integer, ByVal gName As String, _
                   ByVal currentConfig As Configuration, ByVal wQtty As Double, _
                   ByVal goodMeasure As String)
        Me.New(dtLots, gID, gName, currentConfig, goodMeasure)
        weightQtty = wQtty
        barcodeScanMode = True
    End Sub
#End Region

#Region "Form events"
    Private Sub LotForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        InitializeInternal()
    End Sub

    ''' <summary>
    ''' A cancel close is routed through btnCancel's click. Column weights are collected per
    ''' DataPropertyName, skipping unnamed ones and keeping the first of duplicates. They go into
    ''' dgView.Tag before the grid is handed to Serialization.Save, and InitializeInternal reads the
    ''' Tag back after Restore.
    ''' </summary>
    Protected Overrides Sub OnFormClosing(ByVal e As FormClosingEventArgs)
        If Me.DialogResult = Windows.Forms.DialogResult.Cancel Then
            btnCancel.PerformClick()
        End If
        MyBase.OnFormClosing(e)

        columnsWidthCollection = New Hashtable()
        For Each c As DataGridViewColumn In dgView.Columns
            If c.DataPropertyName IsNot Nothing AndAlso _
            Not columnsWidthCollection.ContainsKey(c.DataPropertyName) Then
                columnsWidthCollection.Add(c.DataPropertyName, c.FillWeight)
            End If
        Next
        dgView.Tag = columnsWidthCollection
        Serialization.Save("LotForm.dat", Me, dgView, chbSearchText)
    End Sub
#End Region

#Region "Grid events"
    ''' <summary>
    ''' Handling the event keeps the grid's default error dialog from appearing for unparsable cell
    ''' input.
    ''' </summary>
    Private Sub dgView_DataError(ByVal sender As Object, ByVal e As DataGridViewDataErrorEventArgs) Handles dgView.DataError
        e.Cancel = False
    End Sub

    ''' <summary>
    ''' On read-only columns, keystrokes build the search text: backspace (code 8) drops the last
    ''' character, codes from 32 up append, and other control codes are ignored. With "AB", typing C
    ''' searches "ABC" and backspace returns to "AB". Leading spaces are trimmed before Find moves
    ''' the current row.
    ''' </summary>
    Private Sub dgView_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles dgView.KeyPress
        If dgView.Rows.Count <> 0 AndAlso dgView.Columns(dgView.CurrentCell.ColumnIndex).ReadOnly Then
            Dim currSearch As String = lbSearch.Text
            If currSearch.Length > 0 AndAlso Asc(Me.Char) = 8 Then
                currSearch = currSearch.Substring(0, currSearch.Length - 1)
            ElseIf Asc(Me.Char) >= 32 Then
                currSearch = currSearch & Me.Char
            End If
            currSearch = currSearch.TrimStart
            dgView.CurrentRow.Cells("LotName").Selected = True
            Find(currSearch)
            lbSearch.Text = currSearch
        End If
    End Sub

    ''' <summary>
    ''' Alt+Up/Down on LotQtty commits the edit, stores the cell's value and zeroes it, and the next
    ''' CellEnter on a LotQtty cell adds it there. Moving 4 down onto a 1 leaves 0 and 5. The
    ''' first-row/last-row guard avoids zeroing when no neighbour exists.
    ''' </summary>
    Private Sub dgView_OwnKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles dgView.OwnKeyDown
        Try
            Select Case e.KeyCode
                Case Keys.Up, Keys.Down
                    If e.Alt AndAlso dgView.CurrentCell.ColumnIndex = dgView.Columns("LotQtty").Index Then
                        If Not (e.KeyCode = Keys.Down AndAlso dgView.CurrentCell.RowIndex = dgView.Rows.Count - 1) AndAlso _
                         Not (e.KeyCode = Keys.Up AndAlso dgView.CurrentCell.RowIndex = 0) Then
                            dgView.EndEdit()
                            previousCellValue = CDbl(dgView.CurrentCell.Value)
                            dgView.CurrentCell.Value = 0
                        End If
                    End If
            End Select

            ' Escape and Enter are handled here only outside barcode mode. The grid is unbound
            ' before closing, and Enter does nothing on touch screens.
            If Not barcodeScanMode Then
                Select Case e.KeyCode
                    Case Keys.Escape
                        dgView.DataSource = Nothing
                        Me.Close()
                    Case Keys.Enter
                        If Not IsTouchScreen Then
                            btnOK.Focus()
                            dgView.DataSource = Nothing
                            Me.DialogResult = Windows.Forms.DialogResult.OK
                            Me.Close()
                        End If
                End Select
            End If
        Catch ex As Exception
            CommonModule.WriteError(ex, "LotForm.dgView_OwnKeyDown")
        End Try
    End Sub

    ''' <summary>
    ''' A detected scan in barcode mode writes weightQtty into the found lot's row, or clears the
    ''' search text if nothing matched. searchResult starts at 0, so for Enter only a scan that
    ''' found nothing (-1) keeps the form open.
    ''' </summary>
    Private Sub dgView_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dgView.KeyDown
        Dim searchResult As Integer
        Dim barcode As String = String.Empty
        If OperationsModule.IsBarcodeDetected(e.KeyCode, barcode) AndAlso barcodeScanMode Then
            searchResult = Find(barcode)
            If searchResult > -1 Then
                dvgoodLots.Item(searchResult).Item("LotQtty") = weightQtty
            Else
                lbSearch.Text = String.Empty
            End If
        End If

        Select Case e.KeyCode
            Case Keys.Escape
                Me.Close()
            Case Keys.Enter
                If Not IsTouchScreen Then
                    If barcodeScanMode Then
                        If searchResult > -1 Then
                            Me.DialogResult = Windows.Forms.DialogResult.OK
                            Me.Close()
                        End If
                    Else
                        btnOK.Focus()
                        Me.DialogResult = Windows.Forms.DialogResult.OK
                        Me.Close()
                    End If
                End If
        End Select
    End Sub

    ''' <summary>
    ''' When the LotQtty text editor opens, the column's IsWholeNumber flag is set from whether the
    ''' good's measure is a whole-number one.
    ''' </summary>
    Private Sub dgView_EditingControlShowing(ByVal sender As Object, ByVal e As DataGridViewEditingControlShowingEventArgs) Handles dgView.EditingControlShowing
        Dim textBox As TextBox = TryCast(e.Control, TextBox)
        If textBox IsNot Nothing AndAlso _
            dgView.Columns.Contains("LotQtty") AndAlso dgView.Columns("LotQtty").Index = dgView.CurrentCell.ColumnIndex Then

            CType(dgView.Columns("LotQtty"), Controls.MIDataGridViewTextBoxColumn).IsWholeNumber = CommonModule.HasWholeNumberMeasure(m_goodMeasure)
        End If
    End Sub

    ''' <summary>
    ''' Recomputing after every validated cell keeps the labels and Action in step with edits.
    ''' </summary>
    Private Sub dgView_CellValidated(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgView.CellValidated
        CalculateLotsQuantity()
    End Sub

    ''' <summary>
    ''' Only Double cells in LotQtty qualify, so DBNull cells are skipped. The carried quantity is
    ''' added and reset to 0, so it lands once. With nothing carried the value is unchanged, but the
    ''' total is still refreshed.
    ''' </summary>
    Private Sub dgView_CellEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgView.CellEnter
        Try
            If TypeOf dgView.CurrentCell.Value Is Double AndAlso dgView.CurrentCell.ColumnIndex = dgView.Columns("LotQtty").Index Then
                dgView.CurrentCell.Value = CDbl(dgView.CurrentCell.Value) + previousCellValue
                previousCellValue = 0
                CalculateLotsQuantity()
                dgView.EndEdit()
            End If
        Catch ex As Exception
            CommonModule.WriteError(ex, "LotForm.dgView_CellEnter")
        End Try
    End Sub
#End Region

#Region "Methods"
    ''' <summary>
    ''' Order matters: Restore may replace dgView.Tag, the weight map is then taken from the Tag
    ''' (Nothing if it isn't a Hashtable, giving default weights), and the columns are built only
    ''' afterwards so the weights apply. The first row starts on LotName for barcode search,
    ''' otherwise on LotQtty.
    ''' </summary>
    Private Sub InitializeInternal()
        Try
            CommonModule.SetHelpKeyword(Me, Me.Text)
            dgView.Type = Telbebex.Controls.MIDataGridView.DataGridViewType.Reports
            dgView.MultiSelect = False
            dgView.ReadOnly = False
            dgView.EditMode = DataGridViewEditMode.EditOnEnter
            dgView.SelectionMode = DataGridViewSelectionMode.CellSelect
            dgView.DataSource = dvgoodLots
            lblGoodName.Text = goodName
            columnsWidthCollection = New Hashtable()
            Serialization.Restore("LotForm.dat", Me, dgView, chbSearchText)
            columnsWidthCollection = TryCast(dgView.Tag, Hashtable)
            CreateDataGridViewColumns()
            If dgView.Rows.GetRowCount(DataGridViewElementStates.None) > 0 Then
                If barcodeScanMode AndAlso chbSearchText.Checked Then
                    dgView.Rows(0).Cells("LotName").Selected = True
                Else
                    dgView.Rows(0).Cells("LotQtty").Selected = True
                End If
            End If
            CalculateLotsQuantity()
        Catch ex As Exception
            ErrorReport.ShowError(ex, "LotForm.InitializeInternal", "")
        End Try
    End Sub

    ''' <summary>
    ''' Stored weights are keyed by DataPropertyName, which matches every column name here. With no
    ''' saved "LotPrice" entry, the result is the default 20.
    ''' </summary>
    Private Function GetColumnWeight(ByVal colName As String, ByVal defaultWeight As Single) As Single
        If columnsWidthCollection Is Nothing Then
            Return defaultWeight
        Else
            Dim result As Single
            If columnsWidthCollection.ContainsKey(colName) Then
                result = CSng(columnsWidthCollection.Item(colName))
            Else
                result = defaultWeight
            End If
            Return result
        End If
    End Function

    ''' <summary>
    ''' LotQtty, created with the True argument, is the one column not marked read-only;
    ''' dgView_KeyPress relies on that to tell editing from searching. The price column is added
    ''' only when delivery prices aren't hidden and has no Name, so nothing looks it up by name.
    ''' </summary>
    Private Sub CreateDataGridViewColumns()
        Dim txtColumn As New Controls.MIDataGridViewTextBoxColumn()
        txtColumn.HeaderText = Dictionary.GetResource("strLot")
        txtColumn.Name = "LotName"
        txtColumn.DataPropertyName = "LotName"
        txtColumn.FillWeight = GetColumnWeight("LotName", 30.0F)
        txtColumn.ReadOnly = True
        dgView.Columns.Add(txtColumn)

        If config.HideDeliveryPrices = False Then
            txtColumn = New Controls.MIDataGridViewTextBoxColumn()
            txtColumn.HeaderText = Dictionary.GetResource("strPrice")
            txtColumn.DataPropertyName = "LotPrice"
            txtColumn.MinimumWidth = 50
            txtColumn.FillWeight = GetColumnWeight("LotPrice", 20.0F)
            txtColumn.DefaultCellStyle.Format = config.StringFormatPrice
            txtColumn.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            txtColumn.ReadOnly = True
            dgView.Columns.Add(txtColumn)
        End If

        txtColumn = New Controls.MIDataGridViewTextBoxColumn()
        txtColumn.HeaderText = Dictionary.GetResource("strHeaderSerialNo")
        txtColumn.Name = "SerialNo"
        txtColumn.DataPropertyName = "SerialNo"
        txtColumn.FillWeight = GetColumnWeight("SerialNo", 40.0F)
        txtColumn.ReadOnly = True
        dgView.Columns.Add(txtColumn)

        txtColumn = New Controls.MIDataGridViewTextBoxColumn()
        txtColumn.HeaderText = Dictionary.GetResource("strHeaderEndDate")
        txtColumn.Name = "EndDate"
        txtColumn.DataPropertyName = "EndDate"
        txtColumn.FillWeight = GetColumnWeight("EndDate", 35.0F)
        txtColumn.ReadOnly = True
        dgView.Columns.Add(txtColumn)

        txtColumn = New Controls.MIDataGridViewTextBoxColumn()
        txtColumn.HeaderText = Dictionary.GetResource("strHeaderProductionDate")
        txtColumn.Name = "ProductionDate"
        txtColumn.DataPropertyName = "ProductionDate"
        txtColumn.FillWeight = GetColumnWeight("ProductionDate", 45.0F)
        txtColumn.ReadOnly = True
        dgView.Columns.Add(txtColumn)

        txtColumn = New Controls.MIDataGridViewTextBoxColumn()
        txtColumn.HeaderText = Dictionary.GetResource("strLocation")
        txtColumn.Name = "Location"
        txtColumn.DataPropertyName = "Location"
        txtColumn.FillWeight = GetColumnWeight("Location", 45.0F)
        txtColumn.ReadOnly = True
        dgView.Columns.Add(txtColumn)

        txtColumn = New Controls.MIDataGridViewTextBoxColumn()
        txtColumn.HeaderText = Dictionary.GetResource("strHeaderStoreQtty")
        txtColumn.Name = "RemainingQtty"
        txtColumn.DataPropertyName = "RemainingQtty"
        txtColumn.FillWeight = GetColumnWeight("RemainingQtty", 30.0F)
        txtColumn.DefaultCellStyle.Format = config.StringFormatQuantity
        txtColumn.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        txtColumn.ReadOnly = True
        dgView.Columns.Add(txtColumn)

        txtColumn = New Controls.MIDataGridViewTextBoxColumn(True)
        txtColumn.HeaderText = Dictionary.GetResource("strSortQtty")
        txtColumn.Name = "LotQtty"
        txtColumn.DataPropertyName = "LotQtty"
        txtColumn.FillWeight = GetColumnWeight("LotQtty", 30.0F)
        txtColumn.DefaultCellStyle.Format = config.StringFormatQuantity
        txtColumn.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        dgView.Columns.Add(txtColumn)
    End Sub

    ''' <summary>
    ''' Searches a second view over the whole table, using the same GoodID filter plus an escaped
    ''' LIKE on LotName or SerialNo. It takes the first match in RowNumber order and looks up that
    ''' RowNumber in dvgoodLots to get its index. It then moves the binding position there and
    ''' returns the index, or -1 when nothing matches. An empty search matches every lot, so the
    ''' first lot is chosen.
    ''' </summary>
    Private Function Find(ByVal search As String) As Integer
        Dim res As Integer = -1
        Dim findLots As DataView = New DataView(dvgoodLots.Table)
        Dim cm As CurrencyManager = CType(dgView.BindingContext(dvgoodLots), CurrencyManager)
        Dim searchValues As String() = Nothing
        findLots.Sort = dvgoodLots.Sort
        findLots.RowFilter = "GoodID = " & itemID & " AND (LotName LIKE '%" & CommonModule.QualifyRowFilter(search) & _
                             "%' OR SerialNo LIKE '%" & CommonModule.QualifyRowFilter(search) & "%')"
        If findLots.Count > 0 Then
            searchValues = New String() {findLots.Item(0)("RowNumber").ToString()}
            Dim foundRow As Integer = dvgoodLots.Find(searchValues)
            cm.Position = foundRow
            res = foundRow
        End If
        findLots.Dispose()
        Return res
    End Function

    ''' <summary>
    ''' With a base of 10 and lots of 4 and 3, the total shows 7 and the difference 3. The total is
    ''' also passed to Action when one is set.
    ''' </summary>
    Private Sub CalculateLotsQuantity()
        Dim totalQuantity As Double
        Dim drv As DataRowView
        For Each drv In dvgoodLots
            totalQuantity += CDbl(drv.Item("LotQtty"))
        Next drv
        lblTotal.Text = m_Total & ": " & Format(totalQuantity, config.StringFormatQuantity)
        lblDifference.Text = Dictionary.GetResource("strDifference") & ": " & Format(baseQuantity - totalQuantity, config.StringFormatQuantity)
        If Not Action Is Nothing Then
            Action.Invoke(totalQuantity)
        End If
    End Sub

    ''' <summary>
    ''' For message 258 the character in WParam is stored: ANSI via Chr on Windows XP or 2003,
    ''' UTF-16 via ChrW otherwise. The base call still runs, so normal key handling continues.
    ''' </summary>
    Protected Overrides Function ProcessKeyPreview(ByRef m As System.Windows.Forms.Message) As Boolean
        If m.Msg = 258 Then
            If CommonModule.GetOSVersion = CommonModule.OSVersion.Win2003 Or CommonModule.GetOSVersion = CommonModule.OSVersion.WindowsXP Then
                Me.Char = Chr(m.WParam.ToInt32())
            Else
                Me.Char = ChrW(m.WParam.ToInt32())
            End If
        End If
        Return MyBase.ProcessKeyPreview(m)
    End Function

    ''' <summary>
    ''' Public way to rerun the setup that Load performs.
    ''' </summary>
    Public Sub Initialize()
        InitializeInternal()
    End Sub
#End Region

    ''' <summary>
    ''' Ignored until the form has a handle and the grid has rows. Checking moves focus to LotName
    ''' for searching. Unchecking moves the binding position to the last lot, selects the first
    ''' LotQtty cell and clears the search text.
    ''' </summary>
    Private Sub chbSearchText_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chbSearchText.CheckedChanged
        Try
            If Not Me.IsHandleCreated OrElse dgView.Rows.Count < 1 Then
                Exit Sub
            End If
            If chbSearchText.Checked Then
                dgView.Rows(0).Cells("LotName").Selected = True
            Else
                CType(dgView.BindingContext.Item(dvgoodLots), CurrencyManager).Position = CType(dgView.BindingContext.Item(dvgoodLots), CurrencyManager).Count - 1
                dgView.Rows(0).Cells("LotQtty").Selected = True
                lbSearch.Text = String.Empty
            End If
            dgView.Focus()
        Catch ex As Exception
            CommonModule.WriteError(ex, "LotForm.chbSearchText_CheckedChanged")
        End Try
    End Sub
End Class
End Namespace
