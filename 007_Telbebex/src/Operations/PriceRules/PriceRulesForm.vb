' Lets the user view, reorder, enable, add, copy, edit and delete the rows of the pricerules
' table, and keeps every change in memory until Apply or OK writes it back. LoadRules reads the
' table into arrRules, a list of TDBRule values each tagged with a TRuleRowState, and into
' tableLocator for the search dialog. ShowRules copies arrRules, sorted by priority, into
' dtPriceRules, which reaches the checked list clbRulesNames through the filtered bsPriceRules.
' The edit actions mark the affected rule Changed, NewOne or Deleted and store it back into
' arrRules before refreshing the view and ControlApplyButton. SaveRules turns those marks into
' UPDATE, INSERT and DELETE statements and then clears them, so new rows only get their database
' IDs once LoadRules runs after a save.
Imports Telbebex.Data
Imports Telbebex.Controls
Imports Telbebex.Resources
Imports Telbebex.Common

Namespace Operations.PriceRules
''' <summary>
''' Needs the three-argument constructor, so that dbApplication and m_Config are set before Load
''' runs LoadRules and the previews.
''' </summary>
Public Class PriceRulesForm
    Inherits MIForm

#Region " DB Rules "

    ''' <summary>
    ''' The values follow the order of the cbFilterType items added in Load (0 all, 1 enabled, 2
    ''' disabled), because the combo index is cast straight to this type.
    ''' </summary>
    Private Enum TFilterType
        All
        Enabled
        Disabled
    End Enum

    ''' <summary>
    ''' One rule as kept in memory. TDBRule is a value type, so every read from arrRules yields a
    ''' copy, and a change only sticks once it is stored back through Edit or the indexer.
    ''' </summary>
    Public Structure TDBRule

#Region " Declarations "

        ''' <summary>
        ''' Database key for loaded rows. For rules added in this session it is a temporary value
        ''' from AddNew that the INSERT never writes, and it becomes -1 once such a rule is deleted.
        ''' </summary>
        Public ID As Integer
        Public State As TRuleRowState
        Public Rule As TRuleStructure

#End Region

#Region " Properties "

        Public ReadOnly Property Name() As String
            Get
                Return Rule.Name
            End Get
        End Property

        Public ReadOnly Property IsActive() As Boolean
            Get
                Return Rule.Active
            End Get
        End Property

#End Region

    End Structure

    ''' <summary>
    ''' Pending-change mark for each rule. Deleted is the fourth value (3), which is the number
    ''' ShowRules puts into its filter strings; LoadRules and ClearState set NoChange.
    ''' </summary>
    Public Enum TRuleRowState
        NoChange
        Changed
        NewOne
        Deleted
    End Enum

    ''' <summary>
    ''' ArrayList of boxed TDBRule values that tracks pending changes. The query methods below
    ''' return new RuleArray instances holding copies, so changing those does not touch this list.
    ''' </summary>
    Private Class RuleArray
        Inherits ArrayList

        ''' <summary>
        ''' Appends the given TDBRule as NewOne with the next free ID and the highest priority, so
        ''' it sorts last. Example: with IDs 3 and 7 and priorities 1 and 2, the new rule gets ID 8
        ''' and priority 3; on an empty list both start from 0, which gives ID 1 and priority 1.
        ''' </summary>
        Public Function AddNew(ByVal value As Object) As Boolean

            Dim dbRule As New TDBRule

            dbRule = DirectCast(value, TDBRule)

            dbRule.ID = Me.GetMaxID() + 1
            dbRule.Rule.Priority = Me.GetMaxPriority() + 1
            dbRule.State = TRuleRowState.NewOne

            MyBase.Add(dbRule)

            Return True
        End Function

        ''' <summary>
        ''' Keeps the rule in the list, marked Deleted, so that SaveRules can still issue its
        ''' DELETE. Every entry with a matching ID is marked, and the result tells whether any
        ''' matched.
        ''' </summary>
        Public Function MarkAsDeleted(ByVal ruleID As Integer) As Boolean

            Dim dbRule As TDBRule
            Dim bOk As Boolean = False

            For Index As Integer = 0 To Me.Count - 1
                dbRule = DirectCast(Me(Index), TDBRule)
                If dbRule.ID = ruleID Then
                    ' A rule added in this session has no database row, so its ID becomes -1 and
                    ' DeletedRules leaves it out.
                    If dbRule.State = TRuleRowState.NewOne Then
                        dbRule.ID = -1
                    End If
                    dbRule.State = TRuleRowState.Deleted
                    ' Priority -1 keeps the rule out of GetMaxPriority and sorts it before all
                    ' others; ShowRules filters it out of view.
                    dbRule.Rule.Priority = -1
                    Me.Edit(Index, dbRule)
                    bOk = True
                End If
            Next Index

            Return bOk
        End Function

        ''' <summary>
        ''' Replaces the boxed entry at index with the given copy, which is how changed TDBRule
        ''' values get back into the list. An index outside 0..Count-1 leaves the list as it is.
        ''' </summary>
        Public Function Edit(ByVal index As Integer, ByVal rule As TDBRule) As Boolean

            Dim bOk As Boolean = False

            If index > -1 And index < Me.Count Then
                Me.RemoveAt(index)
                Me.Insert(index, rule)
            End If

            Return bOk
        End Function

        ''' <summary>
        ''' Marks every entry NoChange after a save. Rules marked Deleted stay in the list without
        ''' that mark, which is why btnApply_Click reloads with LoadRules right afterwards.
        ''' </summary>
        Public Sub ClearState()

            Dim dbRule As TDBRule

            If Me.Count > 0 Then
                For index As Integer = 0 To Me.Count - 1
                    dbRule = DirectCast(Me(index), TDBRule)
                    If dbRule.State <> TRuleRowState.NoChange Then
                        dbRule.State = TRuleRowState.NoChange
                        Me.Edit(index, dbRule)
                    End If
                Next index
            End If
        End Sub

        ''' <summary>
        ''' Starts from 0, so negative priorities (deleted rules) never count and an empty list
        ''' yields 0.
        ''' </summary>
        Private Function GetMaxPriority() As Integer

            Dim dbRule As TDBRule
            Dim maxPriority As Integer = 0

            If Me.Count > 0 Then
                For Each [object] As Object In Me
                    dbRule = DirectCast([object], TDBRule)
                    If dbRule.Rule.Priority > maxPriority Then
                        maxPriority = dbRule.Rule.Priority
                    End If
                Next
            End If

            Return maxPriority
        End Function

        ''' <summary>
        ''' The same scan over IDs; the -1 of deleted new rules never wins.
        ''' </summary>
        Private Function GetMaxID() As Integer

            Dim dbRule As TDBRule
            Dim maxID As Integer = 0

            If Me.Count > 0 Then
                For Each [object] As Object In Me
                    dbRule = DirectCast([object], TDBRule)
                    If dbRule.ID > maxID Then
                        maxID = dbRule.ID
                    End If
                Next
            End If

            Return maxID
        End Function

        ''' <summary>
        ''' Exchanges the priorities of the two rules found by ID and marks each Changed unless it
        ''' is still NewOne. The new values are read back from the list rather than from the local
        ''' copies, so each side gets the other's original priority: priorities 4 and 9 become 9 and
        ''' 4. An ID that is not found leaves its index at 0.
        ''' </summary>
        Public Sub Swap(ByVal firstRuleID As Integer, ByVal secondRuleID As Integer)

            Dim firstRule As TDBRule
            Dim secondRule As TDBRule
            Dim index1 As Integer
            Dim index2 As Integer

            For i As Integer = 0 To Me.Count - 1
                If DirectCast(Me(i), TDBRule).ID = firstRuleID Then
                    index1 = i
                ElseIf DirectCast(Me(i), TDBRule).ID = secondRuleID Then
                    index2 = i
                End If
            Next i

            firstRule = DirectCast(Me(index1), TDBRule)
            secondRule = DirectCast(Me(index2), TDBRule)

            firstRule.Rule.Priority = DirectCast(Me(index2), TDBRule).Rule.Priority
            If firstRule.State <> TRuleRowState.NewOne Then
                firstRule.State = TRuleRowState.Changed
            End If

            secondRule.Rule.Priority = DirectCast(Me(index1), TDBRule).Rule.Priority
            If secondRule.State <> TRuleRowState.NewOne Then
                secondRule.State = TRuleRowState.Changed
            End If

            Me.Edit(index1, firstRule)
            Me.Edit(index2, secondRule)
        End Sub

        ''' <summary>
        ''' True when any entry carries a pending mark, including a new rule that was deleted before
        ''' saving.
        ''' </summary>
        Public Function ChangedRule() As Boolean

            For Each [object] As Object In Me
                If DirectCast([object], TDBRule).State <> TRuleRowState.NoChange Then
                    Return True
                End If
            Next [object]
            Return False
        End Function

        ''' <summary>
        ''' Copies of the NewOne entries, used by the INSERT pass of SaveRules.
        ''' </summary>
        Public Function NewRules() As RuleArray

            Dim rules As New RuleArray
            Dim rule As TDBRule

            For Each [object] As Object In Me
                rule = DirectCast([object], TDBRule)
                If rule.State = TRuleRowState.NewOne Then
                    rules.Add(rule)
                End If
            Next

            Return rules
        End Function

        Public Function EditedRules() As RuleArray

            Dim rules As New RuleArray
            Dim rule As TDBRule

            For Each [object] As Object In Me
                rule = DirectCast([object], TDBRule)
                If rule.State = TRuleRowState.Changed Then
                    rules.Add(rule)
                End If
            Next

            Return rules
        End Function

        ''' <summary>
        ''' Only rules with a database ID (not -1) need a DELETE.
        ''' </summary>
        Public Function DeletedRules() As RuleArray

            Dim rules As New RuleArray
            Dim rule As TDBRule

            For Each [object] As Object In Me
                rule = DirectCast([object], TDBRule)
                If rule.State = TRuleRowState.Deleted AndAlso rule.ID > -1 Then
                    rules.Add(rule)
                End If
            Next

            Return rules
        End Function

        ''' <summary>
        ''' Linear search that returns the arrRules position of the first entry with the given ID,
        ''' or -1.
        ''' </summary>
        Public Function GetRuleListIndex(ByVal ruleID As Integer) As Integer
            Dim invalidRuleID As Integer = -1

            If Me.Count > 0 Then
                For i As Integer = 0 To Me.Count - 1
                    Dim rule As TDBRule = DirectCast(Me(i), TDBRule)
                    If rule.ID = ruleID Then
                        Return i
                    End If
                Next i
            End If
            Return invalidRuleID
        End Function

        ''' <summary>
        ''' Trimmed names of every entry not marked Deleted, passed to PriceRulesEditForm. Items are
        ''' added without keys, so a repeated name appears twice.
        ''' </summary>
        Public Function GetRulesNames() As Collection
            Dim retVal As New Collection
            Dim count As Integer = 0
            For Each obj As Object In Me
                Dim rule As TDBRule = DirectCast(obj, TDBRule)
                If rule.State <> PriceRulesForm.TRuleRowState.Deleted Then
                    count += 1
                    retVal.Add(rule.Rule.Name.Trim(), Nothing, Nothing, Nothing)
                End If
            Next obj
            Return retVal
        End Function

    End Class

    ''' <summary>
    ''' Orders TDBRule values by ascending Rule.Priority. ArrayList.Sort is not stable, so rules
    ''' with equal priority (for example several loaded with a null Priority as 0) can come out in
    ''' any order.
    ''' </summary>
    Public Class DBRulePriorityComparer
        Implements IComparer

        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Dim retVal As Integer

            Dim firstPriority As Integer = DirectCast(x, TDBRule).Rule.Priority
            Dim secondPriority As Integer = DirectCast(y, TDBRule).Rule.Priority

            If firstPriority > secondPriority Then
                retVal = 1
            ElseIf firstPriority < secondPriority Then
                retVal = -1
            Else
                retVal = 0
            End If

            Return retVal
        End Function
    End Class

#End Region

#Region " Declarations "

    ''' <summary>
    ''' Working copy of all rules with their pending marks; each LoadRules replaces it.
    ''' </summary>
    Private arrRules As RuleArray
    ''' <summary>
    ''' btnOK_Click sets this when nothing is left unsaved, so FormClosing skips its confirmation;
    ''' LoadRules resets it.
    ''' </summary>
    Private bOk As Boolean
    Private bListLoadFlag As Boolean
    Private dbApplication As Database
    Private dbReplication As Database
    Private m_Config As Setup.Configuration
    ''' <summary>
    ''' Carries the selection across a list rebuild. GetSelectedIndex stores an arrRules position
    ''' and SetSelectedIndex turns it into a list position; -1 means nothing has been selected yet.
    ''' </summary>
    Private m_selectedIndex As Integer
    ''' <summary>
    ''' AddRule and CopyRule set this so the next SetSelectedIndex picks the last list item, where
    ''' the new rule sorts; SetSelectedIndex clears it.
    ''' </summary>
    Private m_addedNew As Boolean
    ''' <summary>
    ''' ID and name of the rules as last loaded, for the search dialog. Rules added or renamed since
    ''' then are not in it until the next LoadRules.
    ''' </summary>
    Private tableLocator As DataTable

    Private filterType As TFilterType = TFilterType.All
    ''' <summary>
    ''' Display copy of arrRules rebuilt by ShowRules; the BindingSource filter reads its State and
    ''' IsActive columns.
    ''' </summary>
    Private dtPriceRules As DataTable = New DataTable()
    Private bsPriceRules As BindingSource = New BindingSource()

#End Region

#Region " Private Methods "

    ''' <summary>
    ''' Search source for btnLocator_Click. Its ID column holds database IDs, which SelectRuleByID
    ''' maps back to list items.
    ''' </summary>
    Private Sub InitLocatorTable()

        tableLocator = New DataTable("PriceRulesLocator")

        ' IDs
        tableLocator.Columns.Add("ID", GetType(Integer))
        ' Names
        tableLocator.Columns.Add("Name", GetType(String))
    End Sub

    Private Sub InitPriceRulesTable()
        dtPriceRules = New DataTable
        dtPriceRules.Columns.Add("ID", GetType(Integer))
        dtPriceRules.Columns.Add("State", GetType(TRuleRowState))
        dtPriceRules.Columns.Add("Rule", GetType(TRuleStructure))
        dtPriceRules.Columns.Add("Name", GetType(String))
        dtPriceRules.Columns.Add("IsActive", GetType(Boolean))
    End Sub

    ''' <summary>
    ''' Rebuilds arrRules and tableLocator from the pricerules table. dbRule is reused for every
    ''' row, which works because Add boxes a copy of the structure each time. Null columns are read
    ''' as empty text, False or priority 0. If the read fails, the error is reported and the rows
    ''' read before the failure stay loaded.
    ''' </summary>
    Private Sub LoadRules()

        Dim dbRule As New TDBRule

        arrRules = New RuleArray()
        tableLocator.Clear()

        Dim reader As IDataReader = Nothing
        Dim strCommand As String = "SELECT ID, Name, Formula, Enabled, Priority FROM pricerules"

        Try
            reader = dbApplication.ExecuteReader(strCommand)
            While reader.Read()

                dbRule.ID = CInt(reader("ID"))
                dbRule.Rule.Name = CStr(IIf(IsDBNull(reader("Name")), String.Empty, reader("Name"))).Trim()
                dbRule.Rule.Script = CStr(IIf(IsDBNull(reader("Formula")), String.Empty, reader("Formula")))
                dbRule.Rule.Active = CBool(IIf(IsDBNull(reader("Enabled")), False, reader("Enabled")))
                ' The Nulls as 0, remained from the old script
                dbRule.Rule.Priority = CInt(IIf(IsDBNull(reader("Priority")), 0, reader("Priority")))
                dbRule.State = TRuleRowState.NoChange

                arrRules.Add(dbRule)

                Dim row As DataRow = tableLocator.NewRow()
                row("ID") = reader("ID")
                row("Name") = dbRule.Rule.Name
                tableLocator.Rows.Add(row)
            End While

        Catch ex As Exception

            ErrorReport.ShowError(ex, NameOf(PriceRulesForm) & "." & NameOf(LoadRules) & "()", "")

        Finally
            If reader IsNot Nothing Then
                reader.Close()
                reader.Dispose()
            End If

        End Try

        ' Cleared so that a later close asks again if changes are pending.
        bOk = False
    End Sub

    ''' <summary>
    ''' Writes pending changes in three passes (updates, then inserts, then deletes) and only then
    ''' clears the marks. An exception jumps past ClearState, so the marks stay and ChangedRule
    ''' still reports changes. Active is written with CInt, which in Visual Basic gives -1 for True
    ''' and 0 for False. The INSERT leaves the ID to the database, so the temporary IDs in arrRules
    ''' stop matching until LoadRules runs.
    ''' </summary>
    Private Sub SaveRules()

        Try
            If arrRules.ChangedRule Then
                For Each dbRule As TDBRule In arrRules.EditedRules()
                    Dim strCommand As String = "UPDATE pricerules SET Name = ?, Formula = ?, Enabled = ?, Priority = ? WHERE ID = ?"
                    Dim param() As Object = {dbRule.Rule.Name.Trim(), dbRule.Rule.Script, CInt(dbRule.Rule.Active), dbRule.Rule.Priority, dbRule.ID}

                    dbApplication.ExecuteNonQuery(strCommand, param)

                Next

                For Each dbRule As TDBRule In arrRules.NewRules()
                    Dim strCommand As String = "INSERT INTO pricerules (Name, Formula, Enabled, Priority) VALUES (?, ?, ?, ?)"
                    Dim param() As Object = {dbRule.Rule.Name.Trim(), dbRule.Rule.Script, CInt(dbRule.Rule.Active), dbRule.Rule.Priority}

                    dbApplication.ExecuteNonQuery(strCommand, param)

                Next

                For Each dbRule As TDBRule In arrRules.DeletedRules()
                    Dim strCommand As String = "DELETE FROM pricerules WHERE ID = ?"
                    Dim param() As Object = {dbRule.ID}

                    dbApplication.ExecuteNonQuery(strCommand, param)
                Next
            End If

            arrRules.ClearState()

        Catch ex As DatabaseConnectionException
            WriteError(ex, NameOf(PriceRulesForm) & "." & NameOf(SaveRules))
            MIMessageBox.Show(Dictionary.GetResource("strNoConnection"), Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
        Catch ex As DatabaseNoSpaceException
            WriteError(ex, NameOf(PriceRulesForm) & "." & NameOf(SaveRules))
            MIMessageBox.Show(Dictionary.GetResource("strDatabaseSpaceIsFull"), Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
        Catch ex As DatabaseCorruptedException
            WriteError(ex, NameOf(PriceRulesForm) & "." & NameOf(SaveRules))
            MIMessageBox.Show(Dictionary.GetResource("strDatabaseIsCorrupted"), Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
        Catch ex As ReplicationIdentityRangeException
            WriteError(ex, NameOf(PriceRulesForm) & "." & NameOf(SaveRules))
            MIMessageBox.Show(Dictionary.GetResource("strReplicationIdentityRangeException"), Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
        Catch ex As DatabaseTriggerMessageException
            WriteError(ex, NameOf(PriceRulesForm) & "." & NameOf(SaveRules))
            MIMessageBox.Show(ex.Message, Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
        Catch ex As Exception
            ErrorReport.ShowError(ex, NameOf(PriceRulesForm) & "." & NameOf(SaveRules), "")
        End Try
    End Sub

    ''' <summary>
    ''' Asks only when something is pending. Any answer other than Cancel allows the form to close
    ''' without saving.
    ''' </summary>
    Private Function CloseConfirm() As Boolean

        If arrRules.ChangedRule() Then
            Dim result As MIMessageBox.DialogResult
            result = MIMessageBox.Show(Dictionary.GetResource("strConfirmExit"), Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OKCancel, MIMessageBox.MIMessageBoxIcon.Exclamation, MIMessageBox.MessageBoxDefaultButtonEx.Button2)

            If result = MIMessageBox.DialogResult.Cancel Then
                Return False
            Else
                Return True
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' Returns False only when the user picks Cancel.
    ''' </summary>
    Private Function DeleteConfirm() As Boolean
        Dim result As MIMessageBox.DialogResult

        result = MIMessageBox.Show(Dictionary.GetResource("strDeleteSingleRow"), Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OKCancel, MIMessageBox.MIMessageBoxIcon.Exclamation, MIMessageBox.MessageBoxDefaultButtonEx.Button2)

        If result = MIMessageBox.DialogResult.Cancel Then
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Rebuilds the bound table from arrRules in priority order. bListLoadFlag keeps
    ''' clbRulesNames_ItemCheck from treating the check updates below as user edits, and
    ''' clbRulesNames_SelectedIndexChanged from describing a row the refill removed.
    ''' </summary>
    Private Sub ShowRules()
        bListLoadFlag = True

        Dim i As Integer
        Dim dbRule As TDBRule
        Dim row As DataRow

        ' Sorts first, so the recorded arrRules index still names the same rule after the rebuild.
        arrRules.Sort(New DBRulePriorityComparer())
        ' Records the selection as an arrRules index before the list is cleared.
        Me.GetSelectedIndex()
        ' Stops per-row list notifications while the table is refilled; ResetBindings below
        ' redraws the list once.
        bsPriceRules.RaiseListChangedEvents = False
        dtPriceRules.Clear()

        If arrRules.Count > 0 Then
            For i = 0 To arrRules.Count - 1
                dbRule = DirectCast(arrRules(i), TDBRule)
                row = dtPriceRules.NewRow()
                row("ID") = dbRule.ID
                row("State") = dbRule.State
                row("Rule") = dbRule.Rule
                row("Name") = dbRule.Name
                row("IsActive") = dbRule.IsActive
                dtPriceRules.Rows.Add(row)
            Next
        End If

        ' Deleted is 3, and the & operator turns the enum into that number, so a filter reads, for
        ' example, "IsActive = True AND State <> 3".
        Select Case filterType
            Case TFilterType.Enabled
                bsPriceRules.Filter = "IsActive = True AND State <> " & TRuleRowState.Deleted
            Case TFilterType.Disabled
                bsPriceRules.Filter = "IsActive = False AND State <> " & TRuleRowState.Deleted
            Case Else
                bsPriceRules.Filter = "State <> " & TRuleRowState.Deleted
        End Select

        bsPriceRules.RaiseListChangedEvents = True
        bsPriceRules.ResetBindings(False)

        Dim dataRowView As DataRowView
        ' Check marks are set by hand because the list box takes its item text from the binding
        ' but not the checked state.
        For index As Integer = 0 To clbRulesNames.Items.Count - 1
            dataRowView = DirectCast(clbRulesNames.Items(index), DataRowView)
            clbRulesNames.SetItemChecked(index, CBool(dataRowView("IsActive")))
        Next index

        Me.SetSelectedIndex()
        Me.SetSelectedRuleDescription()

        bListLoadFlag = False

        ' Print has nothing to show on an empty view, so the preview is cleared as well.
        btnPrint.Enabled = clbRulesNames.Items.Count > 0
        If Not btnPrint.Enabled Then
            rtbRulePreview.Text = String.Empty
        End If
    End Sub

    ''' <summary>
    ''' Shows the description of the selected rule by mapping the list item's ID to its arrRules
    ''' entry; nothing changes when no item is selected.
    ''' </summary>
    Private Sub SetSelectedRuleDescription()

        Dim index As Integer

        If clbRulesNames.SelectedIndex > -1 Then
            index = arrRules.GetRuleListIndex(CInt(DirectCast(clbRulesNames.SelectedItem, DataRowView)("ID")))
            rtbRulePreview.Text = PreviewRule(DirectCast(arrRules(index), TDBRule).Rule)
        End If

    End Sub

    ''' <summary>
    ''' Swaps priority with the rule shown just above. Under a filter that neighbour need not be the
    ''' next rule by priority, and hidden rules between the two keep their priorities.
    ''' </summary>
    Private Sub MoveUp()

        If clbRulesNames.SelectedIndex > 0 Then
            arrRules.Swap(CInt(DirectCast(clbRulesNames.SelectedItem, DataRowView)("ID")), CInt(DirectCast(clbRulesNames.Items(clbRulesNames.SelectedIndex - 1), DataRowView)("ID")))
            clbRulesNames.SelectedIndex -= 1
            Me.ShowRules()
            Me.ControlApplyButton()
        End If
    End Sub

    ''' <summary>
    ''' Mirror of MoveUp that uses the rule shown below; nothing happens on the last item or when
    ''' nothing is selected.
    ''' </summary>
    Private Sub MoveDown()

        Dim index As Integer = clbRulesNames.SelectedIndex

        If index > -1 And index < clbRulesNames.Items.Count - 1 Then
            arrRules.Swap(CInt(DirectCast(clbRulesNames.SelectedItem, DataRowView)("ID")), CInt(DirectCast(clbRulesNames.Items(clbRulesNames.SelectedIndex + 1), DataRowView)("ID")))
            clbRulesNames.SelectedIndex += 1
            Me.ShowRules()
            Me.ControlApplyButton()
        End If
    End Sub

    ''' <summary>
    ''' Builds the readable text of a rule through PriceRule, in the culture taken from m_Config.
    ''' </summary>
    Private Function PreviewRule(ByVal ruleX As TRuleStructure) As String

        Dim rule As New PriceRule(ruleX)

        Return rule.GetRuleDescription(dbApplication, m_Config.CultureAbbreviation(False))
    End Function

    ''' <summary>
    ''' Apply is enabled exactly while arrRules holds a pending mark.
    ''' </summary>
    Private Sub ControlApplyButton()

        If arrRules.ChangedRule Then
            btnApply.Enabled = True
        Else
            btnApply.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Turns m_selectedIndex from an arrRules position into a list position after a rebuild, by
    ''' looking up that rule's ID among the visible items. The first item is selected instead when
    ''' the filter hides the rule or when the stored value is -1 or past the end. After an add, the
    ''' last item is chosen, because AddNew gives the new rule the highest priority.
    ''' </summary>
    Private Sub SetSelectedIndex()

        Dim bFound As Boolean

        If m_addedNew Then
            m_selectedIndex = clbRulesNames.Items.Count - 1
        End If

        If clbRulesNames.Items.Count > 0 Then
            If m_selectedIndex = -1 OrElse m_selectedIndex >= arrRules.Count Then
                m_selectedIndex = 0
            Else
                If Not m_addedNew Then
                    Dim lowerName As String = DirectCast(arrRules(m_selectedIndex), TDBRule).Rule.Name.ToLowerInvariant().Trim()
                    For index As Integer = 0 To clbRulesNames.Items.Count - 1
                        Dim ruleID As Integer = CInt(DirectCast(clbRulesNames.Items(index), DataRowView)("ID"))
                        If ruleID = DirectCast(arrRules(m_selectedIndex), TDBRule).ID Then
                            m_selectedIndex = index
                            bFound = True
                            Exit For
                        End If
                    Next
                    If Not bFound Then
                        m_selectedIndex = 0
                    End If
                End If
            End If
            If m_selectedIndex >= clbRulesNames.Items.Count Then
                m_selectedIndex = 0
            End If
            clbRulesNames.SelectedIndex = m_selectedIndex
        End If

        m_addedNew = False
    End Sub

    ''' <summary>
    ''' Records the arrRules position of the selected rule; with no selection the previous value
    ''' stays.
    ''' </summary>
    Private Sub GetSelectedIndex()

        Dim index As Integer

        If clbRulesNames.SelectedIndex > -1 Then
            index = arrRules.GetRuleListIndex(CInt(DirectCast(clbRulesNames.SelectedItem, DataRowView)("ID")))
            m_selectedIndex = index
        End If
    End Sub

#End Region

#Region " Toolbar ButtonEvents "

    ''' <summary>
    ''' Opens the edit dialog in New mode with the current names and, on OK, appends the result
    ''' through AddNew. If the active filter would hide the new rule, the filter combo is set back
    ''' to All, whose SelectedIndexChanged handler runs ShowRules; otherwise ShowRules is called
    ''' here. Example: while only enabled rules are shown, adding an inactive rule switches the view
    ''' to all rules.
    ''' </summary>
    Private Sub AddRule()

        ' Starts as a default TDBRule; AddNew fills in the ID, priority and state.
        Dim rule As TDBRule
        Dim form As New PriceRulesEditForm(dbApplication, dbReplication, m_Config, arrRules.GetRulesNames, PriceRulesEditForm.ТRuleState.[New])

        If form.ShowDialog() = DialogResult.OK Then
            rule.Rule = form.PriceRule
            rule.Rule.Name = rule.Rule.Name.Trim()
            arrRules.AddNew(rule)
            m_addedNew = True
            If filterType <> TFilterType.All AndAlso _
                ((rule.Rule.Active AndAlso filterType <> TFilterType.Enabled) OrElse (Not rule.Rule.Active AndAlso filterType <> TFilterType.Disabled)) Then
                cbFilterType.SelectedIndex = 0
            Else
                ShowRules()
            End If
            ControlApplyButton()
        End If

        form.Dispose()
    End Sub

    ''' <summary>
    ''' Edits the selected rule through the dialog in Edit mode. ruleID holds the rule's priority,
    ''' which is put back after the dialog so that an edit does not move the rule. A rule that is
    ''' still NewOne keeps that mark, so it is inserted rather than updated. After the refresh, the
    ''' same rule is reselected by ID.
    ''' </summary>
    Private Sub EditRule()

        Dim id As Integer
        Dim index As Integer
        Dim rule As TDBRule
        Dim ruleID As Integer

        If clbRulesNames.SelectedIndex <> -1 Then
            id = CInt(DirectCast(clbRulesNames.SelectedItem, DataRowView)("ID"))
            Dim form As New PriceRulesEditForm(dbApplication, dbReplication, m_Config, arrRules.GetRulesNames, PriceRulesEditForm.ТRuleState.Edit)
            rule = DirectCast(arrRules(arrRules.GetRuleListIndex(id)), TDBRule)
            ruleID = rule.Rule.Priority
            form.PriceRule = DirectCast(arrRules(arrRules.GetRuleListIndex(id)), TDBRule).Rule

            If form.ShowDialog() = DialogResult.OK Then
                rule.Rule = form.PriceRule
                rule.Rule.Priority = ruleID

                If rule.State <> TRuleRowState.NewOne Then
                    rule.State = TRuleRowState.Changed
                End If

                arrRules.Edit(arrRules.GetRuleListIndex(id), rule)
                If filterType <> TFilterType.All AndAlso _
                    ((rule.Rule.Active AndAlso filterType <> TFilterType.Enabled) OrElse (Not rule.Rule.Active AndAlso filterType <> TFilterType.Disabled)) Then
                    cbFilterType.SelectedIndex = 0
                Else
                    ShowRules()
                End If
                ControlApplyButton()


                For index = 0 To clbRulesNames.Items.Count - 1
                    If CInt(DirectCast((clbRulesNames.Items(index)), DataRowView)("ID")) = rule.ID Then
                        clbRulesNames.SelectedIndex = index
                        Exit For
                    End If
                Next
            End If
            form.Dispose()
        End If

    End Sub

    ''' <summary>
    ''' Opens the dialog in Copy mode on the selected rule; any result other than Cancel adds the
    ''' returned rule as a new one at the end. Its name is not trimmed here, but SaveRules trims it
    ''' when writing.
    ''' </summary>
    Private Sub CopyRule()

        Dim rule As TDBRule
        Dim id As Integer

        If clbRulesNames.SelectedIndex <> -1 Then
            id = CInt(DirectCast(clbRulesNames.SelectedItem, DataRowView)("ID"))
            Dim form As New PriceRulesEditForm(dbApplication, dbReplication, m_Config, arrRules.GetRulesNames, PriceRulesEditForm.ТRuleState.Copy)

            form.PriceRule = DirectCast(arrRules(arrRules.GetRuleListIndex(id)), TDBRule).Rule
            If form.ShowDialog <> DialogResult.Cancel Then
                rule.Rule = form.PriceRule
                arrRules.AddNew(rule)
                m_addedNew = True
                If filterType <> TFilterType.All AndAlso _
                    ((rule.Rule.Active AndAlso filterType <> TFilterType.Enabled) OrElse (Not rule.Rule.Active AndAlso filterType <> TFilterType.Disabled)) Then
                    cbFilterType.SelectedIndex = 0
                Else
                    ShowRules()
                End If
                ControlApplyButton()

            End If
            form.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Marks the selected rule deleted after confirmation and rebuilds the view. The selection then
    ''' moves to the item before the removed one: deleting position 2 selects position 1, and
    ''' deleting position 0 selects the new first item. When no items are left, the preview is
    ''' cleared.
    ''' </summary>
    Private Sub DeleteRule()

        Dim index As Integer = clbRulesNames.SelectedIndex

        If index > -1 AndAlso Me.DeleteConfirm() Then
            arrRules.MarkAsDeleted(CInt(DirectCast(clbRulesNames.SelectedItem, DataRowView)("ID")))
            ShowRules()
            Me.ControlApplyButton()
            If clbRulesNames.SelectedIndex > -1 Then

                If index > 0 Then
                    index -= 1
                End If

                clbRulesNames.SelectedIndex = index
                SetSelectedRuleDescription()
            Else
                rtbRulePreview.Text = String.Empty
            End If
        End If
    End Sub

    ''' <summary>
    ''' Edits only the script and name of the selected rule in the advanced dialog. The new name is
    ''' also written into the bound row so the list shows it at once, before ShowRules rebuilds the
    ''' view; the rule is then reselected by ID.
    ''' </summary>
    Private Sub AdvancedEditRule()

        If clbRulesNames.SelectedIndex = -1 Then
            Return
        End If

        Dim dbRule As TDBRule
        Dim id As Integer = CInt(DirectCast(clbRulesNames.SelectedItem, DataRowView)("ID"))
        Dim index As Integer = arrRules.GetRuleListIndex(id)

        If index > -1 Then
            Dim frm As New PriceRulesAdvancedEdit

            dbRule = DirectCast(arrRules(index), TDBRule)

            frm.Script = dbRule.Rule.Script
            frm.RuleName = dbRule.Rule.Name

            If frm.ShowDialog() = DialogResult.OK Then
                dbRule.Rule.Script = frm.Script
                dbRule.Rule.Name = frm.RuleName

                If dbRule.State <> TRuleRowState.NewOne Then
                    dbRule.State = TRuleRowState.Changed
                End If

                arrRules.Edit(arrRules.GetRuleListIndex(id), dbRule)
                DirectCast(clbRulesNames.SelectedItem, DataRowView)("Name") = dbRule.Rule.Name
                clbRulesNames.Refresh()
                If filterType <> TFilterType.All AndAlso _
                    ((dbRule.Rule.Active AndAlso filterType <> TFilterType.Enabled) OrElse (Not dbRule.Rule.Active AndAlso filterType <> TFilterType.Disabled)) Then
                    cbFilterType.SelectedIndex = 0
                Else
                    ShowRules()
                End If
                ControlApplyButton()

                ' Finding the edited dbRule.ID in the clbRulesNames
                For i As Integer = 0 To clbRulesNames.Items.Count - 1
                    If CInt(DirectCast(clbRulesNames.Items(i), DataRowView)("ID")) = dbRule.ID Then
                        clbRulesNames.SelectedIndex = i
                        Exit For
                    End If
                Next
            End If

            frm.Dispose()
            ControlApplyButton()
        End If
    End Sub

    ''' <summary>
    ''' Selects the visible item whose rule has the given database ID. Only rules that pass the
    ''' current filter can be found.
    ''' </summary>
    Private Sub SelectRuleByID(ByVal ruleID As Integer)

        For i As Integer = 0 To clbRulesNames.Items.Count - 1

            Dim idx As Integer = arrRules.GetRuleListIndex(CInt(DirectCast(clbRulesNames.Items(i), DataRowView)("ID")))

            If idx > -1 Then

                If DirectCast(arrRules(idx), TDBRule).ID = ruleID Then

                    clbRulesNames.SelectedIndex = i

                    Exit For

                End If

            End If

        Next

    End Sub

#End Region

    Private Sub LocalizeToolBarButtons()
        btnAdd.Text = Dictionary.GetResource("btnAddRule.Text")
        btnEdit.Text = Dictionary.GetResource("btnEditRule.Text")
        btnDelete.Text = Dictionary.GetResource("btnDeleteRule.Text")
        btnCopy.Text = Dictionary.GetResource("btnCopyRule.Text")
    End Sub

#Region " Control EventHandlers "

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' SaveRules does not rethrow. When saving failed, the changes stay pending, so bOk stays
    ''' False and FormClosing asks for confirmation; otherwise bOk makes it skip the confirmation.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        SaveRules()
        bOk = Not arrRules.ChangedRule()
        Me.Close()
    End Sub

    ''' <summary>
    ''' LoadRules after the save gives new rules their database IDs and drops the entries marked
    ''' deleted.
    ''' </summary>
    Private Sub btnApply_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnApply.Click
        SaveRules()
        LoadRules()
        ShowRules()
        btnApply.Enabled = False
    End Sub

    ''' <summary>
    ''' The search dialog gets only a Name result column; the ID it returns is a database ID from
    ''' tableLocator.
    ''' </summary>
    Private Sub btnLocator_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnLocator.Click

        Dim column As New MIDataGridViewTextBoxColumn ' The result can be only end in Name' So we will use only this column in the advanced search form
        column.Name = "Name"
        column.DataPropertyName = "Name"
        column.HeaderText = Dictionary.GetResource("strColumnNameItem")
        column.Width = 300

        Dim locatorForm As New Nomenclatures.AdvancedSearchForm(tableLocator, True)
        locatorForm.ResultColumns = New DataGridViewColumn() {column}
        If locatorForm.ShowDialog = Windows.Forms.DialogResult.OK Then
            SelectRuleByID(locatorForm.SelectedID)
        End If

    End Sub

    ''' <summary>
    ''' Prints the rules currently visible, in list order: one report row per rule, with the four
    ''' description parts from GetRuleDescriptionList and a state marker chosen by rule.Enabled. The
    ''' report layout is read from Documents under the application path. The button is disabled
    ''' while this runs and re-enabled in Finally, including on the early return when no rows were
    ''' produced; any failure is logged and shown as a report error.
    ''' </summary>
    Private Sub btnPrint_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnPrint.Click

        Try
            btnPrint.Enabled = False

            Dim dataSet As New DataSet("PriceRulesDataSet")

            dataSet.Tables.Add(New DataTable("PriceRulesTable"))
            dataSet.Tables(0).Columns.Add("Name", Type.GetType("System.String"))
            dataSet.Tables(0).Columns.Add("Condition", Type.GetType("System.String"))
            dataSet.Tables(0).Columns.Add("Action", Type.GetType("System.String"))
            dataSet.Tables(0).Columns.Add("Exception", Type.GetType("System.String"))
            dataSet.Tables(0).Columns.Add("Operation", Type.GetType("System.String"))
            dataSet.Tables(0).Columns.Add("State", Type.GetType("System.String"))

            For Each viewRow As DataRowView In clbRulesNames.Items
                Dim id As Integer = CInt(viewRow("ID"))
                Dim index As Integer = arrRules.GetRuleListIndex(id)
                Dim ruleList As New List(Of String)
                Dim rule As New PriceRule(DirectCast(arrRules(index), TDBRule).Rule)

                ruleList = rule.GetRuleDescriptionList(dbApplication, m_Config.CultureAbbreviation(False))

                Dim row As DataRow = dataSet.Tables(0).NewRow()

                row("Name") = rule.Caption.Trim
                row("Condition") = ruleList(0)
                row("Action") = ruleList(1)
                row("Exception") = ruleList(2)
                row("Operation") = ruleList(3)
                row("State") = If(rule.Enabled, "þ", "ý")
                dataSet.Tables(0).Rows.Add(row)
            Next

            If dataSet.Tables("PriceRulesTable").Rows.Count = 0 Then
                Return
            End If

            Dim reportDocument As New CrystalReportsDocument(IO.Path.Combine(IO.Path.Combine(m_Config.ApplicationPath, "Documents"), "PriceRules.rpt.dat"), dataSet, m_Config)

            reportDocument.ReportDocument.SetDataSource(dataSet)

            Dim rptDisplayForm As New CrystalReportsForm(reportDocument, Dictionary.GetResource("PriceRulesForm.Text"))

            rptDisplayForm.ShowDialog()
            rptDisplayForm.Dispose()
            reportDocument.Dispose()
        Catch ex As Exception
            WriteError(ex, NameOf(PriceRulesForm) & "." & NameOf(btnPrint_Click) & "()")
            MIMessageBox.Show(Dictionary.GetResource("strErrorGenerateingReport"), Dictionary.GetResource("strErrorCaption"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Error)
        Finally

            btnPrint.Enabled = True
        End Try
    End Sub

#End Region

#Region " Form Events "

    ''' <summary>
    ''' The load order matters. Rules are loaded before the filter combo is filled, and setting
    ''' SelectedIndex raises cbFilterType_SelectedIndexChanged, which runs ShowRules while the list
    ''' is not yet bound. Serialization.Restore may then change the form and the combo choice, so
    ''' filterType is read from the combo only after that and after the binding is set up, and the
    ''' final ShowRules fills the bound list.
    ''' </summary>
    Private Sub PriceRulesForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load

        Me.LocalizeToolBarButtons()
        SetHelpKeyword(Me, Me.Text)

        tsRules.CustomizeModeEnabled = False

        m_addedNew = False
        bListLoadFlag = False
        m_selectedIndex = -1
        rtbRulePreview.ReadOnly = True

        InitLocatorTable()
        InitPriceRulesTable()
        LoadRules()
        btnApply.Enabled = False

        Me.cbFilterType.Items.Add(Dictionary.GetResource("strAll"))
        Me.cbFilterType.Items.Add(Dictionary.GetResource("strOnlyEnabled"))
        Me.cbFilterType.Items.Add(Dictionary.GetResource("strOnlyDisabled"))
        Me.cbFilterType.SelectedIndex = 0
        Serialization.Restore("PriceRulesForm.dat", {Me, Me.cbFilterType})

        bsPriceRules.DataSource = dtPriceRules
        clbRulesNames.DataSource = bsPriceRules
        clbRulesNames.DisplayMember = "Name"
        clbRulesNames.ValueMember = "IsActive"
        filterType = CType(Me.cbFilterType.SelectedIndex, TFilterType)
        ShowRules()

        ' The refresh image is scaled to the button size less 9 pixels in width and height, for
        ' example 23 by 23 on a 32 by 32 button.
        Dim shrink As Size = New Size(9, 9)

        If SkinManager.ApplySkin Then
            btnRefresh.Image = New Bitmap(btnRefresh.Image, btnRefresh.Size - shrink)
        Else
            btnRefresh.Image = New Bitmap(btnRefresh.Image, btnRefresh.Size - shrink)
        End If
        btnRefresh.Text = String.Empty

    End Sub

    ''' <summary>
    ''' Confirmation is skipped when OK saved everything or when Apply is disabled because nothing
    ''' is pending. The form state and filter choice are saved even when closing is then cancelled.
    ''' </summary>
    Private Sub PriceRulesForm_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing

        If Not bOk Then
            If btnApply.Enabled Then
                If CloseConfirm() Then
                    e.Cancel = False
                Else
                    e.Cancel = True
                End If
            End If
        End If

        Serialization.Save("PriceRulesForm.dat", {Me, Me.cbFilterType})
    End Sub

#End Region

#Region " Control Events "

    Private Sub btnUp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnUp.Click
        Me.MoveUp()
    End Sub

    Private Sub btnDown_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDown.Click
        Me.MoveDown()
    End Sub

    ''' <summary>
    ''' ItemCheck fires before the check changes, so e.NewValue is the state about to be applied.
    ''' The rule is found through the selected item, its Active flag is set, and the copy is stored
    ''' back through the indexer. The view is not rebuilt, so under a filter the item stays visible
    ''' until the next ShowRules. During ShowRules, bListLoadFlag leaves the rules untouched.
    ''' </summary>
    Private Sub clbRulesNames_ItemCheck(ByVal sender As Object, ByVal e As ItemCheckEventArgs) Handles clbRulesNames.ItemCheck

        If Not bListLoadFlag Then
            If e.CurrentValue <> e.NewValue Then
                Dim index As Integer
                Dim rule As TDBRule

                index = arrRules.GetRuleListIndex(CInt(DirectCast(clbRulesNames.SelectedItem, DataRowView)("ID")))
                rule = DirectCast(arrRules(index), TDBRule)

                rule.Rule.Active = CBool(e.NewValue)
                If rule.State <> TRuleRowState.NewOne Then
                    rule.State = TRuleRowState.Changed
                End If
                arrRules(index) = rule
            End If
        End If

        Me.ControlApplyButton()
    End Sub

    Private Sub clbRulesNames_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles clbRulesNames.SelectedIndexChanged
        If Not bListLoadFlag Then SetSelectedRuleDescription()
    End Sub

#Region " Toolbar buttons "

    ''' <summary>
    ''' Toolbar buttons are told apart by position: add, edit, copy, delete.
    ''' </summary>
    Private Sub tsRules_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tsRules.ButtonClick
        Dim index As Integer = tsRules.MIButtons.IndexOf(e.Button)

        Select Case index
            Case 0
                AddRule()
            Case 1
                EditRule()
            Case 2
                CopyRule()
            Case 3
                DeleteRule()
        End Select
    End Sub

    Private Sub btnAdvanced_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAdvanced.Click
        AdvancedEditRule()
    End Sub

#End Region

    ''' <summary>
    ''' Shortcuts are F2 add, F3 edit, Delete delete, F5 copy, and Ctrl+Shift+F8 for the advanced
    ''' editor.
    ''' </summary>
    Private Sub PriceRulesForm_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode

            Case Keys.F2
                AddRule()

            Case Keys.F3
                EditRule()

            Case Keys.Delete
                DeleteRule()

            Case Keys.F5
                CopyRule()

            Case Keys.F8
                If e.Control AndAlso e.Shift AndAlso (e.KeyCode = Keys.F8) Then
                    AdvancedEditRule()
                End If

        End Select
    End Sub

    ''' <summary>
    ''' The combo position maps straight to TFilterType.
    ''' </summary>
    Private Sub cbFilterType_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbFilterType.SelectedIndexChanged
        filterType = CType(cbFilterType.SelectedIndex, TFilterType)
        Me.ShowRules()
    End Sub

    ''' <summary>
    ''' Rebuilds the view from arrRules without reading the database.
    ''' </summary>
    Private Sub btnRefresh_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRefresh.Click
        ShowRules()
    End Sub

#End Region

    ''' <summary>
    ''' Designer constructor; it leaves dbApplication, dbReplication and m_Config unset.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Takes the databases and configuration used by LoadRules, SaveRules, the edit dialogs and the
    ''' previews.
    ''' </summary>
    Public Sub New(ByVal dbApp As Database, ByVal dbRepl As Database, ByRef currentConfig As Setup.Configuration)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        dbApplication = dbApp
        dbReplication = dbRepl
        m_Config = currentConfig

    End Sub

End Class
End Namespace
