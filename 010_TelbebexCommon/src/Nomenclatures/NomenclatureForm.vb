Imports System.ComponentModel

Namespace Nomenclatures

    ''' <summary>
    ''' The list of a nomenclature in a grid, with a search box and a group filter. As a choice
    ''' (IsChoice) OK makes the chosen entry the current one of the nomenclature (with several
    ''' allowed, SelectedNomenclatures holds them all); else it is the list to browse, add to and
    ''' change. It opens on the entries that the nomenclature's last Find matched.
    ''' </summary>
    Public Class NomenclatureForm
        Inherits Form

        ''' <summary>
        ''' The list's data source: its Table fills the grid, Find and CurrentItem/CurrentID carry
        ''' the choice back, and Delete removes entries by ID.
        ''' </summary>
        Protected ReadOnly m_nomenclature As Nomenclature
        ''' <summary>
        ''' Set once. It decides whether SelectedIDs reads all selected rows or only the current
        ''' one.
        ''' </summary>
        Private ReadOnly m_multiSelect As Boolean
        Private m_isChoice As Boolean
        ''' <summary>
        ''' The caller's extra filter (RowFilter). ApplyFilter combines it with every other filter,
        ''' each time it runs.
        ''' </summary>
        Private m_rowFilter As String = String.Empty
        ''' <summary>
        ''' The nomenclature's SearchFilter as it was when the form loaded. It limits the list until
        ''' the user types in the search box or saves an entry; after that it stays empty.
        ''' </summary>
        Private m_findFilter As String = String.Empty
        ''' <summary>
        ''' Refilled on each OK that has at least one row. SelectedNomenclatures returns this same
        ''' ArrayList instance.
        ''' </summary>
        Private ReadOnly m_selected As New ArrayList
        ''' <summary>
        ''' Nothing until OnLoad. RowFilter and Filter_Changed test it, so filtering before load
        ''' does nothing.
        ''' </summary>
        Private m_view As DataView

        Protected WithEvents tbSearch As New TextBox
        Protected WithEvents cbGroup As New ComboBox
        Protected WithEvents dgView As New DataGridView
        Protected WithEvents btnOK As New Button
        Protected WithEvents btnCancel As New Button
        Protected WithEvents btnNew As New Button
        Protected WithEvents btnEdit As New Button
        Protected WithEvents btnDelete As New Button

        ''' <param name="multiSelect">Several entries may be chosen at once.</param>
        ''' <param name="isChoice">The form picks an entry (OK, Cancel) instead of only listing them.</param>
        Public Sub New(ByVal nomenclature As Nomenclature, ByVal multiSelect As Boolean, ByVal isChoice As Boolean)
            m_nomenclature = nomenclature
            m_multiSelect = multiSelect
            m_isChoice = isChoice
            Text = nomenclature.TableName
            Size = New Size(760, 480)
            StartPosition = FormStartPosition.CenterParent
            KeyPreview = True
            MinimizeBox = False

            Dim top As New FlowLayoutPanel With {.Dock = DockStyle.Top, .Height = 32, .Padding = New Padding(4)}
            tbSearch.Width = 300
            tbSearch.Name = "tbSearch"
            cbGroup.Width = 250
            cbGroup.Name = "cbGroup"
            cbGroup.DropDownStyle = ComboBoxStyle.DropDownList
            top.Controls.Add(New Label With {.Text = "Search:", .AutoSize = True, .Margin = New Padding(3, 6, 3, 3)})
            top.Controls.Add(tbSearch)
            top.Controls.Add(cbGroup)

            Dim bottom As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 36, .FlowDirection = FlowDirection.RightToLeft, .Padding = New Padding(4)}
            ' The bottom panel flows right to left, so the buttons listed first sit nearest the
            ' right edge. Each button's Name becomes "btn" plus its caption, e.g. "btnOK".
            For Each pair As KeyValuePair(Of Button, String) In New Dictionary(Of Button, String) From {
                    {btnCancel, "Cancel"}, {btnOK, "OK"}, {btnDelete, "Delete"}, {btnEdit, "Edit"}, {btnNew, "New"}}
                pair.Key.Text = pair.Value
                pair.Key.Name = "btn" & pair.Value
                bottom.Controls.Add(pair.Key)
            Next

            dgView.Name = "dgView"
            dgView.Dock = DockStyle.Fill
            dgView.ReadOnly = True
            dgView.AllowUserToAddRows = False
            dgView.AllowUserToDeleteRows = False
            dgView.SelectionMode = DataGridViewSelectionMode.FullRowSelect
            dgView.MultiSelect = multiSelect
            dgView.RowHeadersVisible = False
            dgView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.DisplayedCells

            ' The Fill grid is added before the docked panels. Docking then lays out the panels
            ' first, and the grid takes the space left between them.
            Controls.Add(dgView)
            Controls.Add(top)
            Controls.Add(bottom)
            ' Enter is handled in ProcessCmdKey instead. There it confirms only in choice mode
            ' with a current row.
            AcceptButton = Nothing
            CancelButton = btnCancel
        End Sub

        ''' <summary>The form picks an entry (OK and Cancel) rather than only listing them.</summary>
        Public Property IsChoice() As Boolean
            Get
                Return m_isChoice
            End Get
            Set(ByVal value As Boolean)
                m_isChoice = value
                ' Before the handle exists, OnLoad calls ShowButtons anyway, so a change made
                ' before showing still takes effect.
                If IsHandleCreated Then ShowButtons()
            End Set
        End Property

        ''' <summary>A row filter (DataView syntax) that the list keeps to.</summary>
        Public Property RowFilter() As String
            Get
                Return m_rowFilter
            End Get
            Set(ByVal value As String)
                ' Nothing is stored as empty, so CombineFilters never receives Nothing from this
                ' field.
                m_rowFilter = If(value, String.Empty)
                If m_view IsNot Nothing Then ApplyFilter()
            End Set
        End Property

        ''' <summary>The chosen entries (TGood, TPartner...), in the order of the list, after OK.</summary>
        Public ReadOnly Property SelectedNomenclatures() As ArrayList
            Get
                Return m_selected
            End Get
        End Property

        ''' <summary>The columns the grid shows (the others are hidden); empty shows all.</summary>
        Protected Overridable ReadOnly Property GridColumns() As String()
            Get
                ' Derived forms return the names in the order the grid should show them. Names are
                ' matched to the grid's DataPropertyName ignoring case.
                Return New String() {}
            End Get
        End Property

        ''' <summary>The form that adds (isEdit False) or changes the current entry.</summary>
        Protected Overridable Function CreateEditForm(ByVal isEdit As Boolean) As Form
            ' By default the edit form receives GridColumns, the same names the grid shows.
            Return New NomenclatureEditForm(m_nomenclature, m_nomenclature.Nomenclature_Groups, isEdit, GridColumns)
        End Function

        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            MyBase.OnLoad(e)
            ' Captured before the view is built, so the first ApplyFilter shows only what the last
            ' Find matched.
            m_findFilter = m_nomenclature.SearchFilter
            m_view = New DataView(m_nomenclature.Table)
            dgView.DataSource = m_view
            For Each column As DataGridViewColumn In dgView.Columns
                ' A column is visible when GridColumns is empty or names it (in any case). A
                ' visible one moves to its position in GridColumns: with {"Code","Name"}, a column
                ' "name" gets DisplayIndex 1.
                column.Visible = GridColumns.Length = 0 OrElse GridColumns.Contains(column.DataPropertyName, StringComparer.OrdinalIgnoreCase)
                If GridColumns.Length > 0 AndAlso column.Visible Then column.DisplayIndex = Array.FindIndex(GridColumns, Function(c) String.Compare(c, column.DataPropertyName, StringComparison.OrdinalIgnoreCase) = 0)
            Next
            ' Groups are filled before the first ApplyFilter, because the group filter reads
            ' cbGroup.Visible and SelectedValue.
            FillGroups()
            ApplyFilter()
            ' Puts the cursor on the nomenclature's current entry, if the filter left it in the
            ' view.
            SelectID(m_nomenclature.CurrentID)
            ShowButtons()
            tbSearch.Select()
        End Sub

        Private Sub ShowButtons()
            btnOK.Visible = m_isChoice
            ' In listing mode Cancel only closes the form, so it is captioned Close. Delete is
            ' offered only in this mode.
            btnCancel.Text = If(m_isChoice, "Cancel", "Close")
            btnDelete.Visible = Not m_isChoice
        End Sub

        Private Sub FillGroups()
            Dim groups As Groups = m_nomenclature.Nomenclature_Groups
            ' A nomenclature without groups hides the box, and ApplyFilter then ignores it.
            cbGroup.Visible = groups IsNot Nothing
            If groups Is Nothing Then Return
            Dim items As New DataTable
            items.Columns.Add("Code", GetType(String))
            items.Columns.Add("Name", GetType(String))
            ' The first item has an empty code, which ApplyFilter treats as no group filter.
            items.Rows.Add(String.Empty, "(all groups)")
            For Each row As DataRow In groups.Groups.Tables(0).Select(String.Empty, "Code")
                ' Each item carries the group code as its value and the path from Groups.FullPath
                ' as its text, in code order.
                items.Rows.Add(CStr(row("Code")), groups.FullPath(CStr(row("Code"))))
            Next
            ' The handler is detached while DataSource is set, because binding changes the
            ' selection and would run ApplyFilter mid-setup. Detaching first also keeps a repeated
            ' call from attaching it twice.
            RemoveHandler cbGroup.SelectedIndexChanged, AddressOf Filter_Changed
            cbGroup.DisplayMember = "Name"
            cbGroup.ValueMember = "Code"
            cbGroup.DataSource = items
            AddHandler cbGroup.SelectedIndexChanged, AddressOf Filter_Changed
        End Sub

        Private Sub ApplyFilter()
            ' While the search box is blank, the Find filter stands as the text filter; typed text
            ' replaces it.
            Dim search As String = tbSearch.Text.Trim()
            Dim textFilter As String = m_findFilter
            If search <> String.Empty Then
                ' The typed text is escaped by Nomenclature.LikePattern and matched anywhere in
                ' every string column. For string columns Code and Name, typing "ab" gives "Code
                ' LIKE '*ab*' OR Name LIKE '*ab*'".
                Dim pattern As String = Nomenclature.LikePattern(search)
                Dim parts As New List(Of String)
                For Each column As DataColumn In m_view.Table.Columns
                    If column.DataType Is GetType(String) Then parts.Add(String.Format("{0} LIKE '*{1}*'", column.ColumnName, pattern))
                Next
                textFilter = String.Join(" OR ", parts.ToArray())
            End If
            Dim groupFilter As String = String.Empty
            ' The "(all groups)" item has an empty value, so it adds no group filter.
            If cbGroup.Visible AndAlso cbGroup.SelectedValue IsNot Nothing AndAlso CStr(cbGroup.SelectedValue) <> String.Empty Then
                groupFilter = m_nomenclature.Nomenclature_Groups.EntriesFilter(CStr(cbGroup.SelectedValue))
            End If
            ' Four filters are combined: the nomenclature's own GroupFilter, the caller's
            ' RowFilter, the text filter and the chosen group's entries.
            m_view.RowFilter = Nomenclature.CombineFilters(m_nomenclature.GroupFilter, m_rowFilter, textFilter, groupFilter)
        End Sub

        ''' <summary>
        ''' Serves the search box through Handles and the group box through the AddHandler in
        ''' FillGroups.
        ''' </summary>
        Private Sub Filter_Changed(ByVal sender As Object, ByVal e As EventArgs) Handles tbSearch.TextChanged
            If m_view Is Nothing Then Return
            ' Typing drops the Find filter for good, so clearing the box afterwards shows every
            ' entry, not the earlier matches. Changing the group keeps the Find filter.
            If sender Is tbSearch Then m_findFilter = String.Empty
            ApplyFilter()
        End Sub

        Private Sub SelectID(ByVal id As Integer)
            For Each row As DataGridViewRow In dgView.Rows
                ' Rows are matched by the ID column of the bound DataRowView. With no match the
                ' current cell is left as it is.
                If CInt(DirectCast(row.DataBoundItem, DataRowView)("ID")) = id Then
                    ' The current cell must be a visible one, so the first visible cell of the row
                    ' is used.
                    dgView.CurrentCell = row.Cells.Cast(Of DataGridViewCell).First(Function(c) c.Visible)
                    Return
                End If
            Next
        End Sub

        Private Function SelectedIDs() As List(Of Integer)
            Dim rows As New List(Of DataGridViewRow)
            ' In multi-select mode all selected rows count. With none selected, or in
            ' single-select mode, only the current row counts.
            If m_multiSelect Then rows.AddRange(dgView.SelectedRows.Cast(Of DataGridViewRow))
            If rows.Count = 0 AndAlso dgView.CurrentRow IsNot Nothing Then rows.Add(dgView.CurrentRow)
            ' Sorting by grid index puts the IDs in list order, whatever order the rows were
            ' selected in: selecting rows 5, 2 and 7 gives the IDs of rows 2, 5 and 7.
            Return rows.OrderBy(Function(r) r.Index).Select(Function(r) CInt(DirectCast(r.DataBoundItem, DataRowView)("ID"))).ToList()
        End Function

        Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
            Dim ids As List(Of Integer) = SelectedIDs()
            ' With no row, nothing changes and the dialog stays open.
            If ids.Count = 0 Then Return
            m_selected.Clear()
            For Each id As Integer In ids
                ' Each Find moves the nomenclature's current item, which is copied into the list
                ' right after.
                m_nomenclature.Find(CLng(id))
                m_selected.Add(m_nomenclature.CurrentItem)
            Next
            ' The first chosen entry stays the current one.
            If ids.Count > 1 Then m_nomenclature.Find(CLng(ids(0)))
            ' Setting DialogResult closes a modal form. SelectedNomenclatures then holds one item
            ' per chosen ID.
            DialogResult = DialogResult.OK
        End Sub

        Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
            DialogResult = DialogResult.Cancel
            ' Close is also called, so the form closes even when it was shown without ShowDialog.
            Close()
        End Sub

        Private Sub btnNew_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnNew.Click
            EditEntry(False)
        End Sub

        Private Sub btnEdit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnEdit.Click
            EditEntry(True)
        End Sub

        Private Sub EditEntry(ByVal isEdit As Boolean)
            Dim ids As List(Of Integer) = SelectedIDs()
            If isEdit Then
                If ids.Count = 0 Then Return
                ' The edit form works on the nomenclature's current entry, so the first selected
                ' entry is made current before the form opens.
                m_nomenclature.Find(CLng(ids(0)))
            End If
            Using form As Form = CreateEditForm(isEdit)
                If form.ShowDialog(Me) = DialogResult.OK Then
                    ' After a save the Find filter is dropped, so a new or changed entry is not
                    ' hidden by it. The cursor then moves to the nomenclature's current entry.
                    m_findFilter = String.Empty
                    ApplyFilter()
                    SelectID(m_nomenclature.CurrentID)
                End If
            End Using
        End Sub

        Private Sub btnDelete_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDelete.Click
            Dim ids As List(Of Integer) = SelectedIDs()
            If ids.Count = 0 Then Return
            ' Asks once for all selected entries; each is then deleted by ID, in list order.
            If MessageBox.Show(Me, "Delete the selected entries?", Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Return
            For Each id As Integer In ids
                m_nomenclature.Delete(id)
            Next
        End Sub

        Private Sub dgView_CellDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles dgView.CellDoubleClick
            ' A negative row index is a header click.
            If e.RowIndex < 0 Then Return
            ' In choice mode a double-click confirms; otherwise it opens the entry for editing.
            If m_isChoice Then
                btnOK.PerformClick()
            Else
                EditEntry(True)
            End If
        End Sub

        Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean
            Select Case keyData
                Case Keys.Enter
                    ' Without a current row, Enter falls through to the default handling.
                    If m_isChoice AndAlso dgView.CurrentRow IsNot Nothing Then
                        btnOK.PerformClick()
                        Return True
                    End If
                Case Keys.Down, Keys.Up
                    ' Up or Down in the search box moves focus to the grid, and the grid's default
                    ' handling then moves the row.
                    If tbSearch.Focused Then
                        dgView.Focus()
                        Return MyBase.ProcessCmdKey(msg, keyData)
                    End If
            End Select
            Return MyBase.ProcessCmdKey(msg, keyData)
        End Function

    End Class

End Namespace
