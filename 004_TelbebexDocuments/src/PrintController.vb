Imports Telbebex.Common.CommonModule
Imports Telbebex.Common.Serialization
Imports Telbebex.Controls
Imports Telbebex.Controls.MIMessageBox
Imports Telbebex.Resources.Dictionary

''' <summary>
''' A settings form that edits a PrintCenter configuration through three chained grids. The Apply
''' button's enabled state is the form's unsaved-changes flag.
''' </summary>
Public Class PrintController

    '**********************************************************
    'Constructor of the form.
    'Requires a Database and Setup.Configuration object from the parent application
    '**********************************************************
    Public Sub New(ByVal dbApp As Data.Database, ByVal config As Setup.Configuration)
        MyBase.New()
        InitializeComponent()
        ' loadedFlag stays False until Load completes. Value changes raised while the bindings
        ' fill therefore never enable Apply.
        m_dbApp = dbApp
        m_config = config
        loadedFlag = False
    End Sub

    'A reference to the current printcenter object
    Private m_printCenter As PrintCenter
    'Application config properties
    Private m_config As Setup.Configuration
    'Application data connection
    Private m_dbApp As Data.Database
    'Flag to notify that everithing is initialized
    Private loadedFlag As Boolean
    'Objects for data binding
    Private sourceOperations As New BindingSource()
    Private WithEvents sourceDocuments As New BindingSource()
    Private sourcePrinters As New BindingSource()
    'Flag to suppress events while loading data
    Private suppressEvents As Boolean


    '**********************************************************
    'load form data
    '**********************************************************
    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Busy(True)

            'Set Help Keyword 
            SetHelpKeyword(Me, GetResource("strHelpPrintController"))

            'load printCenter obj
            m_printCenter = New PrintCenter(Me.m_dbApp, m_config)
            ' The configuration must be loaded before the missing-file and missing-printer checks
            ' run and before ConfigurationDataSet is bound.
            m_printCenter.Load()

            'Missing document files danger
            m_printCenter.CheckForMissingDocuments()

            'Missing printers danger
            m_printCenter.CheckForMissingPrinters()

            'Initialize binding sources
            Me.sourceOperations.DataSource = m_printCenter.ConfigurationDataSet
            ' Each child source takes the parent BindingSource as its DataSource and a relation
            ' name as its DataMember. Selecting an operation therefore filters the documents, and
            ' selecting a document filters the printers. Keep this order: the parent must be set
            ' before the child refers to it.
            Me.sourceOperations.DataMember = "Entry"
            Me.sourceDocuments.DataSource = Me.sourceOperations
            Me.sourceDocuments.DataMember = "Entry_Document"
            Me.sourcePrinters.DataSource = Me.sourceDocuments
            Me.sourcePrinters.DataMember = "Document_Printer"

            ' The combo columns store the ID and show the Name. clnUserName is bound to UserID, so
            ' stored values must exist as IDs in ActiveUsersTable to be displayed.
            CType(Me.dgDocuments.Columns("clnUserName"), DataGridViewComboBoxColumn).DataSource = m_printCenter.ActiveUsersTable
            CType(Me.dgDocuments.Columns("clnUserName"), DataGridViewComboBoxColumn).DisplayMember = "Name"
            CType(Me.dgDocuments.Columns("clnUserName"), DataGridViewComboBoxColumn).ValueMember = "ID"

            CType(Me.dgDocuments.Columns("clnAction"), DataGridViewComboBoxColumn).DataSource = m_printCenter.PossibleActions
            CType(Me.dgDocuments.Columns("clnAction"), DataGridViewComboBoxColumn).DisplayMember = "Name"
            CType(Me.dgDocuments.Columns("clnAction"), DataGridViewComboBoxColumn).ValueMember = "ID"

            CType(Me.dgPrinters.Columns("clnPrinterName"), DataGridViewComboBoxColumn).DataSource = m_printCenter.InstalledPrintersTable
            CType(Me.dgPrinters.Columns("clnPrinterName"), DataGridViewComboBoxColumn).DisplayMember = "Name"
            CType(Me.dgPrinters.Columns("clnPrinterName"), DataGridViewComboBoxColumn).ValueMember = "ID"

            'bind datasources to gridviews (once the sources have their lists: Mono's grid maps its columns to the
            'list's fields when it is bound; Mono gives the combo columns' lists only to the cells made after).
            dgOperations.DataSource = sourceOperations
            dgDocuments.DataSource = Me.sourceDocuments
            dgPrinters.DataSource = Me.sourcePrinters

            ' Apply starts disabled, so a freshly loaded configuration counts as saved.
            Me.btnApply.Enabled = False

            'Restore form state
            Restore("PrintCenterForm.dat", Me)

            'Localize form design
            SetResources()

            ' Set last. From here on, cell edits in the documents and printers grids mark the
            ' configuration as unsaved.
            loadedFlag = True


        Catch ex As Exception
            ' If loading fails, loadedFlag stays False, so grid edits never enable Apply.
            ErrorReport.ShowError(ex, "Telbebex Warehouse.Documents.PrintCenterForm.frmMain_Load()", "")

        Finally
            Busy(False)
        End Try
    End Sub

    '**********************************************************
    'Handles the KeyDown event of the PrintCenter form
    '**********************************************************
    Private Sub PrintCenterForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' F2 applies, F3 restores defaults, and Enter saves and closes without a prompt, because
        ' Save clears Apply first.
        Select Case e.KeyCode
            Case Keys.F2
                btnApply_Click(sender, e)

            Case Keys.F3
                btnRestore_Click(sender, e)

            Case Keys.Enter
                btnSave_Click(sender, e)

            Case Keys.Escape
                Me.Close()
        End Select
    End Sub

    '**********************************************************
    'Handls the Closing event of the PrintCenter form
    '**********************************************************
    Private Sub PrintCenterForm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        'check for saving
        If (Me.btnApply.Enabled) Then
            ' Apply being enabled is the only unsaved-changes marker. Any answer other than OK
            ' cancels the close. Form state is still saved below, even when the close is
            ' cancelled.
            If (MIMessageBox.Show(GetResource("strLoseSettings"), GetResource("strWarning"), MIMessageBoxButtons.OKCancel, MIMessageBoxIcon.Warning) <> MIMessageBox.DialogResult.OK) Then
                e.Cancel = True
            End If
        End If

        'Save form state
        Save("PrintCenterForm.dat", Me)

    End Sub

    '**********************************************************
    'Handles the KeyDown event of the documents datagridview
    '**********************************************************
    Private Sub dgDocuments_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dgDocuments.KeyDown
        'Ignore event if suppressed
        If suppressEvents Then Exit Sub

        'F4 key opens document
        If (e.KeyData = Keys.F4) Then
            ' F4 acts like a double-click on the current cell.
            dgDocuments_CellDoubleClick(sender, New DataGridViewCellEventArgs(dgDocuments.CurrentCell.ColumnIndex, dgDocuments.CurrentCell.RowIndex))
        End If
    End Sub

    '**********************************************************
    'Handles the CellDoubleClick event of the documents datagridview
    '**********************************************************
    Private Sub dgDocuments_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgDocuments.CellDoubleClick
        'Ignore event if suppressed
        If suppressEvents Then Exit Sub

        'Ignore click on header row
        If e.RowIndex <= -1 Then Exit Sub

        'Do stuff
        Dim docSelector As DocumentSelectionForm = New DocumentSelectionForm(m_config)
        Dim cellValueBuffer As PrintCenter.DocumentDetails = Nothing
        Busy(True)

        ' A DBNull type marks a row with no document yet. Double-clicking it adds a document; any
        ' other row is edited in place.
        If dgDocuments.Rows(e.RowIndex).Cells("clnType").Value Is DBNull.Value Then

            'Add new document
            docSelector.SelectedDocument = cellValueBuffer
            If (docSelector.ShowDialog() = DialogResult.OK) Then

                ' The new document is attached to the operation selected in dgOperations, through
                ' its hidden ID column.
                m_printCenter.AddDocument(docSelector.SelectedDocument, dgOperations.SelectedRows(0).Cells("clnEntryID").Value)
                ' Rows whose FilePath is DBNull are removed so the placeholder row used for the
                ' add does not remain.
                ClearEmptyRow()

            End If
        Else
            'Edit existing document
            cellValueBuffer = m_printCenter.GetCurrentDocumentDetails(dgDocuments.Rows(e.RowIndex).Cells("clnDocument_Id").Value)
            ' The action is read from the grid before the dialog opens and passed to EditDocument
            ' with the edited details.
            Dim previousAction As Integer = dgDocuments.Rows(e.RowIndex).Cells("clnAction").Value
            docSelector.SelectedDocument = cellValueBuffer
            If (docSelector.ShowDialog() = DialogResult.OK) Then
                m_printCenter.EditDocument(docSelector.SelectedDocument, previousAction)
            End If
        End If

        'Stop this stuff
        Busy(False)
        ' Apply is enabled whether the dialog was confirmed or cancelled.
        Me.btnApply.Enabled = True

    End Sub

    '**********************************************************
    'Handles the CellFormatting event of the documents datagridview
    '**********************************************************
    Private Sub dgDocuments_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles dgDocuments.CellFormatting
        'Ignore event if suppressed
        If suppressEvents Then Exit Sub

        ' The hidden Available column holds the flag. A document marked unavailable is shown in
        ' red with a tooltip.
        If Me.dgDocuments.Columns.Contains("clnAvailable") AndAlso e.RowIndex > -1 AndAlso (Not e.Value Is DBNull.Value) Then
            If (Not CBool(dgDocuments.Rows(e.RowIndex).Cells("clnAvailable").Value)) AndAlso (dgDocuments.Rows(e.RowIndex).Cells("clnDocumentName").Value IsNot Nothing) Then
                dgDocuments.Rows(e.RowIndex).Cells("clnDocumentName").ToolTipText = GetResource("strNotAvalableDocument")
                e.CellStyle.ForeColor = Color.Red
            End If
        End If

    End Sub

    '**********************************************************
    'Handles the CellFormatting event of the datagrids: a combo cell (mode, user, printer) shows the name of its value
    '(Mono's combo cells show the value itself)
    '**********************************************************
    Private Sub comboCells_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles dgDocuments.CellFormatting, dgPrinters.CellFormatting
        Dim column As DataGridViewComboBoxColumn = TryCast(CType(sender, DataGridView).Columns(e.ColumnIndex), DataGridViewComboBoxColumn)
        Dim name As Object = ComboListItem(column, e.Value, True)
        If name IsNot Nothing Then
            e.Value = name
            e.FormattingApplied = True
        End If
    End Sub

    '**********************************************************
    'Handles the EditingControlShowing event of the datagrids: a combo cell's list opens on the cell's value (Mono's
    'list opens on its first row, which leaving the cell would keep)
    '**********************************************************
    Private Sub comboCells_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles dgDocuments.EditingControlShowing, dgPrinters.EditingControlShowing
        If TypeOf e.Control Is ComboBox Then CType(e.Control, ComboBox).SelectedValue = CType(sender, DataGridView).CurrentCell.Value
    End Sub

    '**********************************************************
    'The name (toName) or the value of the combo column's list row whose value or name is given; Nothing when none
    '**********************************************************
    Private Shared Function ComboListItem(ByVal column As DataGridViewComboBoxColumn, ByVal given As Object, ByVal toName As Boolean) As Object
        If column Is Nothing OrElse given Is Nothing OrElse column.DataSource Is Nothing Then Return Nothing
        For Each row As DataRow In CType(column.DataSource, DataTable).Rows
            If row(If(toName, column.ValueMember, column.DisplayMember)).ToString() = given.ToString() Then Return row(If(toName, column.DisplayMember, column.ValueMember))
        Next
        Return Nothing
    End Function

    '**********************************************************
    'Handles the EditingControlShowing event of the printers datagridview
    '**********************************************************
    Private Sub dgPrinters_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles dgPrinters.EditingControlShowing
        'Ignore event if suppressed
        If suppressEvents Then Exit Sub

        ' Only the Copies editor gets these handlers. They restrict input to digits and keep the
        ' cell from being left blank.
        If (Me.dgPrinters.CurrentCell.ColumnIndex = Me.dgPrinters.Columns("clnCopies").Index) AndAlso (Not e.Control Is Nothing) Then
            Dim tb As TextBox = CType(e.Control, TextBox)
            RemoveHandler tb.KeyPress, AddressOf TextBox_KeyPress
            RemoveHandler tb.TextChanged, AddressOf TextBox_TextChanges
            AddHandler tb.KeyPress, AddressOf TextBox_KeyPress
            AddHandler tb.TextChanged, AddressOf TextBox_TextChanges
        End If


    End Sub

    '**********************************************************
    'Writes only digits in textbox
    '**********************************************************
    Private Sub TextBox_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        ' Only digits and Backspace get through. For example, "a" or "-" is dropped, while "3" is
        ' accepted.
        If Not Char.IsDigit(e.KeyChar) And (e.KeyChar <> Chr(Keys.Back)) Then
            e.Handled = True
        End If
    End Sub

    '**********************************************************
    'Handles the TextChanged event of the textbox
    '**********************************************************
    Private Sub TextBox_TextChanges(ByVal sender As Object, ByVal e As System.EventArgs)
        'If textbox is empty set value 1
        If CType(sender, TextBox).Text.Trim = String.Empty Then
            ' An emptied box becomes "1", so Copies is never blank. "0" is still accepted.
            CType(sender, TextBox).Text = "1"
        End If
    End Sub

    '**********************************************************
    'Handles the SelectionChanged event of the operations and documents datagridviews
    '**********************************************************
    Private Sub dgDocuments_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgDocuments.SelectionChanged, dgOperations.SelectionChanged
        'Ignore event if suppressed
        If suppressEvents Then Exit Sub

        'enable/disable printers datagridview
        If (Me.dgDocuments.SelectedRows.Count > 0) AndAlso (Not Me.dgDocuments.SelectedRows(0).Cells("clnType").Value Is DBNull.Value) Then
            ' The printers grid is enabled only when the selected document row has a type, so a
            ' row without a document gets no printers.
            dgPrinters.Enabled = True
        Else : dgPrinters.Enabled = False
        End If

        'enable/diable preview button
        If (dgOperations.SelectedRows.Count > 0) Then
            Dim key As String = dgOperations.SelectedRows(0).Cells("clnKey").Value
            ' Preview is enabled for every operation except Payment, AdvancePayment and
            ' ChangePrices. With no operation selected, the button keeps its last state.
            btnPreview.Enabled = IsSourceStandard(key)
        End If

    End Sub

    '**********************************************************
    'Handles the CellValueChanged event of the datagrids
    '**********************************************************
    Private Sub dataGrids_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgDocuments.CellValueChanged, dgPrinters.CellValueChanged
        'Ignore event if suppressed
        If suppressEvents Then Exit Sub

        ' Mono's combo cell keeps the name picked in its list: the cell takes the name's value.
        Dim cell As DataGridViewCell = CType(sender, DataGridView).Rows(e.RowIndex).Cells(e.ColumnIndex)
        Dim value As Object = ComboListItem(TryCast(cell.OwningColumn, DataGridViewComboBoxColumn), cell.Value, False)
        If value IsNot Nothing AndAlso value.ToString() <> cell.Value.ToString() Then cell.Value = value

        If loadedFlag Then btnApply.Enabled = True
    End Sub

    '**********************************************************
    'Handles the CurrenCellChanged event of the printers datagridview
    '**********************************************************
    Private Sub dgPrinters_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgPrinters.CurrentCellChanged
        'Ignore event if suppressed
        If suppressEvents Then Exit Sub
        If Me.dgPrinters.CurrentCell Is Nothing Then Exit Sub
        'set readonly copy when printer is not selected
        If Me.dgPrinters.Rows(Me.dgPrinters.CurrentCell.RowIndex).Cells(Me.dgPrinters.Columns("clnPrinterName").Index).Value IsNot Nothing AndAlso Not String.IsNullOrEmpty(Me.dgPrinters.Rows(Me.dgPrinters.CurrentCell.RowIndex).Cells(Me.dgPrinters.Columns("clnPrinterName").Index).Value.ToString()) Then
            Me.dgPrinters.Rows(Me.dgPrinters.CurrentCell.RowIndex).Cells(Me.dgPrinters.Columns("clnCopies").Index).ReadOnly = False
        Else
            Me.dgPrinters.Rows(Me.dgPrinters.CurrentCell.RowIndex).Cells(Me.dgPrinters.Columns("clnCopies").Index).ReadOnly = True
        End If
    End Sub

    '**********************************************************
    'Handles the CurrentCellChanged event of the documents datagridview
    '**********************************************************
    Private Sub dgDocuments_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgDocuments.CurrentCellChanged
        'Ignore event if suppressed
        If suppressEvents Then Exit Sub

        If Me.dgDocuments.CurrentCell Is Nothing Then Exit Sub

        ' Action and user become editable only once the row has a document name.
        If Me.dgDocuments.Rows(Me.dgDocuments.CurrentCell.RowIndex).Cells(Me.dgDocuments.Columns("clnDocumentName").Index).Value IsNot Nothing AndAlso Not String.IsNullOrEmpty(Me.dgDocuments.Rows(Me.dgDocuments.CurrentCell.RowIndex).Cells(Me.dgDocuments.Columns("clnDocumentName").Index).Value.ToString()) Then
            Me.dgDocuments.Rows(Me.dgDocuments.CurrentCell.RowIndex).Cells(Me.dgDocuments.Columns("clnAction").Index).ReadOnly = False
            Me.dgDocuments.Rows(Me.dgDocuments.CurrentCell.RowIndex).Cells(Me.dgDocuments.Columns("clnUserName").Index).ReadOnly = False
        Else
            Me.dgDocuments.Rows(Me.dgDocuments.CurrentCell.RowIndex).Cells(Me.dgDocuments.Columns("clnAction").Index).ReadOnly = True
            Me.dgDocuments.Rows(Me.dgDocuments.CurrentCell.RowIndex).Cells(Me.dgDocuments.Columns("clnUserName").Index).ReadOnly = True
        End If
    End Sub

    '**********************************************************
    'Handles the Click event of the Save button
    '**********************************************************
    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
        ' Apply is cleared before Close, so the closing prompt does not ask about changes that
        ' were just saved.
        m_printCenter.Save()
        Me.btnApply.Enabled = False
        Me.Close()
    End Sub

    '**********************************************************
    'Handles the Click event of the Cancel button
    '**********************************************************
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    '**********************************************************
    'Handles the Click event of the Print button
    '**********************************************************
    Private Sub btnPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        ' This button is hidden in the designer. The entry ID of the selected operation is passed.
        m_printCenter.Print(dgOperations.SelectedRows(0).Cells("clnEntryID").Value)
    End Sub

    '**********************************************************
    'Handles the Click event of the Preview button
    '**********************************************************
    Private Sub btnPreview_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPreview.Click
        If (Me.dgDocuments.SelectedRows.Count > 0) AndAlso (Me.dgDocuments.SelectedRows(0).Cells("clnType").Value IsNot Nothing) AndAlso (Not Me.dgDocuments.SelectedRows(0).Cells("clnType").Value Is DBNull.Value) Then
            ' The hidden FilePath and Type columns of the selected document row are passed to the
            ' preview.
            m_printCenter.Preview(dgDocuments.SelectedRows(0).Cells("clnFilePath").Value, dgDocuments.SelectedRows(0).Cells("clnTypeInv").Value)
        End If
    End Sub

    '**********************************************************
    'Handles the Click event of the Apply button
    '**********************************************************
    Private Sub btnApply_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnApply.Click
        ' Saves without closing. Clearing Apply marks the current state as stored.
        m_printCenter.Save()
        Me.btnApply.Enabled = False
    End Sub

    '**********************************************************
    'Handles the Click event of the Restore button
    '**********************************************************
    Private Sub btnRestore_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDefault.Click
        ' While this flag is set, every grid handler returns at once. That keeps selection and
        ' value events quiet while the dataset is replaced. It must be cleared at the end of this
        ' method.
        suppressEvents = True

        'Suspend binding
        Me.sourceOperations.SuspendBinding()
        Me.sourceDocuments.SuspendBinding()
        Me.sourcePrinters.SuspendBinding()

        'restore default configuration
        m_printCenter.RestoreDefaultConfig()

        'Reinitialize binding sources
        Me.sourceOperations.DataSource = m_printCenter.ConfigurationDataSet
        Me.sourceOperations.DataMember = "Entry"
        Me.sourceDocuments.DataSource = Me.sourceOperations
        Me.sourceDocuments.DataMember = "Entry_Document"
        Me.sourcePrinters.DataSource = Me.sourceDocuments
        Me.sourcePrinters.DataMember = "Document_Printer"

        'Resume binding
        Me.sourceOperations.ResumeBinding()
        Me.sourceDocuments.ResumeBinding()
        Me.sourcePrinters.ResumeBinding()

        'reset bindings
        Me.sourceOperations.ResetBindings(True)
        Me.sourceDocuments.ResetBindings(True)
        Me.sourcePrinters.ResetBindings(True)

        'enable apply button to save new configuration
        Me.btnApply.Enabled = True

        suppressEvents = False
    End Sub

    '**********************************************************
    'Sets the Form resources to the control's headerText
    '**********************************************************
    Private Sub SetResources()
        'localize datagridviews
        Me.dgDocuments.Columns("clnDocumentName").HeaderText = GetResource("strDocument")
        Me.dgDocuments.Columns("clnType").HeaderText = GetResource("strType")
        Me.dgDocuments.Columns("clnAction").HeaderText = GetResource("strMode")
        Me.dgDocuments.Columns("clnUserName").HeaderText = GetResource("strSortUser")

        Me.dgPrinters.Columns("clnPrinterName").HeaderText = GetResource("strPrinter")
        Me.dgPrinters.Columns("clnCopies").HeaderText = GetResource("strNumberOfCopies")

    End Sub

    '**********************************************************
    'Returns false if the specified stockAction is one of the standart operations
    '**********************************************************
    Private Function IsSourceStandard(ByVal key As String) As Boolean
        ' Returns False only for the three keys below; False disables Preview.
        IsSourceStandard = True
        Select Case key
            Case "Payment", "AdvancePayment", "ChangePrices"
                IsSourceStandard = False
        End Select
    End Function

    '**********************************************************
    'Removes the new item row from the documents datagridview
    '**********************************************************
    Private Sub ClearEmptyRow()
        ' Removes every row with a DBNull FilePath, but leaves the grid's new-row placeholder.
        For i As Integer = Me.dgDocuments.Rows.Count - 1 To 0 Step -1
            Dim row As DataGridViewRow = Me.dgDocuments.Rows(i)
            If (Not row.IsNewRow) AndAlso (row.Cells("clnFilePath").Value Is DBNull.Value) Then
                Me.dgDocuments.Rows.Remove(row)
            End If
        Next


    End Sub

End Class
