' Limits a production-standard form to recipe goods, loads each product's raw materials and keeps
' notes in step across three tables. All work goes through the ProductionStandard passed to the
' constructor, which is also given to the base form. Notes live on operation rows, on raw-material
' rows, and in a separate notes table keyed by product RowNumber, GoodID and, when lots are on,
' LotID and LotName. Each note write sets RowFilter on that notes view and leaves it set
' afterwards.
Namespace Operations
Public Class ProductionStandardForm
    Private m_production As ProductionStandard
    Public Sub New(ByVal op As ProductionStandard)
        MyBase.New(op)
        InitializeComponent()
        ' Kept as the typed ProductionStandard so the overrides below can reach its raw-material,
        ' notes and config members.
        m_production = op
    End Sub

    Protected Overrides Sub ShowRawMaterials()
        If dgView.CurrentCell IsNot Nothing AndAlso dgView.Rows.Count > 0 Then
            ' Raw materials are loaded only for a positive Quantity; with zero or a negative value
            ' the raw-material table is emptied instead.
            If CDbl(dgView.Rows(dgView.CurrentRow.Index).Cells("Quantity").Value) > 0 Then
                ' FillRawMaterials is given both the grid position and the bound row's RowNumber,
                ' and prices are recalculated only after the fill.
                m_production.FillRawMaterials(dgView.CurrentRow.Index, CInt(CType(dgView.CurrentRow.DataBoundItem, DataRowView)("RowNumber")))
                m_production.CalculateProductsPriceIn(dgView.CurrentRow.Index)
            Else
                m_production.RawMaterialsData.Table.Rows.Clear()
            End If
        End If
        ' The note button state is refreshed on every call, even when no row is selected.
        btnNote.Enabled = BtnNoteEnabled()
    End Sub

    Protected Overrides Sub AddSelectedGoods(ByVal goodsRows As System.Collections.ArrayList, Optional ByVal qtty As Double = 0)
        Dim recipeArr As New ArrayList
        ' Non-recipe goods are dropped; if, say, both selected goods are plain goods, the base
        ' method is never called and nothing is added.
        For Each gRow As Common.CommonModule.TGood In goodsRows
            If gRow.IsRecipe Then
                recipeArr.Add(gRow)
            End If
        Next

        If recipeArr.Count > 0 Then
            MyBase.AddSelectedGoods(recipeArr, qtty)
        End If
    End Sub

    Protected Overrides Sub SetOperationNotes(note As String, isApplyToAll As Boolean)
        ' A blank note is written only with apply-to-all, which clears notes; otherwise a blank
        ' note changes nothing.
        If (Not Common.CommonModule.IsNullOrWhiteSpace(note)) OrElse isApplyToAll Then
            For Each row As DataRow In m_production.OperationTable.Rows
                If Not IsDBNull(row("Note")) Then
                    Dim value As String = row("Note").ToString()
                    ' Without apply-to-all, an existing non-blank note is kept and only null or
                    ' blank notes are filled.
                    If (Not Common.CommonModule.IsNullOrWhiteSpace(value)) AndAlso Not isApplyToAll Then Continue For
                End If
                ' Rows with a null or zero GoodID get no note.
                If Not IsDBNull(row("GoodID")) AndAlso CInt(row("GoodID")) <> 0 Then
                    row("Note") = note
                End If
            Next
            For Each rawMaterial As DataRow In m_production.RawMaterialsData.Table.Rows
                If Not IsDBNull(rawMaterial("Note")) Then
                    Dim value As String = rawMaterial("Note").ToString()
                    If (Not Common.CommonModule.IsNullOrWhiteSpace(value)) AndAlso Not isApplyToAll Then Continue For
                End If
                rawMaterial("Note") = note
                If (Not dgView.CurrentCell Is Nothing) Then
                    ' The notes table is mirrored only while a product row is selected, keyed to
                    ' that product's RowNumber.
                    Dim filter As String = "GoodID = " & rawMaterial("GoodID").ToString() & " AND ProductRowNumber = " & CType(dgView.CurrentRow.DataBoundItem, DataRowView)("RowNumber").ToString()
                    If m_production.Config.Lot Then
                        ' Single quotes in LotName are doubled so the name stays a valid string
                        ' literal in the filter expression.
                        filter += " AND LotID = " & rawMaterial("LotID").ToString() & " AND LotName = '" & rawMaterial("LotName").ToString().Replace("'", "''") & "'"
                    End If
                    m_production.RawMaterialsNotesData.RowFilter = filter

                    ' Only the first matching notes row is updated; with no match, a new keyed row
                    ' is added.
                    If m_production.RawMaterialsNotesData.Count > 0 Then
                        m_production.RawMaterialsNotesData(0)("Note") = note
                    Else
                        Dim tmp_dr As DataRow = m_production.RawMaterialsNotesData.Table.NewRow()
                        tmp_dr("ProductRowNumber") = CType(dgView.CurrentRow.DataBoundItem, DataRowView)("RowNumber")
                        tmp_dr("GoodID") = rawMaterial("GoodID")
                        tmp_dr("Note") = note
                        If m_production.Config.Lot Then
                            tmp_dr("LotID") = rawMaterial("LotID")
                            tmp_dr("LotName") = rawMaterial("LotName")
                        End If
                        m_production.RawMaterialsNotesData.Table.Rows.Add(tmp_dr)
                    End If
                End If
            Next
            btnNote.Enabled = BtnNoteEnabled()
        End If
    End Sub

    Private Sub dgViewRaw_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles dgViewRaw.CellValueChanged
        If dgViewRaw.CurrentCell IsNot Nothing AndAlso dgView.CurrentCell IsNot Nothing Then
            ' Only edits in the Note column are copied to the notes table.
            If dgViewRaw.CurrentCell.ColumnIndex = dgViewRaw.Columns("Note").Index Then
                Dim filter As String = "GoodID = " & CType(dgViewRaw.CurrentRow.DataBoundItem, DataRowView)("GoodID").ToString() _
                                    & " AND ProductRowNumber = " & CType(dgView.CurrentRow.DataBoundItem, DataRowView)("RowNumber").ToString()
                If m_production.Config.Lot Then
                    filter += " AND LotID = " & CType(dgViewRaw.CurrentRow.DataBoundItem, DataRowView)("LotID").ToString() & " AND LotName = '" & CType(dgViewRaw.CurrentRow.DataBoundItem, DataRowView)("LotName").ToString().Replace("'", "''") & "'"
                End If
                m_production.RawMaterialsNotesData.RowFilter = filter
                ' Every matching notes row gets the new value, but unlike SetOperationNotes no row
                ' is added when none match.
                If m_production.RawMaterialsNotesData.Count > 0 Then
                    For j As Integer = 0 To m_production.RawMaterialsNotesData.Count - 1
                        m_production.RawMaterialsNotesData(j)("Note") = dgViewRaw.CurrentCell.Value
                    Next
                End If
            End If
        End If
    End Sub
End Class
End Namespace
