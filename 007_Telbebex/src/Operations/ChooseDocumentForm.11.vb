' Shows a grid of documents for the chosen document type and date range and lets the user search,
' sort and pick one. LoadData fills viewData, gives it a multi-column sort from GetSortString and
' binds it to dgView and its CurrencyManager. The text search either narrows viewData with a row
' filter or, when filtering is off, finds the first match in a separate DataView and moves the
' grid's position to it. Locating a match relies on SearchArray holding the values in the same
' column order GetSortString uses, and on GetSearchArray putting the sort column first, because
' DataView.Find needs keys in sort order. strSortColumn and m_Order are shared by sorting,
' searching and loading, across three column layouts.
Imports Telbebex.Common.CommonModule
Imports Telbebex.Controls

Namespace Operations
Partial Public Class ChooseDocumentForm
    Inherits Telbebex.Controls.MIForm

    'It is used to double check the Company name on delivery docs as those
    'are somehow sorted DESC when the form is first loaded soon after DB is created
    ' from the integrator.

    ''' <summary>
    ''' Contains information about selected Document
    ''' </summary>
    ''' <remarks></remarks>
    Private Structure Document
        Dim Acct As Integer
        Dim DocumentDate As String
    End Structure

#Region "Functions..."
    ''' <summary>
    ''' Reads the Document column of the view row at rowIndex, which follows viewData's current sort
    ''' and filter. Returns 0 when the grid is empty, or when the read fails after the error has
    ''' been reported.
    ''' </summary>
    Private Function GetAcct(ByVal rowIndex As Integer) As Long
        Try
            If dgView.Rows.Count <= 0 Then
                GetAcct = 0
                Exit Function
            End If
            GetAcct = CLng(viewData.Item(rowIndex)("Document"))

        Catch ex As Exception
            ErrorReport.ShowError(ex, "ChooseDocumentForm.GetAcct", "")
            GetAcct = 0
        End Try
    End Function

    ''' <summary>
    ''' Same pattern as GetAcct for the OperType column, cast to TOperType; an empty grid or a
    ''' failed read gives 0.
    ''' </summary>
    Function GetOperType(ByVal rowIndex As Integer) As Telbebex.Common.CommonModule.TOperType
        Try
            If dgView.Rows.Count <= 0 Then
                GetOperType = 0
            Else
                GetOperType = CType(viewData.Item(rowIndex)("OperType"), TOperType)
            End If
        Catch ex As Exception
            ErrorReport.ShowError(ex, "ChooseDocumentForm.GetOperType", "")
            GetOperType = 0
        End Try
    End Function
#End Region

#Region "Subs..."

    'Търси стойността в колона Field
    Private Sub Find(ByVal Field As String, ByVal searchString As String)
        ' A separate view over the same table finds the match without touching the filter the user
        ' sees. Copying the sort makes its first row the first match in display order.
        Dim searchView As New DataView(viewData.Table)
        searchView.Sort = viewData.Sort
        Dim searchString2 As String = QualifyRowFilter(searchString)
        ' When the qualified text starts with "[*]", those three characters become "%", so the
        ' LIKE pattern built below matches the text anywhere in the column instead of only at its
        ' start.
        If searchString2.StartsWith("[*]") Then
            searchString2 = "%" + searchString2.Substring(3)
        End If
        ' Document is compared by equality using the raw search text; every other column uses a
        ' prefix LIKE.
        If Field = "Document" Then
            searchView.RowFilter = Field & " = " & searchString
        Else
            searchView.RowFilter = Field & " LIKE '" & searchString2 & "%'"
        End If

        ' The SearchArray slots follow the layout's column order in GetSortString: slot 0 is
        ' Document, and the next slots are col_2 onwards for the active layout.
        If searchView.Count > 0 Then
            SearchArray(0) = searchView.Item(0)("Document")
            If m_ChosenDocumentType = DocumentType.DeliveryForInputControl Then
                SearchArray(1) = searchView.Item(0)("DocumentDate")
                SearchArray(2) = searchView.Item(0)("InvoiceNumber")
                SearchArray(3) = searchView.Item(0)("InvoiceDate")
                SearchArray(4) = searchView.Item(0)("Partner")
            ElseIf isDeliveryForRomania Then
                SearchArray(1) = searchView.Item(0)("InvoiceNumber")
                SearchArray(2) = searchView.Item(0)("ExternalInvoiceNumber")

                SearchArray(3) = searchView.Item(0)("Company")
                SearchArray(4) = searchView.Item(0)("ObjectName")
                SearchArray(5) = searchView.Item(0)("DocDate")
                SearchArray(6) = searchView.Item(0)("OperatorName")
            Else
                SearchArray(1) = searchView.Item(0)("Company")
                SearchArray(2) = searchView.Item(0)("ObjectName")
                SearchArray(3) = searchView.Item(0)("DocDate")
                SearchArray(4) = searchView.Item(0)("OperatorName")
            End If
            Dim largeResult As Integer
            Dim objSearchArray As Object() = GetSearchArray()
            ' viewData.Find needs key values in viewData.Sort column order, which GetSearchArray
            ' provides. A miss returns -1.
            largeResult = viewData.Find(objSearchArray)
            ' The position moves only for a non-negative index; otherwise the grid stays where it
            ' was.
            If Not largeResult > searchView.Table.Rows.Count _
                And Not largeResult < 0 Then
                Cm.Position = largeResult
            End If
        End If
        searchView.Dispose()
    End Sub

    'Търси стойността във всички колони
    Private Sub Find(ByVal searchString As String)
        ' Numeric input is treated as a document number and switches the sort to Document. Any
        ' other text searches keyColumn using the default sort. In both cases a checked chbFilter
        ' narrows the view, while an unchecked one rebuilds the filter without a search condition
        ' and only moves to the first match.
        If viewData Is Nothing Then Exit Sub
        ' Търсене по документ/номер на документ
        If MI_IsNumber(searchString) = True Then
            strSortColumn = "Document"
            viewData.Sort = GetSortString()
            rdbByDocument.Checked = True


            ' Филтриране по документ/номер на документ
            If chbFilter.Checked = True Then
                viewData.RowFilter = GetFilter("Document = " & searchString)
            Else
                viewData.RowFilter = GetFilter(String.Empty)
                Find(Field:="Document", searchString:=searchString)
            End If
        Else
            ' The radio button matching keyColumn is checked so the UI shows which column the text
            ' search runs on.
            strSortColumn = keyColumn
            viewData.Sort = defaultSortString
            ' Търсене по търговско дружество или по обект

            Select Case keyColumn
                Case "Company"
                    rdbByCompany.Checked = True
                Case "Partner"
                    rdbByOperator.Checked = True
                Case "ObjectName"
                    rdbByObject.Checked = True
            End Select
            Dim searchString2 As String = QualifyRowFilter(searchString)
            If searchString2.StartsWith("[*]") Then
                searchString2 = "%" + searchString2.Substring(3)
            End If
            ' Филтриране по търговско дружество или по обект
            If chbFilter.Checked = True Then
                viewData.RowFilter = GetFilter(keyColumn & " LIKE '" & _
                    searchString2 & "%'")

            Else
                viewData.RowFilter = GetFilter(String.Empty)
                Find(Field:=keyColumn, searchString:=searchString)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Overload for a numeric value with the same match-and-position flow. Its LIKE has no
    ''' wildcard, so non-Document columns must equal the whole value.
    ''' </summary>
    Private Sub Find(ByVal Field As String, ByVal Value As Long)
        Dim searchView As New DataView(viewData.Table)
        searchView.Sort = viewData.Sort
        If Field = "Document" Then
            searchView.RowFilter = Field & " = " & Value
        Else
            searchView.RowFilter = Field & " LIKE '" & Value & "'"
        End If

        If searchView.Count > 0 Then
            SearchArray(0) = searchView.Item(0)("Document")
            If m_ChosenDocumentType = DocumentType.DeliveryForInputControl Then
                SearchArray(1) = searchView.Item(0)("DocumentDate")
                SearchArray(2) = searchView.Item(0)("InvoiceNumber")
                SearchArray(3) = searchView.Item(0)("InvoiceDate")
                SearchArray(4) = searchView.Item(0)("Partner")
            ElseIf isDeliveryForRomania Then
                SearchArray(1) = searchView.Item(0)("InvoiceNumber")
                SearchArray(2) = searchView.Item(0)("ExternalInvoiceNumber")
                SearchArray(3) = searchView.Item(0)("Company")
                SearchArray(4) = searchView.Item(0)("ObjectName")
                SearchArray(5) = searchView.Item(0)("DocDate")
                SearchArray(6) = searchView.Item(0)("OperatorName")
            Else
                SearchArray(1) = searchView.Item(0)("Company")
                SearchArray(2) = searchView.Item(0)("ObjectName")
                SearchArray(3) = searchView.Item(0)("DocDate")
                SearchArray(4) = searchView.Item(0)("OperatorName")
            End If
            Dim largeResult As Integer
            largeResult = viewData.Find(GetSearchArray())
            If Not largeResult > searchView.Table.Rows.Count _
               And Not largeResult < 0 Then
                Cm.Position = largeResult
            End If
        End If
        searchView.Dispose()
    End Sub

    ''' <summary>
    ''' Puts the sort column's slot first and keeps the other slots in ascending order, matching
    ''' GetSortString. Example for the isDeliveryForRomania layout sorted by Company: the sort is
    ''' "Company, Document, InvoiceNumber, ExternalInvoiceNumber, ObjectName, DocDate,
    ''' OperatorName", so the keys are slots 3, 0, 1, 2, 4, 5, 6. An unknown column gives Nothing.
    ''' </summary>
    Private Function GetSearchArray() As Object()
        If isDeliveryForRomania Then
            Select Case strSortColumn
                Case "Document"
                    Return New Object() {SearchArray(0), SearchArray(1), SearchArray(2), _
                                         SearchArray(3), SearchArray(4), SearchArray(5), SearchArray(6)}
                Case "InvoiceNumber"
                    Return New Object() {SearchArray(1), SearchArray(0), SearchArray(2), _
                                         SearchArray(3), SearchArray(4), SearchArray(5), SearchArray(6)}
                Case "ExternalInvoiceNumber"
                    Return New Object() {SearchArray(2), SearchArray(0), SearchArray(1), _
                                         SearchArray(3), SearchArray(4), SearchArray(5), SearchArray(6)}
                Case "Company"
                    Return New Object() {SearchArray(3), SearchArray(0), SearchArray(1), _
                                         SearchArray(2), SearchArray(4), SearchArray(5), SearchArray(6)}
                Case "ObjectName"
                    Return New Object() {SearchArray(4), SearchArray(0), SearchArray(1), _
                                         SearchArray(2), SearchArray(3), SearchArray(5), SearchArray(6)}
                Case "DocDate"
                    Return New Object() {SearchArray(5), SearchArray(0), SearchArray(1), _
                                         SearchArray(2), SearchArray(3), SearchArray(4), SearchArray(6)}
                Case "OperatorName"
                    Return New Object() {SearchArray(6), SearchArray(0), SearchArray(1), _
                                         SearchArray(2), SearchArray(3), SearchArray(4), SearchArray(5)}
                Case Else
                    Return Nothing
            End Select
        End If

        ' The five-slot layouts share cases because names from the input-control layout and the
        ' default layout use the same slot. For example, InvoiceNumber and ObjectName are both
        ' slot 2, and DocumentDate and Company are both slot 1.
        Select Case strSortColumn
            Case "Document"
                Return New Object() {SearchArray(0), SearchArray(1), SearchArray(2), _
                                     SearchArray(3), SearchArray(4)}
            Case "Company"
                Return New Object() {SearchArray(1), SearchArray(0), SearchArray(2), _
                                     SearchArray(3), SearchArray(4)}
            Case "DocumentDate"
                Return New Object() {SearchArray(1), SearchArray(0), SearchArray(2), _
                                     SearchArray(3), SearchArray(4)}
            Case "InvoiceNumber", "ObjectName"
                Return New Object() {SearchArray(2), SearchArray(0), SearchArray(1), _
                                     SearchArray(3), SearchArray(4)}
            Case "DocDate", "InvoiceDate"
                Return New Object() {SearchArray(3), SearchArray(0), SearchArray(1), _
                                     SearchArray(2), SearchArray(4)}
            Case "Partner", "OperatorName"
                Return New Object() {SearchArray(4), SearchArray(0), SearchArray(1), _
                                     SearchArray(2), SearchArray(3)}
            Case Else
                Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' Acts only when the already-selected column is chosen again. It toggles m_Order between ""
    ''' and " DESC" and keeps chbOrderDesc in step. Choosing a different column leaves the direction
    ''' as it was.
    ''' </summary>
    Private Sub ChangeSorting(ByVal oldCol As String, ByVal newCol As String, ByVal Sender As Object)
        If oldCol = newCol Then

            Select Case m_Order

                Case " DESC"
                    'Reset checkbox state
                    m_Order = String.Empty
                    chbOrderDesc.Checked = False

                Case ""
                    m_Order = " DESC"
                    chbOrderDesc.Checked = True

            End Select

            'Re-load datagrid
            If Not Sender.ToString = String.Empty Then
                ' The radio handler is run again so the grid reloads with the new direction. It is
                ' skipped when Sender's text is empty.
                rdButtons_CheckedChanged(Sender, New EventArgs)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds the DataView sort: the selected column first with m_Order's direction, then Document,
    ''' then the layout's remaining columns ascending. Example for the default layout with
    ''' strSortColumn "DocDate" and m_Order " DESC": "DocDate DESC, Document, Company, ObjectName,
    ''' OperatorName". Column names are matched without regard to case.
    ''' </summary>
    Private Function GetSortString() As String
        Dim result As String = String.Empty
        Dim col_2 As String = "Company"
        Dim col_3 As String = "ObjectName"
        Dim col_4 As String = "DocDate"
        Dim col_5 As String = "OperatorName"
        Dim col_6 As String = String.Empty
        Dim col_7 As String = String.Empty

        If m_ChosenDocumentType = DocumentType.DeliveryForInputControl Then
            col_2 = "DocumentDate"
            col_3 = "InvoiceNumber"
            col_4 = "InvoiceDate"
            col_5 = "Partner"
        ElseIf isDeliveryForRomania Then
            col_2 = "InvoiceNumber"
            col_3 = "ExternalInvoiceNumber"
            col_4 = "Company"
            col_5 = "ObjectName"
            col_6 = "DocDate"
            col_7 = "OperatorName"
        End If
        ' The isDeliveryForRomania layout has seven columns, so the extra col_6 and col_7 cases
        ' are only evaluated here.
        If isDeliveryForRomania Then

            Select Case strSortColumn.ToUpperInvariant
                Case "Document".ToUpperInvariant
                    result = "Document" & m_Order & ", " & col_2 & ", " & col_3 & ", " & _
                    col_4 & ", " & col_5 & ", " & col_6 & ", " & col_7

                Case col_2.ToUpperInvariant
                    result = col_2 & m_Order & ", Document, " & col_3 & ", " & col_4 & ", " & _
                    col_5 & ", " & col_6 & ", " & col_7

                Case col_3.ToUpperInvariant
                    result = col_3 & m_Order & ", Document, " & col_2 & ", " & col_4 & ", " & _
                    col_5 & ", " & col_6 & ", " & col_7

                Case col_4.ToUpperInvariant
                    result = col_4 & m_Order & ", Document, " & col_2 & ", " & col_3 & ", " & _
                    col_5 & ", " & col_6 & ", " & col_7

                Case col_5.ToUpperInvariant
                    result = col_5 & m_Order & ", Document, " & col_2 & ", " & col_3 & ", " & _
                    col_4 & ", " & col_6 & ", " & col_7

                Case col_6.ToUpperInvariant
                    result = col_6 & m_Order & ", Document, " & col_2 & ", " & col_3 & ", " & _
                    col_4 & ", " & col_5 & ", " & col_7
                Case col_7.ToUpperInvariant
                    result = col_7 & m_Order & ", Document, " & col_2 & ", " & col_3 & ", " & _
                   col_4 & ", " & col_5 & ", " & col_6

                ' A sort column not in the layout falls back to Document first, with only the next
                ' three columns listed.
                Case Else
                    result = "Document" & m_Order & ", " & col_2 & ", " & col_3 & ", " & col_4
            End Select

            Return result
        End If

        Select Case strSortColumn.ToUpperInvariant
            Case "Document".ToUpperInvariant
                result = "Document" & m_Order & ", " & col_2 & ", " & col_3 & ", " & _
                col_4 & ", " & col_5

            Case col_2.ToUpperInvariant
                result = col_2 & m_Order & ", Document, " & col_3 & ", " & col_4 & ", " & _
                col_5

            Case col_3.ToUpperInvariant
                result = col_3 & m_Order & ", Document, " & col_2 & ", " & col_4 & ", " & _
                col_5

            Case col_4.ToUpperInvariant
                result = col_4 & m_Order & ", Document, " & col_2 & ", " & col_3 & ", " & _
                col_5

            Case col_5.ToUpperInvariant
                result = col_5 & m_Order & ", Document, " & col_2 & ", " & col_3 & ", " & _
                col_4

            ' Same fallback for the five-column layouts: Document plus col_2 to col_4, without
            ' col_5.
            Case Else
                result = "Document" & m_Order & ", " & col_2 & ", " & col_3 & ", " & col_4

        End Select
        Return result
    End Function

    Private Sub ApplyFilter()
        ' Re-running the search with the current text re-applies the filter or position after the
        ' data or sort changes. An empty box leaves the view as loaded.
        If lbSearch.Text <> "" Then
            Find(searchString:=lbSearch.Text)
        End If
        dgView.Focus()

        RefreshFormButtons()
    End Sub

    ''' <summary>
    ''' Closes the form with OK when no date range is selected, the search box is blank and the grid
    ''' has no rows, leaving nothing to choose.
    ''' </summary>
    Private Sub CloseIfNoDocuments()
        If ucDateFilter.SelectedDateRange.Value = 0 Then ' Нямаме избран диапазон.
            If IsNullOrWhiteSpace(lbSearch.Text) AndAlso dgView.RowCount < 1 Then ' Нула документи.
                DialogResult = DialogResult.OK
                Close()
            End If
        End If
    End Sub

    ''' <summary>
    ''' gets count of fiscal receipts for current Operation.AcctID
    ''' </summary>
    ''' <returns>true if there is action, false otherwise</returns>
    ''' <remarks>Reopening this Actions from the 'Choose Document' form in edit 
    ''' operation mode is denied</remarks>
    Private Function OperationHasFiscalReceipt(Acct As Integer, Opertype As Integer) As Boolean

        ' Counts ecrreceipts rows for this OperType and Acct with ReceiptType 1 or 3. The
        ' placeholders are bound positionally in the order OperType, Acct, 1, 3.
        Return CInt(dbApplication.ExecuteScalar("SELECT COUNT(ID) FROM ecrreceipts WHERE OperType = ? AND Acct = ? AND ReceiptType IN (?, ?)", Opertype, Acct, 1, 3)) > 0

    End Function

    ''' <summary>
    ''' Check If Sum Column has to be visible
    ''' </summary>
    ''' <remarks></remarks>
    Private Function ShowSumColumn() As Boolean
        ' Advance invoices, sale edits and sale reprints always show the sum. Delivery invoices,
        ' delivery edits and delivery reprints show it only when m_Config.HideDeliveryPrices is
        ' False.
        Return m_ChosenDocumentType = DocumentType.AdvanceInvoice OrElse (m_ChosenDocumentType = DocumentType.DeliveryInvoice And Not m_Config.HideDeliveryPrices) OrElse (m_ChosenDocumentType = DocumentType.EditDelivery And Not m_Config.HideDeliveryPrices) OrElse (m_ChosenDocumentType = DocumentType.PrintAgainDelivery And Not m_Config.HideDeliveryPrices) OrElse m_ChosenDocumentType = DocumentType.EditSale OrElse m_ChosenDocumentType = DocumentType.PrintAgainSale
    End Function

    ''' <summary>
    ''' load data
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadData()
        Application.DoEvents()
        Busy(True)
        ' Reloads the list for the current document type, the date range from ucDateFilter and
        ' m_ListFilterOperationAccts. The result replaces viewData.
        viewData = documentsDBL.GetDocumentsList(m_ChosenDocumentType, ucDateFilter.FormattedDateFrom, ucDateFilter.FormattedDateTo, m_ListFilterOperationAccts)
        ' On the first load the sort defaults to Document. On later loads the chosen sort column
        ' is kept and its sort string re-applied when the new view has none.
        If strSortColumn = String.Empty Then
            strSortColumn = "Document"
            viewData.Sort = GetSortString()
        ElseIf viewData.Sort = String.Empty Then
            viewData.Sort = GetSortString()
        End If
        dgView.DataSource = viewData

        'initialize currency manager
        Cm = CType(dgView.BindingContext(viewData), CurrencyManager)
        RefreshFormButtons()
        dgView.Focus()
    End Sub

#End Region
End Class
End Namespace
