Imports Telbebex.Data

Namespace Nomenclatures

    ''' <summary>Asks for one line of text.</summary>
    Friend Class InputForm
        Inherits Form

        ''' <summary>
        ''' Docked at the top. Ask reads its text after the dialog closes.
        ''' </summary>
        Private ReadOnly tbValue As New TextBox With {.Dock = DockStyle.Top, .Name = "tbValue"}

        ''' <summary>
        ''' Private, so the form is created only through Ask.
        ''' </summary>
        Private Sub New(ByVal caption As String, ByVal value As String)
            Text = caption
            Size = New Size(360, 110)
            StartPosition = FormStartPosition.CenterParent
            FormBorderStyle = FormBorderStyle.FixedDialog
            MinimizeBox = False
            MaximizeBox = False
            tbValue.Text = value
            Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 34, .FlowDirection = FlowDirection.RightToLeft}
            Dim btnCancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}
            Dim btnOK As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
            buttons.Controls.Add(btnCancel)
            buttons.Controls.Add(btnOK)
            Controls.Add(tbValue)
            Controls.Add(buttons)
            ' Enter confirms and Esc cancels. Both buttons carry a DialogResult, which closes the
            ' dialog.
            AcceptButton = btnOK
            CancelButton = btnCancel
        End Sub

        ''' <summary>The text typed, or Nothing when cancelled.</summary>
        Friend Shared Function Ask(ByVal caption As String, ByVal value As String) As String
            Using form As New InputForm(caption, value)
                ' The text is read before Using disposes the form. OK with an empty box returns an
                ' empty string, not Nothing.
                Return If(form.ShowDialog() = DialogResult.OK, form.tbValue.Text, Nothing)
            End Using
        End Function

    End Class

    ''' <summary>
    ''' Picks or types a catalog value (the storage location of a lot): Catalog3 holds it before
    ''' and after.
    ''' </summary>
    Public Class CatalogsForm
        Inherits Form

        Private ReadOnly tbCatalog As New TextBox With {.Dock = DockStyle.Top, .Name = "tbCatalog"}
        Private WithEvents lbValues As New ListBox With {.Dock = DockStyle.Fill, .Name = "lbValues"}

        ''' <param name="isChoice">OK and Cancel (else only Close).</param>
        ''' <param name="values">Values to pick from, or Nothing.</param>
        Public Sub New(ByVal isChoice As Boolean, ByVal values As IEnumerable(Of String))
            Size = New Size(360, 320)
            StartPosition = FormStartPosition.CenterParent
            MinimizeBox = False
            ' Nothing leaves the list empty. Cast(Of Object) turns the strings into the Object
            ' array that AddRange takes.
            If values IsNot Nothing Then lbValues.Items.AddRange(values.Cast(Of Object).ToArray())
            Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 34, .FlowDirection = FlowDirection.RightToLeft}
            Dim btnCancel As New Button With {.Text = If(isChoice, "Cancel", "Close"), .DialogResult = DialogResult.Cancel, .Name = "btnCancel"}
            ' In listing mode OK is hidden, and the Cancel button, captioned Close, is the only
            ' button out.
            Dim btnOK As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Visible = isChoice, .Name = "btnOK"}
            buttons.Controls.Add(btnCancel)
            buttons.Controls.Add(btnOK)
            ' The Fill list is added before the top box and the bottom panel, so docking gives
            ' them their edges first.
            Controls.Add(lbValues)
            Controls.Add(tbCatalog)
            Controls.Add(buttons)
            AcceptButton = btnOK
            CancelButton = btnCancel
        End Sub

        Public Property Catalog3() As String
            Get
                ' Returns the trimmed box text, so whatever was picked or typed last is the value
                ' after closing.
                Return tbCatalog.Text.Trim()
            End Get
            Set(ByVal value As String)
                ' Nothing shows as an empty box.
                tbCatalog.Text = If(value, String.Empty)
            End Set
        End Property

        Private Sub lbValues_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lbValues.SelectedIndexChanged
            ' Picking a list value replaces any text typed in the box.
            If lbValues.SelectedItem IsNot Nothing Then tbCatalog.Text = lbValues.SelectedItem.ToString()
        End Sub

    End Class

    ''' <summary>
    ''' Finds a row of a table (ID and the columns shown) by any of its texts: SelectedID is its ID
    ''' after OK.
    ''' </summary>
    Public Class AdvancedSearchForm
        Inherits Form

        Private ReadOnly m_table As DataTable
        ''' <summary>
        ''' Filters the table for the grid. The table's own string columns decide what is searched.
        ''' </summary>
        Private ReadOnly m_view As DataView
        Private WithEvents tbSearch As New TextBox With {.Dock = DockStyle.Top, .Name = "tbSearch"}
        Private WithEvents dgResults As New DataGridView With {.Dock = DockStyle.Fill, .Name = "dgResults", .ReadOnly = True,
            .AllowUserToAddRows = False, .SelectionMode = DataGridViewSelectionMode.FullRowSelect, .MultiSelect = False, .RowHeadersVisible = False}
        ''' <summary>
        ''' Stays 0 until a row is chosen.
        ''' </summary>
        Private m_selectedID As Integer

        Public Sub New(ByVal table As DataTable, ByVal isChoice As Boolean)
            m_table = table
            m_view = New DataView(table)
            Size = New Size(480, 400)
            StartPosition = FormStartPosition.CenterParent
            MinimizeBox = False
            Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 34, .FlowDirection = FlowDirection.RightToLeft}
            Dim btnCancel As New Button With {.Text = If(isChoice, "Cancel", "Close"), .DialogResult = DialogResult.Cancel, .Name = "btnCancel"}
            ' OK has no DialogResult of its own. Choose sets one only when a row is current, so OK
            ' with no row keeps the form open.
            Dim btnOK As New Button With {.Text = "OK", .Visible = isChoice, .Name = "btnOK"}
            AddHandler btnOK.Click, AddressOf Choose
            buttons.Controls.Add(btnCancel)
            buttons.Controls.Add(btnOK)
            Controls.Add(dgResults)
            Controls.Add(tbSearch)
            Controls.Add(buttons)
            ' There is no AcceptButton, so Enter does not choose; OK or a double-click does.
            CancelButton = btnCancel
        End Sub

        ''' <summary>The columns of the results (all the table's columns when not set).</summary>
        Public Property ResultColumns() As DataGridViewColumn()

        ''' <summary>The ID of the chosen row.</summary>
        Public ReadOnly Property SelectedID() As Integer
            Get
                Return m_selectedID
            End Get
        End Property

        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            MyBase.OnLoad(e)
            ' ResultColumns must be set before the form loads. When set, automatic columns are
            ' turned off and only those columns are shown.
            If ResultColumns IsNot Nothing AndAlso ResultColumns.Length > 0 Then
                dgResults.AutoGenerateColumns = False
                dgResults.Columns.AddRange(ResultColumns)
            End If
            dgResults.DataSource = m_view
        End Sub

        Private Sub tbSearch_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles tbSearch.TextChanged
            ' The escaped text is matched anywhere in every string column. An empty box clears the
            ' filter and shows all rows.
            Dim pattern As String = Nomenclature.LikePattern(tbSearch.Text.Trim())
            Dim parts As New List(Of String)
            For Each column As DataColumn In m_table.Columns
                If column.DataType Is GetType(String) Then parts.Add(String.Format("{0} LIKE '*{1}*'", column.ColumnName, pattern))
            Next
            m_view.RowFilter = If(pattern = String.Empty, String.Empty, String.Join(" OR ", parts.ToArray()))
        End Sub

        Private Sub Choose(ByVal sender As Object, ByVal e As EventArgs)
            If dgResults.CurrentRow Is Nothing Then Return
            ' The table needs an ID column. The current row's value in it becomes SelectedID.
            m_selectedID = CInt(DirectCast(dgResults.CurrentRow.DataBoundItem, DataRowView)("ID"))
            DialogResult = DialogResult.OK
        End Sub

        Private Sub dgResults_CellDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles dgResults.CellDoubleClick
            ' Header clicks have a negative row index and are ignored.
            If e.RowIndex >= 0 Then Choose(sender, e)
        End Sub

    End Class

    ''' <summary>Picks a group of a list from the tree of its groups (and with isEdit adds and renames groups).</summary>
    Public Class GroupsForm
        Inherits Form

        ''' <summary>A group as GroupsForm gives it.</summary>
        Public Class GroupInfo
            Public ID As Integer
            Public Code As String = String.Empty
            Public Name As String = String.Empty
            ''' <summary>The names from the top group down, as "Parent/Child".</summary>
            Public FullPath As String = String.Empty
        End Class

        Private ReadOnly m_groups As Groups
        Private ReadOnly m_selectedCode As String
        Private WithEvents tvGroups As New TreeView With {.Dock = DockStyle.Fill, .Name = "tvGroups", .HideSelection = False}
        Private WithEvents btnOK As New Button With {.Text = "OK", .Name = "btnOK"}
        Private WithEvents btnAdd As New Button With {.Text = "New group", .Name = "btnAdd", .AutoSize = True}
        Private WithEvents btnRename As New Button With {.Text = "Rename", .Name = "btnRename"}
        ''' <summary>
        ''' Starts as an empty GroupInfo (ID 0, empty strings), so SelectedGroup is never Nothing,
        ''' even after Cancel.
        ''' </summary>
        Private m_selected As New GroupInfo

        ''' <param name="selectedCode">The code of the group to start on, or Nothing.</param>
        ''' <param name="isEdit">Groups may be added and renamed.</param>
        Public Sub New(ByVal dbApp As Database, ByVal dbRepl As Database, ByVal kind As enNomencGroups, ByVal selectedCode As String, ByVal isEdit As Boolean)
            ' The form makes its own Groups for this kind and reloads it in each FillTree.
            m_groups = New Groups(dbApp, dbRepl, kind)
            m_selectedCode = selectedCode
            Text = kind.ToString()
            Size = New Size(360, 420)
            StartPosition = FormStartPosition.CenterParent
            MinimizeBox = False
            Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 34, .FlowDirection = FlowDirection.RightToLeft}
            Dim btnCancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel, .Name = "btnCancel"}
            btnAdd.Visible = isEdit
            btnRename.Visible = isEdit
            ' The panel flows right to left, so Cancel sits at the right edge and New group at the
            ' left.
            buttons.Controls.AddRange(New Control() {btnCancel, btnOK, btnRename, btnAdd})
            Controls.Add(tvGroups)
            Controls.Add(buttons)
            CancelButton = btnCancel
        End Sub

        ''' <summary>The chosen group, after OK.</summary>
        Public ReadOnly Property SelectedGroup() As GroupInfo
            Get
                Return m_selected
            End Get
        End Property

        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            MyBase.OnLoad(e)
            FillTree()
        End Sub

        Private Sub FillTree()
            tvGroups.Nodes.Clear()
            ' Reloading each time lets groups added or renamed here appear in the rebuilt tree.
            m_groups.Load()
            Dim nodes As New Dictionary(Of String, TreeNode)
            ' Sorted by code, a parent's code comes before the codes that extend it, so the parent
            ' node exists when its children arrive.
            For Each row As DataRow In m_groups.Groups.Tables(0).Select(String.Empty, "Code")
                Dim code As String = CStr(row("Code"))
                ' The DataRow kept in Tag is what OK, Add and Rename read.
                Dim node As New TreeNode(CStr(row("Name"))) With {.Tag = row}
                Dim parent As TreeNode = Nothing
                ' A code is its parent's code plus three characters, so "001002" goes under "001".
                ' A code of three or fewer characters, or one whose parent is absent, becomes a
                ' top-level node.
                If code.Length > 3 AndAlso nodes.TryGetValue(code.Substring(0, code.Length - 3), parent) Then
                    parent.Nodes.Add(node)
                Else
                    tvGroups.Nodes.Add(node)
                End If
                nodes(code) = node
                ' Only the starting code is reselected, also after a rebuild.
                If code = m_selectedCode Then tvGroups.SelectedNode = node
            Next
            tvGroups.ExpandAll()
        End Sub

        Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
            ' Without a selected group OK does nothing, and the form stays open.
            If tvGroups.SelectedNode Is Nothing Then Return
            Dim row As DataRow = DirectCast(tvGroups.SelectedNode.Tag, DataRow)
            m_selected = New GroupInfo With {.ID = CInt(row("ID")), .Code = CStr(row("Code")), .Name = CStr(row("Name")),
                                             .FullPath = m_groups.FullPath(CStr(row("Code")))}
            DialogResult = DialogResult.OK
        End Sub

        Private Sub tvGroups_NodeMouseDoubleClick(ByVal sender As Object, ByVal e As TreeNodeMouseClickEventArgs) Handles tvGroups.NodeMouseDoubleClick
            ' A double-click goes through OK, so the same no-selection rule applies.
            btnOK.PerformClick()
        End Sub

        Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAdd.Click
            Dim name As String = InputForm.Ask(btnAdd.Text, String.Empty)
            ' Cancel (Nothing) and blank names add nothing.
            If String.IsNullOrEmpty(name) OrElse name.Trim() = String.Empty Then Return
            ' The new group goes under the selected group, or at the top with an empty parent code
            ' when none is selected.
            Dim parentCode As String = If(tvGroups.SelectedNode Is Nothing, String.Empty, CStr(DirectCast(tvGroups.SelectedNode.Tag, DataRow)("Code")))
            m_groups.AddGroup(parentCode, name.Trim())
            FillTree()
        End Sub

        Private Sub btnRename_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRename.Click
            If tvGroups.SelectedNode Is Nothing Then Return
            Dim row As DataRow = DirectCast(tvGroups.SelectedNode.Tag, DataRow)
            ' The tree is rebuilt only when EditGroup reports OK.
            If m_groups.EditGroup(CInt(row("ID")), CStr(row("Name"))) = DialogResult.OK Then FillTree()
        End Sub

    End Class

End Namespace
