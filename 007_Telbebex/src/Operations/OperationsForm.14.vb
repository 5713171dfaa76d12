' Handles the teardown, loading, function keys and a few grid, label and pricing events of the
' operations form, all working on the document held in m_operation. Dispose detaches event
' handlers from cells, menus, the lot grid's scroll bar and m_operation before those objects are
' disposed, then empties the grids and drops references. OnOperationsFormLoad reads
' m_operation.OperState first, so m_operation must be set before it runs. ProcessCmdKey passes F9
' to OnOperationsFormKeyDown, so the save key still works while the grid has focus. Revaluate
' rewrites prices directly in m_operation.OperationTable.
Imports System.Data.SqlClient
Imports Telbebex.Common.CommonModule
Imports Telbebex.CommonDatabase
Imports Telbebex.Controls
Imports Telbebex.Resources
Imports Telbebex.WarehousePro

Imports Telbebex.Operations.OperationsModule
Imports Telbebex.DatabaseModule
Imports System.Xml.XPath

Namespace Operations

Partial Public Class OperationsForm
    Inherits MIForm

#Region "Declarations"
    '    Attention Operation form use the objects from Database 

    '    Attention Operation form use the objects from NomenclatureLibrary 

#End Region

#Region " Windows Form Designer generated code "
    'Required by the Windows Form Designer

    <System.Diagnostics.DebuggerNonUserCode()> Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Mono disposes a closed MDI child twice (when the MDI client lets it go and again on its
        ' close message); the second time finds it released already.
        If IsDisposed Then Return

        If disposing Then

            If (draft IsNot Nothing) Then draft.Dispose()
            ' The horizontal scroll bar is found among dgLots' child controls by its type, and its
            ' VisibleChanged handler is removed before dgLots is disposed further down.
            For Each control As Control In dgLots.Controls
                If TypeOf control Is HScrollBar Then
                    RemoveHandler control.VisibleChanged, AddressOf HScrollBar1_VisibleChanged
                End If
            Next
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
            ' Every context menu item must be an MIMenuItem, or this loop throws
            ' InvalidCastException. A disposed item leaves the menu, so the loop runs over a copy.
            For Each item As Telbebex.Controls.MIMenuItem In mnuOptionsContext.MenuItems.Cast(Of MenuItem)().ToArray()
                If item IsNot Nothing Then item.Dispose()
            Next
            ' Both handlers are removed before m_operation is disposed, so a late total-changed or
            ' saving-progress event cannot call CalculateTotals or SetOperationProgress on a form
            ' being torn down.
            If Not m_operation Is Nothing Then
                RemoveHandler m_operation.DocumentTotalChanged, AddressOf CalculateTotals
                RemoveHandler m_operation.OperationSavingProgressChanged, AddressOf SetOperationProgress
                m_operation.Dispose()
            End If
            ' Each cell is tested by type. A ComboBoxCell may carry any of three
            ' SelectedIndexChanged handlers, and all three are removed; for standard events,
            ' removing a handler that was never added has no effect. A TextBoxCell loses its
            ' OwnKeyDown handler.
            If (dgView.Rows.Count > 0) Then
                For Each row As DataGridViewRow In dgView.Rows
                    For Each col As DataGridViewColumn In dgView.Columns
                        If TypeOf dgView(col.Index, row.Index) Is Controls.ComboBoxCell Then
                            RemoveHandler CType(dgView(col.Index, row.Index), Controls.ComboBoxCell).SelectedIndexChanged, AddressOf MeasureChanged
                            RemoveHandler CType(dgView(col.Index, row.Index), Controls.ComboBoxCell).SelectedIndexChanged, AddressOf CurrencyChanged
                            RemoveHandler CType(dgView(col.Index, row.Index), Controls.ComboBoxCell).SelectedIndexChanged, AddressOf VisibleVATChanged
                        End If
                        If TypeOf dgView.Rows(row.Index).Cells(col.Index) Is Controls.TextBoxCell Then
                            RemoveHandler CType(dgView(col.Index, row.Index), Controls.TextBoxCell).OwnKeyDown, AddressOf Me.dgView_OwnKeyDown
                        End If
                    Next
                Next
            End If
            If FPPrint IsNot Nothing Then FPPrint.Dispose()
            ' Click handlers come off each column-menu item before the items are cleared.
            If dgView.HeaderContextMenu IsNot Nothing Then
                For Each item As ToolStripMenuItem In dgView.HeaderContextMenu.Items
                    RemoveHandler item.Click, AddressOf mnuColumns_Click
                Next
                dgView.HeaderContextMenu.Items.Clear()
            End If

            If (BindingSourceOperations IsNot Nothing) Then BindingSourceOperations.Dispose()
            If (BindingSourceLots IsNot Nothing) Then BindingSourceLots.Dispose()

            If Not m_partners Is Nothing Then m_partners.Dispose()
            If Not m_goods Is Nothing Then m_goods.Dispose()
            If Not m_objects Is Nothing Then m_objects.Dispose()
            If Not m_currency Is Nothing Then m_currency.Dispose()
            If htColumnsWidthCollection IsNot Nothing Then
                htColumnsWidthCollection.Clear()
            End If

            dgLots.Dispose()
            dgLots = Nothing
            restoreInvalidName = False
            ' The data source is cleared first because a DataGridView does not allow bound rows to
            ' be removed one by one. Columns and rows are removed from the last index down, so the
            ' indexes still to be visited stay valid.
            dgView.DataSource = Nothing
            For index As Integer = dgView.Columns.Count - 1 To 0 Step -1
                dgView.Columns.RemoveAt(index)
            Next
            For index As Integer = dgView.Rows.Count - 1 To 0 Step -1
                dgView.Rows.RemoveAt(index)
            Next
            dgView.Dispose()
            FPPrint = Nothing
            BindingSourceLots = Nothing
            BindingSourceOperations = Nothing
            RefundParams = Nothing
            m_ECRData = Nothing
            m_operation = Nothing
        End If
        ' The base Dispose runs for both values of disposing, after the form's own resources are
        ' released.
        MyBase.Dispose(disposing)
    End Sub
#End Region

    Protected Overridable Sub OnOperationsFormLoad()
        ' A document in the Transformation state sets ClosingFlag before any data is loaded.
        If m_operation.OperState = TOperationState.Transformation Then
            ClosingFlag = True
        End If

        ' Configuration and nomenclatures load before autocomplete and control filling. Columns
        ' are created before SetDataSource binds the grid, and the header fields are filled after
        ' binding.
        LoadConfigurations()

        LoadNomenclatures()

        InitAutoComplete()

        FillControls()

        CreateOperationColumns()
        SetDataSource()
        FillOperationFields()
        ' SeccTry runs only when BlockData is not empty.
        If BlockData <> String.Empty Then
            SeccTry()
        End If

        RefreshSummaryLabels()
        ' If the header fields fail validation, the line grid is made read-only for the rest of
        ' the load.
        If Not ValidateOperationFields(False) Then
            dgView.ReadOnly = True
        End If
        btnNote.Enabled = BtnNoteEnabled()
    End Sub

    ''' <summary>
    ''' Under Mono the grid keeps the keys of a cell being edited, and its own, from the form's key preview, so F9
    ''' (the form's save key) is handed to the form here, as a header field hands it on.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean
        ' Touch-screen mode is left out. Returning True marks the key as handled, so the grid does
        ' not process F9 itself.
        If keyData = Keys.F9 AndAlso (dgView.IsCurrentCellInEditMode OrElse dgView.Focused) AndAlso Not isTouchScreen Then
            OnOperationsFormKeyDown(New KeyEventArgs(keyData))
            Return True
        End If
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

    Protected Overridable Sub OnOperationsFormKeyDown(ByVal e As KeyEventArgs)
        'action when functional keys pressed

        Select Case e.KeyCode
            Case Keys.F9
                RestoreOriginalCellValue()
                ' btnSave is disabled while the save runs, so a second F9 in that time finds it
                ' disabled and does nothing. It is enabled again whether or not CheckConnection
                ' succeeded.
                If btnSave.Enabled Then
                    btnSave.Enabled = False
                    If m_operation.CheckConnection() Then SaveOperation()
                    btnSave.Enabled = True
                End If
                ' F9 is the form's key: after the save the grid holds the next document and must not get it.
                e.Handled = True
            Case Keys.F10
                ' Ctrl+F10 switches focus between the line grid and the lot grid. This happens
                ' only when lots are configured and editable and a cell editor is active;
                ' otherwise the method returns without marking the key handled.
                If Not m_operation.Config.Lot _
                   OrElse Not e.Control _
                   OrElse Not (TypeOf Me.ActiveControl Is IDataGridViewEditingControl) _
                   OrElse m_operation.Options.ReadOnlyLots _
                Then Return
                ' A grid's editing control sits inside the grid's editing panel, so Parent.Parent
                ' is the grid that owns the cell being edited.
                If Me.ActiveControl.Parent.Parent Is dgView Then
                    dgLots.Focus()
                    e.Handled = True
                ElseIf Me.ActiveControl.Parent.Parent Is dgLots Then
                    dgView.Focus()
                    e.Handled = True
                End If
            ' F11 does nothing in this method.
            Case Keys.F11 'F11 untill I change from table keydown event to form keydown event
            Case Keys.F12
                ' Ctrl+F12 from the search box or search button deselects the current row and
                ' moves to its Quantity cell.
                If e.Control AndAlso (Me.ActiveControl Is tbSearch OrElse Me.ActiveControl Is btnSearch) Then
                    dgView.CurrentRow.Selected = False
                    FocusOnCell("Quantity")
                    e.Handled = True
                End If
        End Select

    End Sub

    ''' <summary>
    ''' A change in dgLots' header height, or in its scroll bar's visibility, recalculates where
    ''' dgLots is placed.
    ''' </summary>
    Private Sub dgLots_ColumnHeadersHeightChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgLots.ColumnHeadersHeightChanged
        CalculateDgLotsPosition()
    End Sub
    Private Sub HScrollBar1_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        CalculateDgLotsPosition()
    End Sub


    ''' <summary>
    ''' SetlblUSN is queued only when the first row (index 0) is added for a real good (GoodID not
    ''' 0), no unique sale number exists yet, the form is not in touch mode, and the config is
    ''' Bulgaria with isRegulation18. BeginInvoke runs it after the grid finishes adding the row.
    ''' Any exception from BeginInvoke, such as a missing window handle, is swallowed.
    ''' </summary>
    Private Sub dgView_RowsAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles dgView.RowsAdded
        If m_UniqueSaleNumber.Length <= 0 AndAlso e.RowIndex = 0 AndAlso Not isTouchScreen AndAlso _
                            CInt((CType((dgView.Rows(e.RowIndex).DataBoundItem), DataRowView))("GoodID")) <> 0 AndAlso _
                            m_operation.Config.Country = TCountry.Bulgaria AndAlso m_operation.Config.isRegulation18 Then
            Try
                BeginInvoke(New MethodInvoker(AddressOf SetlblUSN))
            Catch ex As Exception
            End Try
        End If
    End Sub

    Private Sub lblUSN_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblUSN.TextChanged

        ' The label is visible only when m_UniqueSaleNumber has text. An invalid number replaces
        ' the text with the strNoECRConnection resource in bold red. Setting Text here raises
        ' TextChanged again; the second pass assigns the same text, which raises no further event,
        ' so the handler does not loop.
        If Not m_operation Is Nothing Then
            If m_operation.Config.isRegulation18 Then
                lblUSN.Visible = IIf(m_UniqueSaleNumber.Length > 0, True, False)
                If Not Regulation18.IsValidUniqueSerialNumber(m_UniqueSaleNumber) = True Then
                    lblUSN.ForeColor = Color.Red
                    lblUSN.Text = Dictionary.GetResource("strNoECRConnection")
                    lblUSN.Font = New Font(lblUSN.Font, FontStyle.Bold)
                    Exit Sub
                End If
                ' A valid number restores the regular font and takes its colour from lblPartner.
                lblUSN.Font = New Font(lblUSN.Font, FontStyle.Regular)
                lblUSN.ForeColor = lblPartner.ForeColor
            Else
                lblUSN.Visible = False
            End If
        End If
    End Sub


    ''' <summary>
    ''' ComboValue is read as a percentage: 20 is stored as VATValue 0.2. The item text becomes
    ''' OSSVATName, and the change is written back to the current row through ModifyOperationRow.
    ''' </summary>
    Protected Sub VisibleVATChanged(ByVal sender As Object, ByVal e As Controls.ComboBoxEventArgs)

        Dim opRow As OperationData = m_operation.GetOperationRow(CType(dgView.CurrentRow.DataBoundItem, DataRowView).Row)

        opRow.VATValue = CDbl(e.ComboValue) / 100
        opRow.OSSVATName = e.ComboItem
        m_operation.ModifyOperationRow(opRow, CType(dgView.CurrentRow.DataBoundItem, DataRowView).Row)

    End Sub

    Public Sub Revaluate(ByVal targetPrice As String, ByVal sourcePrice As String, ByVal revaluation As TRevaluation, ByVal value As String, ByVal goodID As Object, ByVal groupID As Object)

        Dim val As Double
        ' CDbl parses value with the current culture and throws if the text is not numeric.
        val = CDbl(value)
        Dim reval As New Revaluation(m_operation.DatabaseApplication, m_operation.Config)
        ' With lots enabled, the new price always goes to PriceOut, whatever target the caller
        ' asked for.
        If m_operation.Config.Lot Then targetPrice = "PriceOut"

        For Each dr As DataRow In m_operation.OperationTable.Rows

            ' Rows with GoodID 0 are skipped. FindWithGroupChange points m_goods.Good at the row's
            ' good for the checks below.
            If CInt(dr("GoodID")) <> 0 Then
                m_goods.FindWithGroupChange(CInt(dr("GoodID")))

                ' With no group (Nothing or 0) and no good, every row is revalued.
                If groupID Is Nothing OrElse CInt(groupID) = 0 Then
                    If goodID Is Nothing Then
                        dr(targetPrice) = reval.GetRevaluatedPrice(CDbl(dr(sourcePrice)), revaluation, val)
                        Continue For
                    End If
                End If

                ' A group without a good revalues the rows whose good is in that group. For
                ' example, with groupID 5, only goods with GroupID 5 change.
                If goodID Is Nothing AndAlso m_goods.Good.GroupID = CInt(groupID) Then
                    dr(targetPrice) = reval.GetRevaluatedPrice(CDbl(dr(sourcePrice)), revaluation, val)

                Else
                    ' A good without a group revalues only the rows for that good.
                    If groupID Is Nothing OrElse CInt(groupID) = 0 Then
                        If m_goods.Good.ID = CInt(goodID) Then
                            dr(targetPrice) = reval.GetRevaluatedPrice(CDbl(dr(sourcePrice)), revaluation, val)
                            Continue For
                        End If
                    End If

                    ' When both a group and a good are given, the good's ID and its group must
                    ' both match.
                    If m_goods.Good.GroupID = CInt(groupID) AndAlso _
                       m_goods.Good.ID = CInt(goodID) Then
                        dr(targetPrice) = reval.GetRevaluatedPrice(CDbl(dr(sourcePrice)), revaluation, val)
                    End If
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' The ByRef flags are updated only when the dialog returns OK; otherwise the caller keeps its
    ''' values. The payments form is disposed after its results are read.
    ''' </summary>
    Public Overridable Function ShowPaymentDialog(ByRef paymentPrintDoc As Boolean,
                                      ByRef printReceipt As Boolean?) As System.Windows.Forms.DialogResult
        Dim paymentsForm As New PaymentsEditForm(m_operation.Payment, m_operation.Options.POSMode)
        paymentsForm.PrintReceipt = printReceipt
        paymentsForm.IsImportProcessing = m_operation.IsImportProcessing
        Busy(True)
        Dim dr As DialogResult = paymentsForm.ShowDialog()
        If dr = Windows.Forms.DialogResult.OK Then
            paymentPrintDoc = paymentsForm.PrintDocument
            printReceipt = paymentsForm.PrintReceipt
        End If
        paymentsForm.Dispose()
        Return dr
    End Function

    Public Delegate Sub ReportItemValueChangedEventHandler(ByVal nameParameter As String, ByVal dataObject As Object)

    Private Structure SerialNumberParts
        Public StringPart As String
        Public NumberPart As Long
        Public HasParts As Boolean
    End Structure

    Protected Delegate Sub SetDataGridViewColumn(ByVal name As String)

    Public Delegate Sub m_FormClosedEventHandler(ByVal form As System.Windows.Forms.Form)

End Class


End Namespace
