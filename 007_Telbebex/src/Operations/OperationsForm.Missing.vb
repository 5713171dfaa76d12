Imports Telbebex.Common.CommonModule
Imports Telbebex.Controls

Namespace Operations
Partial Public Class OperationsForm

    ''' <summary>
    ''' E-mail, phone and VAT number entered in the note form (btnNote); the VAT number goes on the
    ''' tax document issued from the sale.
    ''' </summary>
    Protected m_Email As String = String.Empty
    Protected m_Phone As String = String.Empty
    Protected m_VATNum As String = String.Empty

    ''' <summary>
    ''' Shows the totals of the document (value, VAT and total with VAT, in the default currency)
    ''' and places the total labels. Handles DocumentTotalChanged of the operation.
    ''' </summary>
    Protected Sub CalculateTotals()
        If InvokeRequired Then
            Invoke(New MethodInvoker(AddressOf CalculateTotals))
            Return
        End If
        If m_operation Is Nothing Then Return

        Dim formatSum As String = GetSumFormatByCountry(m_operation.Config.Country)
        Dim currencyName As String = Nomenclatures.Currency.DefaultCurrency.Currency

        lblTotalValue.Text = String.Format(m_operation.GetResourceString("strTotalValue"),
                                           Format(MIRound(m_operation.TotalValue, 2), formatSum), currencyName)
        lblTotalVAT.Text = String.Format(m_operation.GetResourceString("strTotalVAT"),
                                         Format(MIRound(m_operation.TotalVAT, 2), formatSum), currencyName)
        lblTotalSum.Text = String.Format(m_operation.GetResourceString("strTotalSumCaption"),
                                         Format(MIRound(m_operation.TotalSum, 2), formatSum), currencyName)
        LotsAndTotalsPosition()
        ShowTotals()
    End Sub

    ''' <summary>
    ''' Asked before the location of a document with lines changes, because the quantities and
    ''' prices of its lines are then read for the new location. True when the location stays, the
    ''' document has no lines, or the user agrees.
    ''' </summary>
    Protected Function ObjectChangeWarning() As Boolean
        If m_objects.Object.ID = m_operation.ObjectID Then Return True
        If m_operation.OperationTable.Select("GoodID > 0").Length = 0 Then Return True

        Return MIMessageBox.Show(m_operation.GetResourceString("strObjectChangeWarning"),
                                 m_operation.GetResourceString("strWarning"),
                                 MIMessageBox.MIMessageBoxButtons.YesNo,
                                 MIMessageBox.MIMessageBoxIcon.Question) = MIMessageBox.DialogResult.Yes
    End Function

    ''' <summary>
    ''' After an edit of the name of a line that chose no other item, the line shows the name of
    ''' its item again (OriginalName), so text typed to search is not left on the line.
    ''' </summary>
    Protected Sub RestoreOriginalCellValue()
        If Not restoreInvalidName OrElse dgView.CurrentRow Is Nothing Then Return
        Dim rowView As DataRowView = TryCast(dgView.CurrentRow.DataBoundItem, DataRowView)
        If rowView Is Nothing OrElse rowView.Row.RowState = DataRowState.Deleted OrElse rowView.Row.RowState = DataRowState.Detached Then Return

        If CInt(rowView("GoodID")) > 0 AndAlso rowView("Name").ToString() <> rowView("OriginalName").ToString() Then
            rowView("Name") = rowView("OriginalName")
        End If
    End Sub

    ''' <summary>
    ''' Sets the quantity of the current line (or, without one, the last line with an item) from
    ''' the scale.
    ''' </summary>
    Protected Sub GetQuantityFromScale()
        Dim row As DataRow = Nothing
        If dgView.CurrentRow IsNot Nothing AndAlso TypeOf dgView.CurrentRow.DataBoundItem Is DataRowView Then
            row = CType(dgView.CurrentRow.DataBoundItem, DataRowView).Row
        End If
        If row Is Nothing OrElse CInt(row("GoodID")) = 0 Then
            Dim itemRows() As DataRow = m_operation.OperationTable.Select("GoodID > 0")
            If itemRows.Length = 0 Then Return
            row = itemRows(itemRows.Length - 1)
        End If
        m_operation.GetQttyFromScale(row)
    End Sub

    ''' <summary>
    ''' The text of lblUSN: the unique sale number of the fiscal receipt printed for the document,
    ''' where the country needs one (Regulation 18); empty otherwise.
    ''' </summary>
    Protected Function GetExistingUSNLabelText(ByVal docNumber As Integer, ByVal operType As TOperType) As String
        If Not m_operation.Config.isRegulation18 Then Return String.Empty

        Dim usn As Object = m_operation.DatabaseApplication.ExecuteScalar(
            "SELECT Description FROM ecrreceipts WHERE ReceiptType = ? AND OperType = ? AND Acct = ?",
            CInt(TFiscalReceiptType.rtFinal), CInt(operType), docNumber)
        If usn Is Nothing OrElse IsDBNull(usn) OrElse CStr(usn).Trim() = String.Empty Then Return String.Empty

        Return String.Format(m_operation.GetResourceString("strUSNLabel"), CStr(usn).Trim())
    End Function

    ''' <summary>
    ''' True when a line of the document already carries the excise mark (a marked item is scanned
    ''' once per document).
    ''' </summary>
    Protected Function CheckExciseDuplication(ByVal excise As String, ByVal labelType As Integer) As Boolean
        For Each row As DataRow In m_operation.OperationTable.Rows
            If row.RowState = DataRowState.Deleted OrElse IsDBNull(row("LabeledItem")) OrElse row("LabeledItem") Is Nothing Then Continue For
            Dim labeledItem As TLabeledItemType = CType(row("LabeledItem"), TLabeledItemType)
            If labeledItem.Excise = excise AndAlso CInt(labeledItem.LabelType) = labelType Then Return True
        Next
        Return False
    End Function

End Class
End Namespace
