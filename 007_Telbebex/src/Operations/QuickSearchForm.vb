' Looks up a document by number, scanned barcode or receipt description, shows its operation type,
' date and total, and lets the user edit, print or transform it. CheckData does every search.
' GetOperTypeFilter builds the SQL type condition and also stores the chosen type in m_OperType,
' which the display and the button event then read. When a match fits several types,
' ShowInfoMessage narrows the combo to those types, and picking one raises SelectedIndexChanged,
' which runs the search again. RefreshComboBoxOperType restores the full list from
' cbItemsCollections before a new search starts.
Imports Telbebex.Controls
Imports Telbebex.Common.CommonModule
Imports Telbebex.Setup
Imports Telbebex.Common
Imports Telbebex.Data

Namespace Operations
''' <summary>
''' Places to search for doc:
''' 1) mdiShell.mnuOpenDocQuickSearch;
''' </summary>
Public Partial Class QuickSearchForm : Inherits MIForm

#Region "Fields"

    ''' <summary>
    ''' The button handler fills these arguments from the current search: the clicked button's
    ''' control name, m_OperType as an integer, m_docNumber, and the form itself.
    ''' </summary>
    Public Delegate Sub ButtonClickDelegate(ByVal buttonName As String, ByVal operTypeIndex As Integer, _
                         ByVal docNumber As Integer, ByRef curForm As MIForm)

    ''' <summary>
    ''' Raised only from ButtonClick, so a subscriber receives whatever the last successful
    ''' CheckData left in m_OperType and m_docNumber.
    ''' </summary>
    Public Event ButtonClickEvent As ButtonClickDelegate

    ''' <summary>
    ''' Default operation type.
    ''' In Operation form.
    ''' </summary>
    Private m_OperType As TOperType

    ''' <summary>
    ''' Default doc's number.
    ''' </summary>
    Private m_docNumber As Integer

    ''' <summary>
    ''' Every query in CheckData runs through this database; the configuration supplies the country
    ''' group for the combo list and the price format for the sum.
    ''' </summary>
    Private dbApplication As Database
    Private m_config As Configuration

    ''' <summary>
    ''' Barcode of document
    ''' </summary>
    Private barcode As String

    ''' <summary>
    ''' Master copy of every combo entry, with the "all types" entry at index 0. The combo itself
    ''' may hold only a filtered subset after ShowInfoMessage, and RefreshComboBoxOperType copies
    ''' this list back.
    ''' </summary>
    Private cbItemsCollections As List(Of ComboItem)

    ''' <summary>
    ''' if doc was found you need clear tbSearch in PreviewKeyDown and OnClick events.
    ''' </summary>
    Private isFound As Boolean

#End Region

#Region "Constructors"

    ''' <summary>
    ''' Constructor. 
    ''' </summary>
    Public Sub New(ByVal dbApp As Database, ByVal currentConfig As Configuration)

        InitializeComponent()

        Me.dbApplication = dbApp
        Me.m_config = currentConfig

        Me.cbItemsCollections = New List(Of ComboItem)
        Me.isFound = False

    End Sub

#End Region

#Region "Procedures/Functions"

    ''' <summary>
    ''' Get operation type.
    ''' </summary>
    Public ReadOnly Property OperType() As TOperType
        Get
            ' Not set directly; GetOperTypeFilter writes it as a side effect, so it always holds
            ' the type chosen by the most recent filter call.
            Return Me.m_OperType
        End Get
    End Property

    ''' <summary>
    ''' Get default doc's number.
    ''' </summary>
    Public ReadOnly Property DocNumber() As Integer
        Get
            Return Me.m_docNumber
        End Get
    End Property

    ''' <summary>
    ''' Form and controls state serialization
    ''' </summary>
    Private Sub SerializationSave()
        'forms
        'combos
        Serialization.Save("QuickSearch.dat", Me, Me.cmbOperType)
    End Sub

    ''' <summary>
    ''' Form and controls state deserialization
    ''' </summary>
    Private Sub SerializationRestore()
        'forms
        'combos
        Serialization.Restore("QuickSearch.dat", Me, Me.cmbOperType)
    End Sub

    ''' <summary>
    ''' Maps an operation type to its localized display name. Load uses the result as combo text,
    ''' and CheckData uses it for the selected-operation label.
    ''' </summary>
    Private Function GetOperTypeName(ByVal operType As Common.CommonModule.TOperType) As String

        Dim operTypeName As String = String.Empty

        Select Case operType

            Case Common.CommonModule.TOperType.Delivery
                operTypeName = Resources.Dictionary.GetResource("strDeliveryOp")

            Case Common.CommonModule.TOperType.Sale
                operTypeName = Resources.Dictionary.GetResource("strSaleOp")

            Case Common.CommonModule.TOperType.ConsignationAccounting
                operTypeName = Resources.Dictionary.GetResource("strHelpConsigAcct")

            Case Common.CommonModule.TOperType.ReceiveConsignationAccounting
                operTypeName = Resources.Dictionary.GetResource("mnuOperReceiveConsignationAccounting.Text")

            Case Common.CommonModule.TOperType.Request
                operTypeName = Resources.Dictionary.GetResource("strRequest")

            Case Common.CommonModule.TOperType.Offer
                operTypeName = Resources.Dictionary.GetResource("strOffer")

            Case Common.CommonModule.TOperType.ProformaInvoice
                operTypeName = Resources.Dictionary.GetResource("strProformInvoice")

            Case Common.CommonModule.TOperType.Order
                operTypeName = Resources.Dictionary.GetResource("strOrderOp")

            Case Common.CommonModule.TOperType.WarrantyCard
                operTypeName = Resources.Dictionary.GetResource("strWarrantyCard")

            Case Common.CommonModule.TOperType.ConsignationGiving
                operTypeName = Resources.Dictionary.GetResource("strConsigGivingTooltip")

            Case Common.CommonModule.TOperType.ReceiveConsignationGiving
                operTypeName = Resources.Dictionary.GetResource("mnuOperReceiveConsignationGive.Text")

            Case Common.CommonModule.TOperType.Transfer
                operTypeName = Resources.Dictionary.GetResource("strTransferOp")

            Case Common.CommonModule.TOperType.Waste
                operTypeName = Resources.Dictionary.GetResource("strWasteOp")

            Case Common.CommonModule.TOperType.WriteOut
                operTypeName = Resources.Dictionary.GetResource("strWriteOutToolbar")

            Case Common.CommonModule.TOperType.DebitNote
                operTypeName = Resources.Dictionary.GetResource("strDebitNote")

            Case Common.CommonModule.TOperType.CreditNote
                operTypeName = Resources.Dictionary.GetResource("strCreditNote")

            Case Common.CommonModule.TOperType.Refund
                operTypeName = Resources.Dictionary.GetResource("strRefund")

            Case Common.CommonModule.TOperType.Production
                operTypeName = Resources.Dictionary.GetResource("strProductionToolbar")

            Case Common.CommonModule.TOperType.ComplexProduction
                operTypeName = Resources.Dictionary.GetResource("strComplexProductionTooltip")

            Case Common.CommonModule.TOperType.Revision
                operTypeName = Resources.Dictionary.GetResource("strRevisionOp")

        End Select

        ' Types not listed above give an empty string, and Load then leaves them out of the combo.
        Return operTypeName

    End Function

    ''' <summary>
    ''' Check input data and set out TextBoxes values.
    ''' </summary>
    Private Function CheckData(ByVal searchStr As String) As Boolean

        ' An empty search does nothing, and True keeps the form open, since callers close the form
        ' only on False.
        If String.IsNullOrEmpty(searchStr) Then
            Return True
        End If

        ' No selection, for example while the item list is being cleared and refilled, means there
        ' is no type context yet, so the search is skipped.
        If cmbOperType.SelectedItem Is Nothing Then
            Return True
        End If

        Try
            Dim result As DataSet
            Dim priceName As String
            Dim operTypeClause As String

            'barcode part
            If searchStr.Length = 12 AndAlso IsNumeric(searchStr.Substring(0, 2)) AndAlso IsNumeric(searchStr.Substring(2)) Then

                ' A 12-digit input is read as a 2-digit type prefix plus a 10-digit number. For
                ' "041234567890", the number is 1234567890 and "04" becomes 4 for the type filter.
                ' Ten digits above Integer.MaxValue, such as "059999999999", throw an overflow
                ' that the general Catch handles.
                Me.m_docNumber = CType(searchStr.Substring(2), Integer)

                ' The prefix is passed as a string; GetOperTypeFilter converts it with CInt and
                ' tests it against TOperType.
                operTypeClause = GetOperTypeFilter(searchStr.Substring(0, 2))

                'search numbers
            ElseIf searchStr.Length <= 10 AndAlso IsNumeric(searchStr) Then

                ' Up to 10 digits is treated as a plain document number, taken from the textbox.
                Me.m_docNumber = CInt(tbNumber.Text)

                ' The first combo item is the "all types" entry only while the combo holds the
                ' full list. If another item is first, ShowInfoMessage has narrowed the combo, so
                ' the user's selected type decides the filter.
                If Not CType(cmbOperType.Items.Item(0), ComboItem).Name.Equals(Resources.Dictionary.GetResource("mnuAutoFillQuantities.Text")) Then 'if no applyed filter
                    operTypeClause = GetOperTypeFilter(CType(cmbOperType.SelectedItem, ComboItem).Value)
                Else
                    ' With the full list, the selection is not consulted; instead the distinct
                    ' types that use this account number are read.
                    result = dbApplication.ExecuteDataset(String.Format("SELECT OperType FROM Operations
                                                                        WHERE Acct = {0}
                                                                        GROUP BY OperType, Acct", Me.m_docNumber))

                    ' Exactly one type owning the number settles the filter. Zero or several types
                    ' fall to -1, so GetOperTypeFilter takes its non-member branch and the later
                    ' query matches every type.
                    If result.Tables.Count > 0 AndAlso result.Tables(0).Rows.Count = 1 Then
                        operTypeClause = GetOperTypeFilter(result.Tables(0).Rows(0)("OperType"))
                    Else
                        operTypeClause = GetOperTypeFilter(-1)
                    End If
                End If

                'search by description
            Else
                ' isUNP is True here, so the "all types" entry (-1) restricts the receipt search
                ' to Sale instead of leaving it unfiltered.
                operTypeClause = GetOperTypeFilter(CType(cmbOperType.SelectedItem, ComboItem).Value, True)

                ' Single quotes are doubled so the text stays one SQL literal. No % is added, so
                ' the description must match whole unless the user types wildcards.
                result = dbApplication.ExecuteDataset( _
                    String.Format("SELECT OperType, Acct FROM ECRReceipts WHERE Description LIKE '{0}' AND {1} GROUP BY OperType, Acct", _
                                  searchStr.Replace("'", "''"), operTypeClause))

                If result IsNot Nothing AndAlso result.Tables.Count > 0 AndAlso result.Tables(0).Rows.Count > 0 Then
                    'if several doc then ShowMessage and show combolist
                    If result.Tables(0).Rows.Count > 1 Then
                        ' Rows are grouped by type and account, so two receipts of one type with
                        ' different numbers give a one-entry combo.
                        Dim list As List(Of Integer) = GetOperTypeList(result.Tables(0), "OperType")
                        ShowInfoMessage(list)
                        Return True
                    Else
                        ' A single receipt gives both the document number and, through the filter
                        ' call, m_OperType.
                        Me.m_docNumber = CType(result.Tables(0).Rows(0)("Acct"), Integer)
                        operTypeClause = GetOperTypeFilter(result.Tables(0).Rows(0)("OperType"))
                    End If
                Else
                    MIMessageBox.Show(Resources.Dictionary.GetResource("strNoResult"), Resources.Dictionary.GetResource("strWarning"), _
                                MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                    TurnOffControls()
                    Return True
                End If
            End If

            ' The listed types are valued with PriceIn; every other type, including a zero
            ' m_OperType, uses PriceOut.
            Select Case m_OperType
                Case Common.CommonModule.TOperType.Delivery, _
                     Common.CommonModule.TOperType.Waste, _
                     Common.CommonModule.TOperType.Revision, _
                     Common.CommonModule.TOperType.Production, _
                     Common.CommonModule.TOperType.Transfer, _
                     Common.CommonModule.TOperType.WriteOut, _
                     Common.CommonModule.TOperType.Request, _
                     Common.CommonModule.TOperType.ComplexProduction

                    priceName = "PriceIn"

                Case Else
                    priceName = "PriceOut"
            End Select

            ' Sums Qtty times the chosen price column per type, account and date, so one document
            ' normally yields one row.
            result = dbApplication.ExecuteDataset( _
                String.Format("SELECT OperType, Acct, Date, SUM(Qtty * {0}) AS [Sum] FROM Operations WHERE {1} AND Acct = {2} GROUP BY OperType, Acct, Date", _
                              priceName, operTypeClause, m_docNumber))

            If result IsNot Nothing AndAlso result.Tables.Count > 0 AndAlso result.Tables(0).Rows.Count > 0 Then

                ' Several rows mean the same number exists under several types or on several
                ' dates. When the types differ, the combo is narrowed to those types so the user
                ' can pick one.
                If result.Tables(0).Rows.Count > 1 Then
                    Dim list As List(Of Integer) = GetOperTypeList(result.Tables(0), "OperType")
                    ' Each type is compared with the first. Rows of a single type on several dates
                    ' fall through, and the first row's date and sum are shown.
                    If list.Exists(Function(t) t <> list(0)) Then
                        ShowInfoMessage(list)
                        Return True
                    End If
                End If

                ' Revision, ComplexProduction and Production can be printed or transformed but not
                ' edited from here.
                btnEdit.Enabled = m_OperType <> Common.CommonModule.TOperType.Revision AndAlso _
                                m_OperType <> Common.CommonModule.TOperType.ComplexProduction AndAlso _
                                m_OperType <> Common.CommonModule.TOperType.Production

                btnPrint.Enabled = True
                btnTransform.Enabled = True
                ' Writing the number back makes barcode and description searches show the number
                ' they found; the text is not empty, so TextChanged does not reset the form.
                tbNumber.Text = m_docNumber.ToString()
                lblSelectedOper.Text = GetOperTypeName(Me.m_OperType)
                lblSelectedOper.Visible = True
                lblDate.Text = String.Format("{0}: {1}", Resources.Dictionary.GetResource("lblDate.Text"), _
                                CType(result.Tables(0).Rows(0)("Date"), Date).ToString("dd.MM.yyyy"))
                lblDate.Visible = True
                ' The number of decimals is PriceFormat minus one. For example, PriceFormat 3
                ' shows the sum with 2 decimals.
                lblSum.Text = String.Format("{0}: {1}", Resources.Dictionary.GetResource("lblSum.Text"), _
                                FormatNumber(result.Tables(0).Rows(0)("Sum"), CInt(m_config.PriceFormat) - 1))
                lblSum.Visible = True

                ' Tells tbNumber_PreviewKeyDown to clear the old number on the next key.
                isFound = True

            Else
                MIMessageBox.Show(Resources.Dictionary.GetResource("strNoResult"), Resources.Dictionary.GetResource("strWarning"), _
                            MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                TurnOffControls()
            End If

        Catch dbEx As DatabaseConnectionException
            WriteError(dbEx, "mdiShell.mnuOpenDocQuickSearch")
            MIMessageBox.Show(Resources.Dictionary.GetResource("strNoConnection"), Resources.Dictionary.GetResource("strWarning"), _
                            MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Error)
            ' Only these three database failures return False, and every caller then closes the
            ' form.
            Return False
        Catch dbEx As DatabaseNoSpaceException
            WriteError(dbEx, "mdiShell.mnuOpenDocQuickSearch")
            MIMessageBox.Show(Resources.Dictionary.GetResource("strDatabaseSpaceIsFull"), Resources.Dictionary.GetResource("strWarning"), _
                            MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Error)
            Return False
        Catch dbEx As DatabaseCorruptedException
            WriteError(dbEx, "mdiShell.mnuOpenDocQuickSearch")
            MIMessageBox.Show(Resources.Dictionary.GetResource("strDatabaseIsCorrupted"), Resources.Dictionary.GetResource("strWarning"), _
                            MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Error)
            Return False
        Catch ex As Exception
            ' Any other error clears the results and is logged, and the form stays open because
            ' execution falls to Return True.
            TurnOffControls()
            WriteError(ex, "QuickSearch.CheckData")
        End Try

        Return True

    End Function

    ''' <summary>
    ''' If isUNP is true and docNumber = -1 then operType for NIF = 2.
    ''' Else if value is not contains in TOperType or docNumber = -1 then operType for search all documents with current docNumber
    ''' </summary>
    Private Function GetOperTypeFilter(ByVal value As Object, Optional ByVal isUNP As Boolean = False) As String

        ' "1 = 1" leaves the WHERE clause valid when no type applies.
        Dim whereStr As String = "1 = 1"

        ' value may be a string prefix, a DataRow value or a ComboItem value; CInt converts each
        ' before the enum check.
        If [Enum].IsDefined(GetType(TOperType), CInt(value)) Then

            Me.m_OperType = CType(CInt(value), TOperType)
            whereStr = String.Format("OperType = {0} ", CInt(Me.m_OperType))
        ElseIf isUNP Then
            ' Description searches with no valid type default to Sale.
            Me.m_OperType = Common.CommonModule.TOperType.Sale
            whereStr = String.Format("OperType = {0} ", CInt(Me.m_OperType))
        Else
            ' With no type filter the stored type is reset to 0, which no branch in
            ' GetOperTypeName handles, so its name comes out empty.
            Me.m_OperType = 0
        End If
        Return whereStr

    End Function

    Private Function GetOperTypeList(ByVal data As DataTable, ByVal colName As String) As List(Of Integer)

        Dim result As New List(Of Integer)

        For Each row As DataRow In data.Rows
            ' Keeps duplicates and row order; callers use it only with Contains, Exists and the
            ' first element.
            result.Add(CInt(row(colName)))
        Next

        Return result

    End Function

    ''' <summary>
    ''' Resets all controls to their initial state.
    ''' </summary>
    Private Sub TurnOffControls()

        ' Clearing the buffer also discards any partly scanned barcode.
        barcode = String.Empty
        tbNumber.Text = String.Empty
        lblSelectedOper.Text = String.Empty
        lblDate.Text = String.Empty
        lblSum.Text = String.Empty
        btnEdit.Enabled = False
        btnPrint.Enabled = False
        btnTransform.Enabled = False
        ' Brings back the full type list if a previous ambiguous result had narrowed it.
        RefreshComboBoxOperType()
    End Sub

    ''' <summary>
    ''' Warns that the match is ambiguous, then rebuilds the combo from the master list keeping only
    ''' entries whose value appears in operTypeList.
    ''' </summary>
    Private Sub ShowInfoMessage(ByRef operTypeList As List(Of Integer))

        MIMessageBox.Show(Resources.Dictionary.GetResource("strErrorCategoryReportEmpty"), Resources.Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Information)

        ' With an empty master list the combo is left untouched.
        If cbItemsCollections.Count > 0 Then
            Me.cmbOperType.Items.Clear()
            For Each item As Object In cbItemsCollections
                If operTypeList.Contains(CType(item, ComboItem).Value) Then
                    Me.cmbOperType.Items.Add(item)
                End If
            Next
        End If

        ' Opening the list prompts a choice; choosing raises SelectedIndexChanged, which reruns
        ' CheckData against the narrowed combo.
        Me.cmbOperType.DroppedDown = True

    End Sub

    Private Sub RefreshComboBoxOperType()

        ' The position is taken from the master list before Items.Clear drops the selection. It is
        ' -1 when nothing is selected or the item is not in the list.
        Dim index As Integer = Me.cbItemsCollections.IndexOf(CType(Me.cmbOperType.SelectedItem, ComboItem))

        ' A count difference is the sign of a narrowed combo; a full combo is left alone so its
        ' selection event does not fire.
        If Me.cmbOperType.Items.Count <> Me.cbItemsCollections.Count Then
            Me.cmbOperType.Items.Clear()
            Me.cmbOperType.Items.AddRange(Me.cbItemsCollections.ToArray())
            Me.cmbOperType.SelectedIndex = CInt(IIf(index < 0, 0, index))
        End If

    End Sub

#End Region

#Region "Events"

    ''' <summary>
    ''' barcode part
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, _
                                               ByVal keyData As System.Windows.Forms.Keys) As Boolean

        ' While tbNumber has focus, keys go to the textbox instead. Elsewhere, digit keys are
        ' collected as a possible barcode scan ended by Enter.
        If Not tbNumber.Focused Then

            If keyData = Keys.Enter Then
                ' The buffer is Nothing until the first digit or the first reset; VB string
                ' concatenation treats Nothing as empty, so appending still works.
                If Me.barcode IsNot Nothing Then
                    If Me.barcode.Length = 12 Then
                        RefreshComboBoxOperType()
                        If Not CheckData(Me.barcode) Then
                            Me.Close()
                            Return True
                        End If
                    End If
                    ' The buffer is cleared after every Enter, so input that was not 12 digits is
                    ' discarded rather than carried into the next scan.
                    Me.barcode = String.Empty
                End If
            Else
                ' Only keys whose converted name IsNumeric accepts are appended; all other keys
                ' are ignored.
                Dim keysConverter As New KeysConverter()
                Dim newNumb As String = keysConverter.ConvertToString(keyData)
                If IsNumeric(newNumb) Then
                    barcode += newNumb
                End If
            End If
        End If

        ' False lets normal key handling continue, so collecting digits never swallows input.
        Return False

    End Function

    Protected Overrides Sub OnShown(ByVal e As System.EventArgs)
        MyBase.OnShown(e)
        ' Focusing the textbox first means manual entry goes through PreviewKeyDown, not the
        ' barcode buffer.
        Me.tbNumber.Focus()
    End Sub

    ''' <summary>
    ''' Initialization of Form on load.
    ''' </summary>
    Private Sub QuickSearch_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                                Handles MyBase.Load

        Try
            btnEdit.Enabled = False
            btnPrint.Enabled = False
            btnTransform.Enabled = False
            lblDate.Visible = False
            lblSum.Visible = False
            lblSelectedOper.Visible = False

            ' Entry 0 is the "all types" item with Value -1; CheckData detects the full list by
            ' this entry's name.
            cmbOperType.Items.Clear()

            Dim item As New ComboItem
            item.Value = -1
            item.Name = Resources.Dictionary.GetResource("mnuAutoFillQuantities.Text")

            cmbOperType.Items.Add(item)
            Me.cbItemsCollections.Add(item)

            Dim operTypes() As TOperType

            'init combo's items.
            If CountryGroup(m_config.Country, TCountryGroups.CIS) Then
                ' The CIS list has no Sale, debit/credit notes, proforma invoice, or non-receive
                ' consignation types.
                operTypes = New TOperType() { _
                    TOperType.Delivery, _
                    TOperType.Production, _
                    TOperType.ComplexProduction, _
                    TOperType.Transfer, _
                    TOperType.Waste, _
                    TOperType.WriteOut, TOperType.Refund, _
                    TOperType.ReceiveConsignationGiving, _
                    TOperType.ReceiveConsignationAccounting, _
                    TOperType.Order, _
                    TOperType.Offer, TOperType.Request, _
                    TOperType.Revision}
            Else
                operTypes = New TOperType() { _
                    TOperType.Sale, _
                    TOperType.Delivery, _
                    TOperType.Production, _
                    TOperType.ComplexProduction, _
                    TOperType.Transfer, _
                    TOperType.Waste, _
                    TOperType.WriteOut, _
                    TOperType.Refund, _
                    TOperType.DebitNote, TOperType.CreditNote, _
                    TOperType.ConsignationGiving, TOperType.ConsignationAccounting, _
                    TOperType.ReceiveConsignationGiving, _
                    TOperType.ReceiveConsignationAccounting, _
                    TOperType.Order, _
                    TOperType.Offer, TOperType.ProformaInvoice, TOperType.Request, _
                    TOperType.Revision}
            End If

            For Each operationType As TOperType In operTypes
                item = New ComboItem()

                item.Value = CInt(operationType)
                item.Name = GetOperTypeName(operationType)
                ' Types that GetOperTypeName cannot name are left out of both the combo and the
                ' master list.
                If Not String.IsNullOrEmpty(item.Name) Then
                    cmbOperType.Items.Add(item)
                    Me.cbItemsCollections.Add(item)
                End If
            Next

            ' Runs after the combo is filled; the selection is then set to the first entry.
            SerializationRestore()

            Me.cmbOperType.SelectedIndex = 0

        Catch ex As Exception
            ErrorReport.ShowError(ex, "QuickSearch_Load", "")
        End Try

    End Sub

    ''' <summary>
    ''' OnClick event handlers.
    ''' </summary>
    Private Sub ButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) _
                       Handles btnEdit.Click, btnTransform.Click, btnPrint.Click

        ' Subscribers get the last search's type and number; the buttons stay disabled until a
        ' search succeeds, so these values belong to a found document.
        RaiseEvent ButtonClickEvent(CType(sender, MIButton).Name, CInt(Me.m_OperType), Me.m_docNumber, Me)

    End Sub

    ''' <summary>
    ''' PreviewKeyDown event handlers.
    ''' </summary>
    Private Sub tbNumber_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) _
                                       Handles tbNumber.PreviewKeyDown

        ' After a successful find, the next key clears the old number instead of searching again.
        ' This handler does not consume the key, and the empty text resets the form through
        ' TextChanged.
        If Me.isFound Then
            Me.isFound = False
            Me.tbNumber.Text = String.Empty
            Exit Sub
        End If

        ' Enter restores the full combo before searching, so an earlier narrowing does not limit
        ' the new search.
        If e.KeyCode = Keys.Enter AndAlso Not String.IsNullOrEmpty(tbNumber.Text) Then
            RefreshComboBoxOperType()
            If Not CheckData(tbNumber.Text) Then
                Me.Close()
            End If
        End If

    End Sub

    ''' <summary>
    ''' TextChanged event handlers.
    ''' </summary>
    Private Sub tbNumber_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbNumber.TextChanged
        ' Emptying the number resets results and buttons so no stale document stays selectable.
        If String.IsNullOrEmpty(tbNumber.Text) Then
            TurnOffControls()
        End If
    End Sub

    ''' <summary>
    ''' SelectedIndexChanged event handlers.
    ''' </summary>
    Private Sub cmbOperType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
                                                Handles cmbOperType.SelectedIndexChanged
        ' Changing the type reruns the search for the current number; the narrowed-combo branches
        ' in CheckData then use the selected type.
        If Not String.IsNullOrEmpty(tbNumber.Text) AndAlso Not CheckData(tbNumber.Text) Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' FormClosing event handler.
    ''' </summary>
    Private Sub QuickSearch_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) _
                                       Handles MyBase.FormClosing
        ' Form and combo state are written to the same file that Load restores from.
        SerializationSave()
    End Sub

#End Region

End Class
End Namespace
