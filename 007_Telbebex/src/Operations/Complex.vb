' Defines the data record for one row of a production complex and the form that fills the
' operations grid from whole recipes instead of single goods. Choosing goods always opens the
' recipe chooser, and the chosen recipe number drives a query that writes its goods into the grid
' from the previous row onward. Each load takes a new RecipeID from the shared production object
' and stamps it on every row it writes. Deletion and raw-material notes are later matched by that
' RecipeID, and notes are kept both in the raw materials table and in the RawMaterialsNotesData
' view.
Imports Telbebex.Controls
Imports Telbebex.Common

Namespace Operations
''' <summary>
''' Add goods to Complex by number
''' </summary>
Public Class ProductionComplexOperationData
    Inherits OperationData

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Holds the Acct of the chosen recipe, as passed to AddSelectedCompexRecipe.
    ''' </summary>
    Public Property RecipeNumber() As Integer
    ''' <summary>
    ''' Holds the o.Qtty read for that good in the recipe query, apart from the editable Quantity.
    ''' </summary>
    Public Property ProductQuantity() As Double
    ''' <summary>
    ''' Holds the counter value that groups every row written by one recipe load.
    ''' </summary>
    Public Property RecipeID() As Integer

End Class

Partial Public Class ProductionComplexForm
    Inherits ProductionBaseForm

#Region "Fields"

    ''' <summary>
    ''' Holds the same object given to the base constructor, typed as ProductionComplex so its
    ''' recipe-specific members can be reached.
    ''' </summary>
    Private m_production As ProductionComplex

#End Region

#Region "Methods"

    ''' <summary>
    ''' Display complex on form
    ''' </summary>
    Public Sub New(ByVal op As ProductionComplex)
        MyBase.New(CType(op, ProductionBase))

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        m_production = op
    End Sub

    ''' <summary>
    ''' Add product and raw materials of the complex
    ''' </summary>
    Private Sub AddSelectedCompexRecipe(ByVal recipeNumber As Integer)
        Dim sql As String
        Dim priceLevel As String
        Dim dataReader As IDataReader = Nothing
        ' A single instance is reused for every row read; each pass overwrites its fields before
        ' handing it to ModifyOperationRow or AddOperationRow.
        Dim opData As New ProductionComplexOperationData
        Dim rowIndex As Integer

        ' Only the first row read gets the configured default quantity and later rows get 0, so a
        ' three-row recipe yields DefaultQtty, 0, 0. Which row comes first follows reader order,
        ' as the query has no ORDER BY.
        Dim qtty As Boolean = True


        Try
            ' Selects the price column by number: PriceGroup 0 reads PriceOut1, PriceGroup 2 reads
            ' PriceOut3.
            priceLevel = CType(m_objects.Object.PriceGroup + 1, String)
            ' Rows from previousRow onward are overwritten in place before any new rows are
            ' appended.
            rowIndex = previousRow
            sql = " SELECT o.GoodID AS GoodID, g.Code AS GoodCode, g.Name AS GoodName," & vbNewLine & _
                    " g.Barcode1 AS GoodBarcode, g.Catalog1 AS GoodCatalog, g.Measure1 AS Measure, g.Ratio AS ItemRatio," & vbNewLine & _
                    " g.PriceOut" & priceLevel + " AS PriceOut, o.Qtty AS ProductQtty, (v.VATValue / 100) AS VATValue FROM goods g, operations o, vatgroups v" & vbNewLine & _
                    " WHERE o.GoodID = g.ID AND g.TaxGroup = v.ID AND o.OperType = ? AND o.Acct = ?"
            ' The parameters bind to the two ? markers in order: OperType 23 and Acct equal to the
            ' chosen recipe.
            dataReader = m_operation.DatabaseApplication.ExecuteReader(sql, New Object() {23, recipeNumber})

            With m_production
                ' Advanced once per load, before any row is read, so all rows of this load share
                ' one new ID; the counter also advances when the recipe returns no rows.
                .RecipeID += 1

                While dataReader.Read
                    opData.GoodID = CType(dataReader("GoodID"), Integer)
                    opData.Code = CType(dataReader("GoodCode"), String)
                    opData.Barcode1 = CType(dataReader("GoodBarcode"), String)
                    opData.Catalog1 = CType(dataReader("GoodCatalog"), String)
                    opData.Name = CType(dataReader("GoodName"), String)
                    opData.Measure = CType(dataReader("Measure"), String)
                    opData.ItemRatio = CType(dataReader("ItemRatio"), Double)

                    If qtty = True Then
                        qtty = False
                        opData.Quantity = m_production.Config.DefaultQtty
                    Else
                        opData.Quantity = 0
                    End If

                    opData.PriceIn = 0
                    opData.PriceOut = CType(dataReader("PriceOut"), Double)
                    opData.VATValue = CType(dataReader("VATValue"), Double)
                    opData.Discount = 0
                    opData.RecipeNumber = recipeNumber
                    opData.ProductQuantity = CType(dataReader("ProductQtty"), Double)
                    opData.CurrencyRate = 1
                    opData.RecipeID = m_production.RecipeID
                    opData.Note = m_operation.GetPermanentNote()

                    ' Lot fields are set only when lots are in use; otherwise they are left as
                    ' they are.
                    If isLotActive Then
                        opData.Lot = m_production.GetDefaultLot
                        opData.SerialNo = String.Empty
                        opData.Location = String.Empty
                    End If

                    ' An index still inside the grid reuses that bound row; past the end, a row is
                    ' added. With a two-row grid, previousRow 1 and a three-row recipe, row 1 is
                    ' modified and two rows are appended.
                    If rowIndex <= dgView.Rows.Count - 1 Then
                        m_production.ModifyOperationRow(CType(dgView.Rows(rowIndex).DataBoundItem, DataRowView).Row, opData)
                    Else
                        m_production.AddOperationRow(opData)
                    End If

                    rowIndex += 1
                End While

                btnNote.Enabled = BtnNoteEnabled()

            End With
        Catch ex As Exception
            ' Errors are reported rather than rethrown, so the reader is still closed and the
            ' steps after the Try still run.
            ErrorReport.ShowError(ex, "AddSelectedCompexRecipe", "")
        Finally
            If dataReader IsNot Nothing Then
                dataReader.Close()
                dataReader.Dispose()
            End If
        End Try

        ' Re-applies the read-only rules, returns focus to Quantity of the first written row and
        ' allows new rows again.
        RestoreInvalidRow()
        FocusOnCell(previousRow, "Quantity")
        dgView.AllowNewRow = True
    End Sub

    ''' <summary>
    ''' Runs only for a non-blank note or an apply-to-all request. A row whose existing note is
    ''' non-blank keeps it unless applying to all. Product rows are changed only when they carry a
    ''' non-zero GoodID, while every raw-material row is changed and mirrored into the notes view.
    ''' </summary>
    Protected Overrides Sub SetOperationNotes(ByVal note As String, ByVal isApplyToAll As Boolean)
        If Not IsNullOrWhiteSpace(note) OrElse isApplyToAll Then
            For Each row As DataRow In m_production.OperationTable.Rows
                If Not IsDBNull(row.Item("Note")) Then
                    Dim oldNote As String = row.Item("Note").ToString
                    If Not IsNullOrWhiteSpace(oldNote) AndAlso Not isApplyToAll Then Continue For
                End If
                If Not IsDBNull(row.Item("GoodID")) AndAlso CType(row("GoodID"), Integer) <> 0 Then
                    row("Note") = note
                End If
            Next
            For Each row As DataRow In m_production.RawMaterialsData.Table.Rows
                If Not IsDBNull(row.Item("Note")) Then
                    Dim oldNote As String = row.Item("Note").ToString
                    If Not IsNullOrWhiteSpace(oldNote) AndAlso Not isApplyToAll Then Continue For
                End If
                row("Note") = note


                If dgView.CurrentCell IsNot Nothing Then
                    ' Identifies the note entry by good and recipe, and by lot when lots are
                    ' configured; single quotes in LotName are doubled to fit DataView filter
                    ' syntax. The filter stays set on the view after the method.
                    Dim filter As String = "GoodID = " + row.Item("GoodID").ToString + " AND RecipeID = " + row.Item("RecipeID").ToString
                    If m_production.Config.Lot Then
                        filter = filter + " AND LotID = " + row.Item("LotID").ToString + " AND LotName = '" + row.Item("LotName").ToString.Replace("'", "''") + "'"
                    End If
                    m_production.RawMaterialsNotesData.RowFilter = filter
                    ' Updates the first matching note entry; otherwise creates one tagged with the
                    ' RecipeID of the current product row.
                    If m_production.RawMaterialsNotesData.Count > 0 Then
                        m_production.RawMaterialsNotesData.Item(0)("Note") = note
                    Else
                        Dim newRow As DataRow = m_production.RawMaterialsNotesData.Table.NewRow
                        newRow.Item("RecipeID") = CType(dgView.CurrentRow.DataBoundItem, DataRowView)("RecipeID")
                        newRow.Item("GoodID") = row.Item("GoodID")
                        newRow.Item("Note") = note
                        If m_production.Config.Lot Then
                            newRow.Item("LotID") = row.Item("LotID")
                            newRow.Item("LotName") = row.Item("LotName")
                        End If

                        m_production.RawMaterialsNotesData.Table.Rows.Add(newRow)
                    End If
                End If
            Next

            btnNote.Enabled = BtnNoteEnabled()
        End If
    End Sub

    ''' <summary>
    ''' Show list of saved complexes
    ''' </summary>
    Protected Overrides Function ShowNomenclature(Optional ByVal isMultiple As Boolean = False, Optional ByVal groupFilter As String = Nothing) As DialogResult
        ' A locked current row returns Cancel without opening the chooser.
        If m_production.IsRowLocked(dgView.CurrentRow.Index) Then
            Return DialogResult.Cancel
        End If

        Busy(True)

        Dim rcc As New RecipeChooseForm(m_operation.DatabaseApplication)
        If rcc.ShowDialog() = DialogResult.OK Then
            AddSelectedCompexRecipe(rcc.Acct)
        End If

        ' The chooser's result is read before it is disposed and is returned whether or not a
        ' recipe was loaded.
        Dim result As DialogResult = rcc.DialogResult

        rcc.Dispose()


        Busy(False)

        Return result
    End Function

    Protected Overrides Sub ShowRawMaterials()
        If dgView.CurrentCell IsNot Nothing AndAlso dgView.Rows.Count > 0 Then
            ' Only a positive quantity refreshes recipe quantities, the raw materials for the
            ' row's RecipeID and product purchase prices; zero or negative clears the raw
            ' materials table.
            Dim qty As Double = CType(dgView.Rows(dgView.CurrentRow.Index).Cells("Quantity").Value, Double)

            If qty > 0 Then
                m_production.FillRecipeQtty(dgView.CurrentRow.Index)
                m_production.FillRawMaterials(dgView.CurrentRow.Index, CType(CType(dgView.CurrentRow.DataBoundItem, DataRowView)("RecipeID"), Integer))
                m_production.CalculateProductsPriceIn(dgView.CurrentRow.Index)
            Else
                m_production.RawMaterialsData.Table.Rows.Clear()
            End If
        End If

        btnNote.Enabled = BtnNoteEnabled()
    End Sub

    Protected Overrides Sub RestoreInvalidRow()
        ' All columns are first reset, with the fixed list read-only and every other column
        ' editable. Then the cells named by GetReadOnlyColumns are locked, on the current row
        ' only.
        Dim invalidColumns As String() = m_operation.GetReadOnlyColumns

        For Each column As DataGridViewColumn In dgView.Columns
            Select Case column.DataPropertyName
                Case "RowNumber", "DisplaySum", "ConsigPrice", "Code", "Barcode1", "Catalog1", "PriceIn"
                    column.ReadOnly = True
                Case Else
                    column.ReadOnly = False
            End Select
        Next

        For Each col As String In invalidColumns
            If dgView.Columns.Contains(col) Then _
                dgView.CurrentRow.Cells(col).ReadOnly = True
        Next

        If isLotActive Then
            dgLots.ReadOnly = m_operation.Options.ReadOnlyLots
        End If
    End Sub

    ''' <summary>
    ''' The goods list and quantity passed in are ignored, so goods can be entered only as whole
    ''' recipes.
    ''' </summary>
    Protected Overrides Sub AddSelectedGoods(ByVal goodsRows As System.Collections.ArrayList, Optional ByVal qtty As Double = 0)
        ShowNomenclature()
    End Sub

    Private Sub ProductionComplexForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Grid row deletion is switched off; rows are removed only by the Delete key handler
        ' below, one whole recipe at a time.
        dgView.AllowUserToDeleteRows = False
    End Sub

    Protected Overrides Sub dgView_OwnKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        MyBase.dgView_OwnKeyDown(sender, e)

        If e.KeyCode = Keys.Delete AndAlso dgView.SelectedRows.Count > 0 Then
            Dim list As New ArrayList

            ' Fill list by RecipeID to hold info about which recipes will be deleted 
            For i As Integer = 0 To dgView.Rows.Count - 1
                ' Collects distinct non-zero RecipeIDs of the selected rows. The grid index is
                ' used on OperationTable too, so both must list rows in the same order.
                If dgView.Rows(i).Selected AndAlso Not list.Contains(m_production.OperationTable.Rows(i)("RecipeID")) AndAlso CInt(m_production.OperationTable.Rows(i)("RecipeID")) <> 0 Then
                    list.Add(m_production.OperationTable.Rows(i)("RecipeID"))
                End If
            Next

            If list.Count > 0 Then
                If MIMessageBox.Show(m_production.GetResourceString("strConfirmDeleteRecipe"), _
                                m_production.GetResourceString("strDeleteRecipe"), _
                                MIMessageBox.MIMessageBoxButtons.YesNo, _
                                MIMessageBox.MIMessageBoxIcon.Question) = MIMessageBox.DialogResult.Yes Then

                    ' Delete recognized recipes
                    For i As Integer = 0 To dgView.Rows.Count - 1
                        ' The loop bound is fixed when the loop starts while rows are removed
                        ' inside it. This check stops once the index passes the shrunken count,
                        ' and stepping i back re-examines the row that moved into the freed slot.
                        ' With RecipeIDs [1,1,2] and recipe 1 deleted, index 0 is removed twice
                        ' and the recipe 2 row stays.
                        If i > dgView.Rows.Count - 1 Then Exit For

                        If list.Contains(m_production.OperationTable.Rows(i)("RecipeID")) Then
                            m_production.OperationTable.Rows.RemoveAt(i)
                            i -= 1
                        End If
                    Next

                    ' Leaves one blank row so the grid stays usable when every row was deleted.
                    If m_production.OperationTable.Rows.Count = 0 Then _
                        m_production.AddEmptyRow()

                    FocusOnCell("Name")
                End If
            End If
        End If
    End Sub

    Private Sub dgViewRaw_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgViewRaw.CellValueChanged
        ' Only edits to the Note column of the raw materials grid, with a current product row, are
        ' handled.
        If dgViewRaw.CurrentCell IsNot Nothing _
                AndAlso dgView.CurrentCell IsNot Nothing _
                AndAlso dgViewRaw.CurrentCell.ColumnIndex = dgViewRaw.Columns("Note").Index Then

            ' Uses the same good, recipe and lot keys as SetOperationNotes, so both write to the
            ' same note entry.
            Dim filter As String = "GoodID = " + CType(dgViewRaw.CurrentRow.DataBoundItem, DataRowView)("GoodID").ToString + " AND RecipeID = " + CType(dgView.CurrentRow.DataBoundItem, DataRowView)("RecipeID").ToString
            If m_production.Config.Lot Then
                filter = filter + " AND LotID = " + CType(dgViewRaw.CurrentRow.DataBoundItem, DataRowView)("LotID").ToString + " AND LotName = '" + CType(dgViewRaw.CurrentRow.DataBoundItem, DataRowView)("LotName").ToString.Replace("'", "''") + "'"
            End If
            m_production.RawMaterialsNotesData.RowFilter = filter
            ' The edited value is written to the first matching note entry; when nothing matches,
            ' no entry is added here.
            If m_production.RawMaterialsNotesData.Count > 0 Then
                For i As Integer = 0 To m_production.RawMaterialsNotesData.Count - 1
                    m_production.RawMaterialsNotesData.Item(0)("Note") = dgViewRaw.CurrentCell.Value
                Next
            End If
        End If
    End Sub

#End Region

End Class
End Namespace
