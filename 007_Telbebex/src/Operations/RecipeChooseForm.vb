' A dialog lists distinct recipe documents, taken from operations rows with OperType 22, and lets
' the user pick one. The chosen document and name are then exposed through Acct and RecipeName,
' and the dialog closes with DialogResult OK. Load queries the rows, binds the grid to the table's
' default view, sets its sort and keeps that view's CurrencyManager. Each typed character is
' captured in ProcessKeyPreview, added to a search text in KeyPress and passed to Find, which
' either filters the view or moves the current row. strSortColumn is shared state that decides the
' sort order, the key order used by Find and the sort reapplied on list changes.
Imports System.ComponentModel
Imports Telbebex.Controls

Namespace Operations
Public Class RecipeChooseForm
    Inherits MIForm

    ''' <summary>
    ''' m_acct and m_recipeName are set only in btnOK_Click, so the caller should read Acct and
    ''' RecipeName only after the dialog returns OK.
    ''' </summary>
    Private m_acct As Integer
    Private m_recipeName As String
    ''' <summary>
    ''' Holds the last character taken from a key message in ProcessKeyPreview; KeyPress reads this
    ''' instead of e.KeyChar.
    ''' </summary>
    Private m_Char As String
    Private WithEvents m_dataView As DataView
    ''' <summary>
    ''' Holds either "Document" or "RecipeName" once Load has run, and drives the sort string and
    ''' GetSearchArray.
    ''' </summary>
    Private strSortColumn As String
    ''' <summary>
    ''' Two slots holding the Document and RecipeName of the first match found by Find.
    ''' </summary>
    Private SearchArray(1) As Object
    ''' <summary>
    ''' The currency manager of m_dataView, which is the grid's data source, so setting Position
    ''' moves the grid's current row.
    ''' </summary>
    Private cm As CurrencyManager
    Private dbApplication As Telbebex.Data.Database

    Public ReadOnly Property Acct As Integer
        Get
            Return m_acct
        End Get
    End Property

    Public ReadOnly Property RecipeName() As String
        Get
            Return m_recipeName
        End Get
    End Property

    Public Sub New(ByVal dbApp As Telbebex.Data.Database)
        InitializeComponent()
        dbApplication = dbApp
    End Sub

    Private Sub RecipeChooseForm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles MyBase.Activated
        dgView.Focus()
    End Sub

    Private Sub RecipeChooseForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles MyBase.Load
        Dim sqlRecipes As String
        Dim dsRecipes As DataSet
        Try

            Common.CommonModule.SetHelpKeyword(Me, Resources.Dictionary.GetResource("strHelpChooseRecipes"))
            ' Restores saved form settings under the same file name that the Closing handler saves
            ' to.
            Common.Serialization.Restore("RecipeChooseForm.Dat", Me)
            dsRecipes = New DataSet

            sqlRecipes = String.Empty
            ' DISTINCT makes each Document and RecipeName pair appear once; the aliases are the
            ' column names used by the grid, the filters and the sort strings.
            sqlRecipes = "SELECT DISTINCT Acct AS Document, Note AS RecipeName " _
                       & "FROM operations WHERE OperType = " & 22 _
                       & " ORDER BY Note"
            dsRecipes = dbApplication.ExecuteDataset(sqlRecipes, "Recipes")
            ' Stops the view from adding or deleting rows, so the grid only offers selection.
            dsRecipes.Tables("Recipes").DefaultView.AllowDelete = False
            dsRecipes.Tables("Recipes").DefaultView.AllowNew = False

            m_dataView = dsRecipes.Tables("Recipes").DefaultView
            ' On the first load strSortColumn is Nothing, which VB treats as equal to
            ' String.Empty, so the default is the Document order.
            If strSortColumn = String.Empty Then
                strSortColumn = "Document"
                m_dataView.Sort = "Document, RecipeName"
            ElseIf m_dataView.Sort = String.Empty Then
                Select Case strSortColumn
                    Case "Document"
                        m_dataView.Sort = "Document, RecipeName"

                    Case "RecipeName"
                        m_dataView.Sort = "RecipeName, Document"
                End Select
            End If
            dgView.Type = MIDataGridView.DataGridViewType.BindingSource
            dgView.DataSource = dsRecipes.Tables("Recipes").DefaultView
            Me.CreateDataGridViewColumns()
            ' Taken from the grid's binding context for m_dataView, which is the same view as the
            ' DataSource, so position changes made by Find show in the grid.
            cm = CType(dgView.BindingContext(m_dataView), CurrencyManager)
            dgView_RefreshGrid()

            If Not dsRecipes Is Nothing Then dsRecipes.Dispose()

        Catch ex As Exception
            ErrorReport.ShowError(ex, "RecipeChooseForm_Load", "")
        End Try
    End Sub

    Private Sub dgView_RefreshGrid()
        ' OK is enabled only while some rows are visible; a filter that leaves zero rows disables
        ' it, which also blocks Enter.
        If dgView.Rows.GetRowCount(DataGridViewElementStates.Visible) > 0 Then
            btnOK.Enabled = True
        ElseIf btnOK.Enabled Then
            btnOK.Enabled = False
        End If
    End Sub

    Private Sub RecipeChooseForm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) _
        Handles MyBase.Closing
        Common.Serialization.Save("RecipeChooseForm.Dat", Me)
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles btnOK.Click
        Dim drv As DataRowView
        ' Reads whatever row is current in the form's binding context, whether the user chose it
        ' or Find moved to it.
        drv = CType(CType(Me.BindingContext(dgView.DataSource()), _
            CurrencyManager).Current(), DataRowView)
        m_acct = CInt(drv("Document"))
        m_recipeName = CStr(drv("RecipeName"))
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub dgView_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles dgView.DoubleClick
        If dgView.SelectedRows.Count >= 1 Then
            btnOK_Click(Me, New System.EventArgs)
        End If
    End Sub

    Private Sub RecipeChooseForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
        Handles MyBase.KeyDown
        Select Case e.KeyData
            Case Keys.Enter
                ' Goes through OK only while it is enabled, so Enter on an empty grid selects
                ' nothing.
                If btnOK.Enabled Then btnOK_Click(sender, EventArgs.Empty)
        End Select
    End Sub

    Private Sub RecipeChooseForm_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) _
        Handles MyBase.KeyPress

        Dim textSearch As String = lbSearch.Text
        ' Backspace drops the last character, and characters at or above space are appended; other
        ' control characters leave the text unchanged. For example, "ab" becomes "a" after
        ' Backspace, and typing "c" gives "abc".
        If Asc(m_Char) = Windows.Forms.Keys.Back And textSearch.Length > 0 Then
            textSearch = textSearch.Substring(0, textSearch.Length - 1)
        ElseIf Asc(m_Char) >= Windows.Forms.Keys.Space Then
            textSearch &= m_Char
        End If
        ' Leading spaces are trimmed, so a search never starts with a blank; the whole text is
        ' searched again on every keystroke.
        textSearch = textSearch.TrimStart
        Find(textSearch)
        dgView_RefreshGrid()
        lbSearch.Text = textSearch
    End Sub

#Region " Grid Helper Methods "
    Private Sub CreateDataGridViewColumns()
        Dim col As MIDataGridViewTextBoxColumn

        col = New MIDataGridViewTextBoxColumn()
        col.HeaderText = Resources.Dictionary.GetResource("strNumber")
        col.Name = "Document"
        col.DataPropertyName = "Document"
        col.ReadOnly = True
        col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        dgView.Columns.Add(col)

        col = New MIDataGridViewTextBoxColumn()
        col.HeaderText = Resources.Dictionary.GetResource("strRecipeName")
        col.Name = "RecipeName"
        col.DataPropertyName = "RecipeName"
        col.ReadOnly = True
        dgView.Columns.Add(col)
    End Sub

    ''' <summary>
    ''' Returns 0 when no rows are visible; rowIndex indexes m_dataView in its current sort order.
    ''' </summary>
    Private Function GetAcct(ByVal rowIndex As Integer) As Long
        Try
            If dgView.Rows.GetRowCount(DataGridViewElementStates.Visible) <= 0 Then Return 0
            Return CLng(m_dataView(rowIndex)("Document"))
        Catch ex As Exception
            ErrorReport.ShowError(ex, "ChooseDocumentForm.GetAcct", "")
            Return Nothing
        End Try
    End Function
#End Region

#Region " Help Methods "
    ''' <summary>
    ''' If the text parses as a whole number, the search runs on Document, otherwise on RecipeName.
    ''' For example, "123" sorts by Document and either filters to Document = 123 or clears the
    ''' filter and jumps to that row, while "ap" uses RecipeName LIKE 'ap%'. Setting a radio
    ''' button's Checked can raise its CheckedChanged handler.
    ''' </summary>
    Private Sub Find(ByVal searchString As String)

        Dim acctValue As Long
        If Long.TryParse(searchString, Globalization.NumberStyles.Integer, Globalization.CultureInfo.InvariantCulture, acctValue) Then
            strSortColumn = "Document"
            m_dataView.Sort = "Document, RecipeName"
            rdbByAcct.Checked = True
            If chbFilter.Checked Then
                m_dataView.RowFilter = "Document = " & searchString
            Else
                m_dataView.RowFilter = String.Empty
                Find("Document", searchString)
            End If
        Else
            strSortColumn = "RecipeName"
            m_dataView.Sort = "RecipeName, Document"
            rdbByName.Checked = True
            Dim str As String = Common.CommonModule.QualifyRowFilter(searchString)
            ' A qualified string that begins with the bracketed asterisk has it replaced by %, so
            ' the pattern can match text before the rest as well.
            If str.StartsWith("[*]") Then
                str = "%" & str.Substring(3)
            End If
            If chbFilter.Checked Then
                m_dataView.RowFilter = "RecipeName LIKE '" & str & "%'"
            Else
                m_dataView.RowFilter = String.Empty
                Find("RecipeName", searchString)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Filters a separate view with the same sort, so the main view's filter is untouched. It then
    ''' looks up the first match's keys in m_dataView and moves cm there.
    ''' </summary>
    Private Sub Find(ByVal field As String, ByVal searchString As String)
        Dim tmpDV As New DataView(m_dataView.Table)
        tmpDV.Sort = m_dataView.Sort

        Dim str As String = Common.CommonModule.QualifyRowFilter(searchString)
        If str.StartsWith("[*]") Then
            str = "%" & str.Substring(3)
        End If
        If field = "Document" Then
            tmpDV.RowFilter = field & " = " & searchString
        Else
            tmpDV.RowFilter = field & " LIKE '" & str & "%'"
        End If

        If tmpDV.Count > 0 Then
            SearchArray(0) = tmpDV(0)("Document")
            SearchArray(1) = tmpDV(0)("RecipeName")
            ' DataView.Find expects key values in the order of the sort columns. GetSearchArray
            ' gives that order; under "RecipeName, Document" the keys are {name, document}.
            Dim position As Integer = m_dataView.Find(GetSearchArray)
            ' A negative position means no match, and the current row is left where it was.
            If Not ((position > tmpDV.Table.Rows.Count) Or (position < 0)) Then
                cm.Position = position
            End If
        End If

        tmpDV.Dispose()
    End Sub
    ''' <summary>
    ''' Used by the radio-button handlers to put the current row back on a known account after
    ''' re-sorting.
    ''' </summary>
    Private Sub Find(ByVal field As String, ByVal value As Long)
        Dim tmpDV As New DataView(m_dataView.Table)

        tmpDV.Sort = m_dataView.Sort
        If field = "Document" Then
            tmpDV.RowFilter = field & " = " & value
        Else
            tmpDV.RowFilter = field & " LIKE '" & value & "'"
        End If

        If tmpDV.Count > 0 Then
            SearchArray(0) = tmpDV(0)("Document")
            SearchArray(1) = tmpDV(0)("RecipeName")

            Dim position As Integer = m_dataView.Find(GetSearchArray)
            If Not ((position > tmpDV.Table.Rows.Count) Or (position < 0)) Then
                cm.Position = position
            End If
        End If
        tmpDV.Dispose()
    End Sub
    ''' <summary>
    ''' The order follows strSortColumn so it matches the sort keys of m_dataView.
    ''' </summary>
    Private Function GetSearchArray() As Object()
        Select Case strSortColumn
            Case "Document"
                Return New Object() {SearchArray(0), SearchArray(1)}
            Case "RecipeName", "ObjName"
                Return New Object() {SearchArray(1), SearchArray(0)}
            Case Else
                Return Nothing
        End Select
    End Function
#End Region

    Protected Overrides Function ProcessKeyPreview(ByRef m As Message) As Boolean
        ' For messages with code 258, the WParam is stored as a character in m_Char before the
        ' KeyPress handler runs.
        If m.Msg = 258 Then
            'for update vista

            If Common.CommonModule.GetOSVersion = Common.CommonModule.OSVersion.Vista Or Common.CommonModule.GetOSVersion = Common.CommonModule.OSVersion.Windows7 Then
                m_Char = ChrW(m.WParam.ToInt32())
            Else
                m_Char = ChrW(m.WParam.ToInt32())
            End If
        End If
        'end update vista

        Return MyBase.ProcessKeyPreview(m)
    End Function

    ''' <summary>
    ''' Any change to the list reapplies the sort string for strSortColumn.
    ''' </summary>
    Private Sub OnListChanged(ByVal sender As Object, ByVal args As System.ComponentModel.ListChangedEventArgs) Handles m_dataView.ListChanged
        Select Case strSortColumn
            Case "Document"
                m_dataView.Sort = "Document, RecipeName"

            Case "RecipeName"
                m_dataView.Sort = "RecipeName, Document"
        End Select
    End Sub

    ''' <summary>
    ''' Saves the current row's account before re-sorting, then finds it again so the same row stays
    ''' selected; focus returns to the grid.
    ''' </summary>
    Private Sub rdbByAcct_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles rdbByAcct.CheckedChanged
        If dgView.CurrentRow IsNot Nothing Then
            Dim Acct As Long = GetAcct(dgView.CurrentRow.Index)
            If rdbByAcct.Checked Then
                strSortColumn = "Document"
                CType(dgView.DataSource, DataView).Sort = "Document, RecipeName"
            End If
            Find("Document", Acct)
        End If
        dgView.Focus()
    End Sub

    Private Sub rdbByRecipeName_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles rdbByName.CheckedChanged
        ' Still searches by Document, because the saved account identifies the row whatever the
        ' new sort order is.
        If dgView.CurrentRow IsNot Nothing Then
            Dim Acct As Long = GetAcct(dgView.CurrentRow.Index)
            If rdbByName.Checked Then
                strSortColumn = "RecipeName"
                CType(dgView.DataSource, DataView).Sort = "RecipeName, Document"
            End If
            Find("Document", Acct)
        End If
        dgView.Focus()
    End Sub

End Class
End Namespace
