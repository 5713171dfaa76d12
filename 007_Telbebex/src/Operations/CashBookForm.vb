' Shows cash book entries in a grid, filters them, and summarises them in monthly, weekly and
' daily totals grids, each with an opening balance and a grand total. LoadData queries the entries
' for the chosen date range and binds them to dgView, then calls FilterData. FilterData narrows
' the loaded rows by description, location, user and type, then rebuilds the three totals from
' grouped queries whose WHERE clause comes from GetWHERECriteria. In each totals table the grand
' total ends up as row 0 and the opening balance as the last row. New, edit and delete go through
' CashBookEditForm or m_CashBook and then reload.
#Region "Imports"

Imports Telbebex.Common
Imports Telbebex.Common.CommonModule
Imports Telbebex.Controls
Imports Telbebex.Data.Database
Imports Telbebex.Resources
Imports Telbebex.Security.UserSecurity
Imports Telbebex.Setup.Configuration
Imports System.ComponentModel
Imports System.Math
Imports Telbebex.Reports

#End Region

Namespace Operations

Public Class CashBookForm
    Inherits MIForm

#Region "Fields"

    ''' <summary>
    ''' ID of the entry under the current cell, set by dgView_CurrentCellChanged; btnEdit_Click
    ''' keeps a copy across the reload, and FindCurrentRow looks the entry up again by it.
    ''' </summary>
    Private OldID As Integer            'za zapazwane na starite stoinosti
    ''' <summary>
    ''' Row index to reselect after an edit; set from the current grid row by btnEdit_Click and
    ''' btnDelete_Click, then replaced by FindCurrentRow with the table index that holds OldID, and
    ''' left unchanged when no row matches.
    ''' </summary>
    Private OldRow As Integer

    ''' <summary>
    ''' Supplies configuration, the database connection and the CashBookData record that
    ''' btnEdit_Click and btnDelete_Click fill before calling Update or Delete.
    ''' </summary>
    Private m_CashBook As CashBook

    ''' <summary>
    ''' Result of the last LoadData query; replaced on every load.
    ''' </summary>
    Private m_Dataset As DataSet = New DataSet()

    ''' <summary>
    ''' View over the cashbook table bound to dgView; its RowFilter holds the client-side filters,
    ''' and dgView row indexes are used directly as indexes into it.
    ''' </summary>
    Private WithEvents m_Dataview As DataView
    ''' <summary>
    ''' Views over the monthly, weekly and daily totals tables; each is replaced and rebound to its
    ''' grid on every FilterData call.
    ''' </summary>
    Private WithEvents m_TotalMonthlyDataview As DataView
    Private WithEvents m_TotalWeeklyDataview As DataView
    Private WithEvents m_TotalDailyDataview As DataView
    ''' <summary>
    ''' Price format from configuration; it is read in Load before CreateCashBookColumns, because
    ''' the money columns copy it when they are created.
    ''' </summary>
    Private m_PriceFormat As String

    ''' <summary>
    ''' Stays False until the combos are filled and the columns exist, so selection changes raised
    ''' while FillLocations and FillUsers populate the combos do not reach FilterData.
    ''' </summary>
    Private m_IsLoaded As Boolean = False

    ''' <summary>
    ''' Chooses which totals table CalculateOpeningBalance writes to and which default start date
    ''' GetWHERECriteria uses when no From date is set.
    ''' </summary>
    Private Enum FromTotal
        Monthly
        Weekly
        Daily
    End Enum

    ''' <summary>
    ''' Orders TExpenceType values by their absolute numeric value; any pair that is not two
    ''' TExpenceType values is treated as equal.
    ''' </summary>
    Private Class ExpenceTypeComparer
        Implements IComparer

        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            If TypeOf x Is TExpenceType AndAlso TypeOf y Is TExpenceType Then
                ' Compared on absolute values, so -3 and 3 are equal and 2 sorts before -5.
                Dim cix As Integer = Math.Abs(CInt(x))
                Dim ciy As Integer = Math.Abs(CInt(y))

                Return (New CaseInsensitiveComparer()).Compare(cix, ciy)
            End If
            Return 0
        End Function
    End Class

    ''' <summary>
    ''' Holds the saved filter and form state; used with stateFileName by LoadControlsState and
    ''' SaveControlsState.
    ''' </summary>
    Private _statePersistency As ElementStatePersistency

#End Region

#Region "Methods"

    ''' <summary>
    ''' Fills the type combo with one item per TExpenceType value, sorted by absolute value and all
    ''' checked, so the form starts with every type included. Value is the absolute code, which
    ''' later goes into the IN lists of GetWHERECriteria and FilterData. The text for code 3 comes
    ''' from the resource strExpence3, while code 10 uses strAdvancePayment.
    ''' </summary>
    Public Sub New(ByVal mCashBook As CashBook)
        MyBase.New()

        m_CashBook = mCashBook

        InitializeComponent()

        Me.cсbType.Items.Clear()
        Me.cсbType.MaxDropDownItems = 5
        Me.cсbType.DisplayMember = "Name"
        Me.cсbType.ValueSeparator = ", "

        Dim item As ComboItem
        Dim typeArray As Array = [Enum].GetValues(GetType(TExpenceType))
        Array.Sort(typeArray, New ExpenceTypeComparer())
        Dim i As Integer = 0
        For Each cbValue As TExpenceType In typeArray
            item = New ComboItem()
            ' Display value in ComboBox
            item.Value = Math.Abs(CInt(cbValue))
            ' Display text in ComboBox
            item.Name = IIf(Not (item.Value = 10), _
                    Dictionary.GetResource("strExpence" & item.Value), _
                    Dictionary.GetResource("strAdvancePayment"))
            'Text for calculations in SQL
            item.Type = cbValue.ToString()

            Me.cсbType.Items.Add(item)
            ' i follows the index of the item just added, so SetItemChecked checks that same item.
            Me.cсbType.SetItemChecked(i, True, True)
            i += 1
        Next

        Me._statePersistency = New ElementStatePersistency()
    End Sub

    ''' <summary>
    ''' Shared by the three totals grids. Remaining is green from zero up and red below zero. Row 0
    ''' is the grand total inserted by the Calculate*Total methods, and the last row is the opening
    ''' balance appended by CalculateOpeningBalance. Both rows are then colored blue, which
    ''' overrides green or red. GetRowCount with None counts every row of the grid.
    ''' </summary>
    Private Sub dgViewTotals_CellFormatting( _
            ByVal sender As Object, _
            ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs _
            ) Handles _
            dgViewTotalMonthly.CellFormatting, _
            dgViewTotalWeekly.CellFormatting, _
            dgViewTotalDaily.CellFormatting

        ' The grid comes from sender; each totals grid has a column named Remaining from
        ' CreateCashBookColumns, which the lookup below needs.
        Dim dg As MIDataGridView = CType(sender, MIDataGridView)

        'Scritira stoinostite v kolona Totals.Remaining v zavisimost ot tova dali e pozitivna ili ne
        If dg.Columns("Remaining").Index = e.ColumnIndex AndAlso e.RowIndex >= 0 Then
            Dim nRemaining As Double
            ' A DBNull Remaining counts as 0 and is therefore shown green.
            nRemaining = IIf(IsDBNull(e.Value), 0, e.Value)

            If nRemaining >= 0 Then
                e.CellStyle.ForeColor = Drawing.Color.Green
            ElseIf nRemaining < 0 Then
                e.CellStyle.ForeColor = Drawing.Color.Red
            End If
        End If

        ' Razlichen cvqt za reda s totalite i zaglaviqta
        If e.RowIndex = 0 OrElse e.RowIndex = dg.Rows.GetRowCount(DataGridViewElementStates.None) - 1 Then
            e.CellStyle.ForeColor = System.Drawing.Color.Blue
        End If
    End Sub

    ''' <summary>
    ''' Double click -> edit current row data
    ''' </summary>
    Private Sub dgView_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgView.DoubleClick
        ' Double-click edits only when Edit is visible and enabled, so it obeys both
        ' ApplyPermissions and the per-row lock set in dgView_CurrentCellChanged.
        If btnEdit.Visible AndAlso btnEdit.Enabled Then
            btnEdit_Click(sender, e)
        End If
    End Sub

    ''' <summary>
    ''' dgView is bound to m_Dataview, so the grid row index is used as a view index. Rows with
    ''' OperationType 10, shown with the strAdvancePayment text, disable Edit, and other types
    ''' enable it.
    ''' </summary>
    Private Sub dgView_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgView.CurrentCellChanged
        If CType(Me.dgView, DataGridView).CurrentRow Is Nothing Then
            Return
        End If

        OldID = CType(m_Dataview(CType(dgView, DataGridView).CurrentRow.Index)("ID"), Integer)

        If CInt(m_Dataview(CType(dgView, DataGridView).CurrentRow.Index)("OperationType")) = 10 Then
            Me.btnEdit.Enabled = False
        Else
            Me.btnEdit.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Order matters here. The combos are filled before LocalizeControlsByLanguage lays them out,
    ''' and m_PriceFormat is read before CreateCashBookColumns copies it. m_IsLoaded is set only
    ''' after the columns exist, and stateFileName is set right before LoadControlsState reads it.
    ''' Any exception is reported, and the form stays open in whatever state it reached.
    ''' </summary>
    Private Sub CashBookForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            SetHelpKeyword(Me, Dictionary.GetResource("strCashBookTooltip"))
            lblTitle.Text = Dictionary.GetResource("strCashBookTooltip")

            FillLocations()
            FillUsers()

            LocalizeControlsByLanguage()

            ' Zarejda formata spored nastroikata na otdelnite potrebiteli
            m_PriceFormat = m_CashBook.Config.StringFormatPrice

            dgView.Type = MIDataGridView.DataGridViewType.Desktop
            dgView.MultiSelect = False
            dgView.StandardTab = True

            dgViewTotalMonthly.Type = MIDataGridView.DataGridViewType.Desktop
            dgViewTotalMonthly.MultiSelect = False
            dgViewTotalMonthly.StandardTab = False

            dgViewTotalWeekly.Type = MIDataGridView.DataGridViewType.Desktop
            dgViewTotalWeekly.MultiSelect = False
            dgViewTotalWeekly.StandardTab = False

            dgViewTotalDaily.Type = MIDataGridView.DataGridViewType.Desktop
            dgViewTotalDaily.MultiSelect = False
            dgViewTotalDaily.StandardTab = False

            CreateCashBookColumns()

            m_IsLoaded = True

            ApplyPermissions()

            Application.DoEvents()

            Me.stateFileName = "CashBook_XML.dat"
            LoadControlsState()
        Catch ex As Exception
            ErrorReport.ShowError(ex, "CashBookForm_Load", "")
        End Try
    End Sub

    ''' <summary>
    ''' Escape closes the form, which runs SaveControlsState through Closing; F9 runs the same
    ''' printing as the Print button.
    ''' </summary>
    Private Sub CashBookForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        Select Case e.KeyCode
            Case Keys.Escape
                Me.Close()
            Case Keys.F9
                PrintCashbook()
        End Select

    End Sub

    ''' <summary>
    ''' Filter state is written on every close, including one started by Escape.
    ''' </summary>
    Private Sub CashBookForm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        SaveControlsState()
    End Sub

#Region "Localization"

    ''' <summary>
    ''' The date range is part of the SQL in LoadData, so a change needs a new database query rather
    ''' than a view filter.
    ''' </summary>
    Private Sub ucDateFilter_DateFilterChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ucDateFilter.DateFilterChanged
        LoadData()
    End Sub

    ''' <summary>
    ''' Location, user and type are filtered on the loaded rows, so FilterData is enough; the
    ''' m_IsLoaded check skips the changes raised while Load fills the combos.
    ''' </summary>
    Private Sub cbType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbUsers.SelectedIndexChanged, cbObjects.SelectedIndexChanged, cсbType.SelectedIndexChanged
        If m_IsLoaded = True Then
            FilterData()
        End If
    End Sub

    ''' <summary>
    ''' Reruns the row filter and the three totals queries on each change of the description text.
    ''' </summary>
    Private Sub tbDateFrom_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbDescription.TextChanged
        FilterData()
    End Sub

    ''' <summary>
    ''' Lays out the toolbar buttons and the filter group after the localized texts are set. All
    ''' five buttons get one width: the widest measured text plus horizontal padding plus 5 pixels,
    ''' but never narrower than btnRefresh is now. The widest label in the filter group then decides
    ''' where the input controls start.
    ''' </summary>
    Private Sub LocalizeControlsByLanguage()
        ' Width
        Dim newWidthLeftControls As Single = Me.btnRefresh.Width
        Dim MaxLabel As Integer

        'refresh
        If newWidthLeftControls < GraphicsHelper.MeasureString(Me.btnRefresh.Text, _
            Me.btnRefresh.Font).Width() + Me.btnRefresh.Padding.Horizontal + 5 Then
            newWidthLeftControls = GraphicsHelper.MeasureString(Me.btnRefresh.Text, _
            Me.btnRefresh.Font).Width() + Me.btnRefresh.Padding.Horizontal + 5
        End If

        'new
        If newWidthLeftControls < GraphicsHelper.MeasureString(Me.btnNew.Text, _
            Me.btnNew.Font).Width() + Me.btnNew.Padding.Horizontal + 5 Then
            newWidthLeftControls = GraphicsHelper.MeasureString(Me.btnNew.Text, _
            Me.btnNew.Font).Width() + Me.btnNew.Padding.Horizontal + 5
        End If

        'edit
        If newWidthLeftControls < GraphicsHelper.MeasureString(Me.btnEdit.Text, _
                Me.btnEdit.Font).Width() + Me.btnEdit.Padding.Horizontal + 5 Then
            newWidthLeftControls = GraphicsHelper.MeasureString(Me.btnEdit.Text, _
                Me.btnEdit.Font).Width() + Me.btnEdit.Padding.Horizontal + 5
        End If

        'delete
        If newWidthLeftControls < GraphicsHelper.MeasureString(Me.btnDelete.Text, _
                Me.btnDelete.Font).Width() + Me.btnDelete.Padding.Horizontal + 5 Then
            newWidthLeftControls = GraphicsHelper.MeasureString(Me.btnDelete.Text, _
                Me.btnDelete.Font).Width() + Me.btnDelete.Padding.Horizontal + 5
        End If

        'print
        If newWidthLeftControls < GraphicsHelper.MeasureString(Me.btnPrint.Text, _
                Me.btnPrint.Font).Width() + Me.btnPrint.Padding.Horizontal + 5 Then
            newWidthLeftControls = GraphicsHelper.MeasureString(Me.btnPrint.Text, _
                Me.btnPrint.Font).Width() + Me.btnPrint.Padding.Horizontal + 5
        End If

        ' Each of the five buttons grows by the same amount, so the row needs five times that. dw
        ' is taken from the totals tab control and given to the filter group. For example, buttons
        ' going from 80 to 90 give dw = 50.
        If newWidthLeftControls <> Me.btnRefresh.Width Then

            ' The difference between new and old widths of the left buttons
            Dim dw As Integer = 5 * (newWidthLeftControls - Me.btnRefresh.Width)

            Me.tbcTotalReport.Width -= dw
            Me.grbFilter.Width += dw
            Me.grbFilter.Location = New Point(Me.grbFilter.Location.X - dw, Me.grbFilter.Location.Y)

            Me.btnRefresh.Width = newWidthLeftControls
            Me.btnNew.Width = newWidthLeftControls
            Me.btnEdit.Width = newWidthLeftControls
            Me.btnDelete.Width = newWidthLeftControls
            Me.btnPrint.Width = newWidthLeftControls

            ' Move controls to left
            Me.btnRefresh.Location = New Point(Me.btnRefresh.Location.X - dw, Me.btnRefresh.Location.Y)
            ' Counting from the left, button k moves left by (5 - k) fifths of dw and grows by one
            ' fifth, so the gaps stay the same and btnPrint keeps its right edge. With dw = 50,
            ' btnRefresh moves 50, btnNew 40, btnEdit 30, btnDelete 20 and btnPrint 10.
            Me.btnNew.Location = New Point(Me.btnNew.Location.X - CInt(dw / 5) * 4, Me.btnNew.Location.Y)
            Me.btnEdit.Location = New Point(Me.btnEdit.Location.X - CInt(dw / 5) * 3, Me.btnEdit.Location.Y)
            Me.btnDelete.Location = New Point(Me.btnDelete.Location.X - CInt(dw / 5) * 2, Me.btnDelete.Location.Y)
            Me.btnPrint.Location = New Point(Me.btnPrint.Location.X - CInt(dw / 5), Me.btnPrint.Location.Y)

            ' extend the left column controls containing longest strings to the left
            For Each ctrl As Control In Me.grbFilter.Controls

                ' Every control except MILabel moves left by dw and widens by dw, so its right
                ' edge stays where it was within the group.
                If Not TypeOf ctrl Is MILabel Then
                    ctrl.Width += dw
                    ctrl.Location = New Point(ctrl.Location.X - dw, ctrl.Location.Y)
                End If

            Next

        End If

        ' Locations

        ' Searching for the longest label on the right into the group
        For Each ctrl As Control In Me.grbFilter.Controls

            ' MaxLabel ends as the widest MILabel in the group, or 0 when there is none.
            If TypeOf ctrl Is MILabel Then

                If MaxLabel < (CType(ctrl, Label).Width) Then
                    MaxLabel = CType(ctrl, Label).Width
                End If

            End If

        Next

        ' Move the controls in the right of the Group when the longer label is shorter
        If (Me.tbDescription.Location.X < MaxLabel + Me.lblDescription.Left) Then

            ' The difference between the seeking width and the current with of tbDescription
            Dim dw As Integer = MaxLabel + Me.lblDescription.Left - Me.tbDescription.Location.X

            ' Move
            Me.tbDescription.Location = New Point(Me.tbDescription.Location.X + dw, Me.tbDescription.Location.Y)

            ' Extend
            Me.tbDescription.Width -= dw
            ' tbDescription sets the new left edge and width, and the location, user and type
            ' combos are aligned with it. For example, MaxLabel 120, lblDescription.Left 8 and
            ' tbDescription at X 110 move it 18 right and make it 18 narrower.
            Me.cbObjects.Location = New Point(Me.tbDescription.Location.X, Me.cbObjects.Location.Y)
            Me.cbObjects.Width = Me.tbDescription.Width
            Me.cbUsers.Location = New Point(Me.tbDescription.Location.X, Me.cbUsers.Location.Y)
            Me.cbUsers.Width = Me.tbDescription.Width
            Me.cсbType.Location = New Point(Me.tbDescription.Location.X, Me.cсbType.Location.Y)
            Me.cсbType.Width = Me.tbDescription.Width

        End If

    End Sub

#End Region

#Region "DataGrid"

    ''' <summary>
    ''' Builds the columns by hand, since LoadData turns AutoGenerateColumns off. Each dgView
    ''' DataPropertyName must match an alias in LoadData's SELECT: Date, Desc, Name, UserName,
    ''' OperType, Profits or Expenses. The totals grids bind to Period and Remaining, which the
    ''' LoadTotal* methods add, and to Profits and Expenses from the grouped queries. Column names
    ''' are looked up elsewhere: Remaining in the cell formatting and Date in btnEdit_Click.
    ''' </summary>
    Private Sub CreateCashBookColumns()

        Dim col As MIDataGridViewTextBoxColumn = Nothing

        col = New MIDataGridViewTextBoxColumn()
        col.HeaderText = Dictionary.GetResource("strHeaderTextDate")
        col.Name = "Date"
        col.DataPropertyName = "Date"
        col.MinimumWidth = 50
        col.FillWeight = 30
        ' Both the format provider and the pattern come from SystemDTFI, so dates appear in that
        ' short date form.
        col.DefaultCellStyle.FormatProvider = SystemDTFI()
        col.DefaultCellStyle.Format = SystemDTFI().ShortDatePattern
        col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        dgView.Columns.Add(col)

        col = New MIDataGridViewTextBoxColumn()
        col.HeaderText = Dictionary.GetResource("strDescription")
        col.Name = "Description"
        col.DataPropertyName = "Desc"
        col.FillWeight = 100
        dgView.Columns.Add(col)

        col = New MIDataGridViewTextBoxColumn()
        col.HeaderText = Dictionary.GetResource("strObject")
        col.Name = "ObjectName"
        col.DataPropertyName = "Name"
        col.MinimumWidth = 40
        col.FillWeight = 35
        dgView.Columns.Add(col)

        'Users
        col = New MIDataGridViewTextBoxColumn()
        col.HeaderText = Dictionary.GetResource("strUser")
        col.Name = "UserName"
        col.DataPropertyName = "UserName"
        col.MinimumWidth = 40
        col.FillWeight = 35
        dgView.Columns.Add(col)

        'Use resource strings for the headers
        col = New MIDataGridViewTextBoxColumn()
        col.HeaderText = Dictionary.GetResource("strType")
        col.Name = "OperType"
        col.DataPropertyName = "OperType"
        col.MinimumWidth = 50
        col.FillWeight = 35
        dgView.Columns.Add(col)

        col = New MIDataGridViewTextBoxColumn()
        col.HeaderText = Dictionary.GetResource("strHeaderTextProfits")
        col.Name = "Profits"
        col.DataPropertyName = "Profits"
        col.MinimumWidth = 30
        col.FillWeight = 22
        ' The format string is copied when the column is created; changing m_PriceFormat later
        ' does not reformat existing columns.
        col.DefaultCellStyle.Format = m_PriceFormat
        col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        dgView.Columns.Add(col)

        col = New MIDataGridViewTextBoxColumn()
        col.HeaderText = Dictionary.GetResource("strHeaderTextExpenses")
        col.Name = "Expenses"
        col.DataPropertyName = "Expenses"
        col.MinimumWidth = 30
        col.FillWeight = 22
        col.DefaultCellStyle.Format = m_PriceFormat
        col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        dgView.Columns.Add(col)

        ' Totals
        col = New MIDataGridViewTextBoxColumn()
        ' Each totals grid gets the same four columns: Period, ProfitsTotal, ExpensesTotal and
        ' Remaining.
        col.HeaderText = Dictionary.GetResource("strPeriod")
        col.Name = "Period"
        col.DataPropertyName = "Period"
        col.MinimumWidth = 50
        col.FillWeight = 40
        dgViewTotalMonthly.Columns.Add(col)

        col = New MIDataGridViewTextBoxColumn()
        col.HeaderText = Dictionary.GetResource("strHeaderTextProfitsTotal")
        col.Name = "ProfitsTotal"
        col.DataPropertyName = "Profits"
        col.MinimumWidth = 50
        col.FillWeight = 40
        col.DefaultCellStyle.Format = m_PriceFormat
        col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        dgViewTotalMonthly.Columns.Add(col)

        col = New MIDataGridViewTextBoxColumn()
        col.HeaderText = Dictionary.GetResource("strHeaderTextExpensesTotal")
        col.Name = "ExpensesTotal"
        col.DataPropertyName = "Expenses"
        col.MinimumWidth = 50
        col.FillWeight = 40
        col.DefaultCellStyle.Format = m_PriceFormat
        col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        dgViewTotalMonthly.Columns.Add(col)

        col = New MIDataGridViewTextBoxColumn()
        col.HeaderText = Dictionary.GetResource("strSortRemaining")
        col.Name = "Remaining"
        col.DataPropertyName = "Remaining"
        col.MinimumWidth = 50
        col.FillWeight = 40
        col.DefaultCellStyle.Format = m_PriceFormat
        col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        dgViewTotalMonthly.Columns.Add(col)

        col = New MIDataGridViewTextBoxColumn()
        col.HeaderText = Dictionary.GetResource("strPeriod")
        col.Name = "Period"
        col.DataPropertyName = "Period"
        col.MinimumWidth = 50
        col.FillWeight = 40
        dgViewTotalWeekly.Columns.Add(col)

        col = New MIDataGridViewTextBoxColumn()
        col.HeaderText = Dictionary.GetResource("strHeaderTextProfitsTotal")
        col.Name = "ProfitsTotal"
        col.DataPropertyName = "Profits"
        col.MinimumWidth = 50
        col.FillWeight = 40
        col.DefaultCellStyle.Format = m_PriceFormat
        col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        dgViewTotalWeekly.Columns.Add(col)

        col = New MIDataGridViewTextBoxColumn()
        col.HeaderText = Dictionary.GetResource("strHeaderTextExpensesTotal")
        col.Name = "ExpensesTotal"
        col.DataPropertyName = "Expenses"
        col.MinimumWidth = 50
        col.FillWeight = 40
        col.DefaultCellStyle.Format = m_PriceFormat
        col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        dgViewTotalWeekly.Columns.Add(col)

        col = New MIDataGridViewTextBoxColumn()
        col.HeaderText = Dictionary.GetResource("strSortRemaining")
        col.Name = "Remaining"
        col.DataPropertyName = "Remaining"
        col.MinimumWidth = 50
        col.FillWeight = 40
        col.DefaultCellStyle.Format = m_PriceFormat
        col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        dgViewTotalWeekly.Columns.Add(col)

        col = New MIDataGridViewTextBoxColumn()
        col.HeaderText = Dictionary.GetResource("strPeriod")
        col.Name = "Period"
        col.DataPropertyName = "Period"
        col.MinimumWidth = 50
        col.FillWeight = 40
        dgViewTotalDaily.Columns.Add(col)

        col = New MIDataGridViewTextBoxColumn()
        col.HeaderText = Dictionary.GetResource("strHeaderTextProfitsTotal")
        col.Name = "ProfitsTotal"
        col.DataPropertyName = "Profits"
        col.MinimumWidth = 50
        col.FillWeight = 40
        col.DefaultCellStyle.Format = m_PriceFormat
        col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        dgViewTotalDaily.Columns.Add(col)

        col = New MIDataGridViewTextBoxColumn()
        col.HeaderText = Dictionary.GetResource("strHeaderTextExpensesTotal")
        col.Name = "ExpensesTotal"
        col.DataPropertyName = "Expenses"
        col.MinimumWidth = 50
        col.FillWeight = 40
        col.DefaultCellStyle.Format = m_PriceFormat
        col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        dgViewTotalDaily.Columns.Add(col)

        col = New MIDataGridViewTextBoxColumn()
        col.HeaderText = Dictionary.GetResource("strSortRemaining")
        col.Name = "Remaining"
        col.DataPropertyName = "Remaining"
        col.MinimumWidth = 50
        col.FillWeight = 40
        col.DefaultCellStyle.Format = m_PriceFormat
        col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        dgViewTotalDaily.Columns.Add(col)
    End Sub

#End Region

#Region "Data Handling"

    ''' <summary>
    ''' Reloads the main list from the database. Only the date range is applied in SQL, through
    ''' GetDynamicFilter; FilterData runs at the end to apply the other filters and reload the
    ''' totals. Profit is split by Sign, so a row with Profit 40 and Sign -1 shows Profits 0 and
    ''' Expenses 40. On an error strLoadCashBookError is shown and dgView keeps its earlier data
    ''' source.
    ''' </summary>
    Public Sub LoadData()
        Dim sqlString As String
        Dim textDataType As String = String.Empty

        Try
            m_Dataset = New DataSet
            m_Dataview = Nothing

            'zaredi danni za cashbook + dinamichen filtur kato kombinaciq ot tova koeto sme nastroili na PH + uslovieto na filtura
            Select Case m_CashBook.Config.DatabaseType
                ' For ODBC and OLE the Date is turned to text without the time by CONVERT style
                ' 110 and cast back to smalldatetime, and text literals get the N prefix for
                ' Unicode; other access types read Date as stored.
                Case TDBAccessType.ODBC, TDBAccessType.OLE '1, 3
                    sqlString = "SELECT cashbook.ID, CAST(CONVERT(char, [Date], 110) AS smalldatetime) AS [Date], [Desc], Profit, Sign, "
                    textDataType = "N"
                Case Else
                    sqlString = "SELECT cashbook.ID, [Date], [Desc], Profit, Sign, "
            End Select
            sqlString += " (CASE Sign WHEN 1 THEN Profit ELSE 0 END) AS Profits, "
            sqlString += " (CASE Sign WHEN -1 THEN Profit ELSE 0 END) AS Expenses, "
            ' Codes 1 to 10 become localized names inside the query; doubling single quotes keeps
            ' a resource text that contains an apostrophe from ending the SQL literal. A code
            ' outside 1 to 10 gives NULL, because the CASE has no ELSE.
            sqlString += " CASE cashbook.OperType  "
            sqlString += " WHEN 1 THEN CAST(" & textDataType & "'" & Dictionary.GetResource("strExpence1").Replace("'", "''") & "' AS " & textDataType & "varchar) "
            sqlString += " WHEN 2 THEN CAST(" & textDataType & "'" & Dictionary.GetResource("strExpence2").Replace("'", "''") & "' AS " & textDataType & "varchar) "
            sqlString += " WHEN 3 THEN CAST(" & textDataType & "'" & Dictionary.GetResource("strExpence3").Replace("'", "''") & "' AS " & textDataType & "varchar) "
            sqlString += " WHEN 4 THEN CAST(" & textDataType & "'" & Dictionary.GetResource("strExpence4").Replace("'", "''") & "' AS " & textDataType & "varchar) "
            sqlString += " WHEN 5 THEN CAST(" & textDataType & "'" & Dictionary.GetResource("strExpence5").Replace("'", "''") & "' AS " & textDataType & "varchar) "
            sqlString += " WHEN 6 THEN CAST(" & textDataType & "'" & Dictionary.GetResource("strExpence6").Replace("'", "''") & "' AS " & textDataType & "varchar) "
            sqlString += " WHEN 7 THEN CAST(" & textDataType & "'" & Dictionary.GetResource("strExpence7").Replace("'", "''") & "' AS " & textDataType & "varchar) "
            sqlString += " WHEN 8 THEN CAST(" & textDataType & "'" & Dictionary.GetResource("strExpence8").Replace("'", "''") & "' AS " & textDataType & "varchar) "
            sqlString += " WHEN 9 THEN CAST(" & textDataType & "'" & Dictionary.GetResource("strExpence9").Replace("'", "''") & "' AS " & textDataType & "varchar) "
            sqlString += " WHEN 10 THEN CAST(" & textDataType & "'" & Dictionary.GetResource("strAdvancePayment").Replace("'", "''") & "' AS " & textDataType & "varchar) "
            sqlString += " END AS OperType, objects.Name, objectID, users.Name as UserName, userID, "
            ' The raw code is kept as OperationType for the row filter, the Edit lock and
            ' btnEdit_Click.
            sqlString += " OperType as OperationType "
            'query
            sqlString += " FROM cashbook, objects, users "
            ' The join is written in the WHERE clause, so an entry whose object or user row is
            ' missing is not listed.
            sqlString += " WHERE objects.ID = cashbook.ObjectID AND users.ID = cashbook.UserID" & GetDynamicFilter()

            ' Entries on the same date stay in ID order.
            sqlString += " ORDER BY [Date], cashbook.ID"

            m_Dataset = m_CashBook.DatabaseApplication.ExecuteDataset(sqlString)
            m_Dataset.Tables(0).TableName = "cashbook"
            m_Dataview = m_Dataset.Tables("cashbook").DefaultView

            ' Must be off before binding, so that only the columns from CreateCashBookColumns
            ' appear.
            dgView.AutoGenerateColumns = False
            dgView.DataSource = m_Dataview
            FilterData()
        Catch ex As Exception
            ErrorReport.ShowError(ex, "CashBookForm_LoadData", Dictionary.GetResource("strLoadCashBookError"))
        End Try
    End Sub

    ''' <summary>
    ''' Returns the date conditions for LoadData. Each condition starts with AND so it can follow
    ''' the join condition. The compared expression is the same date expression the SELECT uses for
    ''' the access type. The bounds are the texts from ucDateFilter's Formatted properties, put in
    ''' quotes as they are. When neither bound is set, the result is empty.
    ''' </summary>
    Private Function GetDynamicFilter() As String
        Dim strFilter As String = String.Empty
        Dim textDataType As String

        Select Case m_CashBook.Config.DatabaseType
            Case TDBAccessType.ODBC, TDBAccessType.OLE '1, 3
                textDataType = "CAST(CONVERT(char, cashbook.Date, 110) AS smalldatetime)"
            Case Else
                textDataType = "cashbook.Date"
        End Select

        If ucDateFilter.FormattedDateFrom Is Nothing AndAlso ucDateFilter.FormattedDateTo Is Nothing Then
            strFilter += String.Empty
        ElseIf ucDateFilter.FormattedDateFrom IsNot Nothing AndAlso ucDateFilter.FormattedDateTo Is Nothing Then
            strFilter += String.Format(" AND {0} >= '", textDataType) + ucDateFilter.FormattedDateFrom + "'"
        ElseIf ucDateFilter.FormattedDateFrom Is Nothing AndAlso ucDateFilter.FormattedDateTo IsNot Nothing Then
            strFilter += String.Format(" AND {0} <= '", textDataType) + ucDateFilter.FormattedDateTo + "'"
        ElseIf ucDateFilter.FormattedDateFrom IsNot Nothing AndAlso ucDateFilter.FormattedDateTo IsNot Nothing Then
            strFilter += String.Format(" AND {0} >= '{1}' AND {0} <= '{2}'", textDataType, ucDateFilter.FormattedDateFrom, ucDateFilter.FormattedDateTo)
        End If

        Return strFilter
    End Function

    ''' <summary>
    ''' Groups the filtered entries by month and year, newest first. It adds two columns the query
    ''' lacks: Period, defaulting to a space, and Remaining as Decimal. The grid is bound before the
    ''' rows are complete. CalculateOpeningBalance then appends the opening balance row, and
    ''' CalculateMonthlyTotal fills Period and Remaining and inserts the grand total at row 0. These
    ''' two calls must stay in this order, because the total loop treats the last row as the opening
    ''' balance.
    ''' </summary>
    Private Sub LoadTotalMonthly()
        Dim sqlString As String

        ' Group by Month and Year and we choose the most interesting fields
        sqlString = " SELECT MONTH(Date) AS xMonth, YEAR(Date) AS xYear, " & _
                    "SUM(CASE Sign WHEN - 1 THEN Profit ELSE 0 END) AS Expenses, " & _
                    "SUM(CASE Sign WHEN 1 THEN Profit ELSE 0 END) AS Profits FROM cashbook" & _
                    GetWHERECriteria(FromTotal.Monthly, False) & _
                    " GROUP BY MONTH(Date), YEAR(Date)" & _
                    " ORDER BY YEAR(Date) DESC, MONTH(Date) DESC"

        Dim ds As DataSet = New DataSet()
        ds = m_CashBook.DatabaseApplication.ExecuteDataset(sqlString, "total")
        m_TotalMonthlyDataview = ds.Tables("total").DefaultView

        ' New columns for the infopanel
        Dim col As DataColumn

        ' Period e staticna kolona
        col = New DataColumn("Period")
        col.DefaultValue = " "
        m_TotalMonthlyDataview.Table.Columns.Add(col)

        ' Remaining 
        col = New DataColumn("Remaining")
        col.DataType = System.Type.GetType("System.Decimal")
        m_TotalMonthlyDataview.Table.Columns.Add(col)

        dgViewTotalMonthly.DataSource = m_TotalMonthlyDataview

        ds.Dispose()
        ds = Nothing

        CalculateOpeningBalance(FromTotal.Monthly)
        CalculateMonthlyTotal()
    End Sub

    ''' <summary>
    ''' Built the same way as LoadTotalMonthly, but grouped by DATEPART week number and year; with
    ''' no From date it starts 28 days back, as set in GetWHERECriteria.
    ''' </summary>
    Private Sub LoadTotalWeekly()
        Dim sqlString As String

        ' For the week number regional settings of the operating system is not important, as we always work with Monday
        If m_CashBook.DatabaseApplication.DatabaseType = Data.Database.DatabaseTypes.SQLServer Then

            ' This makes DATEPART week numbers start on Monday for this connection. It has to run
            ' before the weekly SELECT, and it is only sent to SQL Server.
            sqlString = "SET DATEFIRST 1"
            m_CashBook.DatabaseApplication.ExecuteNonQuerySpecial(sqlString)

        End If

        ' Group by Year and we choose the most interesting fields
        sqlString = "SELECT DATEPART(""ww"",Date) AS xWeek, YEAR(Date) AS xYear, " & _
                    "SUM(CASE Sign WHEN - 1 THEN Profit ELSE 0 END) AS Expenses, " & _
                    "SUM(CASE Sign WHEN 1 THEN Profit ELSE 0 END) AS Profits FROM cashbook" & _
                    GetWHERECriteria(FromTotal.Weekly, False) & _
                    " GROUP BY DATEPART(""ww"",Date), YEAR(Date)" & _
                    " ORDER BY YEAR(Date) DESC, DATEPART(""ww"",Date) DESC"

        Dim ds As DataSet = New DataSet()
        ds = m_CashBook.DatabaseApplication.ExecuteDataset(sqlString, "total")
        m_TotalWeeklyDataview = ds.Tables("total").DefaultView

        ' New columns for the infopanel
        Dim col As DataColumn

        ' Period e staticna kolona
        col = New DataColumn("Period")
        col.DefaultValue = " "
        m_TotalWeeklyDataview.Table.Columns.Add(col)

        ' Remaining 
        col = New DataColumn("Remaining")
        col.DataType = System.Type.GetType("System.Decimal")
        m_TotalWeeklyDataview.Table.Columns.Add(col)

        dgViewTotalWeekly.DataSource = m_TotalWeeklyDataview

        ds.Dispose()
        ds = Nothing

        CalculateOpeningBalance(FromTotal.Weekly)
        CalculateWeeklyTotal()
    End Sub

    ''' <summary>
    ''' Built the same way, grouped by day, month and year; with no From date it covers the last 7
    ''' days.
    ''' </summary>
    Private Sub LoadTotalDaily()
        Dim sqlString As String

        ' Group by Month and Year and we choose the most interesting fields
        sqlString = " SELECT DAY(Date) AS xDay, MONTH(Date) AS xMonth, YEAR(Date) AS xYear, " & _
                    "SUM(CASE Sign WHEN - 1 THEN Profit ELSE 0 END) AS Expenses, " & _
                    "SUM(CASE Sign WHEN 1 THEN Profit ELSE 0 END) AS Profits FROM cashbook" & _
                    GetWHERECriteria(FromTotal.Daily, False) & _
                    " GROUP BY Day(Date), MONTH(Date), YEAR(Date)" & _
                    " ORDER BY YEAR(Date) DESC, MONTH(Date) DESC, Day(Date) DESC"

        Dim ds As DataSet = New DataSet()
        ds = m_CashBook.DatabaseApplication.ExecuteDataset(sqlString, "total")
        m_TotalDailyDataview = ds.Tables("total").DefaultView

        ' New columns for the infopanel
        Dim col As DataColumn

        ' Period e staticna kolona
        col = New DataColumn("Period")
        col.DefaultValue = " "
        m_TotalDailyDataview.Table.Columns.Add(col)

        ' Remaining 
        col = New DataColumn("Remaining")
        col.DataType = System.Type.GetType("System.Decimal")
        m_TotalDailyDataview.Table.Columns.Add(col)

        dgViewTotalDaily.DataSource = m_TotalDailyDataview

        ds.Dispose()
        ds = Nothing

        CalculateOpeningBalance(FromTotal.Daily)
        CalculateDailyTotal()
    End Sub

    ''' <summary>
    ''' Searches the whole table, not the filtered view, for the row with OldID and stores its table
    ''' index in OldRow; with no match OldRow keeps its old value. Errors are reported and otherwise
    ''' ignored.
    ''' </summary>
    Private Sub FindCurrentRow()
        Try
            Dim I As Integer
            For I = 0 To m_Dataview.Table.Rows.Count - 1
                If CType(m_Dataview.Table.Rows(I)("ID"), Integer) = OldID Then
                    OldRow = I
                    Exit For
                End If
            Next
        Catch ex As Exception
            ErrorReport.ShowError(ex, "ReportsForm.FindCurrentRow", "")
        End Try

    End Sub

    ''' <summary>
    ''' Sums profits and expenses from before the period: invertSign turns the start condition into
    ''' &lt;, and all other conditions stay. NULL sums from an empty result become 0. The row is
    ''' appended at the end of the chosen table, which the Calculate*Total loops rely on. For
    ''' example, earlier profits 500 and expenses 200 give Remaining 300.
    ''' </summary>
    Private Sub CalculateOpeningBalance(ByVal fromWhichTotal As FromTotal)
        Dim sqlString As String

        ' Uslovieto za beginning balance
        sqlString = "SELECT
                    SUM(CASE Sign WHEN - 1 THEN Profit ELSE 0 END) AS Expenses,
                    SUM(CASE Sign WHEN 1 THEN Profit ELSE 0 END) AS Profits
                    FROM cashbook" & _
                    GetWHERECriteria(fromWhichTotal, True)

        Dim ds As DataSet = New DataSet()
        ds = m_CashBook.DatabaseApplication.ExecuteDataset(sqlString)

        Dim dr As DataRow

        ' Добави нов ред в dgViewTotal datagrid-a с тотала
        Select Case fromWhichTotal
            Case FromTotal.Monthly
                dr = m_TotalMonthlyDataview.Table.NewRow
            Case FromTotal.Weekly
                dr = m_TotalWeeklyDataview.Table.NewRow
            Case FromTotal.Daily
                dr = m_TotalDailyDataview.Table.NewRow
            Case Else
                dr = Nothing
        End Select

        ' Period and Remaining were added by the LoadTotal* methods; Profits and Expenses come
        ' from the grouped query.
        dr("Period") = Dictionary.GetResource("strOpeningBalance")

        If ds.Tables(0).Rows(0)("Profits") Is DBNull.Value Then
            dr("Profits") = 0
        Else
            dr("Profits") = ds.Tables(0).Rows(0)("Profits")
        End If

        If ds.Tables(0).Rows(0)("Expenses") Is DBNull.Value Then
            dr("Expenses") = 0
        Else
            dr("Expenses") = ds.Tables(0).Rows(0)("Expenses")
        End If

        ' Both values were set just above, to 0 when the query returned NULL, so the CDbl
        ' conversions have numbers to work on.
        dr("Remaining") = CDbl(dr("Profits")) - CDbl(dr("Expenses"))

        Select Case fromWhichTotal
            Case FromTotal.Monthly
                m_TotalMonthlyDataview.Table.Rows.Add(dr)
            Case FromTotal.Weekly
                m_TotalWeeklyDataview.Table.Rows.Add(dr)
            Case FromTotal.Daily
                m_TotalDailyDataview.Table.Rows.Add(dr)
        End Select

        ds.Dispose()
        ds = Nothing
    End Sub

    ''' <summary>
    ''' Fills every row except the last, which is the opening balance, then adds a grand total.
    ''' Period is month/year, so xMonth 3 and xYear Y give "3/Y". The sums include the opening
    ''' balance row, so the total Remaining is the closing balance: an opening 300 plus months of
    ''' 100 and -50 gives 350. An empty sum is replaced by the string "0".
    ''' </summary>
    Private Sub CalculateMonthlyTotal()
        Try
            'Only for monthly
            For I As Integer = 0 To m_TotalMonthlyDataview.Table.Rows.Count - 2
                m_TotalMonthlyDataview.Table.Rows(I)("Period") = _
                    m_TotalMonthlyDataview.Table.Rows(I)("xMonth").ToString() + "/" + _
                    m_TotalMonthlyDataview.Table.Rows(I)("xYear").ToString()

                m_TotalMonthlyDataview.Table.Rows(I)("Remaining") = _
                    CDbl(m_TotalMonthlyDataview.Table.Rows(I)("Profits")) - _
                    CDbl(m_TotalMonthlyDataview.Table.Rows(I)("Expenses"))
            Next
            'Calculate the summary  
            'In the first row we place the sum
            Dim dr As DataRow = m_TotalMonthlyDataview.Table.NewRow
            dr("Period") = Dictionary.GetResource("strDocumentCopiesTotal")

            dr("Profits") = m_TotalMonthlyDataview.Table.Compute("Sum(Profits)", "")
            If IsDBNull(dr("Profits")) Then
                dr("Profits") = "0"
            End If

            dr("Expenses") = m_TotalMonthlyDataview.Table.Compute("Sum(Expenses)", "")
            If IsDBNull(dr("Expenses")) Then
                dr("Expenses") = "0"
            End If

            dr("Remaining") = m_TotalMonthlyDataview.Table.Compute("Sum(Remaining)", "")
            If IsDBNull(dr("Remaining")) Then
                dr("Remaining") = "0"
            End If

            ' Inserted only after the sums are taken, so the total does not count itself; the cell
            ' formatting colors this row blue.
            m_TotalMonthlyDataview.Table.Rows.InsertAt(dr, 0)

        Catch ex As Exception
            ErrorReport.ShowError(ex, "CashBookForm.CalculateMonthlyTotal", "")
        End Try
    End Sub

    ''' <summary>
    ''' Same shape as CalculateMonthlyTotal, with Period running from Monday to Sunday of each week.
    ''' A week that spans two years shows full dates at both ends, and other weeks show day and
    ''' month with the year once. With 1 January on a Saturday, week 1 runs from 27 December to 2
    ''' January and gets the full form. Week 3 shows 10.01 - 16.01 followed by the year.
    ''' </summary>
    Private Sub CalculateWeeklyTotal()
        Try
            Dim dtFirst As DateTime
            Dim dtLast As DateTime
            Dim xWeek As Integer
            Dim xYear As Integer

            'Only for weekly
            For I As Integer = 0 To m_TotalWeeklyDataview.Table.Rows.Count - 2
                xWeek = m_TotalWeeklyDataview.Table.Rows(I)("xWeek")
                xYear = m_TotalWeeklyDataview.Table.Rows(I)("xYear")

                'Set the Period
                dtFirst = GetFirstDayOfTheWeek(xYear, xWeek)
                dtLast = GetLastDayOfTheWeek(xYear, xWeek)

                If dtFirst.Year <> dtLast.Year Then
                    m_TotalWeeklyDataview.Table.Rows(I)("Period") = _
                        dtFirst.ToString("dd.MM.yyyy") + " - " + dtLast.ToString("dd.MM.yyyy")
                Else
                    m_TotalWeeklyDataview.Table.Rows(I)("Period") = _
                        dtFirst.ToString("dd.MM") + " - " + dtLast.ToString("dd.MM") + " " & dtFirst.Year
                End If

                'Calculate the Remaining
                m_TotalWeeklyDataview.Table.Rows(I)("Remaining") = _
                    CDbl(m_TotalWeeklyDataview.Table.Rows(I)("Profits")) - _
                    CDbl(m_TotalWeeklyDataview.Table.Rows(I)("Expenses"))
            Next

            'Calculate the summary   
            'In the first row we place the sum
            Dim dr As DataRow = m_TotalWeeklyDataview.Table.NewRow
            dr("Period") = Dictionary.GetResource("strDocumentCopiesTotal")

            dr("Profits") = m_TotalWeeklyDataview.Table.Compute("Sum(Profits)", "")
            If IsDBNull(dr("Profits")) Then
                dr("Profits") = "0"
            End If

            dr("Expenses") = m_TotalWeeklyDataview.Table.Compute("Sum(Expenses)", "")
            If IsDBNull(dr("Expenses")) Then
                dr("Expenses") = "0"
            End If

            dr("Remaining") = m_TotalWeeklyDataview.Table.Compute("Sum(Remaining)", "")
            If IsDBNull(dr("Remaining")) Then
                dr("Remaining") = "0"
            End If

            m_TotalWeeklyDataview.Table.Rows.InsertAt(dr, 0)

        Catch ex As Exception
            ErrorReport.ShowError(ex, "CashBookForm.CalculateWeeklyTotal", "")
        End Try
    End Sub

    ''' <summary>
    ''' Same shape; Period is the abbreviated weekday name in the current UI culture, then "/ " and
    ''' the short date in the current culture, built from the query's day, month and year.
    ''' </summary>
    Private Sub CalculateDailyTotal()
        Try
            Dim dtTheDay As DateTime
            Dim xDay As Integer
            Dim xMonth As Integer
            Dim xYear As Integer

            'Only for daily
            For I As Integer = 0 To m_TotalDailyDataview.Table.Rows.Count - 2
                xDay = m_TotalDailyDataview.Table.Rows(I)("xDay")
                xMonth = m_TotalDailyDataview.Table.Rows(I)("xMonth")
                xYear = m_TotalDailyDataview.Table.Rows(I)("xYear")

                'Set the Period
                dtTheDay = New DateTime(xYear, xMonth, xDay)

                m_TotalDailyDataview.Table.Rows(I)("Period") = _
                    System.Globalization.CultureInfo.CurrentUICulture.DateTimeFormat.GetAbbreviatedDayName(dtTheDay.DayOfWeek) + "/ " + dtTheDay.ToShortDateString()

                'Calculate the Remaining
                m_TotalDailyDataview.Table.Rows(I)("Remaining") = _
                    CDbl(m_TotalDailyDataview.Table.Rows(I)("Profits")) - _
                    CDbl(m_TotalDailyDataview.Table.Rows(I)("Expenses"))
            Next

            'Calculate the summary  
            'In the first row we place the sum
            Dim dr As DataRow = m_TotalDailyDataview.Table.NewRow
            dr("Period") = Dictionary.GetResource("strDocumentCopiesTotal")

            dr("Profits") = m_TotalDailyDataview.Table.Compute("Sum(Profits)", "")
            If IsDBNull(dr("Profits")) Then
                dr("Profits") = "0"
            End If

            dr("Expenses") = m_TotalDailyDataview.Table.Compute("Sum(Expenses)", "")
            If IsDBNull(dr("Expenses")) Then
                dr("Expenses") = "0"
            End If

            dr("Remaining") = m_TotalDailyDataview.Table.Compute("Sum(Remaining)", "")
            If IsDBNull(dr("Remaining")) Then
                dr("Remaining") = "0"
            End If

            m_TotalDailyDataview.Table.Rows.InsertAt(dr, 0)

        Catch ex As Exception
            ErrorReport.ShowError(ex, "CashBookForm.CalculateDailyTotal", "")
        End Try
    End Sub

    Private Function GetFirstDayOfTheWeek(ByVal year As Integer, ByVal week As Integer) As DateTime
        Dim january1 As DateTime = New DateTime(year, 1, 1)
        ' weekOneMonday is the Monday on or before 1 January, as the totals query's week 1 holds 1 January. Weekday
        ' counts Monday as 1, so adding 1 day and then subtracting Weekday steps back to that Monday.
        Dim weekOneMonday As DateTime = january1.AddDays(1).AddDays(-Weekday(january1, FirstDayOfWeek.Monday))

        ' Week 1 starts at weekOneMonday, and week n starts (n - 1) * 7 days later. january1 cancels out, because
        ' january1 + k - (january1 - weekOneMonday) = weekOneMonday + k. For example, if 1 January is a Saturday, Weekday gives 6
        ' and weekOneMonday is 27 December, so week 3 starts 14 days later, on 10 January.
        Return january1.AddDays((week - 1) * 7 - DateDiff(DateInterval.DayOfYear, weekOneMonday, january1, FirstDayOfWeek.Monday, FirstWeekOfYear.FirstFourDays))
    End Function

    ''' <summary>
    ''' Week n ends six days after its Monday, on the Sunday.
    ''' </summary>
    Private Function GetLastDayOfTheWeek(ByVal year As Integer, ByVal week As Integer) As DateTime
        Return GetFirstDayOfTheWeek(year, week).AddDays(6)
    End Function

    ''' <summary>
    ''' Builds the WHERE clause for the totals and opening balance queries from start date, end
    ''' date, description, location, user and type. Each condition ends in AND, and the last AND is
    ''' cut off. A start condition is always added. With no From date it uses 1 January of the To
    ''' date's year (or of this year) for Monthly, 28 days ago for Weekly and 7 days ago for Daily.
    ''' invertSign turns &gt;= into &lt;. An error gives an empty string.
    ''' </summary>
    Private Function GetWHERECriteria(ByVal fromWhichTotal As FromTotal, ByVal invertSign As Boolean) As String
        Dim sCriteria As String = String.Empty
        Dim sFrom As String
        Dim sSql As String = " WHERE"

        Try
            sCriteria = sSql
            'Get Date From
            If Not ucDateFilter.FormattedDateFrom Is Nothing Then
                sFrom = ucDateFilter.FormattedDateFrom
            Else
                sFrom = String.Empty
            End If

            'Check Date From
            Dim sign As String = " >= "
            If invertSign Then
                sign = " < "
            End If

            If sFrom.Trim() <> String.Empty Then
                sCriteria = sCriteria + _
                    " [Date]" + sign + "'" + _
                    Strings.Format(CDate(sFrom), "yyyy-MM-dd") + "'" + _
                    " AND"
            Else
                Dim dFromDate As Date = Now
                Select Case fromWhichTotal
                    Case FromTotal.Monthly
                        If Not ucDateFilter.DateTo = Nothing Then
                            dFromDate = ucDateFilter.DateTo
                        End If
                        dFromDate = New DateTime(dFromDate.Year, 1, 1)
                    Case FromTotal.Weekly
                        dFromDate = Now.AddDays(-28)
                    Case FromTotal.Daily
                        dFromDate = Now.AddDays(-7)
                End Select

                sCriteria = sCriteria + _
                    " [Date]" + sign + "'" + _
                    Strings.Format(dFromDate, "yyyy-MM-dd") + "'" + _
                    " AND"
            End If

            'DateTo
            If Not ucDateFilter.FormattedDateTo Is Nothing Then
                sFrom = ucDateFilter.FormattedDateTo
            Else
                sFrom = String.Empty
            End If
            If sFrom.Trim() <> String.Empty Then
                ' The end date gets 23:59:00 so entries later that same day, up to that minute,
                ' are included.
                sCriteria = sCriteria + _
                    " [Date] <= '" + _
                    Strings.Format(CDate(sFrom), "yyyy-MM-dd") + _
                    " 23:59:00' AND"
            End If

            'Check Desc
            sFrom = m_CashBook.DatabaseApplication.ParseInputParameter(tbDescription.Text, False).Trim
            ' The text goes through ParseInputParameter before it is placed in the LIKE literal;
            ' without a leading ~ it is a starts-with match.
            If sFrom <> "" Then
                ' A leading "~" is an ends-with match on the rest of the text, as in FilterData.
                If tbDescription.Text.StartsWith("~") Then sFrom = "%" + sFrom.Substring(1) Else sFrom += "%"
                sCriteria = sCriteria + _
                " [Desc] LIKE '" + sFrom + "' AND"
            End If

            'Check objectID
            If Me.cbObjects.SelectedIndex > 0 Then
                ' Index 0 is the All entry added by FillLocations, so only a real location adds a
                ' condition.
                sCriteria = sCriteria + _
                " [objectID] =" & _
                CStr(CType(Me.cbObjects.SelectedItem, ComboItem).Value) + _
                " AND"
            End If

            'check userID
            If Me.cbUsers.SelectedIndex > 0 Then
                ' Index 0 is All here too, added by FillUsers.
                sCriteria = sCriteria + _
                " [userID] =" & _
                CStr(CType(Me.cbUsers.SelectedItem, ComboItem).Value) + _
                " AND"
            End If

            ' The type condition is added only after the checked selection has changed. Checked
            ' types 1 and 3 give OperType IN (1, 3). With none checked it becomes OperType = -1,
            ' because an empty IN list is not valid SQL.
            If cсbType.IsSelectedValueChanged Then
                Dim strExpenseTypes As String = String.Empty
                Dim comboItem As ComboItem
                For j As Integer = 0 To Me.cсbType.CheckedItems.Length - 1
                    If (TypeOf (Me.cсbType.CheckedItems(j)) Is ComboItem) Then
                        comboItem = CType(Me.cсbType.CheckedItems(j), ComboItem)
                        strExpenseTypes += comboItem.Value.ToString()
                        ' Adding coma only if we have more types
                        If Not (j = Me.cсbType.CheckedItems.Length - 1) Then
                            strExpenseTypes += ", "
                        End If
                    End If
                Next
                If Not String.IsNullOrEmpty(strExpenseTypes) Then
                    sCriteria += " OperType IN (" + strExpenseTypes + ") AND"
                Else
                    sCriteria += " OperType = -1 AND"
                End If
            End If

            'if zero conditions do null WHERE
            If sCriteria = sSql Then
                GetWHERECriteria = String.Empty
                Exit Function
            End If
            ' Cuts the trailing " AND", so " WHERE [Date] >= '...' AND [userID] =4 AND" becomes "
            ' WHERE [Date] >= '...' AND [userID] =4".
            If sCriteria.Length >= " AND".Length Then
                sCriteria = sCriteria.Substring(0, sCriteria.Length - " AND".Length)
            End If
            GetWHERECriteria = sCriteria

        Catch ex As Exception
            ErrorReport.ShowError(ex, "CashBook.GetCriteria", "")
            GetWHERECriteria = String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Prints or previews two documents in turn: first the main list, then the totals grid of the
    ''' selected tab, or the monthly grid when no tab matches. GetPrintAction from configuration
    ''' picks the print dialog or the preview, and any other action does nothing. Each document is a
    ''' MIPrintDataGridView built on a grid and the CurrencyManager of that grid's data source.
    ''' </summary>
    Private Sub PrintCashbook()
        Try
            ' dgView printing

            Dim prdg As MIPrintDataGridView
            ' The CurrencyManager comes from the BindingContext for dgView's data source,
            ' m_Dataview.
            prdg = New MIPrintDataGridView(CType(dgView, DataGridView), CType(BindingContext(CType(dgView, DataGridView).DataSource), CurrencyManager), Me.Text)

            Dim dgTotal As DataGridView

            If tbcTotalReport.SelectedTab Is tbpMonthly Then
                dgTotal = CType(dgViewTotalMonthly, DataGridView)
            ElseIf tbcTotalReport.SelectedTab Is tbpWeekly Then
                dgTotal = CType(dgViewTotalWeekly, DataGridView)
            ElseIf tbcTotalReport.SelectedTab Is tbpDaily Then
                dgTotal = CType(dgViewTotalDaily, DataGridView)
            Else
                dgTotal = CType(dgViewTotalMonthly, DataGridView)
            End If

            'Принтиране от СуперГрид
            Select Case m_CashBook.Config.GetPrintAction(False, Me.Text, m_CashBook.DatabaseApplication, False)
                Case Common.CommonModule.PrintAction.Print
                    Dim pdialog As PrintDialog = New PrintDialog
                    pdialog.Document = prdg
                    If pdialog.ShowDialog = DialogResult.OK Then
                        prdg.Print()
                    End If
                    pdialog.Dispose()

                    ' The second document gets its own dialog, so cancelling the first does not
                    ' skip it.
                    prdg = New MIPrintDataGridView(dgTotal, CType(BindingContext(dgTotal.DataSource), CurrencyManager), Me.Text)
                    Dim pdialog2 As PrintDialog = New PrintDialog
                    pdialog2.Document = prdg
                    If pdialog2.ShowDialog = DialogResult.OK Then
                        prdg.Print()
                    End If
                    pdialog2.Dispose()

                Case Common.CommonModule.PrintAction.Preview
                    Dim pmdi As MIPrintPreviewDialog = New MIPrintPreviewDialog
                    pmdi.Document = prdg
                    pmdi.WindowState = FormWindowState.Maximized
                    pmdi.ShowDialog()
                    pmdi.Dispose()

                    ' dgViewTotal report
                    prdg = New MIPrintDataGridView(dgTotal, CType(BindingContext(dgTotal.DataSource), CurrencyManager), Me.Text)

                    Dim pmdi2 As MIPrintPreviewDialog = New MIPrintPreviewDialog
                    pmdi2.Document = prdg
                    pmdi2.WindowState = FormWindowState.Maximized
                    pmdi2.ShowDialog()
                    pmdi2.Dispose()

                Case Else
            End Select
        Catch ex As Exception
            ErrorReport.ShowError(ex, "Cashbook.PrintCashbook", "")
        End Try
    End Sub

#End Region

#Region "Buttons"

    Private Sub ApplyPermissions()
        ' A button is shown only when its setting is PermisionType.Available. The setting key is
        ' "mnuOperCashBook" plus the control name, so renaming a button changes its key.
        Me.btnNew.Visible = (Security.UserSecurity.Security.GetControlSetting("mnuOperCashBook" + Me.btnNew.Name) = PermisionType.Available)
        Me.btnEdit.Visible = (Security.UserSecurity.Security.GetControlSetting("mnuOperCashBook" + Me.btnEdit.Name) = PermisionType.Available)
        Me.btnDelete.Visible = (Security.UserSecurity.Security.GetControlSetting("mnuOperCashBook" + Me.btnDelete.Name) = PermisionType.Available)
        Me.btnPrint.Visible = (Security.UserSecurity.Security.GetControlSetting("mnuOperCashBook" + Me.btnPrint.Name) = PermisionType.Available)
    End Sub


    ''' <summary>
    ''' Sets the description, location, user and type conditions as the RowFilter of m_Dataview,
    ''' then rebuilds all three totals with their own queries. The description loses [, ] and '
    ''' first, because they would break the filter expression. "rent" becomes [Desc] LIKE 'rent%'
    ''' and "~rent" becomes [Desc] LIKE '%rent'. The trailing "AND " is cut, and an empty filter
    ''' shows every row.
    ''' </summary>
    Private Sub FilterData()
        Busy(True)

        Dim RowFilter As String = String.Empty
        Dim sRowFilterAND As String = "AND "

        'TEXT
        tbDescription.Text = tbDescription.Text.Replace("[", "").Replace("]", "").Replace("'", "") 'Premahva ne iskaniq simvol '
        If Not tbDescription.Text.Trim = String.Empty Then
            If tbDescription.Text.StartsWith("~") Then
                RowFilter += "[Desc] LIKE '%" + tbDescription.Text.Trim.Substring(1) + "' AND "
            Else
                RowFilter += "[Desc] LIKE '" + tbDescription.Text.Trim + "%' AND "
            End If
        End If

        'OBJECT
        If TypeOf cbObjects.SelectedItem Is ComboItem Then
            Dim i As Integer = CType(cbObjects.SelectedItem, ComboItem).Value
            ' Value 0 is the All entry and adds no condition.
            If i > 0 Then
                RowFilter += "ObjectID = " + CStr(i) + " AND "
            End If
        End If

        'USER
        If TypeOf cbUsers.SelectedItem Is ComboItem Then
            Dim i As Integer = CType(cbUsers.SelectedItem, ComboItem).Value
            If i > 0 Then
                RowFilter += "UserID = " + CStr(i) + " AND "
            End If
        End If

        'OperationType
        If cсbType.IsSelectedValueChanged Then
            Dim strExpenseTypes As String = String.Empty
            Dim comboItem As ComboItem
            For j As Integer = 0 To cсbType.CheckedItems.Length - 1
                If (TypeOf (cсbType.CheckedItems(j)) Is ComboItem) Then
                    comboItem = CType(cсbType.CheckedItems(j), ComboItem)
                    strExpenseTypes += comboItem.Value.ToString()
                    ' Adding coma only if we have more types
                    If Not (j = cсbType.CheckedItems.Length - 1) Then
                        strExpenseTypes += ", "
                    End If
                End If
            Next
            If Not String.IsNullOrEmpty(strExpenseTypes) Then
                RowFilter += " OperationType IN (" + strExpenseTypes + ") AND "
            Else
                RowFilter += " OperationType = -1 AND "
            End If
        End If

        If RowFilter.EndsWith(sRowFilterAND) Then
            RowFilter = RowFilter.Substring(0, RowFilter.Length - sRowFilterAND.Length)
        End If

        ' The bound grid is refiltered at once; the totals below come from new database queries.
        m_Dataview.RowFilter = RowFilter

        ' Load the Total reports
        LoadTotalMonthly()
        LoadTotalWeekly()
        LoadTotalDaily()

        Busy(False)
    End Sub

#End Region

    ''' <summary>
    ''' Set in CashBookForm_Load before LoadControlsState, and used again by SaveControlsState on
    ''' close.
    ''' </summary>
    Private stateFileName As String

    ''' <summary>
    ''' Restores the date range choice, using index 3 when none is saved. For range value 5 it also
    ''' restores the saved From and To dates and calls LoadData so the grid uses them. Form
    ''' properties are read last, through ReadTypeProperties.
    ''' </summary>
    Private Sub LoadControlsState()
        _statePersistency.Load(stateFileName)

        Me.ucDateFilter.DateRangeSelectedIndex = CInt(_statePersistency.ReadState("DateFilter", "SelectedIndex", 3))

        If ucDateFilter.SelectedDateRange.Value = 5 Then
            ' custom period
            ucDateFilter.DateFrom = CDate(_statePersistency.ReadState("FilterByDate", "DateFrom", DateTime.Now))
            ucDateFilter.DateTo = CDate(_statePersistency.ReadState("FilterByDate", "DateTo", DateTime.Now))
            LoadData()
        End If

        _statePersistency.ReadTypeProperties("CashBookForm", Me)
    End Sub

    ''' <summary>
    ''' Writes the form properties and the date filter, including From and To even when the range is
    ''' not custom, then saves everything to stateFileName.
    ''' </summary>
    Private Sub SaveControlsState()
        _statePersistency.WriteTypeProperties("CashBookForm", Me)

        _statePersistency.WriteState("DateFilter", "SelectedIndex", Me.ucDateFilter.DateRangeSelectedIndex)
        _statePersistency.WriteState("FilterByDate", "DateFrom", ucDateFilter.DateFrom)
        _statePersistency.WriteState("FilterByDate", "DateTo", ucDateFilter.DateTo)
        _statePersistency.Save(stateFileName)
    End Sub

#End Region

#Region "Toolbar"

    ''' <summary>
    ''' Queries the database again and reapplies all filters and totals.
    ''' </summary>
    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        LoadData()
    End Sub

    ''' <summary>
    ''' Opens CashBookEditForm in Add mode with copies of the location and user lists minus the All
    ''' entry, so an index there is one less than here. When the location combo here is locked, the
    ''' edit form gets the same location, locked, at index - 1 clamped to 0. The active user is
    ''' preselected. On OK the record is saved and the list reloaded. Known database exceptions are
    ''' logged and shown as warnings.
    ''' </summary>
    Private Sub btnNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNew.Click
        Try
            Busy(True)

            Dim i, j As Integer
            Dim frmEdit As CashBookEditForm = New CashBookEditForm(m_CashBook, CashBookEditForm.ActionType.Add, m_PriceFormat, m_CashBook.DatabaseApplication)
            frmEdit.Text = Dictionary.GetResource("strNewCashBookItem")
            'Objects/Locations
            frmEdit.cbObjects.Items.Clear()
            For i = 1 To Me.cbObjects.Items.Count - 1
                frmEdit.cbObjects.Items.Add((cbObjects.Items(i)))
            Next

            'Users
            frmEdit.cbUsers.Items.Clear()
            For i = 1 To Me.cbUsers.Items.Count - 1
                frmEdit.cbUsers.Items.Add((Me.cbUsers.Items(i)))
            Next

            If Me.cbObjects.Enabled Then
                frmEdit.cbObjects.SelectedIndex = 0
            Else
                'zadaden e upravitel na obekta v nastroikite
                frmEdit.cbObjects.Enabled = False
                frmEdit.cbObjects.SelectedIndex = Math.Max(Me.cbObjects.SelectedIndex - 1, 0)
            End If

            'USERS
            frmEdit.cbUsers.Enabled = Me.cbUsers.Enabled
            If frmEdit.cbUsers.Items.Count > 0 Then

                j = 0
                For Each cmbItem As ComboItem In frmEdit.cbUsers.Items
                    If m_CashBook.Config.ActiveUserID = cmbItem.Value Then
                        ' The user ID is passed as a ? parameter to the userlevel query; level 0
                        ' locks the user combo in the edit form, and any other level unlocks it.
                        frmEdit.cbUsers.SelectedIndex = j

                        ' Ako e administrator mojem da promenqme potrebitelq
                        If CInt(m_CashBook.DatabaseApplication.ExecuteScalar("SELECT userlevel FROM users WHERE ID = ?", m_CashBook.Config.ActiveUserID)) = 0 Then
                            frmEdit.cbUsers.Enabled = False
                        Else
                            frmEdit.cbUsers.Enabled = True
                        End If
                        Exit For
                    End If
                    ' j follows the item's position so that the matching item can be selected by
                    ' index.
                    j += 1
                Next

            End If

            frmEdit.ShowDialog()
            If frmEdit.FormResult = DialogResult.OK Then
                ' Saving happens only when the edit form reports OK through FormResult.
                m_CashBook.Save()

                LoadData()
            End If
            frmEdit.Dispose()
            frmEdit = Nothing
        Catch ex As DatabaseConnectionException
            WriteError(ex, "CashBookForm.btnNew_Click")
            MIMessageBox.Show( _
                Dictionary.GetResource("strNoConnection"), _
                Dictionary.GetResource("strWarning"), _
                MIMessageBox.MIMessageBoxButtons.OK, _
                MIMessageBox.MIMessageBoxIcon.Warning)
        Catch ex As DatabaseWrongLanguageException
            WriteError(ex, "CashBookForm.btnNew_Click")
            MIMessageBox.Show( _
                Dictionary.GetResource("strWrongServerLocalization"), _
                Dictionary.GetResource("strWarning"), _
                MIMessageBox.MIMessageBoxButtons.OK, _
                MIMessageBox.MIMessageBoxIcon.Warning)
        Catch ex As DatabaseNoSpaceException
            WriteError(ex, "CashBookForm.btnNew_Click")
            MIMessageBox.Show( _
                Dictionary.GetResource("strDatabaseSpaceIsFull"), _
                Dictionary.GetResource("strWarning"), _
                MIMessageBox.MIMessageBoxButtons.OK, _
                MIMessageBox.MIMessageBoxIcon.Warning)
        Catch ex As DatabaseCorruptedException
            WriteError(ex, "CashBookForm.btnNew_Click")
            MIMessageBox.Show( _
                Dictionary.GetResource("strDatabaseIsCorrupted"), _
                Dictionary.GetResource("strWarning"), _
                MIMessageBox.MIMessageBoxButtons.OK, _
                MIMessageBox.MIMessageBoxIcon.Warning)
        Catch ex As ReplicationIdentityRangeException
            WriteError(ex, "CashBookForm.btnNew_Click")
            MIMessageBox.Show( _
                Dictionary.GetResource("strReplicationIdentityRangeException"), _
                Dictionary.GetResource("strWarning"), _
                MIMessageBox.MIMessageBoxButtons.OK, _
                MIMessageBox.MIMessageBoxIcon.Warning)
        Catch ex As DatabaseTriggerMessageException
            WriteError(ex, "CashBookForm.btnNew_Click")
            MIMessageBox.Show( _
                ex.Message, _
                Dictionary.GetResource("strWarning"), _
                MIMessageBox.MIMessageBoxButtons.OK, _
                MIMessageBox.MIMessageBoxIcon.Warning)
        Catch ex As Exception
            ErrorReport.ShowError(ex, "CashBookForm.btnNew_Click", "")
        End Try
    End Sub

    ''' <summary>
    ''' Loads the current row into m_CashBook.CashBookData and opens CashBookEditForm in Edit mode.
    ''' When a lock mode is set, rows dated before the lock date are refused. Location and user are
    ''' preselected by matching the row's display names with item names, one index lower because All
    ''' is not copied. A locked combo here passes on its own selection instead. After OK the record
    ''' is updated, the data reloaded and the same entry reselected by ID.
    ''' </summary>
    Private Sub btnEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEdit.Click

        If ((Me.m_Dataview.Table.Rows.Count = 0) Or (dgView.Rows.Count = 0)) Then
            Exit Sub
        End If

        If Not m_CashBook.Config.OperationsLockMode = Setup.Configuration.EnumLockModes.None Then
            ' The date is read from the grid cell of the column named Date, not from the view.
            If CDate(Me.dgView.Rows(Me.dgView.CurrentCell.RowIndex).Cells("Date").Value) < m_CashBook.Config.GetOperationsLockDate Then
                MIMessageBox.Show( _
                    Dictionary.GetResource("strDocumentCanNotBeEdited"), _
                    Dictionary.GetResource("strWarning"), _
                    MIMessageBox.MIMessageBoxButtons.OK, _
                    MIMessageBox.MIMessageBoxIcon.Information)
                Exit Sub
            End If
        End If

        Try
            Busy(True)

            Dim dr As TCashBook
            Dim frmEdit As CashBookEditForm = New CashBookEditForm(m_CashBook, CashBookEditForm.ActionType.Edit, m_PriceFormat, m_CashBook.DatabaseApplication)
            frmEdit.Text = Dictionary.GetResource("strEditCashBookItem")

            OldRow = dgView.CurrentRow.Index

            'Objects / Locations
            frmEdit.cbObjects.Items.Clear()
            For i As Integer = 1 To cbObjects.Items.Count - 1
                frmEdit.cbObjects.Items.Add(cbObjects.Items(i))
                If cbObjects.Enabled AndAlso CStr(Me.m_Dataview(Me.dgView.CurrentRow.Index)("Name")) = CType(cbObjects.Items(i), ComboItem).Name Then
                    frmEdit.cbObjects.SelectedIndex = i - 1
                End If
            Next
            If Not cbObjects.Enabled Then
                'if disabled == administrator set in cashbook options
                frmEdit.cbObjects.Enabled = False
                frmEdit.cbObjects.SelectedIndex = cbObjects.SelectedIndex - 1
            End If

            'Users
            frmEdit.cbUsers.Items.Clear()
            For i As Integer = 1 To cbUsers.Items.Count - 1
                frmEdit.cbUsers.Items.Add(cbUsers.Items(i))
                If cbUsers.Enabled AndAlso (CStr(Me.m_Dataview(Me.dgView.CurrentRow.Index)("UserName")) = CType(cbUsers.Items(i), ComboItem).Name) Then
                    frmEdit.cbUsers.SelectedIndex = i - 1
                End If
            Next
            If Not cbUsers.Enabled Then
                'if disabled == administrator set in cashbook options
                frmEdit.cbUsers.Enabled = False
                frmEdit.cbUsers.SelectedIndex = cbUsers.SelectedIndex - 1
            End If

            dr = m_CashBook.CashBookData

            dr.ID = CType(m_Dataview(CType(dgView, DataGridView).CurrentRow.Index)("ID"), Integer)
            dr.Date = CType(m_Dataview(CType(dgView, DataGridView).CurrentRow.Index)("Date"), String)
            dr.Desc = CType(m_Dataview(CType(dgView, DataGridView).CurrentRow.Index)("Desc"), String)
            dr.Sign = CInt(m_Dataview(CType(dgView, DataGridView).CurrentRow.Index)("Sign"))
            ' When the CashBookData sign is nonzero the code is multiplied by it, so code 3 with
            ' sign -1 gives TExpenceType -3; a zero sign keeps 3.
            If m_CashBook.CashBookData.Sign <> 0 Then
                dr.OperType = CType(CInt(m_Dataview(CType(dgView, DataGridView).CurrentRow.Index)("OperationType")) * m_CashBook.CashBookData.Sign, TExpenceType)
            Else
                dr.OperType = CType(CInt(m_Dataview(CType(dgView, DataGridView).CurrentRow.Index)("OperationType")), TExpenceType)
            End If
            dr.ObjectID = CInt(m_Dataview(CType(dgView, DataGridView).CurrentRow.Index)("objectID"))
            dr.Profit = CType(m_Dataview(CType(dgView, DataGridView).CurrentRow.Index)("Profit"), Double)
            m_CashBook.CashBookData = dr

            m_CashBook.SaveInitialState(dr, CType(m_Dataview(CType(dgView, DataGridView).CurrentRow.Index)("UserID"), String))

            frmEdit.ShowDialog()
            If frmEdit.FormResult = DialogResult.OK Then
                m_CashBook.Update()
                Dim I As Integer = OldID

                LoadData()

                ' filling the page with data
                If dgView.Rows.GetRowCount(DataGridViewElementStates.Visible) > 0 Then
                    OldID = I
                    FindCurrentRow()
                    ' OldRow is a table index from FindCurrentRow; this check keeps it below the
                    ' grid's row count.
                    If dgView.Rows.Count > OldRow Then
                        dgView.Rows(OldRow).Selected = True
                    End If
                End If
            End If
            frmEdit.Dispose()
            frmEdit = Nothing
        Catch ex As DatabaseConnectionException
            WriteError(ex, "CashBookForm.btnEdit_Click")
            MIMessageBox.Show( _
                Dictionary.GetResource("strNoConnection"), _
                Dictionary.GetResource("strWarning"), _
                MIMessageBox.MIMessageBoxButtons.OK, _
                MIMessageBox.MIMessageBoxIcon.Warning)
        Catch ex As DatabaseWrongLanguageException
            WriteError(ex, "CashBookForm.btnEdit_Click")
            MIMessageBox.Show( _
                Dictionary.GetResource("strWrongServerLocalization"), _
                Dictionary.GetResource("strWarning"), _
                MIMessageBox.MIMessageBoxButtons.OK, _
                MIMessageBox.MIMessageBoxIcon.Warning)
        Catch ex As DatabaseNoSpaceException
            WriteError(ex, "CashBookForm.btnEdit_Click")
            MIMessageBox.Show( _
                Dictionary.GetResource("strDatabaseSpaceIsFull"), _
                Dictionary.GetResource("strWarning"), _
                MIMessageBox.MIMessageBoxButtons.OK, _
                MIMessageBox.MIMessageBoxIcon.Warning)
        Catch ex As DatabaseCorruptedException
            WriteError(ex, "CashBookForm.btnEdit_Click")
            MIMessageBox.Show( _
                Dictionary.GetResource("strDatabaseIsCorrupted"), _
                Dictionary.GetResource("strWarning"), _
                MIMessageBox.MIMessageBoxButtons.OK, _
                MIMessageBox.MIMessageBoxIcon.Warning)
        Catch ex As Exception
            ErrorReport.ShowError(ex, "CashBookForm.btnEdit_Click", "")
        End Try
    End Sub

    ''' <summary>
    ''' Asks for confirmation, deletes the current entry by ID through m_CashBook.Delete, writes a
    ''' log line and reloads. The log reads Desc, Profits and Expenses from the view before LoadData
    ''' replaces it, while the row is already gone from the database but still in the view, so this
    ''' order must stay.
    ''' </summary>
    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Dim dr As TCashBook
        If (Me.m_Dataview.Table.Rows.Count = 0) Or (dgView.Rows.Count = 0) Then
            Exit Sub
        End If
        OldRow = dgView.CurrentRow.Index
        If MIMessageBox.Show( _
                        Dictionary.GetResource("strDeleteCashBookRowQuestion"), _
                        Dictionary.GetResource("strWarning"), _
                        MIMessageBox.MIMessageBoxButtons.YesNo, _
                        MIMessageBox.MIMessageBoxIcon.Question) = MIMessageBox.DialogResult.Yes Then

            Busy(True)
            ' Vzema tekushtiq red
            dr = m_CashBook.CashBookData()

            dr.ID = CType(m_Dataview(CType(dgView, DataGridView).CurrentRow.Index)("ID"), Integer)
            m_CashBook.CashBookData = dr

            ' Iztriva reda
            m_CashBook.Delete()

            ' ApplicationLog
            m_CashBook.DatabaseApplication.ApplicationLog( _
                String.Format( _
                    Dictionary.GetResource("strDeleteCashBookRowLog"), _
                    m_Dataview(CType(dgView, DataGridView).CurrentRow.Index)("Desc"), _
                    m_Dataview(CType(dgView, DataGridView).CurrentRow.Index)("Profits"), _
                    m_Dataview(CType(dgView, DataGridView).CurrentRow.Index)("Expenses") _
                ), _
                m_CashBook.Config.ActiveUserID _
            )

            ' Ponovo zarejda dannite
            LoadData()

            Busy(False)
        End If
    End Sub

    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        PrintCashbook()
    End Sub

#End Region

#Region "Filters"

    ''' <summary>
    ''' Fills the location combo with All (value 0) at index 0, then each object not marked deleted,
    ''' ordered by IsVeryUsed and name. When configuration returns a nonzero object ID, that object
    ''' is selected at I + 1, allowing for All, and the combo is locked. btnNew_Click and
    ''' btnEdit_Click repeat that lock in the edit form. With no match or on an error, All is
    ''' selected.
    ''' </summary>
    Private Sub FillLocations()
        Dim ds As DataSet = New DataSet()
        Dim I As Integer
        Dim query As String
        Dim IDLastDefault As Integer

        cbObjects.Items.Clear()
        cbObjects.Items.Add(New ComboItem(0, Dictionary.GetResource("strAll"), ""))

        IDLastDefault = m_CashBook.Config.GetObjectID(m_CashBook.DatabaseApplication, True)

        Try
            query = "SELECT ID, Name FROM objects WHERE Deleted = 0 ORDER BY IsVeryUsed, Name"
            ds = m_CashBook.DatabaseApplication.ExecuteDataset(query)
            For I = 0 To ds.Tables(0).Rows.Count - 1
                cbObjects.Items.Add(New ComboItem(CInt(ds.Tables(0).Rows(I)(0)), CStr(ds.Tables(0).Rows(I)(1)), ""))
                If IDLastDefault <> 0 AndAlso IDLastDefault = CInt(ds.Tables(0).Rows(I)(0)) Then
                    cbObjects.SelectedIndex = I + 1
                End If
            Next
            ds.Dispose()
            ds = Nothing
        Catch ex As Exception
            ErrorReport.ShowError(ex, "CashBookForm.FillObjectCombo", "")
            ds.Dispose()
            ds = Nothing
        End Try

        If cbObjects.SelectedIndex < 0 Then
            cbObjects.SelectedIndex = 0
        End If

        If IDLastDefault <> 0 Then
            cbObjects.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Same layout for users. A nonzero ID from GetObjectID is the switch here too: it preselects
    ''' the active user and, when the selected user's UserLevel is 0, locks the combo. Otherwise All
    ''' stays selected and the combo stays enabled.
    ''' </summary>
    Private Sub FillUsers()
        Dim ds As DataSet = New DataSet()
        Dim I As Integer
        Dim query As String
        Dim IDLastDefault As Integer

        cbUsers.Items.Clear()
        cbUsers.Items.Add(New ComboItem(0, Dictionary.GetResource("strAll"), ""))

        IDLastDefault = m_CashBook.Config.GetObjectID(m_CashBook.DatabaseApplication, True)

        Try
            query = "SELECT ID, Name FROM users WHERE Deleted = 0 ORDER BY IsVeryUsed, Name"
            ds = m_CashBook.DatabaseApplication.ExecuteDataset(query)
            For I = 0 To ds.Tables(0).Rows.Count - 1
                cbUsers.Items.Add(New ComboItem(CInt(ds.Tables(0).Rows(I)(0)), CStr(ds.Tables(0).Rows(I)(1)), ""))
                If IDLastDefault <> 0 AndAlso CInt(ds.Tables(0).Rows(I)(0)) = m_CashBook.Config.ActiveUserID Then
                    cbUsers.SelectedIndex = I + 1
                End If
            Next
            ds.Dispose()
            ds = Nothing
        Catch ex As Exception
            ErrorReport.ShowError(ex, "CashBookForm.FillUsers", "")
            ds.Dispose()
            ds = Nothing
        End Try

        If cbUsers.SelectedIndex < 0 Then
            cbUsers.SelectedIndex = 0
        End If

        If IDLastDefault <> 0 Then
            ' The selected item's numeric Value is joined into the SQL text as the ID.
            If CInt(m_CashBook.DatabaseApplication.ExecuteScalar("SELECT UserLevel FROM users WHERE ID = " & CType(cbUsers.SelectedItem, ComboItem).Value)) = 0 Then
                cbUsers.Enabled = False
            End If
        End If
    End Sub

#End Region

End Class

End Namespace
