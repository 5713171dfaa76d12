Imports System.Globalization

Namespace Nomenclatures

    ''' <summary>
    ''' Adds an entry to a nomenclature or changes its current entry: a field for each column it
    ''' is given (a check box for a yes/no column, a list for a column with a lookup) and the
    ''' group. OK writes the entry, which becomes the current one.
    ''' </summary>
    Public Class NomenclatureEditForm
        Inherits Form

        Protected ReadOnly m_nomenclature As Nomenclature
        Private ReadOnly m_groups As Groups
        Private ReadOnly m_isEdit As Boolean
        Private ReadOnly m_columns As String()
        ''' <summary>
        ''' Holds the field built for each column, with names matched case-insensitively; AddField
        ''' fills it during OnLoad, while Field and btnOK_Click read it, so it stays empty until the
        ''' form loads.
        ''' </summary>
        Private ReadOnly m_fields As New Dictionary(Of String, Control)(StringComparer.OrdinalIgnoreCase)
        ''' <summary>
        ''' Read only once, in OnLoad, so lookups and defaults must be registered before the form is
        ''' shown; a later AddLookup or SetDefault has no effect on fields already built.
        ''' </summary>
        Private ReadOnly m_lookups As New Dictionary(Of String, DataTable)(StringComparer.OrdinalIgnoreCase)
        Private ReadOnly m_defaults As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        ''' <summary>
        ''' Consulted only when no edit row supplies a GroupID, which is mostly the case of a new
        ''' entry.
        ''' </summary>
        Private m_groupCode As String = Groups.DefaultGroupCode
        Private ReadOnly m_layout As New TableLayoutPanel
        Protected WithEvents cbGroup As New ComboBox
        Protected WithEvents btnOK As New Button
        Protected WithEvents btnCancel As New Button

        ''' <param name="groups">The groups the entry may go into, or Nothing.</param>
        ''' <param name="isEdit">Changes the current entry (else adds one).</param>
        ''' <param name="columns">The columns to edit (the list's columns when empty).</param>
        Public Sub New(ByVal nomenclature As Nomenclature, ByVal groups As Groups, ByVal isEdit As Boolean, ByVal columns As String())
            m_nomenclature = nomenclature
            m_groups = groups
            m_isEdit = isEdit
            ' A Nothing list becomes an empty array, so OnLoad can test its Length and fall back
            ' to the schema's columns without a null check.
            m_columns = If(columns, New String() {})
            Text = nomenclature.TableName
            Size = New Size(480, 560)
            StartPosition = FormStartPosition.CenterParent
            MinimizeBox = False
            MaximizeBox = False

            m_layout.Dock = DockStyle.Fill
            m_layout.AutoScroll = True
            m_layout.ColumnCount = 2
            ' Captions get a fixed 140-pixel column, and the fields take all the remaining width.
            m_layout.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 140))
            m_layout.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100))
            Dim bottom As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 36, .FlowDirection = FlowDirection.RightToLeft, .Padding = New Padding(4)}
            btnCancel.Text = "Cancel"
            btnCancel.Name = "btnCancel"
            ' Only Cancel closes the form by itself; OK has no DialogResult, so the form stays
            ' open until btnOK_Click passes its checks and sets one.
            btnCancel.DialogResult = DialogResult.Cancel
            btnOK.Text = "OK"
            btnOK.Name = "btnOK"
            bottom.Controls.Add(btnCancel)
            bottom.Controls.Add(btnOK)
            Controls.Add(m_layout)
            Controls.Add(bottom)
            AcceptButton = btnOK
            CancelButton = btnCancel
            cbGroup.Name = "cbGroup"
            cbGroup.DropDownStyle = ComboBoxStyle.DropDownList
        End Sub

        ''' <summary>The code of the group a new entry goes into ("-1": the default group).</summary>
        Public Property GroupCode() As String
            Get
                Return m_groupCode
            End Get
            Set(ByVal value As String)
                ' Nothing or an empty string is stored as the default code, so the getter never
                ' returns an empty value.
                m_groupCode = If(String.IsNullOrEmpty(value), Groups.DefaultGroupCode, value)
            End Set
        End Property

        ''' <summary>The field of a column (a TextBox, CheckBox or ComboBox), for the callers that fill it.</summary>
        Public ReadOnly Property Field(ByVal column As String) As Control
            Get
                ' Returns Nothing for a column that has no field, and for every column before
                ' OnLoad has run.
                Return If(m_fields.ContainsKey(column), m_fields(column), Nothing)
            End Get
        End Property

        ''' <summary>Shows a column as a list of the rows of a table (ID and Name).</summary>
        Protected Sub AddLookup(ByVal column As String, ByVal items As DataTable)
            ' A second call for the same column replaces the earlier table.
            m_lookups(column) = items
        End Sub

        ''' <summary>The value a column starts with in a new entry.</summary>
        Protected Sub SetDefault(ByVal column As String, ByVal value As Object)
            m_defaults(column) = value
        End Sub

        ''' <summary>
        ''' Fields are built here rather than in the constructor, so a derived constructor can call
        ''' AddLookup and SetDefault first.
        ''' </summary>
        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            MyBase.OnLoad(e)
            Dim schema As DataTable = m_nomenclature.Schema
            Dim row As DataRow = Nothing
            If m_isEdit Then
                ' If no row has the current ID, row stays Nothing and the fields start from the
                ' defaults, as they would for a new entry.
                Dim rows() As DataRow = m_nomenclature.Table.Select("ID = " & m_nomenclature.CurrentID)
                If rows.Length > 0 Then row = rows(0)
            ElseIf schema.Columns.Contains("Code") AndAlso Not m_defaults.ContainsKey("Code") Then
                ' Proposes the next free code when the caller set none: a largest existing code of
                ' 41 gives "42".
                m_defaults("Code") = (m_nomenclature.GetMaxCode() + 1).ToString(CultureInfo.InvariantCulture)
            End If

            ' Without given columns, every schema column is used except the bookkeeping ones
            ' listed; that exclusion is case-sensitive, unlike the dictionaries.
            Dim columns As IEnumerable(Of String) = If(m_columns.Length > 0, m_columns,
                                                       schema.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName).
                                                       Where(Function(c) Array.IndexOf(New String() {"ID", "GroupID", "Deleted", "UserID", "UserRealTime"}, c) < 0))
            For Each column As String In columns
                ' A given column missing from the schema is skipped silently and gets no field.
                If Not schema.Columns.Contains(column) Then Continue For
                Dim value As Object = Nothing
                ' The edit row's value wins, and a default is used only when there is no row or
                ' the row's table lacks the column.
                If row IsNot Nothing AndAlso row.Table.Columns.Contains(column) Then
                    value = row(column)
                ElseIf m_defaults.ContainsKey(column) Then
                    value = m_defaults(column)
                End If
                AddField(column, schema.Columns(column).DataType, value)
            Next

            If m_groups IsNot Nothing Then
                Dim items As New DataTable
                items.Columns.Add("ID", GetType(Integer))
                items.Columns.Add("Code", GetType(String))
                items.Columns.Add("Name", GetType(String))
                ' If the groups have no default group, a placeholder row named "-" stands in for
                ' it, so the default can still be chosen.
                If m_groups.FindByID(Groups.DefaultGroupID) Is Nothing Then items.Rows.Add(-Groups.DefaultGroupID, Groups.DefaultGroupCode, "-")
                ' Groups are listed in the order of their Code, and each is shown by its FullPath.
                For Each groupRow As DataRow In m_groups.Groups.Tables(0).Select(String.Empty, "Code")
                    Dim id As Integer = CInt(groupRow("ID"))
                    items.Rows.Add(If(id = Groups.DefaultGroupID, -id, id), CStr(groupRow("Code")), m_groups.FullPath(CStr(groupRow("Code"))))
                Next
                ' The combo is placed on the form before it is bound, so it has a binding context
                ' when its DataSource and SelectedValue are set.
                AddRow("Group", cbGroup)
                cbGroup.DisplayMember = "Name"
                cbGroup.ValueMember = "ID"
                cbGroup.DataSource = items
                ' The default group is stored as -1, the others as their ID.
                Dim selected As Integer = -Groups.DefaultGroupID
                Dim group As DataRow = Nothing
                ' Prefers the edit row's GroupID; otherwise the GroupCode property is used, unless
                ' it is the default code.
                If row IsNot Nothing AndAlso row.Table.Columns.Contains("GroupID") AndAlso Not IsDBNull(row("GroupID")) Then
                    group = m_groups.FindByID(CInt(row("GroupID")))
                ElseIf Not m_groups.IsDefaultCode(m_groupCode) Then
                    group = m_groups.FindByCode(m_groupCode)
                End If
                ' A group found with ID 7 selects 7, while the default group, or a group that is
                ' not found, keeps the negated default ID.
                If group IsNot Nothing AndAlso CInt(group("ID")) <> Groups.DefaultGroupID Then selected = CInt(group("ID"))
                cbGroup.SelectedValue = selected
            End If
        End Sub

        Private Sub AddField(ByVal column As String, ByVal type As Type, ByVal value As Object)
            Dim field As Control
            If m_lookups.ContainsKey(column) Then
                Dim combo As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .DisplayMember = "Name", .ValueMember = "ID"}
                combo.DataSource = m_lookups(column)
                field = combo
                ' It is added before SelectedValue is set, for the same binding reason as the
                ' group list.
                AddRow(column, field)
                ' The stored value goes through CInt, so lookup IDs must be integers; a null
                ' leaves the list at the selection it gets from binding.
                If value IsNot Nothing AndAlso Not IsDBNull(value) Then combo.SelectedValue = CInt(value)
            ElseIf type Is GetType(Boolean) Then
                field = New CheckBox With {.Checked = CBool(RowMapper.ConvertTo(value, GetType(Boolean)))}
                AddRow(column, field)
            Else
                Dim box As New TextBox
                ' A password box never shows the stored value and starts empty, even when editing.
                If String.Compare(column, "Password", StringComparison.OrdinalIgnoreCase) = 0 Then
                    box.UseSystemPasswordChar = True
                Else
                    box.Text = CStr(RowMapper.ConvertTo(value, GetType(String)))
                    ' An empty numeric field shows "0", so it parses when OK is pressed.
                    If box.Text = String.Empty AndAlso IsNumeric(type) Then box.Text = "0"
                End If
                field = box
                AddRow(column, field)
            End If
            ' Every field is named "tb" plus the column, whatever kind of control it is.
            field.Name = "tb" & column
            m_fields(column) = field
        End Sub

        Private Sub AddRow(ByVal caption As String, ByVal field As Control)
            field.Dock = DockStyle.Fill
            ' Each call adds one row, with the caption in column 0 and the field in column 1.
            m_layout.RowCount += 1
            m_layout.RowStyles.Add(New RowStyle(SizeType.Absolute, 28))
            m_layout.Controls.Add(New Label With {.Text = caption, .AutoSize = True, .Anchor = AnchorStyles.Left}, 0, m_layout.RowCount - 1)
            m_layout.Controls.Add(field, 1, m_layout.RowCount - 1)
        End Sub

        ''' <summary>
        ''' Covers the integer and floating types; any other type, a date for example, keeps its
        ''' text unchecked.
        ''' </summary>
        Private Shared Function IsNumeric(ByVal type As Type) As Boolean
            Return type Is GetType(Integer) OrElse type Is GetType(Long) OrElse type Is GetType(Short) OrElse type Is GetType(Byte) OrElse
                   type Is GetType(SByte) OrElse type Is GetType(Double) OrElse type Is GetType(Single) OrElse type Is GetType(Decimal)
        End Function

        Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
            Dim schema As DataTable = m_nomenclature.Schema
            Dim values As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
            For Each pair As KeyValuePair(Of String, Control) In m_fields
                ' Each key came from the schema in OnLoad, so the lookup finds the column.
                Dim type As Type = schema.Columns(pair.Key).DataType
                If TypeOf pair.Value Is CheckBox Then
                    ' The check state is converted to the column's own type rather than stored as
                    ' a Boolean.
                    values(pair.Key) = RowMapper.ConvertTo(DirectCast(pair.Value, CheckBox).Checked, type)
                ElseIf TypeOf pair.Value Is ComboBox Then
                    ' Stored as it is, which is Nothing when the list has no selection.
                    values(pair.Key) = DirectCast(pair.Value, ComboBox).SelectedValue
                ElseIf String.Compare(pair.Key, "Password", StringComparison.OrdinalIgnoreCase) = 0 Then
                    ' When editing, an empty box leaves the password out of the values, so the
                    ' stored one is kept; a new entry always gets the encrypted text, even when it
                    ' is empty.
                    If pair.Value.Text <> String.Empty OrElse Not m_isEdit Then values(pair.Key) = Users.EncryptText(pair.Value.Text)
                Else
                    Dim text As String = pair.Value.Text.Trim()
                    If IsNumeric(type) Then
                        Dim number As Double
                        ' A comma is read as the decimal point, so "3,5" parses as 3.5 before
                        ' conversion to the column type; the first bad field stops the save, takes
                        ' the focus and keeps the form open.
                        If Not Double.TryParse(text.Replace(","c, "."c), NumberStyles.Float, CultureInfo.InvariantCulture, number) Then
                            MessageBox.Show(Me, pair.Key & ": a number is needed.", Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            pair.Value.Focus()
                            Return
                        End If
                        values(pair.Key) = RowMapper.ConvertTo(number, type)
                    Else
                        values(pair.Key) = text
                    End If
                End If
            Next
            Dim name As String = m_nomenclature.DisplayColumn
            ' The name is required only when the display column is among the edited fields.
            If values.ContainsKey(name) AndAlso CStr(values(name)) = String.Empty Then
                MessageBox.Show(Me, name & ": a name is needed.", Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                m_fields(name).Focus()
                Return
            End If
            ' The placeholder default row yields the negated default ID, which is the stored form
            ' the earlier comment describes.
            If m_groups IsNot Nothing AndAlso cbGroup.SelectedValue IsNot Nothing Then values("GroupID") = CInt(cbGroup.SelectedValue)
            ' Only new entries get Deleted set to 0 in the column's type; edits leave that column
            ' out.
            If Not m_isEdit AndAlso schema.Columns.Contains("Deleted") Then values("Deleted") = RowMapper.ConvertTo(0, schema.Columns("Deleted").DataType)
            ' ID 0 asks Save for a new entry, while editing passes the current ID with only the
            ' collected values.
            m_nomenclature.Save(If(m_isEdit, m_nomenclature.CurrentID, 0), values)
            ' Setting DialogResult closes the modal form with OK, but only after Save returns.
            DialogResult = DialogResult.OK
        End Sub

    End Class

End Namespace
