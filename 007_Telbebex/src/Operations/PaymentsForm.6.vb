' Loads one row per payment document into a grid-bound view, finds documents in that view, sorts
' and filters it, and exports a due notice for the current partner. LoadData builds and runs the
' SQL, then sets m_Dataview and Cm, so it must run before any Find method. Sorting always uses a
' seven-column key that GetSortString builds from strSortColumn and sortingOrder. Each Find method
' matches rows in a separate DataView, copies the first match into SearchArray, and reorders those
' values with GetSearchArray so that m_Dataview.Find can locate the same row in the visible sort
' order. GetFilter adds the paid or unpaid status clause to any row filter placed on the visible
' view.
Imports System.IO
Imports Telbebex.Common
Imports Telbebex.Common.CommonModule
Imports Telbebex.Controls
Imports Telbebex.Data
Imports Telbebex.Resources
Imports Telbebex.Setup

Namespace Operations
Partial Public Class PaymentsForm
    Inherits MIForm

#Region "fields"

#End Region

#Region "Methods"

    ''' <summary>
    ''' Rebuilds the dataset on each call and rebinds the grid, so position, filter and sort are set
    ''' again from the current fields each time.
    ''' </summary>
    Private Sub LoadData()
        Try
            dsPayment = New DataSet()
            ' The culture abbreviation is used as a column name of operationtype, so the OperType
            ' column holds the operation name for that culture.
            Dim currentCulture As String = config.CultureAbbreviation(False)
            Dim strQuery As String
            ' The debt subquery sums Qtty * Mode * -1 per OperType and Acct, so every row carries
            ' its document's total balance. For example, rows (Qtty 100, Mode -1) and (Qtty 40,
            ' Mode 1) give 100 - 40 = 60. WITH (NOLOCK) is added only for SQL Server and is empty
            ' on other database types. The nested parentheses around each join keep the multi-join
            ' syntax that MS Access requires.
            strQuery = "SELECT partners.Company, payments.partnerID AS PartnerID, partners.CardNumber AS CardNo, " _
                & "payments.Acct AS Document, ISNULL(documents.InvoiceNumber,'') AS InvoiceNo, ISNULL(documents.ExternalInvoiceNumber,'') AS ExternalInvoiceNo, " _
                & "operationtype." + currentCulture + " AS OperType, objects.Name as ObjectName, " _
                & "ISNULL(Remaining,0) AS Remaining, payments.OperType as OperationType, " _
                & "payments.EndDate, payments.ObjectID " _
                & "FROM (((((payments " & IIf(dbApplication.DatabaseType = Database.DatabaseTypes.SQLServer, "WITH (NOLOCK)", "") _
                & " LEFT JOIN partners " & IIf(dbApplication.DatabaseType = Database.DatabaseTypes.SQLServer, "WITH (NOLOCK)", "") _
                & " ON payments.PartnerID = partners.ID) " _
                & "LEFT JOIN operationtype " & IIf(dbApplication.DatabaseType = Database.DatabaseTypes.SQLServer, "WITH (NOLOCK)", "") _
                & " ON payments.OperType = operationtype.ID) " _
                & "LEFT JOIN objects " & IIf(dbApplication.DatabaseType = Database.DatabaseTypes.SQLServer, "WITH (NOLOCK)", "") _
                & " ON payments.ObjectID = objects.ID) " _
                & "LEFT JOIN documents " & IIf(dbApplication.DatabaseType = Database.DatabaseTypes.SQLServer, "WITH (NOLOCK)", "") _
                & " ON (payments.OperType = documents.OperType AND payments.Acct = documents.Acct)) " _
                & "LEFT JOIN (SELECT Opertype, Acct, SUM(p.Qtty * p.Mode * (-1)) AS Remaining FROM payments p " & IIf(dbApplication.DatabaseType = Database.DatabaseTypes.SQLServer, "WITH (NOLOCK)", "") & " GROUP BY Opertype, Acct ) AS debt " _
                & "ON (debt.OperType = payments.OperType AND debt.Acct = payments.Acct)" _
                & ") WHERE payments.OperType <> " & CStr(36) & " AND payments.OperType < 1000"

            ' The dynamic filter returns clauses that begin with " AND ", so it must be appended
            ' after the WHERE and before the GROUP BY.
            strQuery = strQuery & GetDynamicFilter()

            ' Grouping by document, operation type and the joined columns collapses the payment
            ' lines into one row per document. Remaining is grouped like a plain column because it
            ' is already aggregated in the subquery.
            strQuery = strQuery & " GROUP BY payments.Acct, payments.Opertype, operationtype." & currentCulture _
            & ", partners.Company, payments.partnerID, partners.CardNumber, payments.EndDate, payments.ObjectID" _
            & ", documents.InvoiceNumber, documents.ExternalInvoiceNumber, objects.Name, Remaining"

            ' The user's filter is applied to an outer SELECT over the grouped result. Remaining
            ' is renamed to data.Remaining so that it points at the derived table's column.
            If Not String.IsNullOrEmpty(filterString) Then
                strQuery = "SELECT * FROM (" & strQuery & ") AS data WHERE " _
                & filterString.Replace("Remaining", "data.Remaining")
            End If

            ' The table name "payments" must match the name used on the next line to take the
            ' default view.
            dsPayment = dbReplication.ExecuteDataset(strQuery, "payments")

            m_Dataview = dsPayment.Tables("payments").DefaultView

            ' Document is the default primary sort when no column has been chosen yet.
            If strSortColumn = String.Empty Then
                strSortColumn = "Document"
            End If
            m_Dataview.Sort = GetSortString()

            dgView.DataSource = m_Dataview

            ' Cm is taken again after each load because the binding context entry belongs to this
            ' new view. The Find methods move the grid's current row through Cm.Position.
            Cm = CType(dgView.BindingContext(m_Dataview), CurrencyManager)

        Catch ex As DatabaseConnectionException
            ' On a lost connection, the user may retry. Each Yes starts a nested LoadData with a
            ' longer timeout.
            WriteError(ex, "PaymentsForm.LoadData")
            If (MIMessageBox.Show(Dictionary.GetResource("strNoConnection") + vbNewLine & Dictionary.GetResource("strTryAgainQuestion"), Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.YesNo, MIMessageBox.MIMessageBoxIcon.Stop) = MIMessageBox.DialogResult.Yes) Then
                ' The nested LoadData catches its own exceptions, so the timeout is always reset
                ' to 60 after the retry returns.
                Database.CommandTimeOut = 180
                LoadData()
                Database.CommandTimeOut = 60
            End If
        Catch ex As DatabaseNoSpaceException
            WriteError(ex, "PaymentsForm.LoadData")
            MIMessageBox.Show(Dictionary.GetResource("strDatabaseSpaceIsFull"), Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Stop)
        Catch ex As DatabaseCorruptedException
            WriteError(ex, "PaymentsForm.LoadData")
            MIMessageBox.Show(Dictionary.GetResource("strDatabaseIsCorrupted"), Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Stop)
        Catch e As Exception
            ' Any other failure is reported with a localized load-error message, and the grid
            ' keeps its previous source.
            ErrorReport.ShowError(e, "PaymentForm.LoadData", Dictionary.GetResource("strLoadPaymentError"))
        End Try
    End Sub

    ''' <summary>
    ''' Returns zero or more " AND ..." clauses for the object and date range, or an empty string
    ''' when neither applies.
    ''' </summary>
    Private Function GetDynamicFilter() As String
        'Filter by object and by date
        Dim query = String.Empty
        ' Only the Hide restriction filters in SQL. The Forbidden restriction is checked per
        ' document in CheckObjectRestriction.
        If ObjectRestriction() = ObjectRestrict.Hide Then
            query = " AND payments.ObjectID = " & config.GetObjectID(dbApplication, True).ToString()
        End If

        ' The four cases cover each combination of null bounds. Only From gives ">=", only To
        ' gives "<=", and both give an inclusive range. The formatted date strings are inserted as
        ' quoted literals.
        If ucDateFilter.FormattedDateFrom Is Nothing AndAlso ucDateFilter.FormattedDateTo Is Nothing Then
            query &= String.Empty
        ElseIf (Not ucDateFilter.FormattedDateFrom Is Nothing) AndAlso ucDateFilter.FormattedDateTo Is Nothing Then
            query &= " AND payments.Date >= '" & ucDateFilter.FormattedDateFrom & "'"
        ElseIf ucDateFilter.FormattedDateFrom Is Nothing AndAlso (Not ucDateFilter.FormattedDateTo Is Nothing) Then
            query &= " AND payments.Date <= '" & ucDateFilter.FormattedDateTo & "'"
        ElseIf (Not ucDateFilter.FormattedDateFrom Is Nothing) AndAlso (Not ucDateFilter.FormattedDateTo Is Nothing) Then
            query &= " AND payments.Date >= '" & ucDateFilter.FormattedDateFrom & "' AND payments.Date <= '" & ucDateFilter.FormattedDateTo & "'"
        End If

        Return query
    End Function

    'Get the value of the column "Acct" (document), of a given row
    Private Function GetAcct(ByVal rowIndex As Integer) As Long
        ' Reads the Document column, which is the alias of payments.Acct, at the given view
        ' position. Any failure, such as an index out of range, is reported and returns 0.
        Try
            Return CLng(m_Dataview.Item(rowIndex)("Document"))
        Catch ex As Exception
            ErrorReport.ShowError(ex, "PaymentsForm.GetAcct", "")
            Return 0
        End Try
    End Function

#End Region

#Region "Find methods"

    ' Finds by the first document ID, that matches the argument search string and makes it the current document. Applies only to "Document", "Invoice" ang "Company" sortings. Not case-sensitive.

    Private Sub Find(ByVal Field As String, ByVal searchString As String)
        ' Searches a separate view with the same sort and filter, so the visible view's filter
        ' stays unchanged during the search.
        Dim localDataView As New DataView(m_Dataview.Table)
        localDataView.Sort = m_Dataview.Sort
        localDataView.RowFilter = m_Dataview.RowFilter
        ' A leading "[*]" is replaced by the LIKE wildcard "%". For example, "[*]abc" becomes
        ' "%abc", and with the trailing "%" it matches any value that contains abc.
        Dim oldFilter As String = QualifyRowFilter(searchString)
        If oldFilter.StartsWith("[*]") Then
            oldFilter = "%" & oldFilter.Substring(3)
        End If
        Dim filter As String
        ' Any existing row filter is kept and combined with the new condition using AND.
        If localDataView.RowFilter.Trim() = String.Empty Then filter = String.Empty Else filter = localDataView.RowFilter & " AND "
        ' Document is compared numerically with the raw search string. InvoiceNo matches anywhere
        ' in the value through "%...%". Every other field matches as a prefix.
        Select Case Field
            Case "Document"
                filter += Field & " = " & searchString
            Case "InvoiceNo"
                filter += Field & " LIKE '%" & oldFilter & "%'"
            Case Else
                filter += Field & " LIKE '" & oldFilter & "%'"
        End Select
        localDataView.RowFilter = filter
        If localDataView.Count > 0 Then
            ' SearchArray always stores the columns in this order: Document, OperType, InvoiceNo,
            ' ExternalInvoiceNo, Company, ObjectName, Remaining. GetSearchArray depends on that
            ' order.
            SearchArray(0) = localDataView(0)("Document")
            SearchArray(1) = localDataView(0)("OperType")
            SearchArray(2) = localDataView(0)("InvoiceNo")
            SearchArray(3) = localDataView(0)("ExternalInvoiceNo")
            SearchArray(4) = localDataView(0)("Company")
            SearchArray(5) = localDataView(0)("ObjectName")
            SearchArray(6) = localDataView(0)("Remaining")
            ' DataView.Find needs values for every sort column, in sort order, which is why all
            ' seven values are copied.
            Dim position As Integer = m_Dataview.Find(GetSearchArray())
            ' Find returns -1 when no row matches. The lower bound then leaves the current
            ' position unchanged.
            If position <= localDataView.Table.Rows.Count And position >= 0 Then
                Cm.Position = position
            End If
        End If
    End Sub
    ' Finds by the first document ID, that matches the argument search string and makes it the current document. Applies only to "Partner" sorting. Not case-sensitive.

    Private Function FindByCardNo(ByVal searchString As String) As Boolean
        ' Matches CardNo exactly, with no wildcard conversion. Returns True only when the row was
        ' found in the visible view and made current, and callers use that result to decide
        ' whether to fall back.
        Dim localDataView As New DataView(m_Dataview.Table)
        localDataView.Sort = m_Dataview.Sort
        localDataView.RowFilter = m_Dataview.RowFilter
        Dim oldFilter As String = QualifyRowFilter(searchString)
        If localDataView.RowFilter.Trim() = String.Empty Then localDataView.RowFilter = "CardNo = '" & oldFilter & "'" Else localDataView.RowFilter &= " AND CardNo = '" & oldFilter & "'"
        If localDataView.Count > 0 Then
            SearchArray(0) = localDataView(0)("Document")
            SearchArray(1) = localDataView(0)("OperType")
            SearchArray(2) = localDataView(0)("InvoiceNo")
            SearchArray(3) = localDataView(0)("ExternalInvoiceNo")
            SearchArray(4) = localDataView(0)("Company")
            SearchArray(5) = localDataView(0)("ObjectName")
            SearchArray(6) = localDataView(0)("Remaining")
            Dim position As Integer = m_Dataview.Find(GetSearchArray())
            If position <= localDataView.Table.Rows.Count And position >= 0 Then
                Cm.Position = position
                Return True
            End If
        End If
        Return False
    End Function

    ' Finds by the first value, that matches the argument search string. Checks for searches in both currently sorted column and Document ID. Not case-sensitive.

    Private Sub Find(ByVal searchString As String)
        ' For a numeric search while sorted by Document or InvoiceNo, a checked chbFilter narrows
        ' the visible view itself. Otherwise the view's filter is reset to the status clause and
        ' the search moves to the matching row.
        If MI_IsNumber(searchString) Then  ' Quickly accept all-numeric search strings as Document IDs
            If strSortColumn = "Document" OrElse strSortColumn = "InvoiceNo" Then  ' For these column sortings, first try to find by CardNo, then by current sorting
                If chbFilter.Checked Then
                    If strSortColumn = "InvoiceNo" Then
                        ' For example, "123" gives "InvoiceNo LIKE '123%'" here, or "Document =
                        ' 123" on the next branch, before GetFilter adds any status clause.
                        m_Dataview.RowFilter = GetFilter("InvoiceNo LIKE '" & searchString & "%'")
                    Else
                        m_Dataview.RowFilter = GetFilter(strSortColumn & " = " & searchString)
                    End If
                    Exit Sub
                Else
                    m_Dataview.RowFilter = GetFilter(String.Empty)
                    foundPartnerByCard = FindByCardNo(searchString)
                    If Not foundPartnerByCard Then
                        Find(strSortColumn, searchString)
                    End If
                    Exit Sub
                End If
            End If
        End If


        ' In any other case, check by CardNo and then try to find by company name.


        strSortColumn = "Company"
        ' The sort is applied again before searching, because the key order that GetSearchArray
        ' builds follows strSortColumn.
        m_Dataview.Sort = GetSortString()
        rdbByCompany.Checked = True
        Dim oldFilter As String = QualifyRowFilter(searchString)
        If oldFilter.StartsWith("[*]") Then
            oldFilter = "%" & oldFilter.Substring(3)
        End If
        ' As in the numeric branch, filtering hides the rows that do not match, while the other
        ' path only moves the current row.
        If chbFilter.Checked Then
            m_Dataview.RowFilter = GetFilter("Company LIKE '" & oldFilter & "%'")
        Else
            m_Dataview.RowFilter = GetFilter(String.Empty)
            foundPartnerByCard = FindByCardNo(searchString)
            If Not foundPartnerByCard Then
                Find("Company", searchString)
            End If
        End If
    End Sub
    ' Finds by the first value in the given field, that matches the argument value. To be used in searches by long ints. Not case-sensitive.

    Private Sub Find(ByVal Field As String, ByVal Value As Long)
        ' Unlike the string overloads, this one does not copy the visible row filter. A match that
        ' is hidden in m_Dataview then gives -1 from Find and leaves the position unchanged.
        Dim localDataView As New DataView(m_Dataview.Table)
        localDataView.Sort = m_Dataview.Sort
        ' Fields other than Document use LIKE without wildcards, so the number must match the
        ' whole text. For example, Field "InvoiceNo" with Value 42 becomes "InvoiceNo LIKE '42'".
        If Field = "Document" Then
            localDataView.RowFilter = Field & " = " & Value
        Else
            localDataView.RowFilter = Field & " LIKE '" & Value & "'"
        End If
        If localDataView.Count > 0 Then
            SearchArray(0) = localDataView(0)("Document")
            SearchArray(1) = localDataView(0)("OperType")
            SearchArray(2) = localDataView(0)("InvoiceNo")
            SearchArray(3) = localDataView(0)("ExternalInvoiceNo")
            SearchArray(4) = localDataView(0)("Company")
            SearchArray(5) = localDataView(0)("ObjectName")
            SearchArray(6) = localDataView(0)("Remaining")
            Dim position As Integer = m_Dataview.Find(GetSearchArray())
            If position <= localDataView.Table.Rows.Count And position >= 0 Then
                Cm.Position = position
            End If
        End If
    End Sub

    ' Finds by the first document ID and operation type, that matches the argument values and makes it the current document. Applies only to "Document" and "OperType" sortings.

    Private Sub Find(ByVal Value As Long, ByVal Oper As CommonModule.TOperType)
        Dim SearchPosition As Integer
        Dim localDataView As New DataView(m_Dataview.Table)
        localDataView.Sort = m_Dataview.Sort
        ' Filters on OperationType, the numeric payments.OperType, because the OperType column
        ' holds the localized name.
        localDataView.RowFilter = "Document = " & Value & " AND OperationType = " & CType(Oper, Int32)
        If localDataView.Count > 0 Then
            SearchArray(0) = localDataView(0)("Document")
            SearchArray(1) = localDataView(0)("OperType")
            SearchArray(2) = localDataView(0)("InvoiceNo")
            SearchArray(3) = localDataView(0)("ExternalInvoiceNo")
            SearchArray(4) = localDataView(0)("Company")
            SearchArray(5) = localDataView(0)("ObjectName")
            SearchArray(6) = localDataView(0)("Remaining")
            Try
                ' If Find throws, SearchPosition keeps its initial 0, so the guard below passes
                ' and the first row becomes current.
                SearchPosition = m_Dataview.Find(GetSearchArray())
            Catch ex As Exception

            End Try
            If SearchPosition <= localDataView.Table.Rows.Count And SearchPosition >= 0 Then
                Cm.Position = SearchPosition
            End If
        End If
    End Sub
#End Region

#Region "GetSearchArray"
    ''' <summary>
    ''' Orders the SearchArray values as DataView.Find expects them, with the primary sort column
    ''' first and the rest in the same order GetSortString uses. For example, Company gives Company,
    ''' Document, OperType, InvoiceNo, ExternalInvoiceNo, ObjectName, Remaining. Both methods must
    ''' be changed together.
    ''' </summary>
    Private Function GetSearchArray() As Object()
        Select Case strSortColumn
            Case "Document"
                Return {SearchArray(0), SearchArray(1), SearchArray(2), SearchArray(3), SearchArray(4), SearchArray(5), SearchArray(6)}
            Case "OperType"
                Return {SearchArray(1), SearchArray(0), SearchArray(2), SearchArray(3), SearchArray(4), SearchArray(5), SearchArray(6)}
            Case "InvoiceNo"
                Return {SearchArray(2), SearchArray(0), SearchArray(1), SearchArray(3), SearchArray(4), SearchArray(5), SearchArray(6)}
            Case "ExternalInvoiceNo"
                Return {SearchArray(3), SearchArray(0), SearchArray(1), SearchArray(2), SearchArray(4), SearchArray(5), SearchArray(6)}
            Case "Company"
                Return {SearchArray(4), SearchArray(0), SearchArray(1), SearchArray(2), SearchArray(3), SearchArray(5), SearchArray(6)}
            Case "ObjectName"
                Return {SearchArray(5), SearchArray(0), SearchArray(1), SearchArray(2), SearchArray(3), SearchArray(4), SearchArray(6)}
            Case "Remaining"
                Return {SearchArray(6), SearchArray(0), SearchArray(1), SearchArray(2), SearchArray(3), SearchArray(4), SearchArray(5)}
            Case Else
                Return {SearchArray(0), SearchArray(1), SearchArray(2), SearchArray(3), SearchArray(4), SearchArray(5), SearchArray(6)}
        End Select
    End Function
#End Region

#Region "ObjectRestriction"

    ''' <summary>
    ''' Returns None when no object ID is configured (0), Forbidden on MS Access, and Hide on other
    ''' databases. Hide filters in the query, while Forbidden blocks documents one at a time.
    ''' </summary>
    Private Function ObjectRestriction() As ObjectRestrict
        If config.GetObjectID(dbApplication, True) = 0 Then
            Return ObjectRestrict.None
        End If

        If dbApplication.DatabaseType = Database.DatabaseTypes.MSAccess Then
            Return ObjectRestrict.Forbidden
        Else
            Return ObjectRestrict.Hide
        End If
    End Function

    ''' <summary>
    ''' Returns True only under Forbidden and only when the document's ObjectID in operations
    ''' differs from the configured one. In that case it can warn with the configured object's name.
    ''' </summary>
    Private Function CheckObjectRestriction(currentAcct As Long, currentOpertype As TOperType, Optional showWarningMessage As Boolean = True) As Boolean
        If ObjectRestriction() <> ObjectRestrict.Forbidden Then Return False

        Dim temp = config.GetObjectID(dbApplication, True)
        ' The Acct and OperType values are passed as "?" parameters. TOP 1 takes a single ObjectID
        ' when a document has several operation rows.
        Dim objectID As Integer = CInt(dbReplication.ExecuteScalar("SELECT TOP 1 ObjectID FROM operations WHERE Acct = ? AND OperType = ?", currentAcct, CInt(currentOpertype)))
        If objectID <> temp Then
            Dim objectName As String = CStr(dbReplication.ExecuteScalar("SELECT Name FROM objects WHERE ID = " & CStr(temp)))
            If (showWarningMessage) Then
                MIMessageBox.Show(GetResStringWithParams(Dictionary.GetResource("strObjectRestrict"), objectName), Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
            End If
            Return True
        End If
        Return False
    End Function

#End Region


    ''' <summary>
    ''' Creates an Excel due notice for the selected partner from the template and data
    ''' </summary>
    Private Sub ShowDueNotice()
        'Convert Dataset to Excel format
        Dim partnerID As Integer
        Dim excelFileName As String = String.Empty
        Dim dueNoticeTempFile As String = String.Empty

        ' Exits when the grid shows no rows, because a current row is needed to get the partner.
        If dgView.Rows.GetRowCount(DataGridViewElementStates.Visible) <= 0 Then Exit Sub
        Busy(True)
        excelFileName = GetExcelFileName()

        If excelFileName.Trim() = String.Empty Then Exit Sub

        ' The template is looked up in the Templates folder under the application path. The user
        ' sees a message when the template is missing.
        dueNoticeTempFile = Path.Combine(config.ApplicationPath, "Templates", "Due_notice.dat")
        If Not File.Exists(dueNoticeTempFile) Then
            MIMessageBox.Show(Dictionary.GetResource("strExportErrorFile"), Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Information)
            Exit Sub
        End If

        'Copy the template to the new Excel file
        Try
            ' Overwrite is True, so an existing file with the chosen name is replaced by the
            ' template before the export fills it.
            File.Copy(dueNoticeTempFile, excelFileName, True)
            ' Indexing the bound DataView with the grid row index works because the grid is bound
            ' directly to that view.
            partnerID = CInt(CType(dgView.DataSource, DataView)(dgView.CurrentRow.Index)("PartnerID"))

            If Trim(excelFileName) <> "" Then
                ExportToExcel(excelFileName, GenerateExcelDataset(partnerID))
            End If

        Catch ex As IOException
            ' An IOException, for example when the target file is open elsewhere, shows the file
            ' name to the user and clears the busy state.
            MIMessageBox.Show(GetResStringWithParams(Dictionary.GetResource("strFileOpenError"),
                                                     excelFileName), Dictionary.GetResource("strWarning"),
                              MIMessageBox.MIMessageBoxButtons.OK,
                              MIMessageBox.MIMessageBoxIcon.Information)
            Busy(False)
            Exit Sub
        End Try
        Busy(False)

    End Sub

#Region "Sorting"

    'Change the sort direction when the same column is chosen again

    Private Sub ChangeSorting(ByVal oldCol As String, ByVal newCol As String, ByVal Sender As Object)
        ' Acts only when the same column is chosen again, and switches sortingOrder between "" and
        ' " DESC" while keeping chbOrderDesc in step. For example, with "" the order becomes "
        ' DESC". The radio handler then runs again unless Sender.ToString() is empty.
        If oldCol = newCol Then
            Select Case sortingOrder
                Case " DESC"
                    sortingOrder = String.Empty
                    chbOrderDesc.Checked = False
                Case ""
                    sortingOrder = " DESC"
                    chbOrderDesc.Checked = True
            End Select
            If Sender.ToString <> "" Then
                rdButtons_CheckedChanged(Sender, New System.EventArgs())
            End If
        End If
    End Sub

    'Get the string that will be used for sorting. The string begins with the current sortColumn

    Private Function GetSortString() As String
        ' The comparison is case-insensitive, and unknown names fall back to Document. For
        ' example, "company" with " DESC" gives "Company DESC, Document, OperType, InvoiceNo,
        ' ExternalInvoiceNo, ObjectName, Remaining". Only the primary column takes the direction,
        ' and the other six break ties in ascending order.
        Dim SortString As String = String.Empty
        Select Case strSortColumn.ToUpperInvariant
            Case "Document".ToUpperInvariant
                SortString = "Document" & sortingOrder & ", OperType, InvoiceNo, ExternalInvoiceNo, Company, ObjectName, Remaining"
            Case "InvoiceNo".ToUpperInvariant
                SortString = "InvoiceNo" & sortingOrder & ", Document, OperType, ExternalInvoiceNo, Company, ObjectName, Remaining"
            Case "ExternalInvoiceNo".ToUpperInvariant
                SortString = "ExternalInvoiceNo" & sortingOrder & ", Document, OperType, InvoiceNo, Company, ObjectName, Remaining"
            Case "OperType".ToUpperInvariant
                SortString = "OperType" & sortingOrder & ", Document, InvoiceNo, ExternalInvoiceNo, Company, ObjectName, Remaining"
            Case "Company".ToUpperInvariant
                SortString = "Company" & sortingOrder & ", Document, OperType, InvoiceNo, ExternalInvoiceNo, ObjectName, Remaining"
            Case "ObjectName".ToUpperInvariant
                SortString = "ObjectName" & sortingOrder & ", Document, OperType, InvoiceNo, ExternalInvoiceNo, Company, Remaining"
            Case "Remaining".ToUpperInvariant
                SortString = "Remaining" & sortingOrder & ", Document, OperType, InvoiceNo, ExternalInvoiceNo, Company, ObjectName"
            Case Else
                SortString = "Document" & sortingOrder & ", OperType, InvoiceNo, ExternalInvoiceNo, Company, ObjectName, Remaining"
        End Select

        Return SortString
    End Function

    'Takes the filter and adds the payment status (with remaining amount or paid) to it, and return it

    Private Function GetFilter(ByVal value As String) As String
        ' Index 1 keeps documents whose balance is at least 0.01 in either direction, and index 2
        ' keeps balances strictly between -0.01 and 0.01. For example, 0.004 counts as paid and
        ' 0.01 counts as remaining.
        Dim currentFilter As String = String.Empty
        Dim loadStatusFilter As String = " "

        Select Case cbPaymentStatus.SelectedIndex
            Case 1 'Payment(s) with remaining amount
                loadStatusFilter = "(Remaining <= -0.01 OR Remaining >= 0.01)"
            Case 2 'Paid payments
                loadStatusFilter = "(Remaining > -0.01 AND Remaining < 0.01)"
        End Select

        currentFilter = value
        ' Removes any status clause and every "AND" from the incoming filter before the current
        ' status clause is added, so clauses are not repeated.
        currentFilter = currentFilter.Replace("(Remaining > -0.01 AND Remaining < 0.01)", "")
        currentFilter = currentFilter.Replace("(Remaining <= -0.01 OR Remaining >= 0.01)", "")
        currentFilter = currentFilter.Replace("AND", "")
        currentFilter = currentFilter.Trim()

        ' With chbFilter checked, the search filter and status are combined. For example, "Company
        ' LIKE 'Ab%'" with index 1 becomes "Company LIKE 'Ab%' AND (Remaining <= -0.01 OR
        ' Remaining >= 0.01)". With it unchecked, a status choice replaces the search filter
        ' entirely, and index 0 returns the cleaned value.
        If chbFilter.Checked = True Then
            If cbPaymentStatus.SelectedIndex <> 0 Then
                If Not currentFilter = String.Empty Then
                    currentFilter &= " AND " & loadStatusFilter
                Else
                    currentFilter = loadStatusFilter
                End If
            End If
        Else
            If cbPaymentStatus.SelectedIndex <> 0 Then
                currentFilter = loadStatusFilter
            End If
        End If

        Return currentFilter
    End Function

#End Region

End Class
End Namespace
