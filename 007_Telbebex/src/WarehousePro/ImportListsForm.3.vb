' Builds the parameter grid and the preview grid used to import partners or goods from an Excel
' workbook through the xlsgen engine. InitParamsPanel opens the workbook, rebuilds the two-column
' parameter table and fills its rows, taking values from a setup sheet when the workbook has one
' and otherwise defaulting the sheet name to the first worksheet. ValidateParameters must succeed
' before InitPreviewTable and FillPreviewTable run, because those read the sheet name and row
' bounds by the fixed row positions held in m_rowIndices. Each sheet row in the range becomes a
' preview row, and rejected rows are written to an error text file instead of the grid.
Imports System.Runtime.InteropServices
Imports System.IO

Imports Telbebex.Controls
Imports Telbebex.Common.CommonModule
Imports Telbebex.Setup
Imports Telbebex.Common
Imports Telbebex.Resources
Imports xls = xlsgen

Namespace WarehousePro
Partial Public Class ImportListsForm
    Inherits MIForm

#Region " Init DataSource and DataGrid - HelperMethods "

    ' When this flag is True the Excel objects should be released.
    ' It is set to True in InitExcelObjects function

    Private Function InitParamsPanel() As Boolean
        ' Nothing else is built when the workbook cannot be opened, so the caller sees False and
        ' the parameter grid stays as it was.
        If Not InitExcelObjects() Then Return False

        InitParametersTable()
        InitDataGridViewColumns()
        AddParameters()

        ' Only the partners import on a Kazakhstan configuration gets its own label for the first
        ' key field; every other case keeps the existing text.
        If rdbPartners.Checked AndAlso Config.Country = TCountry.Kazakhstan Then
            chbKeyField1.Text = Dictionary.GetResource("strKazakhstanRNN")
        End If

        Return True
    End Function

    ''' <summary>
    ''' Returns True only when a workbook was opened; a missing file returns False without any
    ''' message.
    ''' </summary>
    Private Function InitExcelObjects() As Boolean
        Try
            ' Closes the workbook from an earlier call first, so choosing another file does not
            ' leave the previous one open.
            If isExcelObjectInit Then
                ReleaseExcelObjects()
            End If
            If System.IO.File.Exists(tbImportFile.Text) Then
                xlsApp = New xls.CoXlsEngine
                objWorkbook = xlsApp.OpenInMemory _
                    (tbImportFile.Text, xlsApp.helpers.ILockBytes_New, CType(3, xls.enumExcelTargetVersion))
                isExcelObjectInit = True
                Return True
            End If
            Return False
        Catch comEx As COMException
            MIMessageBox.Show(Dictionary.GetResource("strInvalidExcelFile"), _
                              Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
        Catch imageEx As BadImageFormatException
            MIMessageBox.Show(Dictionary.GetResource("strExcelError"), _
                              Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
        Catch ex As Exception
            ErrorReport.ShowError(ex, "ImportListsForm.InitExcelObjects", Dictionary.GetResource("strExcelError"))
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Errors from Close are swallowed; in that case the flag is not reset, because the assignment
    ''' after Close is skipped.
    ''' </summary>
    Private Sub ReleaseExcelObjects()
        Try
            If objWorkbook IsNot Nothing Then
                objWorkbook.Close()
            End If
            xlsApp = Nothing
            isExcelObjectInit = False
        Catch
        End Try
    End Sub

    Private Sub ChangeKeyFieldsState()
        ' The key fields are visible only for the second and the third import mode
        Dim enable As Boolean = (cmbImportMode.SelectedIndex = 1) Or (cmbImportMode.SelectedIndex = 2)

        chbKeyField3.Visible = enable
        chbKeyField2.Visible = enable
        chbKeyField1.Visible = enable
        ' The flow panel is hidden and shown together with the three check boxes.
        MiFlowLayoutPanel1.Visible = enable
    End Sub

    Private Sub InitParametersTable()
        dtParameters = New DataTable("Parameters")
        With dtParameters.Columns
            .Add("Param", GetType(String))
            .Add("Value", GetType(String))
        End With

        ' The grid keeps the two columns of InitDataGridViewColumns; a second pass (Back, Next) makes none of its own.
        dgParams.AutoGenerateColumns = False
        dgParams.DataSource = dtParameters
    End Sub

    ''' <summary>
    ''' Clearing first keeps repeated calls from stacking duplicate columns; the columns are bound
    ''' by DataPropertyName to the Param and Value fields of dtParameters.
    ''' </summary>
    Private Sub InitDataGridViewColumns()
        Dim textColumn As New MIDataGridViewTextBoxColumn()
        dgParams.Columns.Clear()
        With textColumn
            .HeaderText = Dictionary.GetResource("strParameters")
            .Name = "Param"
            .DataPropertyName = "Param"
            .MinimumWidth = 60
            ' The fill weights split the grid width roughly 60 to 40 between the read-only name
            ' column and the editable value column.
            .FillWeight = 60
            .ReadOnly = True
        End With
        dgParams.Columns.Add(textColumn)

        textColumn = New MIDataGridViewTextBoxColumn()
        With textColumn
            .HeaderText = Dictionary.GetResource("strColumnNameValue")
            .Name = "Value"
            .DataPropertyName = "Value"
            .FillWeight = 40
        End With
        dgParams.Columns.Add(textColumn)
    End Sub

    ''' <summary>
    ''' The row positions set below match the order of the AddParameterRow calls: 0 sheet, 1 first
    ''' row, 2 last row, 3 group; the type-specific methods add rows from 4 on, and
    ''' ValidateParameters reads row 5 as the required name column.
    ''' </summary>
    Private Sub AddParameters()
        Dim setupSheetName As String = Nothing
        m_rowIndices.SheetName = 0
        m_rowIndices.FirstRow = 1
        m_rowIndices.LastRow = 2
        m_rowIndices.Name = 5
        ' If Setup sheet exist in Excel file 
        If HasSheet(ImportListsForm.setupSheetName) Then
            ' Fill the setup data table
            FillSetupData()
            hasSetupSheet = True
        Else
            ' Without a setup sheet, the first worksheet's name is offered as the default sheet to
            ' import from.
            objWorksheet = objWorkbook.WorksheetByIndex(1)
            setupSheetName = objWorksheet.Name
        End If

        ' Add the parameter row
        If rdbPartners.Checked Then
            AddParameterRow(Dictionary.GetResource("strPartnersSheet"), setupSheetName)
        ElseIf rdbItems.Checked Then
            AddParameterRow(Dictionary.GetResource("strGoodsSheet"), setupSheetName)
        End If
        AddParameterRow(Dictionary.GetResource("strFirstRow"))
        AddParameterRow(Dictionary.GetResource("strLastRow"))
        AddParameterRow(Dictionary.GetResource("strGroup"))

        If rdbPartners.Checked Then
            AddPartnersParameters()
        ElseIf rdbItems.Checked Then
            AddItemsParameters()
        End If

        ' Right-aligns the third key field check box with the grid's right edge.
        chbKeyField3.Left = dgParams.Right - chbKeyField3.Width
    End Sub

    ''' <summary>
    ''' When a setup sheet was read, the value argument is ignored and the value is looked up in
    ''' dtSetup by the localized parameter name; a name not found there gets an empty value.
    ''' </summary>
    Private Sub AddParameterRow(ByVal paramName As String, Optional ByVal value As String = Nothing)
        If value Is Nothing Then
            value = String.Empty
        End If
        Dim paramRow As DataRow = dtParameters.NewRow
        With paramRow
            .Item("Param") = paramName

            If hasSetupSheet Then
                Dim dv As New DataView(dtSetup)
                ' Single quotes are doubled so the name is a valid filter literal, e.g. Client's
                ' sheet becomes Param = 'Client''s sheet'.
                dv.RowFilter = "Param = '" & Replace(paramName, "'", "''") & "'"
                If dv.Count > 0 Then
                    .Item("Value") = CStr(dv.Item(0).Item("Value"))
                Else
                    .Item("Value") = String.Empty
                End If
                dv.Dispose()
            Else
                .Item("Value") = value
            End If

            dtParameters.Rows.Add(paramRow)
        End With
    End Sub

    ''' <summary>
    ''' The setup sheet holds parameter names in one row and their values in the row directly below,
    ''' running to the right until the first blank name cell.
    ''' </summary>
    Private Sub FillSetupData()
        Dim setupSheet As xls.IXlsWorksheet
        Dim gotHeader As Boolean
        Dim rowIndex As Integer = -1, columnIndex As Integer = -1

        setupSheet = objWorkbook.WorksheetByName(setupSheetName)

        ' Scan the top left region to find the beginning of the table and set the starting row/column indexes
        For i As Integer = 1 To 30
            For j As Integer = 1 To 30
                If setupSheet.Label(j, i).Trim <> String.Empty Then
                    rowIndex = i
                    columnIndex = j
                    gotHeader = True
                    Exit For
                End If
            Next
            If gotHeader Then Exit For
        Next

        dtSetup = New DataTable(setupSheetName)
        dtSetup.Columns.Add("Param", GetType(String))
        ' When no non-blank cell exists in that 30 by 30 area, the table is left empty and every
        ' parameter looked up later gets an empty value.
        dtSetup.Columns.Add("Value")

        If gotHeader AndAlso rowIndex > -1 AndAlso columnIndex > -1 Then
            Dim i As Integer = columnIndex
            Dim dRow As DataRow

            ' Example: names in C5, D5 and E5 with values in C6 to E6 give three rows; a blank D5
            ' would stop the read after C.
            While setupSheet.Label(i, rowIndex).Trim <> String.Empty
                ' Fill parameter values from setup sheet
                dRow = dtSetup.NewRow
                dRow.Item("Param") = setupSheet.Label(i, rowIndex)
                dRow.Item("Value") = setupSheet.Label(i, rowIndex + 1)

                dtSetup.Rows.Add(dRow)
                i += 1
            End While
        End If
    End Sub

    ''' <summary>
    ''' Checks the rows in grid order and stops at the first failure, showing a warning, moving the
    ''' current cell to the bad value and opening it for editing before returning False.
    ''' </summary>
    Private Function ValidateParameters() As Boolean
        If dtParameters.Rows(m_rowIndices.SheetName).Item("Value").ToString.Trim = String.Empty Then
            MIMessageBox.Show(String.Format(Dictionary.GetResource("strNecessaryParam"), _
                dtParameters.Rows(m_rowIndices.SheetName).Item("Param")), _
                Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, _
                MIMessageBox.MIMessageBoxIcon.Warning)

            dgParams.CurrentCell = dgParams.Rows(m_rowIndices.SheetName).Cells("Value")
            dgParams.BeginEdit(False)
            Return False
        ElseIf Not HasSheet(dtParameters.Rows(m_rowIndices.SheetName).Item("Value").ToString.Trim) Then
            MIMessageBox.Show(String.Format(Dictionary.GetResource("strSheetDoesNotExist"), _
                dtParameters.Rows(m_rowIndices.SheetName).Item("Value")), _
                Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, _
                MIMessageBox.MIMessageBoxIcon.Warning)

            dgParams.CurrentCell = dgParams.Rows(m_rowIndices.SheetName).Cells("Value")
            dgParams.BeginEdit(False)
            Return False
        End If

        If dtParameters.Rows(m_rowIndices.FirstRow).Item("Value").ToString.Trim = String.Empty Then
            MIMessageBox.Show(String.Format(Dictionary.GetResource("strNecessaryParam"), _
                dtParameters.Rows(m_rowIndices.FirstRow).Item("Param")), _
                Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, _
                MIMessageBox.MIMessageBoxIcon.Warning)

            dgParams.CurrentCell = dgParams.Rows(m_rowIndices.FirstRow).Cells("Value")
            dgParams.BeginEdit(False)
            Return False
        Else
            Dim strFirstRow = dtParameters.Rows(m_rowIndices.FirstRow).Item("Value").ToString()
            ' The parsed number is only used to test that the text is numeric; the range checks
            ' below convert the cell again with CDbl.
            Dim firstRowNumber As Double = 0.0F
            If Not MINumericParse(strFirstRow, firstRowNumber) Then
                MIMessageBox.Show(String.Format(Dictionary.GetResource("strParamValueNotNumeric"), _
                    dtParameters.Rows(m_rowIndices.FirstRow).Item("Param")), _
                    Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, _
                    MIMessageBox.MIMessageBoxIcon.Warning)

                dgParams.CurrentCell = dgParams.Rows(m_rowIndices.FirstRow).Cells("Value")
                dgParams.BeginEdit(False)
                Return False
            ElseIf CDbl(dtParameters.Rows(m_rowIndices.FirstRow).Item("Value")) < 1 Then
                MIMessageBox.Show(String.Format(Dictionary.GetResource("strInvalidParam"), _
                               dtParameters.Rows(m_rowIndices.FirstRow).Item("Param")), _
                               Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, _
                               MIMessageBox.MIMessageBoxIcon.Warning)

                dgParams.CurrentCell = dgParams.Rows(m_rowIndices.FirstRow).Cells("Value")
                dgParams.BeginEdit(False)
                Return False
            End If
        End If

        If dtParameters.Rows(m_rowIndices.LastRow).Item("Value").ToString.Trim = String.Empty Then
            MIMessageBox.Show(String.Format(Dictionary.GetResource("strNecessaryParam"), _
                dtParameters.Rows(m_rowIndices.LastRow).Item("Param")), _
                Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, _
                MIMessageBox.MIMessageBoxIcon.Warning)

            dgParams.CurrentCell = dgParams.Rows(m_rowIndices.LastRow).Cells("Value")
            dgParams.BeginEdit(False)
            Return False
        Else
            Dim strLastRow = dtParameters.Rows(m_rowIndices.LastRow).Item("Value").ToString()
            Dim lastRowNumber As Double = 0.0F
            If Not MINumericParse(strLastRow, lastRowNumber) Then
                MIMessageBox.Show(String.Format(Dictionary.GetResource("strParamValueNotNumeric"), _
                    dtParameters.Rows(m_rowIndices.LastRow).Item("Param")), _
                    Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, _
                    MIMessageBox.MIMessageBoxIcon.Warning)

                dgParams.CurrentCell = dgParams.Rows(m_rowIndices.LastRow).Cells("Value")
                dgParams.BeginEdit(False)
                Return False
            ElseIf CDbl(dtParameters.Rows(m_rowIndices.LastRow).Item("Value")) > 65536 Then
                MIMessageBox.Show(String.Format(Dictionary.GetResource("strInvalidParam"), _
                               dtParameters.Rows(m_rowIndices.LastRow).Item("Param")), _
                               Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, _
                               MIMessageBox.MIMessageBoxIcon.Warning)

                dgParams.CurrentCell = dgParams.Rows(m_rowIndices.LastRow).Cells("Value")
                dgParams.BeginEdit(False)
                Return False
            End If
        End If

        If dtParameters.Rows(m_rowIndices.Name).Item("Value").ToString.Trim = String.Empty Then
            MIMessageBox.Show(String.Format(Dictionary.GetResource("strNecessaryParam"), _
                dtParameters.Rows(m_rowIndices.Name).Item("Param")), _
                Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, _
                MIMessageBox.MIMessageBoxIcon.Warning)

            dgParams.CurrentCell = dgParams.Rows(m_rowIndices.Name).Cells("Value")
            dgParams.BeginEdit(False)
            Return False
        End If
        ' Check columns
        Dim columnLetter As String

        ' Starts at index 3, so the group row is checked as a column letter along with every
        ' type-specific column row; blank entries are optional and skipped.
        For i As Integer = 3 To dtParameters.Rows.Count - 1
            columnLetter = TryCast(dtParameters.Rows(i).Item("Value"), String) ' Could be Nothing (Null) value

            If String.IsNullOrEmpty(columnLetter) Then Continue For

            columnLetter = columnLetter.Trim.ToUpperInvariant()

            ' A column reference must be one or two characters, pass IsOnlyText and lie no further
            ' right than column IV; lowercase input is accepted because it was upper-cased just
            ' above.
            If columnLetter.Length > 2 OrElse _
              Not IsOnlyText(columnLetter) OrElse _
              GetColumnNumber(columnLetter) > GetColumnNumber("IV") Then
                MIMessageBox.Show(String.Format(Dictionary.GetResource("strInvalidParam"), _
                                dtParameters.Rows(i).Item("Param")), _
                                Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, _
                                MIMessageBox.MIMessageBoxIcon.Warning)

                dgParams.CurrentCell = dgParams.Rows(i).Cells("Value")
                dgParams.BeginEdit(False)
                Return False
            End If
        Next

        Return True
    End Function

#End Region

#Region "Preview"

    ''' <summary>
    ''' Requires ValidateParameters to have passed, because the worksheet is taken by the sheet name
    ''' in the parameter row and must exist.
    ''' </summary>
    Private Sub InitPreviewTable()
        dtPreview = New DataTable("Preview")
        objWorksheet = objWorkbook.WorksheetByName(dtParameters.Rows(m_rowIndices.SheetName).Item("Value").ToString().Trim())

        dgPreview.Columns.Clear()
        If rdbPartners.Checked Then
            AddPartnersColumns()
        ElseIf rdbItems.Checked Then
            AddItemsColumns()
        End If

        ' Every preview row gets a NomenclatureID column that starts at 0, whichever import type
        ' built the other columns.
        AddDataColumn("NomenclatureID", GetType(Integer), 0)

        dgPreview.DataSource = dtPreview
    End Sub

    Private Sub AddDataColumn(ByVal colName As String, ByVal colType As Type, ByVal defaultValue As Object)
        With dtPreview.Columns.Add(colName, colType)
            .DefaultValue = defaultValue
        End With
    End Sub

    ''' <summary>
    ''' The grid column is bound to the dtPreview column of the same name through DataPropertyName.
    ''' </summary>
    Private Sub AddPreviewColumn(ByVal colName As String, ByVal headerText As String, ByVal colWidth As Integer)
        Dim preViewColumn As New MIDataGridViewTextBoxColumn

        With preViewColumn
            .Name = colName
            .DataPropertyName = colName
            .HeaderText = headerText
            .Width = colWidth
        End With
        dgPreview.Columns.Add(preViewColumn)
    End Sub

    Private Sub FillPreviewTable()
        Dim firstRow As Integer, lastRow As Integer
        Dim newRow As DataRow
        Dim result As ImportMode
        Dim setupGroup As String = String.Empty
        ' The error file sits in the application data folder under a fixed name, so each import
        ' writes to the same file.
        Dim errorFileName As String = IO.Path.Combine(Common.CommonModule.GetApplicationDataPath(), "TempImport_Errors.txt")

        ' The group path cache is recreated on each preview, so entries from a previous run are
        ' not reused.
        groupPathCache = New Hashtable

        firstRow = CInt(dtParameters.Rows(m_rowIndices.FirstRow).Item("Value"))
        lastRow = CInt(dtParameters.Rows(m_rowIndices.LastRow).Item("Value"))

        If rdbPartners.Checked Then
            setupGroup = "partners"
        ElseIf rdbItems.Checked Then
            setupGroup = "goods"
        End If

        ' The group tree name is built from the import type, giving partnersgroups or goodsgroups.
        FillGroupsRecursively(setupGroup & "groups", groupsTree, Nothing)

        ' Both bounds are inclusive; a first row greater than the last row runs no iterations and
        ' leaves the preview empty.
        For i As Integer = firstRow To lastRow
            newRow = dtPreview.NewRow()
            If rdbPartners.Checked Then
                result = FillPartnersData(i, newRow)
            ElseIf rdbItems.Checked Then
                result = FillItemsData(i, newRow)
            End If

            ' A row marked Ignore by the fill method, or one that fails ValidateItemData, goes to
            ' the error file and never reaches the grid.
            If result = ImportMode.Ignore Then
                AddNotImportedRowToImportErrors(errorFileName, newRow)
            Else
                If ValidateItemData(newRow) Then
                    dtPreview.Rows.Add(newRow)
                Else
                    AddNotImportedRowToImportErrors(errorFileName, newRow)
                End If
            End If

        Next

        dgPreview.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.DisplayedCells)

        ' The count shows only rows accepted into the preview, not the rows sent to the error
        ' file.
        lblPreviewCount.Text = Dictionary.GetResource("strRowsCount") & dtPreview.Rows.Count
    End Sub


    ' Field hasUnimportedNomenclatures is used to decide should we rewrite errors file or continue the 
    ' writing into the errors file
    Private Sub AddNotImportedRowToImportErrors(ByVal filePath As String, ByVal notImportedRow As DataRow)
        ' The file is opened and closed once per rejected row; the flag passed as the append
        ' argument makes the first write of a run overwrite the old file and later writes append.
        ' This method only ever sets the flag to True.
        Dim unimportedNomenclatureData As String = String.Empty

        ' If rewriting the errors file is required, rewrite it 
        Using fileStream As New StreamWriter(filePath, hasUnimportedNomenclatures)
            ' Get the unimported nomenclature data
            If rdbPartners.Checked Then
                unimportedNomenclatureData = GetUnimportedPartnerData(notImportedRow)
            ElseIf rdbItems.Checked Then
                unimportedNomenclatureData = GetUnimportedItemData(notImportedRow)
            End If

            fileStream.WriteLine(unimportedNomenclatureData)
            ' After writing at least one not imported row, append the next rows to the errors file
            hasUnimportedNomenclatures = True
        End Using
    End Sub

    ''' <summary>
    ''' Rejects a row when either its Code or its Name column contains a special symbol; both
    ''' columns must exist in dtPreview, or the row indexer throws.
    ''' </summary>
    Private Function ValidateItemData(ByVal itemRow As DataRow) As Boolean
        Dim success As Boolean = True

        If ContainsSpecialSymbols(itemRow("Code").ToString) Then
            success = False
        End If

        If ContainsSpecialSymbols(itemRow("Name").ToString) Then
            success = False
        End If

        Return success
    End Function

    Private Function ContainsSpecialSymbols(ByVal value As String) As Boolean
        ' Matches any one of ! $ % ^ & * ~ { } [ ] : ; ' < > ?, so AB-12 passes while AB;12 is
        ' rejected.
        Dim l_pattern = "[!$%^&*~{}\[\]:;'<>?]"

        ' A new Regex is built on each call, twice for every row checked by ValidateItemData.
        Dim l_regex As New System.Text.RegularExpressions.Regex(l_pattern)
        Return l_regex.IsMatch(value)
    End Function

#End Region ' Preview


End Class
End Namespace
