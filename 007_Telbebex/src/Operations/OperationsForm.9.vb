#Region "Imports"

Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports System.Threading
Imports Telbebex.Common.CommonModule
Imports Telbebex.Common.Dictionary
Imports Telbebex.Common.Reports
Imports Telbebex.Controls
Imports Telbebex.Common.Controls.TreeGridView
Imports Telbebex.DatabaseManager
Imports Telbebex.Controls.MIMessageBox
Imports Telbebex.Nomenclatures
Imports Telbebex.Setup
Imports Telbebex.Setup.Configuration
Imports Telbebex.Common

#End Region

Namespace Operations

Partial Public Class OperationsForm
    Inherits MIForm

#Region "Fields"

#End Region

#Region "TabOrder"

    ''' <summary>
    ''' Initialize current form from another OperationsForm with current object of class 'Operation' and selected good rows
    ''' </summary>
    ''' <param name="objectID">Object identifier</param>
    ''' <param name="userID">User identifier</param>
    ''' <param name="operationTable">Table of selected rows</param>
    Public Sub InitializeAutomaticRequest(objectID As Integer, userID As Integer, operationTable As DataTable)
        ' In SQL lock mode the objects and users are reloaded first, so that the lookups below see
        ' current data.
        If operatorLock = OperatorLockMode.SQL Then
            m_objects.Load()
            m_users.Load(CLng(m_operation.Config.ActiveUserID))
        End If

        ' The object and the operator are set on the operation before the goods are loaded and the
        ' selected rows are added.
        m_objects.Find(CLng(objectID))
        tbObject.Text = m_objects.Object.Name
        m_operation.ObjectID = m_objects.Object.ID

        m_users.Find(CLng(userID))
        tbOperator.Text = m_users.User.Name
        m_operation.OperatorID = m_users.User.ID

        SetDisplayPriceOut()

        LoadGoods(False)
        AddSelectedGoods(operationTable)
    End Sub

#End Region

#Region "Context menu"

    ''' <summary>
    ''' Exclude context menu column of goods for turnover report 
    ''' </summary>
    ''' <param name="acDictionary">Collections of TAdditionalColumns and it name </param>
    Protected Overridable Sub ExcludeContextMenuColumn(ByRef acDictionary As Dictionary(Of TAdditionalColumns, String))
    End Sub

    ''' <summary>
    ''' Add additional context menu column of goods
    ''' </summary>
    ''' <param name="acDictionary">Collections of TAdditionalColumns and it name </param>
    Private Sub SetSpecificContextMenuColumn(ByRef acDictionary As Dictionary(Of TAdditionalColumns, String))
        ' Names already in the dictionary are kept; only specific columns with new keys are added.
        Dim sdicSpecificColumns As Dictionary(Of TAdditionalColumns, String) = m_operation.GetSpecificContextMenuColumn()

        For Each s As KeyValuePair(Of TAdditionalColumns, String) In sdicSpecificColumns
            If Not acDictionary.ContainsKey(s.Key) Then
                acDictionary.Add(s.Key, s.Value)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Exclude additional column of goods
    ''' </summary>
    ''' <param name="acList">List of additional column names </param>
    Protected Overridable Sub ExcludeAdditionalColumn(ByRef acList As List(Of String))
    End Sub

    ''' <summary>
    ''' Add additional column of goods
    ''' </summary>
    ''' <param name="configAddColumns">Enum of selected additional columns in Configuration</param>
    ''' <param name="acList">List of additional column names </param>
    Protected Sub SetSpecificAdditionalColumn(ByRef configAddColumns As TAdditionalColumns, ByRef acList As List(Of String))
        Dim specificAdditionalColumns As TAdditionalColumns() = m_operation.GetSpecificAdditionalColumn()

        ' Only columns that are both specific to this operation and set in the configuration flags
        ' are listed. For example, with Code and Note set, a specific list containing Code, Note
        ' and Currency yields "acStdCode" and "acStdNote".
        For Each ac As TAdditionalColumns In specificAdditionalColumns
            If (configAddColumns And ac) <> 0 Then
                acList.Add(ac.ToString())
            End If
        Next
    End Sub

#Region "Initialize menu items"

    ''' <summary>
    ''' Gets the string that represents additional column name by value
    ''' </summary>
    ''' <param name="additionalColumn">Enumerator <see cref="TAdditionalColumns"/> that represents additional column</param>
    ''' <returns>The string that represents additional column name</returns>
    Private Function GetAdditionalColumnName(additionalColumn As TAdditionalColumns) As String
        Dim columnName As String = Nothing

        ' Any other column has no name, and Nothing is returned.
        Select Case additionalColumn
            Case TAdditionalColumns.acStdCode
                columnName = "Code"
            Case TAdditionalColumns.acStdBarcode
                columnName = "Barcode1"
            Case TAdditionalColumns.acStdCatalog
                columnName = "Catalog1"
            Case TAdditionalColumns.acStdNote
                columnName = "Note"
            Case TAdditionalColumns.acStdQuantity
                columnName = "StoreQuantity"
            Case TAdditionalColumns.acStdCurrency
                columnName = "Currency"
            Case TAdditionalColumns.acStdVATPercent
                columnName = "VATPercent"
        End Select

        Return columnName
    End Function

    ''' <summary>
    ''' Gets the index of column by value of TAdditionalColumns 
    ''' </summary>
    ''' <param name="additionalColumn">Selected additional column</param>
    ''' <returns>Index of column from dgView</returns>
    Private Function GetAdditionalColumnIndex(additionalColumn As TAdditionalColumns) As Integer

        Select Case additionalColumn
            Case TAdditionalColumns.acStdCode
                Return GetCodeColumnIndex()
            Case TAdditionalColumns.acStdBarcode
                Return GetBarcodeColumnIndex()

            Case TAdditionalColumns.acStdCatalog
                Return GetCatalogColumnIndex()

            Case TAdditionalColumns.acStdQuantity
                Return GetQuantityColumnIndex()
            Case TAdditionalColumns.acStdNote
                Return GetNoteColumnIndex()
            Case TAdditionalColumns.acStdCurrency
                Return GetCurrencyColumnIndex()
            Case TAdditionalColumns.acStdVATPercent
                Return GetVATPercentColumnIndex()
            Case Else
                Return 0
        End Select

    End Function

    ''' <summary>
    ''' Gets the index of column "Code"
    ''' </summary>
    ''' <returns>Index of column from dgView</returns>
    Private Function GetCodeColumnIndex() As Integer
        ' Code is inserted first. Barcode follows Code, and Catalog follows Barcode or Code, so
        ' with Code at 1, Barcode goes to 2.
        Return 1 'index of Column "Image"
    End Function

    ''' <summary>
    ''' Gets the index of column "Barcode1"
    ''' </summary>
    ''' <returns>Index of column from dgView</returns>
    Private Function GetBarcodeColumnIndex() As Integer
        If dgView.Columns.Contains("Code") Then
            Return dgView.Columns("Code").Index + 1
        Else
            Return 1 'index of Column "Image"
        End If
    End Function

    ''' <summary>
    ''' Gets the index of column "Catalog1"
    ''' </summary>
    ''' <returns>Index of column from dgView</returns>
    Private Function GetCatalogColumnIndex() As Integer
        If dgView.Columns.Contains("Barcode1") Then
            Return dgView.Columns("Barcode1").Index + 1
        ElseIf dgView.Columns.Contains("Code") Then
            Return dgView.Columns("Code").Index + 1
        Else
            Return 1 'index of Column "Image"
        End If
    End Function

    ''' <summary>
    ''' Gets the index of column "Quantity"
    ''' </summary>
    ''' <returns>Index of column from dgView</returns>
    Private Function GetQuantityColumnIndex() As Integer
        ' This needs a Quantity column in the grid.
        Return dgView.Columns("Quantity").Index + 1
    End Function

    ''' <summary>
    ''' Gets the index of column "Note"
    ''' </summary>
    ''' <returns>Index of column from dgView</returns>
    Private Function GetNoteColumnIndex() As Integer
        If dgView.Columns.Contains("DisplaySum") Then
            Return dgView.Columns("DisplaySum").Index + 1
        Else
            ' Without DisplaySum, Note takes the position of the last visible column.
            Return dgView.Columns.GetLastColumn(DataGridViewElementStates.Visible, DataGridViewElementStates.None).Index
        End If
    End Function

    ''' <summary>
    ''' Gets the index of column "Currency"
    ''' </summary>
    ''' <returns>Index of column from dgView</returns>
    Private Function GetCurrencyColumnIndex() As Integer
        If dgView.Columns.Contains("Discount") Then
            Return dgView.Columns("Discount").Index + 1
        ElseIf dgView.Columns.Contains("PriceOut") Then
            Return dgView.Columns("PriceOut").Index + 1
        ElseIf dgView.Columns.Contains("PriceIn") Then
            Return dgView.Columns("PriceIn").Index + 1
        ElseIf dgView.Columns.Contains("DisplaySum") Then
            Return dgView.Columns("DisplaySum").Index - 1
        Else
            ' When none of the reference columns exist, Currency is appended at the end.
            Return dgView.Columns.Count
        End If
    End Function

    ''' <summary>
    ''' Gets the index of column "VATPercent"
    ''' </summary>
    ''' <returns>Index of column from dgView</returns>
    Private Function GetVATPercentColumnIndex() As Integer
        ' VATPercent goes just before DisplaySum, or else just before the last visible column.
        If dgView.Columns.Contains("DisplaySum") Then
            Return dgView.Columns("DisplaySum").Index - 1
        Else
            Return dgView.Columns.GetLastColumn(DataGridViewElementStates.Visible, DataGridViewElementStates.None).Index - 1
        End If
    End Function

    Private Sub mnuColumns_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim mnu As MIToolStripMenuItem = DirectCast(sender, MIToolStripMenuItem)
        Dim column As TAdditionalColumns = CType(mnu.Tag, TAdditionalColumns)

        ' SetupMode is held on only while the changed flags are saved and is cleared before the
        ' grid is touched.
        m_operation.Config.SetupMode = True
        If mnu.Checked Then
            ' The checked state adds or clears this column's flag. For example, with Code and Note
            ' set, unchecking Note leaves only Code.
            m_operation.Config.AdditionalColumns = m_operation.Config.AdditionalColumns Or column
        Else
            m_operation.Config.AdditionalColumns = m_operation.Config.AdditionalColumns And Not column
        End If

        If m_operation.Config.HasChanges Then
            m_operation.Config.SaveChanges(m_operation.DatabaseApplication)
        End If

        m_operation.Config.SetupMode = False

        Dim columnName As String = GetAdditionalColumnName(column)
        If dgView.Columns.Contains(columnName) Then
            dgView.Columns(columnName).Visible = mnu.Checked
        Else
            ' The new column is inserted at a position computed from its neighbours. Setting
            ' Visible to False and then True makes the grid see a real visibility change even when
            ' the new column is already visible, because assigning an unchanged value raises no
            ' state change.
            dgView.Columns.Insert(GetAdditionalColumnIndex(CType(mnu.Tag, TAdditionalColumns)), InitDataGridViewColumns(New String() {columnName})(0))
            dgView.Columns(columnName).Visible = False
            dgView.Columns(columnName).Visible = True
        End If

        ' The Note column also informs derived forms through SetProductionColumnNote.
        If column And TAdditionalColumns.acStdNote Then
            SetProductionColumnNote(mnu.Checked)
        End If
    End Sub

    Protected Overridable Sub SetProductionColumnNote(ByVal isChecked As Boolean)
    End Sub

    Private Sub AddMenuItem(Of T)(ByRef menu As ContextMenuStrip, name As String, ByRef mnuFont As Font, ByVal text As String, _
                              ByRef [event] As EventHandler, <[Optional]> ByRef tag As T, _
                              Optional isCheckOnClick As Boolean = False, Optional isChecked As Boolean = False)
        Dim mnu As New MIToolStripMenuItem
        mnu.Name = name
        mnu.CheckOnClick = isCheckOnClick
        ' The name must be a numeric string because it is compared as a TAdditionalColumns value;
        ' a non-numeric name makes CInt throw. The quantity item is disabled when quantity is
        ' hidden in goods.
        If (m_operation.Config.HideQuantityInGoods AndAlso CInt(name) = TAdditionalColumns.acStdQuantity) Then
            mnu.Enabled = False
        Else
            mnu.Enabled = True
        End If
        mnu.Checked = isChecked
        mnu.Tag = tag
        mnu.Font = mnuFont
        mnu.TextAlign = ContentAlignment.MiddleLeft
        mnu.Padding = New Padding(mnu.Padding.Left)
        mnu.Text = text
        ' The item width comes from the measured text in the item's font.
        mnu.Width = CInt(GraphicsHelper.MeasureString(mnu.Text, mnu.Font).Width)
        AddHandler mnu.Click, [event]
        menu.Items.Add(mnu)
    End Sub

#End Region

    ''' <summary>
    ''' Set focus on DataGridView
    ''' </summary>
    Protected Overridable Sub FocusOnDataGridView()
        If (dgView Is Nothing = False) Then
            ' A grid holding only one row with an empty Name is treated as the blank entry row,
            ' and every cell but Name is locked.
            If dgView.Rows.Count = 1 AndAlso _
                dgView.Rows(0).Cells("Name").Value.ToString().Trim() = String.Empty Then

                DisableInvalidRow()
            End If

            Try
                ' The cell change is posted with BeginInvoke so that it runs after the focus
                ' change. It is posted only once the handle exists, because BeginInvoke needs one;
                ' any exception here is ignored.
                Dim setFocusDataGridView As New SetDataGridViewColumn(AddressOf SetCurrentCell)
                dgView.Focus()
                If dgView.IsHandleCreated Then
                    dgView.BeginInvoke(setFocusDataGridView, "Name")
                End If

            Catch
            End Try

            ' ClosingFlag is set whenever the grid exists, even if focusing failed.
            ClosingFlag = True
        End If
    End Sub

    ''' <summary>
    ''' Set current cell and begin edit the cell
    ''' </summary>
    ''' <param name="name">Name of cell</param>
    Private Sub SetCurrentCell(ByVal name As String)
        ' This needs a current row; the named cell must exist in it.
        dgView.CurrentCell = dgView.CurrentRow.Cells(name)
        dgView.BeginEdit(True)
    End Sub

    ''' <summary>
    ''' Set current cell to last row in DataGridView
    ''' </summary>
    ''' <param name="colName">The column name</param>
    Protected Sub FocusOnCell(ByVal colName As String)
        dgView.CurrentCell = dgView.Rows(dgView.CurrentRow.Index).Cells(colName)
        dgView.CurrentCell.Selected = True
        dgView.BeginEdit(False)
    End Sub

    ''' <summary>
    ''' Set current cell on ValueChanged
    ''' </summary>
    ''' <param name="rowIndex">The row index</param>
    ''' <param name="colName">The column name</param>
    ''' <remarks>Need to fix validating when push Enter</remarks>
    Protected Sub FocusOnCell(ByVal rowIndex As Integer, ByVal colName As String)
        ' An out-of-range row is clamped to the last row. For example, with 5 rows, rowIndex 9
        ' becomes 4. A rowIndex of -1 (an empty grid clamps any row to it) or an empty column name
        ' changes nothing.
        Dim nCurrentRow As Integer = dgView.Rows.Count - 1

        'if rowIndex larger than nCurrentRow then rowIndex=nCurrentRow
        If rowIndex > nCurrentRow Then rowIndex = nCurrentRow
        If rowIndex <> -1 AndAlso colName <> String.Empty Then
            If dgView.Rows.Count > rowIndex Then
                dgView.CurrentCell = dgView.Rows(rowIndex).Cells(colName)
                dgView.CurrentCell.Selected = True
            ElseIf dgView.Rows.Count = 1 Then
                dgView.CurrentCell = dgView.Rows(0).Cells(colName)
            End If

            dgView.BeginEdit(False)
        End If
    End Sub

#End Region

#Region "Set columns state"

    ''' <summary>
    ''' Check if current row cells is ReadOnly
    ''' </summary>
    Protected Overridable Sub RestoreInvalidRow()

        Dim roColumns As String() = m_operation.GetReadOnlyColumns()

        ' When the command line contains "mirkas" and the active operator's role value is below 2,
        ' Quantity and PriceOut are added to the read-only columns for this pass only.
        If Command().ToLowerInvariant().Contains("mirkas") AndAlso CInt(GetOperatorRole(m_operation.Config.ActiveUserID)) < 2 Then
            Dim lstColumns As New List(Of String)
            lstColumns.AddRange(roColumns)
            lstColumns.AddRange({"Quantity", "PriceOut"})
            roColumns = lstColumns.ToArray()
        End If

        Dim column As DataGridViewColumn
        For Each column In dgView.Columns
            ' Columns are matched to the read-only list by DataPropertyName here, but by column
            ' name in the per-cell pass below, so both names must agree for a column to be locked
            ' both ways.
            If System.Array.IndexOf(Of String)(roColumns, column.DataPropertyName) <> -1 Then
                column.ReadOnly = True
            Else
                ' A column is made editable only when the bound DataTable column with the same
                ' name exists and is not read-only; any failure, such as a data source that is not
                ' a BindingSource, leaves the column's state as it was.
                Try
                    If CType(dgView.DataSource, BindingSource).DataSource.GetType Is GetType(DataTable) AndAlso _
                       CType(CType(dgView.DataSource, BindingSource).DataSource, DataTable).Columns.Contains(column.Name) AndAlso _
                       Not CType(CType(dgView.DataSource, BindingSource).DataSource, DataTable).Columns(column.Name).ReadOnly Then
                        column.ReadOnly = False
                    End If
                    ' A DataSet source is looked up through its "operation" table only.
                    If CType(dgView.DataSource, BindingSource).DataSource.GetType Is GetType(DataSet) AndAlso _
                       CType(CType(dgView.DataSource, BindingSource).DataSource, DataSet).Tables("operation").Columns.Contains(column.Name) AndAlso _
                       Not CType(CType(dgView.DataSource, BindingSource).DataSource, DataSet).Tables("operation").Columns(column.Name).ReadOnly Then
                        column.ReadOnly = False
                    End If
                Catch
                End Try
            End If
        Next

        For Each readonlyColumn As String In roColumns
            If dgView.Columns.Contains(readonlyColumn) Then
                ' This needs a current row and locks only that row's cells, on top of the
                ' column-level setting above.
                dgView.CurrentRow.Cells(readonlyColumn).ReadOnly = True
            End If
        Next

        If isLotActive Then
            dgLots.ReadOnly = m_operation.Options.ReadOnlyLots
        End If

    End Sub

    ''' <summary>
    ''' Disable last empty invalid row in DataGridView
    ''' </summary>
    Protected Sub DisableInvalidRow()
        ' Last row needed to lock from 2nd to last column
        For i As Integer = 0 To dgView.Columns.Count - 1
            ' Every cell of the last row except Name becomes read-only, so only the Name cell can
            ' be edited there.
            If dgView.Columns("Name").Index <> i Then
                dgView.Rows(dgView.Rows.Count - 1).Cells(i).ReadOnly = True
            End If
        Next
    End Sub

    ''' <summary>
    ''' Set readonly columns current DataGridView
    ''' </summary>
    Private Sub SetColumnsState()
        Dim roColumns As String() = m_operation.GetReadOnlyColumns()
        For Each roColumn As String In roColumns

            ' When PriceIn is hidden it is not forced read-only here.
            If isPriceInHidden Then
                If roColumn = "PriceIn" Then
                    Continue For
                End If
            End If

            If dgView.Columns.Contains(roColumn) Then
                dgView.Columns(roColumn).ReadOnly = True
            End If
        Next

    End Sub

#End Region

#Region "Partner overdue documents"

    ''' <summary>
    ''' Validate choice of the partner
    ''' </summary>
    Private Sub ValidatePartnerDues()
        If paintInvalidData Then
            If m_operation.Options.ValidatePartnerDues Then
                If m_operation.HasPartnerOverdueDocuments(m_partners.Partner.ID) Then
                    tbPartner.ForeColor = Color.Red
                Else
                    tbPartner.ForeColor = tbObject.ForeColor
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Run or Stop validation of partner 
    ''' </summary>
    Private Sub ValidatePartnerDuesAsync()
        ' A request made while a check is running is dropped, not queued.
        If Not bwValidatePartnerDues.IsBusy Then
            bwValidatePartnerDues.RunWorkerAsync()
        End If
    End Sub

#End Region

#Region "Partner validation"

    ''' <summary>
    ''' This runs on the worker thread, so the colour is applied to tbPartner through Invoke when
    ''' needed.
    ''' </summary>
    Private Sub BwValidatePartnerDues_DoWork(sender As Object, e As DoWorkEventArgs) Handles bwValidatePartnerDues.DoWork

        If m_operation IsNot Nothing AndAlso paintInvalidData AndAlso m_operation.Options.ValidatePartnerDues Then
            Dim partnerColor As Color

            If m_operation.HasPartnerOverdueDocuments(m_partners.Partner.ID) Then
                partnerColor = Color.Red
            Else
                partnerColor = tbObject.ForeColor
            End If

            If tbPartner.InvokeRequired Then
                tbPartner.Invoke(New MethodInvoker(Sub() tbPartner.ForeColor = partnerColor))
            Else
                tbPartner.ForeColor = partnerColor
            End If
        End If

    End Sub

    ''' <summary>
    ''' Validate choice of the partner.
    ''' </summary>
    ''' <param name="oldPartnerID">Old partner identifier</param>
    ''' <param name="newPartnerID">New partner identifier</param>
    ''' <returns>True, if the partner can be set, otherwise false</returns>
    Private Function ValidatePartnerChoice(ByVal oldPartnerID As Integer, ByVal newPartnerID As Integer) As Boolean
        If dgView.Rows.Count > 0 Then
            ' The price checks apply only when the first row already holds a good.
            If CInt(m_operation.OperationTable.Rows(0)("GoodID")) > 0 Then
                ' With no previous partner the choice is accepted at once, and no report events
                ' are raised.
                If oldPartnerID = 0 Then
                    Return True
                End If

                Dim oldPartner As TPartner

                Dim newPartner As TPartner
                ' FindWithGroupChange leaves m_partners on the new partner, so the "partner"
                ' report event below carries the new one.
                m_partners.FindWithGroupChange(oldPartnerID)
                oldPartner = m_partners.Partner
                m_partners.FindWithGroupChange(newPartnerID)
                newPartner = m_partners.Partner

                ' The partner can be changed if his discount and his price group are the same with old partner.
                If oldPartner.Discount <> newPartner.Discount OrElse oldPartner.PriceGroup <> newPartner.PriceGroup Then
                    MIMessageBox.Show(m_operation.GetResourceString("strCannotChangePartner"),
                                      m_operation.GetResourceString("strWarning"),
                                      MIMessageBoxButtons.OK,
                                      MIMessageBoxIcon.Exclamation)

                    Return False
                End If
            End If

            ' Outside the advanced sale, refund and credit-note types, a partner whose Note2
            ' starts with "OSS=" is rejected. A missing Note2 is read as an empty string.
            Dim qs As String = "SELECT Note2 FROM Partners WHERE ID = ?"
            Dim note2 = m_operation.DatabaseReplication.ExecuteScalar(qs, New Object() {newPartnerID})
            Dim ot As System.Type = m_operation.[GetType]()

            If (Not ot Is GetType(AdvancedSale) AndAlso Not ot Is GetType(AdvancedRefund) AndAlso Not ot Is GetType(AdvancedCreditNote)) _
                AndAlso System.Text.RegularExpressions.Regex.Match(IIf(note2 Is Nothing OrElse IsDBNull(note2), String.Empty, note2), "^OSS\=(.*)").Success Then
                MIMessageBox.Show(m_operation.GetResourceString("strCannotChangePartnerOSS"),
                                  m_operation.GetResourceString("strWarning"),
                                  MIMessageBoxButtons.OK,
                                  MIMessageBoxIcon.Exclamation)

                Return False
            End If
        End If

        ' Change report parameter.
        RaiseEvent ReportItemValueChanged("partner", m_partners.Partner)

        ' For touchscreen, it is not necessary to change the report parameter.
        If m_operation.OperationTable.Rows.Count > 0 AndAlso
           CInt(m_operation.OperationTable.Rows(0)("GoodID")) <> 0 AndAlso Not isTouchScreen Then

            RaiseEvent ReportItemValueChanged("good", m_goods.Good)
        End If

        Return True
    End Function

    ''' <summary>
    ''' Validate choice of the object.
    ''' </summary>
    ''' <param name="oldObjectID">Old object identifier</param>
    ''' <param name="newObjectID">New object identifier</param>
    ''' <returns>True, if the object can be set, otherwise false</returns>
    Protected Function ValidateObjectChoice(ByVal oldObjectID As Integer, ByVal newObjectID As Integer) As Boolean

        ' The same rules apply to the object, but only its price group has to match.
        If dgView.Rows.Count > 0 AndAlso CInt(m_operation.OperationTable.Rows(0)("GoodID")) > 0 Then
            If oldObjectID = 0 Then
                Return True
            End If

            Dim oldObject, newObject As TObject

            ' The lookups leave m_objects on the new object, which the "object" report event then
            ' carries.
            m_objects.FindWithGroupChange(oldObjectID)
            oldObject = m_objects.Object
            m_objects.FindWithGroupChange(newObjectID)
            newObject = m_objects.Object

            If oldObject.PriceGroup <> newObject.PriceGroup Then
                MIMessageBox.Show(m_operation.GetResourceString("strCannotChangeObject"), _
                                  m_operation.GetResourceString("strWarning"), _
                                  MIMessageBoxButtons.OK, _
                                  MIMessageBoxIcon.Exclamation)

                Return False
            End If
        End If

        ' Change report parameter.
        RaiseEvent ReportItemValueChanged("object", m_objects.Object)

        If m_operation.OperationTable.Rows.Count > 0 _
           AndAlso CInt(m_operation.OperationTable.Rows(0)("GoodID")) <> 0 _
           AndAlso Not isTouchScreen Then

            RaiseEvent ReportItemValueChanged("good", m_goods.Good)
        End If

        Return True
    End Function


    ''' <summary>
    ''' Licence check against the security key, run under a lock on BlockData. When the key data do
    ''' not pass, the error is reported and the process ends.
    ''' </summary>
    Private Sub SeccTry()
        Dim Cont1(0 To 11), Cont2(0 To 11) As Double, ErCont As Double
        Dim i As Double

        i = 0
        SyncLock BlockData
            Do
                ErCont = TrueFill(BlockData, Me.Name, Cont1, Cont2)
                Application.DoEvents()
                If ((Cont1(6) - 39) Mod 31) = 0 Then i = 3

                i = i + 1
            Loop While (i < 2)
            For r As Integer = 0 To 11 : Cont1(r) = Cont1(r) - 45 + r : Cont2(r) = Cont2(r) * 2 + 4 : Next
            If (Cont1(6) Mod 31) = 0 Then
                If (Cont2(4) Mod 91) <> 6 Then
                    ErCont = ErCont + 1
                End If
            Else
                Try
                    Throw New ApplicationException("Security dongle not found!")
                Catch ex As Exception
                    ErrorReport.ShowError(ex, "Main.KillWarehouse", "")
                Finally
                    ' Finally makes the process exit even if showing the error throws.
                    Environment.Exit(0)
                End Try
            End If
        End SyncLock
    End Sub

#End Region

End Class

End Namespace
