' Shows a dialog that lists existing documents of one operation type and lets the user pick some
' of them to turn into another operation type; after OK the choice is exposed through read-only
' properties. Picking a source in cbTransformFrom or changing the date filter calls LoadData,
' which maps the selected caption back to an operation type and asks ChooseDocument_DBL for a
' DataView that is bound to the grid. Sort state lives in strSortColumn and m_Order and is kept in
' step across the radio buttons, column header clicks and the descending check box. Typed keys
' build a search text that either filters the view or moves the current row. Control state and
' column fill weights are read from a state file on load and written back on closing, and
' btnOK_Click gathers the selection and checks user permissions before closing with OK.
Imports System.ComponentModel
Imports Telbebex.Data
Imports Telbebex.Common
Imports Telbebex.Controls
Imports Telbebex.Common.CommonModule
Imports Telbebex.Setup
Imports Telbebex.Security

Namespace Operations
Partial Public Class DocumentTransformationForm
    Inherits MIForm

#Region " Variables "

    Private m_Dataset As DataSet
    ''' <summary>
    ''' Document list shown in the grid, replaced on each LoadOperations call. Declared WithEvents
    ''' so that OnListChanged can reapply the sort string whenever the list changes.
    ''' </summary>
    Private WithEvents viewData As DataView
    ''' <summary>
    ''' Data column used as the primary sort key (Acct, Company, DocDate, OperatorName or Total). It
    ''' starts as Nothing, which VB compares as equal to String.Empty, so the first LoadOperations
    ''' sets it to Acct.
    ''' </summary>
    Private strSortColumn As String
    ''' <summary>
    ''' Five slots for the Acct, Company, DocDate, OperatorName and Total of the first match found
    ''' in Find. GetSearchArray reorders them to follow the current sort column order.
    ''' </summary>
    Private ReadOnly SearchArray(4) As Object
    ''' <summary>
    ''' CurrencyManager of viewData in the grid's binding context. Setting its Position moves the
    ''' grid's current row, and it is taken again after every successful load.
    ''' </summary>
    Public Cm As CurrencyManager
    ''' <summary>
    ''' Target type, set in btnOK_Click from the target combo and read through SelectedOperType.
    ''' </summary>
    Private m_ToOperType As TOperType
    ''' <summary>
    ''' Document numbers of the selected grid rows, filled in btnOK_Click. Nothing until that
    ''' handler has run with a current row.
    ''' </summary>
    Private m_docNumbers() As Integer
    ''' <summary>
    ''' Numeric code for the source type, assigned in btnOK_Click. It keeps its earlier value,
    ''' initially 0, when the source caption matches no case there.
    ''' </summary>
    Private m_srcOperType As Integer
    ''' <summary>
    ''' Only ever assigned True, in btnOK_Click, when the advanced purchase entry is the target.
    ''' </summary>
    Private m_isAdvancedPurchase As Boolean
    ''' <summary>
    ''' Either empty for ascending or " DESC". GetSortString appends it after the primary column,
    ''' and ChangeSorting toggles it.
    ''' </summary>
    Private m_Order As String = String.Empty
    ''' <summary>
    ''' rdButtons_CheckedChanged sets this and the radio Click handler clears it. Because
    ''' CheckedChanged comes before Click, a click that moves the check to another button does not
    ''' toggle the direction; only a click on the button that is already checked reverses it.
    ''' </summary>
    Private IsChanged As Boolean = False
    ''' <summary>
    ''' True after a mouse-up on a column header, so that a DoubleClick on the header does not
    ''' confirm the dialog.
    ''' </summary>
    Private isHeaderClicked As Boolean = False
    Private dbApplication As Database
    Private ReadOnly m_config As Configuration
    ''' <summary>
    ''' Set when a column width changes, so that the mouse-up ending a resize on the header is not
    ''' taken as a sort click.
    ''' </summary>
    Private isResizing As Boolean
    ''' <summary>
    ''' Remembered choice of the modify-source combo. It is kept while the combo is disabled and
    ''' forced to index 0, so the choice returns when a source type enables the combo again. This is
    ''' also the value that gets saved.
    ''' </summary>
    Private cbModifySourceDocSelectedIndex As Integer
    ''' <summary>
    ''' True from construction until Load finishes without an exception. While it is True, changing
    ''' the modify-source combo shows no confirmation prompt.
    ''' </summary>
    Private isLoading As Boolean
    Private ReadOnly m_statePersistency As ElementStatePersistency
    ''' <summary>
    ''' While False, LoadData returns at once. LoadControlsState clears it while it sets both type
    ''' combos.
    ''' </summary>
    Private refreshData As Boolean = True
    Private stateFileName As String
    ''' <summary>
    ''' Data access object that supplies the document list for a type, a price column and a date
    ''' range.
    ''' </summary>
    Private documentsDBL As ChooseDocument_DBL

#End Region

#Region " Properties "

    Public ReadOnly Property SelectedOperType() As TOperType
        Get
            Return m_ToOperType
        End Get
    End Property

    Public ReadOnly Property SourceOperType() As Integer
        Get
            Return m_srcOperType
        End Get
    End Property

    Public ReadOnly Property DocNumbers() As Integer()
        Get
            Return m_docNumbers
        End Get
    End Property

    Public ReadOnly Property IsAdvancedPurchase As Boolean
        Get
            Return m_isAdvancedPurchase
        End Get
    End Property

    ''' <summary>
    ''' Returns NoChange whenever the combo is disabled, whatever it shows. Otherwise it casts the
    ''' ModifySourceDoc value bound to the selected row.
    ''' </summary>
    Public ReadOnly Property DeleteSourceDocument As TModifySourceDoc
        Get
            If cbModifySourceDoc.Enabled = False Then
                Return TModifySourceDoc.NoChange
            End If
            Return CType(cbModifySourceDoc.SelectedValue, TModifySourceDoc)
        End Get
    End Property

#End Region

#Region " Public Constructors "

    ''' <summary>
    ''' Only stores dependencies and creates the data access object; all loading happens in the Load
    ''' handler.
    ''' </summary>
    Public Sub New(dbApp As Database, currentConfig As Configuration)
        InitializeComponent()
        dbApplication = dbApp
        m_config = currentConfig
        m_statePersistency = New ElementStatePersistency
        documentsDBL = New ChooseDocument_DBL(dbApp, currentConfig)
        isLoading = True
    End Sub

#End Region

#Region " Private Methods "

    ''' <summary>
    ''' Adds one localized caption per requested type, in argument order. Types without a case add
    ''' nothing. LoadData and btnOK_Click map the selected caption back to a type by comparing text,
    ''' so the resource keys used here must match theirs.
    ''' </summary>
    Private Sub FillCombo(ByRef cmb As MIComboBox, ByVal ParamArray operTypes() As TOperType)
        For i As Integer = 0 To operTypes.GetLength(0) - 1
            Select Case operTypes(i)
                Case TOperType.Delivery
                    cmb.Items.Add(Resources.Dictionary.GetResource("strDeliveryOp"))
                    ' In the target combo only, Delivery also adds an advanced purchase entry
                    ' right after it. btnOK_Click maps that entry to Delivery with
                    ' IsAdvancedPurchase set.
                    If cmb.Name = "cbTransformTo" Then
                        cmb.Items.Add(Resources.Dictionary.GetResource("mnuEditDocsAdvancedPurchase.Text"))
                    End If
                Case TOperType.Sale
                    cmb.Items.Add(Resources.Dictionary.GetResource("strSaleOp"))
                Case TOperType.ConsignationAccounting
                    cmb.Items.Add(Resources.Dictionary.GetResource("strHelpConsigAcct"))
                Case TOperType.ReceiveConsignationAccounting
                    cmb.Items.Add(Resources.Dictionary.GetResource("mnuOperReceiveConsignationAccounting.Text"))
                Case TOperType.Request
                    cmb.Items.Add(Resources.Dictionary.GetResource("strRequest"))
                Case TOperType.Offer
                    cmb.Items.Add(Resources.Dictionary.GetResource("strOffer"))
                Case TOperType.ProformaInvoice
                    cmb.Items.Add(Resources.Dictionary.GetResource("strProformInvoice"))
                Case TOperType.Order
                    cmb.Items.Add(Resources.Dictionary.GetResource("strOrderOp"))
                Case TOperType.WarrantyCard
                    cmb.Items.Add(Resources.Dictionary.GetResource("strWarrantyCard"))
                Case TOperType.ConsignationGiving
                    cmb.Items.Add(Resources.Dictionary.GetResource("strConsigGivingTooltip"))
                Case TOperType.ReceiveConsignationGiving
                    cmb.Items.Add(Resources.Dictionary.GetResource("mnuOperReceiveConsignationGive.Text"))
                Case TOperType.Transfer
                    cmb.Items.Add(Resources.Dictionary.GetResource("strTransferOp"))
                Case TOperType.Waste
                    cmb.Items.Add(Resources.Dictionary.GetResource("strWasteOp"))
                Case TOperType.WriteOut
                    cmb.Items.Add(Resources.Dictionary.GetResource("strWriteOutToolbar"))
                Case TOperType.DebitNote
                    cmb.Items.Add(Resources.Dictionary.GetResource("strDebitNote"))
                Case TOperType.CreditNote
                    cmb.Items.Add(Resources.Dictionary.GetResource("strCreditNote"))
                Case TOperType.ReceivedDebitNote
                    cmb.Items.Add(Resources.Dictionary.GetResource("strReceivedDebitNote"))
                Case TOperType.ReceivedCreditNote
                    cmb.Items.Add(Resources.Dictionary.GetResource("strReceivedCreditNote"))
                Case TOperType.Refund
                    cmb.Items.Add(Resources.Dictionary.GetResource("strRefund"))
                Case TOperType.Production
                    cmb.Items.Add(Resources.Dictionary.GetResource("strProductionToolbar"))
                Case TOperType.ComplexProduction
                    cmb.Items.Add(Resources.Dictionary.GetResource("strComplexProductionTooltip"))
                Case TOperType.Revision
                    cmb.Items.Add(Resources.Dictionary.GetResource("strRevisionOp"))
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Adjusts sizes and positions of the controls for the UI language so longer captions fit;
    ''' languages without a case keep the designer layout. Some changes are relative (-= 10), and
    ''' Load calls this method once.
    ''' </summary>
    Private Sub LocalizeControlsByLanguage()
        Select Case m_config.Language
            Case TLanguage.French
                lblTrans.Width -= 10
                ucDateFilter.Width -= 10
                dgView.Width -= 10
                btnOK.Width = 100
                btnCancel.Width = 100
                grpSortOrder.Width = 107
                rdbByDocument.Width = 99
                rdbByCompany.Width = 99
                rdbByDate.Width = 99
                rdbByOperator.Width = 99
                rdbBySum.Width = 99
                lbSearch.Width = 107

                ' For French, the top row and the right-hand column are moved to fixed coordinates
                ' that match the changed widths.
                cbTransformFrom.Location = New Point(110, 8)
                lblInto.Location = New Point(275, 9)
                cbTransformTo.Location = New Point(316, 8)
                btnOK.Location = New Point(490, 7)
                btnCancel.Location = New Point(490, 36)
                grpSortOrder.Location = New Point(482, 212)
                lbSearchText.Location = New Point(482, 325)
                lbSearch.Location = New Point(482, 341)
                chbFilter.Location = New Point(482, 357)
            ' For German, the sort group and the first radio button get taller and the other
            ' buttons are restacked 17 pixels apart: 43, 60, 77, 94.
            Case TLanguage.German
                grpSortOrder.Width = 96
                rdbByDocument.Width = 88
                rdbByCompany.Width = 88
                rdbByDate.Width = 88
                rdbByOperator.Width = 88
                rdbBySum.Width = 88
                lbSearch.Width = 96
                grpSortOrder.Height = 118
                rdbByDocument.Height = 26
                grpSortOrder.Location = New Point(492, 202)
                rdbByCompany.Location = New Point(4, 43)
                rdbByDate.Location = New Point(4, 60)
                rdbByOperator.Location = New Point(4, 77)
                rdbBySum.Location = New Point(4, 94)
            Case TLanguage.Russian
                lbSearchText.Height = 26
                grpSortOrder.Location = New Point(492, 202)
                lbSearchText.Location = New Point(492, 315)
            Case TLanguage.Czech
                lblInto.Width = 36
            Case TLanguage.Romanian
                lblInto.Width = 42
                lblInto.Location = New Point(lblInto.Location.X - 2, lblInto.Location.Y)
            ' These two languages are matched explicitly but change nothing.
            Case TLanguage.Slovak, TLanguage.Croatian
        End Select
    End Sub

    ''' <summary>
    ''' Reloads the grid for the source caption selected in cbTransformFrom, passing the price
    ''' column that type uses. Only Request, Offer, ProformaInvoice and Order enable the
    ''' modify-source combo. Afterwards OK is enabled only when the loaded table has rows.
    ''' </summary>
    Private Sub LoadData()
        If Not refreshData Then Exit Sub
        ' Disabled first, so that only the four cases below enable it again.
        cbModifySourceDoc.Enabled = False
        Select Case cbTransformFrom.SelectedItem.ToString
            Case Resources.Dictionary.GetResource("strDeliveryOp")
                LoadOperations(TOperType.Delivery, "PriceIn")
            Case Resources.Dictionary.GetResource("strSaleOp")
                LoadOperations(TOperType.Sale, "PriceOut")
            Case Resources.Dictionary.GetResource("strConsigGivingTooltip")
                LoadOperations(TOperType.ConsignationGiving, "PriceOut")
            Case Resources.Dictionary.GetResource("mnuOperReceiveConsignationGive.Text")
                LoadOperations(TOperType.ReceiveConsignationGiving, "PriceIn")
            Case Resources.Dictionary.GetResource("strHelpConsigAcct")
                LoadOperations(TOperType.ConsignationAccounting, "PriceOut")
            Case Resources.Dictionary.GetResource("mnuOperReceiveConsignationAccounting.Text")
                LoadOperations(TOperType.ReceiveConsignationAccounting, "PriceIn")
            Case Resources.Dictionary.GetResource("strRequest")
                cbModifySourceDoc.Enabled = True
                LoadOperations(TOperType.Request, "PriceIn")
            Case Resources.Dictionary.GetResource("strOffer")
                cbModifySourceDoc.Enabled = True
                LoadOperations(TOperType.Offer, "PriceOut")
            Case Resources.Dictionary.GetResource("strProformInvoice")
                cbModifySourceDoc.Enabled = True
                LoadOperations(TOperType.ProformaInvoice, "PriceOut")
            Case Resources.Dictionary.GetResource("strOrderOp")
                cbModifySourceDoc.Enabled = True
                LoadOperations(TOperType.Order, "PriceOut")
            Case Resources.Dictionary.GetResource("strWasteOp")
                LoadOperations(TOperType.Waste, "PriceIn")
            Case Resources.Dictionary.GetResource("strWriteOutToolbar")
                LoadOperations(TOperType.WriteOut, "PriceIn")
            Case Resources.Dictionary.GetResource("strTransferOp")
                LoadOperations(TOperType.Transfer, "PriceIn")
            Case Resources.Dictionary.GetResource("strDebitNote")
                LoadOperations(TOperType.DebitNote, "PriceOut")
            Case Resources.Dictionary.GetResource("strCreditNote")
                LoadOperations(TOperType.CreditNote, "PriceIn")
            Case Resources.Dictionary.GetResource("strReceivedDebitNote")
                LoadOperations(TOperType.ReceivedDebitNote, "PriceOut")
            Case Resources.Dictionary.GetResource("strReceivedCreditNote")
                LoadOperations(TOperType.ReceivedCreditNote, "PriceIn")
            Case Resources.Dictionary.GetResource("strRefund")
                LoadOperations(TOperType.Refund, "PriceOut")
            Case Resources.Dictionary.GetResource("strProductionToolbar")
                LoadOperations(TOperType.Production, "PriceIn")
            Case Resources.Dictionary.GetResource("strComplexProductionTooltip")
                LoadOperations(TOperType.ComplexProduction, "PriceIn")
            Case Resources.Dictionary.GetResource("strRevisionOp")
                LoadOperations(TOperType.Revision, "PriceIn")
            ' A caption without a case clears the grid binding, which also disables OK below.
            Case Else
                dgView.DataSource = Nothing
        End Select
        ' This counts rows of the underlying table, not of the filtered view, so OK stays enabled
        ' even while a search filter hides every row.
        If IsNothing(dgView.DataSource) = False AndAlso CType(dgView.DataSource, DataView).Table.Rows.Count > 0 Then
            btnOK.Enabled = True
            dgView.Focus()
        Else
            btnOK.Enabled = False
        End If

        ' An enabled combo gets the remembered choice back. A disabled one is forced to row 0
        ' (NoChange), while cbModifySourceDocSelectedIndex keeps the earlier choice, because the
        ' change handler exits early while the combo is disabled.
        If cbModifySourceDoc.Enabled Then
            cbModifySourceDoc.SelectedIndex = cbModifySourceDocSelectedIndex
        Else
            cbModifySourceDoc.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Fetches a new DataView for the type and the date filter range, applies the sort, binds the
    ''' view to the grid as read-only and takes its CurrencyManager. If the fetch throws, viewData
    ''' and the binding stay as they were, and the error is logged and reported.
    ''' </summary>
    Private Sub LoadOperations(ByVal opType As TOperType, ByVal strPrice As String)
        Try
            viewData = documentsDBL.GetTransformationDocumentsList(opType, strPrice, ucDateFilter.FormattedDateFrom, ucDateFilter.FormattedDateTo)

            ' On the first load the key is still empty and becomes Acct. Later loads keep the
            ' current key and set its sort string only when the new view has none.
            If strSortColumn = String.Empty Then
                strSortColumn = "Acct"
                viewData.Sort = Me.GetSortString()
            ElseIf String.IsNullOrEmpty(viewData.Sort) Then
                viewData.Sort = Me.GetSortString()
            End If

            dgView.DataSource = viewData
            viewData.AllowNew = False
            viewData.AllowDelete = False
            ' This must come after the binding, because the CurrencyManager is looked up in the
            ' grid's BindingContext for this view object.
            Cm = CType(dgView.BindingContext(viewData), CurrencyManager)
        Catch dbConnEx As DatabaseConnectionException
            WriteError(dbConnEx, "DocumentTransformation.LoadData")
            MIMessageBox.Show(Resources.Dictionary.GetResource("strNoConnection"), Resources.Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
        Catch dbLocEx As DatabaseWrongLanguageException
            WriteError(dbLocEx, "DocumentTransformation.LoadData")
            MIMessageBox.Show(Resources.Dictionary.GetResource("strWrongServerLocalization"), Resources.Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
        Catch dbSpaceEx As DatabaseNoSpaceException
            WriteError(dbSpaceEx, "DocumentTransformation.LoadData")
            MIMessageBox.Show(Resources.Dictionary.GetResource("strDatabaseSpaceIsFull"), Resources.Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
        Catch dbCorEx As DatabaseCorruptedException
            WriteError(dbCorEx, "DocumentTransformation.LoadData")
            MIMessageBox.Show(Resources.Dictionary.GetResource("strDatabaseIsCorrupted"), Resources.Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
        Catch ex As Exception
            ErrorReport.ShowError(ex, "DocumentTransformation.LoadData", "")
        End Try
    End Sub

    ''' <summary>
    ''' Builds six bound text columns (document, partner, object, date, operator, value), each with
    ''' a saved fill weight or a default. Sort mode is programmatic, so header clicks sort only
    ''' through dgView_MouseUp and not through the grid's own sorting.
    ''' </summary>
    Private Sub CreateDataGridViewColumns()
        Dim column As MIDataGridViewTextBoxColumn

        ' Several documents can be transformed at once; btnOK_Click reads every selected row.
        dgView.MultiSelect = True
        'create custom columns for datagridview
        column = New MIDataGridViewTextBoxColumn()
        column.HeaderText = Resources.Dictionary.GetResource("strHeaderTextDocument")
        column.Name = "DocumentNo"
        column.DataPropertyName = "Acct"
        column.FillWeight = GetColumnWeight("Acct", 40)
        ' Zero-padded to ten digits, for example 42 displays as 0000000042.
        column.DefaultCellStyle.Format = "0000000000"
        column.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        column.SortMode = DataGridViewColumnSortMode.Programmatic
        dgView.Columns.Add(column)

        column = New MIDataGridViewTextBoxColumn()
        column.SortMode = DataGridViewColumnSortMode.Programmatic
        column.HeaderText = Resources.Dictionary.GetResource("strHeaderTextPartner")
        column.Name = "Partner"
        column.DataPropertyName = "Company"
        column.FillWeight = GetColumnWeight("Company", 60)
        dgView.Columns.Add(column)

        column = New MIDataGridViewTextBoxColumn()
        column.SortMode = DataGridViewColumnSortMode.Programmatic
        column.HeaderText = Resources.Dictionary.GetResource("strObject")
        column.Name = "Object"
        column.DataPropertyName = "ObjectName"
        column.FillWeight = GetColumnWeight("ObjectName", 50)
        dgView.Columns.Add(column)

        column = New MIDataGridViewTextBoxColumn()
        column.SortMode = DataGridViewColumnSortMode.Programmatic
        column.HeaderText = Resources.Dictionary.GetResource("strHeaderTextDate")
        column.Name = "DocumentDate"
        column.DataPropertyName = "DocDate"
        column.FillWeight = GetColumnWeight("DocDate", 30)
        ' Dates use the short date pattern and format provider from SystemDTFI.
        column.DefaultCellStyle.FormatProvider = SystemDTFI()
        column.DefaultCellStyle.Format = SystemDTFI.ShortDatePattern
        column.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        dgView.Columns.Add(column)

        column = New MIDataGridViewTextBoxColumn()
        column.SortMode = DataGridViewColumnSortMode.Programmatic
        column.HeaderText = Resources.Dictionary.GetResource("strOperator")
        column.Name = "OperatorName"
        column.DataPropertyName = "OperatorName"
        column.FillWeight = GetColumnWeight("OperatorName", 40)
        dgView.Columns.Add(column)

        column = New MIDataGridViewTextBoxColumn()
        column.SortMode = DataGridViewColumnSortMode.Programmatic
        column.HeaderText = Resources.Dictionary.GetResource("strRPTValue")
        column.Name = "DocumentSum"
        column.DataPropertyName = "Total"
        column.FillWeight = GetColumnWeight("Total", 30)
        ' Two decimals, for example 12.5 displays as 12.50.
        column.DefaultCellStyle.Format = "0.00"
        column.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        dgView.Columns.Add(column)

        dgView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize

        ' When every weight is one of the default values 30, 40, 50 or 60, the columns are treated
        ' as not customized and get a minimum width from their header text. A saved weight equal
        ' to one of these values counts as a default too.
        Dim isDefaultColumnWeights As Boolean = True
        Dim columnsWeights As New List(Of Single)
        For Each col As DataGridViewColumn In dgView.Columns
            columnsWeights.Add(col.FillWeight)
            If col.FillWeight <> 30.0F AndAlso col.FillWeight <> 40.0F AndAlso col.FillWeight <> 50.0F AndAlso col.FillWeight <> 60.0F Then
                isDefaultColumnWeights = False
            End If
        Next

        If isDefaultColumnWeights Then
            For Each col As DataGridViewColumn In dgView.Columns
                Dim columnMinimumWidth As Integer = 0
                ' The minimum width is the widest single word of the header plus 13 pixels, so a
                ' header can wrap between words without cutting one. For example, a word measuring
                ' 57.6 pixels gives CInt(57.6) + 13 = 58 + 13 = 71.
                Dim words() As String = col.HeaderText.Split(" "c)
                For Each word As String In words
                    Dim currentSize As SizeF = GraphicsHelper.MeasureString(word, dgView.ColumnHeadersDefaultCellStyle.Font)
                    Dim wordWidth As Integer = CInt(currentSize.Width) + 13
                    If wordWidth > columnMinimumWidth Then
                        columnMinimumWidth = wordWidth
                    End If
                Next
                col.MinimumWidth = columnMinimumWidth
            Next
            ' Writes back the weights captured before MinimumWidth was set, so the column
            ' proportions stay as read.
            Dim i As Integer = 0
            For Each col As DataGridViewColumn In dgView.Columns
                col.FillWeight = columnsWeights(i)
                i = i + 1
            Next
        End If

    End Sub

    ''' <summary>
    ''' Reads the FillWeight stored under the column's data property name, which is the key
    ''' SaveControlsState writes, and falls back to the given default.
    ''' </summary>
    Private Function GetColumnWeight(ByVal columnName As String, ByVal defaultWeight As Single) As Single
        Return CSng(m_statePersistency.ReadState(columnName, "FillWeight", defaultWeight))
    End Function

    ''' <summary>
    ''' Binds the combo to a table of caption and TModifySourceDoc value. Row 0 is always NoChange,
    ''' the index LoadData and LoadControlsState use as neutral. With m_config.Lot there are two
    ''' rows, otherwise three.
    ''' </summary>
    Private Sub FillCbModifySourceDoc()

        Dim dt As New DataTable()
        dt.Columns.AddRange(New DataColumn() {New DataColumn("Text", GetType(String)),
                                              New DataColumn("ModifySourceDoc", GetType(TModifySourceDoc))})
        dt.Rows.Add(Resources.Dictionary.GetResource("strNoChange"), TModifySourceDoc.NoChange)
        If m_config.Lot Then
            dt.Rows.Add(Resources.Dictionary.GetResource("chbDeleteSourceDoc.Text"), TModifySourceDoc.DeleteSourceDoc)
        Else
            dt.Rows.Add(Resources.Dictionary.GetResource("strDeleteChangeSourceDoc"), TModifySourceDoc.DeleteChangeSourceDoc)
            dt.Rows.Add(Resources.Dictionary.GetResource("strDeleteChangeTransformed"), TModifySourceDoc.DeleteChangeTransformed)
        End If
        cbModifySourceDoc.DataSource = dt
        cbModifySourceDoc.DisplayMember = "Text"
        cbModifySourceDoc.ValueMember = "ModifySourceDoc"

    End Sub

    ''' <summary>
    ''' Restores layout, combo selections, date filter, sort options and the filter check box from
    ''' the state loaded in the Load handler. It must run after the combos are filled, because the
    ''' saved indexes refer to their items.
    ''' </summary>
    Private Sub LoadControlsState()
        Dim controlIndex As Integer
        m_statePersistency.ReadTypeProperties("DocumentTransformation", Me)

        ' While refreshData is False, the SelectedIndexChanged of cbTransformFrom reaches
        ' LoadData, which returns at once, so setting both combos does not load twice.
        refreshData = False
        cbTransformFrom.SelectedIndex = CType(m_statePersistency.ReadState("FilterFrom", "SelectedIndex", 0), Integer)
        cbTransformTo.SelectedIndex = CType(m_statePersistency.ReadState("FilterTo", "SelectedIndex", 0), Integer)
        controlIndex = CType(m_statePersistency.ReadState("ModifySourceDoc", "SelectedIndex", 0), Integer)
        ' A saved index beyond the current item count falls back to 0. For example, index 2 saved
        ' without Lot is too large for the two rows that exist with Lot.
        If controlIndex > cbModifySourceDoc.Items.Count - 1 Then
            cbModifySourceDoc.SelectedIndex = 0
        Else
            cbModifySourceDoc.SelectedIndex = controlIndex
        End If
        ' When the combo is disabled, the restored choice is parked in
        ' cbModifySourceDocSelectedIndex and the visible selection is reset to NoChange, as
        ' LoadData does.
        If cbModifySourceDoc.Enabled = False Then
            cbModifySourceDocSelectedIndex = cbModifySourceDoc.SelectedIndex
            cbModifySourceDoc.SelectedIndex = 0
        End If
        refreshData = True
        ' Defaults to range index 1 when nothing was saved.
        ucDateFilter.DateRangeSelectedIndex = CType(m_statePersistency.ReadState("DateFilter", "SelectedIndex", 1), Integer)
        ' Only a chosen custom range restores explicit dates and calls LoadData here.
        If ucDateFilter.SelectedDateRange = TFilterByDateOption.ByChosenRange Then
            ucDateFilter.DateFrom = CType(m_statePersistency.ReadState("FilterByDate", "DateFrom", DateTime.Now), DateTime)
            ucDateFilter.DateTo = CType(m_statePersistency.ReadState("FilterByDate", "DateTo", DateTime.Now), DateTime)
            LoadData()
        End If
        ' The Load handler reads this flag afterwards to switch the sort to descending.
        chbOrderDesc.Checked = CType(m_statePersistency.ReadState("SortType", "IsDesc", False), Boolean)

        chbFilter.Checked = CBool(m_statePersistency.ReadState("chbFilter", "Checked", False))
        ' Each saved True state checks its button, which raises CheckedChanged and resorts the
        ' list while keeping the current document.
        If CType(m_statePersistency.ReadState("rdbByDocument", "Checked", False), Boolean) Then
            rdbByDocument.Checked = True
        End If

        If CType(m_statePersistency.ReadState("rdbByCompany", "Checked", False), Boolean) Then
            rdbByCompany.Checked = True
        End If

        If CType(m_statePersistency.ReadState("rdbByDate", "Checked", False), Boolean) Then
            rdbByDate.Checked = True
        End If

        If CType(m_statePersistency.ReadState("rdbBySum", "Checked", False), Boolean) Then
            rdbBySum.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' Writes the keys LoadControlsState reads, plus one fill weight per column, then saves
    ''' everything to stateFileName.
    ''' </summary>
    Private Sub SaveControlsState()
        m_statePersistency.WriteTypeProperties("DocumentTransformation", Me)
        m_statePersistency.WriteState("FilterFrom", "SelectedIndex", cbTransformFrom.SelectedIndex)
        m_statePersistency.WriteState("FilterTo", "SelectedIndex", cbTransformTo.SelectedIndex)
        ' Puts the remembered modify-source choice back before it is written, so the choice
        ' survives while the combo is disabled and showing NoChange.
        cbModifySourceDoc.SelectedIndex = cbModifySourceDocSelectedIndex
        m_statePersistency.WriteState("ModifySourceDoc", "SelectedIndex", cbModifySourceDoc.SelectedIndex)

        m_statePersistency.WriteState("DateFilter", "SelectedIndex", ucDateFilter.DateRangeSelectedIndex)
        ' Dates are written as the filter's formatted strings and read back in LoadControlsState
        ' with CType to DateTime.
        m_statePersistency.WriteState("FilterByDate", "DateFrom", ucDateFilter.FormattedDateFrom)
        m_statePersistency.WriteState("FilterByDate", "DateTo", ucDateFilter.FormattedDateTo)
        m_statePersistency.WriteState("chbFilter", "Checked", chbFilter.Checked)

        m_statePersistency.WriteState("SortType", "IsDesc", chbOrderDesc.Checked)

        m_statePersistency.WriteState("rdbByDocument", "Checked", rdbByDocument.Checked)
        m_statePersistency.WriteState("rdbByCompany", "Checked", rdbByCompany.Checked)
        m_statePersistency.WriteState("rdbByDate", "Checked", rdbByDate.Checked)
        m_statePersistency.WriteState("rdbBySum", "Checked", rdbBySum.Checked)

        ' Keys are the data property names, matching GetColumnWeight; columns without one are
        ' skipped.
        For Each col As DataGridViewColumn In dgView.Columns
            If (Not String.IsNullOrEmpty(col.DataPropertyName)) Then
                m_statePersistency.WriteState(col.DataPropertyName, "FillWeight", col.FillWeight)
            End If
        Next

        m_statePersistency.Save(stateFileName)
    End Sub

    ''' <summary>
    ''' Moves the current row to the first row whose Field matches Value, without changing what the
    ''' grid shows. It filters a second view over the same table with the same sort, then finds that
    ''' row in viewData with DataView.Find, using the values of all five sort columns.
    ''' </summary>
    Private Sub Find(ByVal Field As String, ByVal Value As String)
        Dim searchView As DataView
        Dim pos As Integer

        ' Makes a copy of the viewData DataView.
        searchView = New DataView(viewData.Table)
        ' Sort the second DataView identically.
        searchView.Sort = viewData.Sort
        ' Set Rowfilter

        If searchView.Table.Columns(Field).DataType.FullName = "System.Int32" Then
            ' Integer columns need an exact match, for example Field Acct and Value 42 give the
            ' filter Acct=42.
            searchView.RowFilter = Field & "=" & Value
        ElseIf searchView.Table.Columns(Field).DataType.FullName = "System.String" Then
            ' String columns match by prefix, with Value passed through QualifyRowFilter before it
            ' is quoted. For any other column type no filter is set, so the first row of the
            ' sorted copy is used.
            searchView.RowFilter = Field & " LIKE '" & QualifyRowFilter(Value) & "%'"
        End If

        ' Collects the key values of the first sorted match, in the order Acct, Company, DocDate,
        ' OperatorName, Total.
        If searchView.Count > 0 Then
            SearchArray(0) = searchView(0).Item("Acct")
            SearchArray(1) = searchView(0).Item("Company")
            SearchArray(2) = searchView(0).Item("DocDate")
            SearchArray(3) = searchView(0).Item("OperatorName")
            SearchArray(4) = searchView(0).Item("Total")
            ' Acquire the corresponding index in viewData.
            pos = viewData.Find(Me.GetSearchArray())

            ' DataView.Find returns -1 when nothing matches, and only a non-negative position
            ' moves the current row.
            If (pos <= searchView.Table.Rows.Count) And (pos >= 0) Then
                Cm.Position = pos
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reorders the stored values to follow the column order GetSortString builds for the current
    ''' key, because DataView.Find compares values in sort order. For example, Company gives
    ''' Company, Acct, DocDate, OperatorName, Total. Any other key returns Nothing.
    ''' </summary>
    Private Function GetSearchArray() As Object()
        Select Case strSortColumn
            Case "Acct"
                Return New Object() {SearchArray(0), SearchArray(1), SearchArray(2), SearchArray(3), SearchArray(4)}

            Case "Company"
                Return New Object() {SearchArray(1), SearchArray(0), SearchArray(2), SearchArray(3), SearchArray(4)}

            Case "DocDate"
                Return New Object() {SearchArray(2), SearchArray(0), SearchArray(1), SearchArray(3), SearchArray(4)}

            Case "OperatorName"
                Return New Object() {SearchArray(3), SearchArray(0), SearchArray(1), SearchArray(2), SearchArray(4)}

            Case "Total"
                Return New Object() {SearchArray(4), SearchArray(0), SearchArray(1), SearchArray(2), SearchArray(3)}

            Case Else
                Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' Reads Acct from row rowIndex of viewData, which lines up with grid rows because the grid is
    ''' bound to this view. On any error it reports the error and returns 0.
    ''' </summary>
    Private Function GetAcct(ByVal rowIndex As Integer) As Long
        Try
            Return CType(viewData.Item(rowIndex).Item("Acct"), Long)
        Catch ex As Exception
            ErrorReport.ShowError(ex, "DocumentTransformation.GetAcct", "")
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Toggles the direction only when the clicked key equals the current one: m_Order flips
    ''' between empty and " DESC", and chbOrderDesc follows. A different key leaves the direction
    ''' alone; the new key is applied by rdButtons_CheckedChanged.
    ''' </summary>
    Private Sub ChangeSorting(ByVal oldCol As String, ByVal newCol As String, ByVal Sender As Object)
        If (oldCol = newCol) Then
            Select Case m_Order
                Case " DESC"
                    m_Order = String.Empty
                    chbOrderDesc.Checked = False
                Case ""
                    m_Order = " DESC"
                    chbOrderDesc.Checked = True
            End Select
            ' Callers that pass an empty sender, namely the Load handler and dgView_MouseUp, call
            ' rdButtons_CheckedChanged themselves afterwards. A radio button's ToString is never
            ' empty, so it is resorted here.
            If Sender.ToString <> "" Then
                rdButtons_CheckedChanged(Sender, New EventArgs())
            End If
        End If
    End Sub

    ''' <summary>
    ''' Puts the chosen key first, carrying the direction, and follows it with the other four
    ''' columns in ascending order as tie-breakers. For example, DocDate with DESC gives "DocDate
    ''' DESC, Acct, Company, OperatorName, Total". The match ignores case, and an unknown key falls
    ''' back to Acct.
    ''' </summary>
    Private Function GetSortString() As String
        Dim SortString As String = String.Empty
        Select Case strSortColumn.ToUpperInvariant
            Case "Acct".ToUpperInvariant
                SortString = "Acct" & m_Order & ", Company, DocDate, OperatorName, Total"
            Case "Company".ToUpperInvariant
                SortString = "Company" & m_Order & ", Acct, DocDate, OperatorName, Total"
            Case "DocDate".ToUpperInvariant
                SortString = "DocDate" & m_Order & ", Acct, Company, OperatorName, Total"
            Case "Total".ToUpperInvariant
                SortString = "Total" & m_Order & ", Acct, Company, DocDate, OperatorName"
            Case "OperatorName".ToUpperInvariant
                SortString = "OperatorName" & m_Order & ", Acct, Company, DocDate, Total"
            Case Else
                SortString = "Acct" & m_Order & ", Company, DocDate, OperatorName, Total"
        End Select
        Return SortString
    End Function

    ''' <summary>
    ''' Applies the typed search text. Numeric text searches document numbers and anything else
    ''' searches partner names. The matching key becomes the primary ascending sort and its radio
    ''' button is checked. With chbFilter checked the view is filtered; otherwise any filter is
    ''' cleared and the current row jumps to the first match.
    ''' </summary>
    Private Sub Find(ByVal Search As String)
        If MI_IsNumber(Search) Then
            strSortColumn = "Acct"
            ' The sort is set before the button is checked. Checking a button that was not checked
            ' raises CheckedChanged, which applies GetSortString again with the current direction.
            viewData.Sort = "Acct, Company, DocDate, OperatorName, Total"
            rdbByDocument.Checked = True
            If chbFilter.Checked Then
                ' The numeric filter is an exact match, for example 42 gives Acct = 42.
                viewData.RowFilter = "Acct = " & Search
            Else
                viewData.RowFilter = String.Empty
                Find("Acct", Search)
            End If
        Else
            strSortColumn = "Company"
            viewData.Sort = "Company, Acct, DocDate, OperatorName, Total"
            rdbByCompany.Checked = True
            If chbFilter.Checked Then
                ' A leading asterisk turns the prefix match into a contains match: *ab finds ab
                ' anywhere in the partner name, while ab finds it only at the start. The rest of
                ' the text is passed through QualifyRowFilter.
                If (Search.Length > 0) AndAlso (Search.Substring(0, 1) = "*") Then
                    viewData.RowFilter = "Company LIKE '%" & QualifyRowFilter(Search.Substring(1)) & "%'"
                Else
                    viewData.RowFilter = "Company LIKE " & "'" & QualifyRowFilter(Search) & "%'"
                End If
            Else
                viewData.RowFilter = String.Empty
                Find("Company", Search)
            End If
        End If
    End Sub

#End Region

#Region " Form Handles "

    ''' <summary>
    ''' Enter confirms only while OK is enabled. F5 reloads and returns to the same document number,
    ''' or to 0 when the list was empty or had no current row.
    ''' </summary>
    Private Sub DocumentTransformation_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim Acct As Long

        Select Case e.KeyData
            Case Keys.Enter
                ' Calls the OK handler directly, so the same selection and permission checks
                ' apply.
                If btnOK.Enabled = True Then btnOK_Click(sender, e)
            Case Keys.F5
                ' Acct is read before LoadData replaces viewData, because the row index refers to
                ' the old view.
                If viewData.Table.Rows.Count > 0 AndAlso dgView.CurrentRow IsNot Nothing Then
                    Acct = GetAcct(dgView.CurrentRow.Index)
                End If
                LoadData()
                If viewData.Table.Rows.Count > 0 Then
                    ' The Long is converted to its plain digits, which Find places into the Acct
                    ' filter.
                    Find("Acct", CType(Acct, String))
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Sets up the dialog in a fixed order: layout, state file, grid columns, combo contents,
    ''' modify-source rows, saved state, then the descending flag and the first row. Each later step
    ''' depends on the earlier ones being done. If any step throws, the error is reported and
    ''' isLoading stays True.
    ''' </summary>
    Private Sub DocumentTransformation_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            'Localize controls
            LocalizeControlsByLanguage()
            'Set help keyword
            SetHelpKeyword(Me, Resources.Dictionary.GetResource("strHelpDocTransform"))
            Me.dgView.Type = MIDataGridView.DataGridViewType.DefaultControlWithResize

            stateFileName = "Transformation2_XML.dat"
            ' Loaded before CreateDataGridViewColumns, which reads saved fill weights from it.
            m_statePersistency.Load(stateFileName)

            CreateDataGridViewColumns()
            cbTransformTo.Items.Clear()

            ' The order of the source list is fixed here, and it is the order the saved
            ' SelectedIndex refers to.
            FillCombo(cbTransformFrom,
                      TOperType.Sale, TOperType.Delivery, TOperType.Production, TOperType.ComplexProduction, TOperType.Transfer, TOperType.Waste, TOperType.WriteOut, TOperType.Refund, TOperType.DebitNote, TOperType.CreditNote, TOperType.ReceivedDebitNote, TOperType.ReceivedCreditNote,
                      TOperType.ConsignationGiving, TOperType.ConsignationAccounting, TOperType.ReceiveConsignationGiving, TOperType.ReceiveConsignationAccounting, TOperType.Order, TOperType.Offer, TOperType.ProformaInvoice, TOperType.Request, TOperType.Revision)


            ' Countries in the PL group get a shorter target list, without Sale, Refund,
            ' DebitNote, CreditNote, ConsignationGiving and ProformaInvoice.
            If CountryGroup(m_config.Country, TCountryGroups.PL) Then
                FillCombo(cbTransformTo, TOperType.Delivery, TOperType.Transfer, TOperType.Waste, TOperType.WriteOut, TOperType.ReceivedDebitNote, TOperType.ReceivedCreditNote, TOperType.ReceiveConsignationGiving, TOperType.Order, TOperType.Offer, TOperType.Request, TOperType.WarrantyCard, TOperType.Revision)
            Else
                FillCombo(cbTransformTo, TOperType.Sale, TOperType.Delivery, TOperType.Transfer, TOperType.Waste, TOperType.WriteOut, TOperType.Refund, TOperType.DebitNote, TOperType.CreditNote, TOperType.ReceivedDebitNote, TOperType.ReceivedCreditNote, TOperType.ConsignationGiving, TOperType.ReceiveConsignationGiving, TOperType.Order, TOperType.Offer, _
                          TOperType.ProformaInvoice, TOperType.Request, TOperType.WarrantyCard, TOperType.Revision)
            End If
            ' Must come before LoadControlsState, which checks the restored index against this
            ' combo's item count.
            FillCbModifySourceDoc()
            LoadControlsState()

            ' Taken again after restoring state, because LoadData may have replaced viewData.
            Cm = CType(dgView.BindingContext(viewData), CurrencyManager)

            ' Called with equal keys, ChangeSorting flips m_Order from empty to " DESC" to match
            ' the restored check box. The matching radio handler then resorts the list and keeps
            ' the current document.
            If chbOrderDesc.Checked Then
                ChangeSorting(strSortColumn, strSortColumn, String.Empty)
                Select Case strSortColumn.ToUpperInvariant
                    Case "Acct".ToUpperInvariant
                        rdButtons_CheckedChanged(rdbByDocument, EventArgs.Empty)
                    Case "Company".ToUpperInvariant
                        rdButtons_CheckedChanged(rdbByCompany, EventArgs.Empty)
                    Case "DocDate".ToUpperInvariant
                        rdButtons_CheckedChanged(rdbByDate, EventArgs.Empty)
                    Case "Total".ToUpperInvariant
                        rdButtons_CheckedChanged(rdbBySum, EventArgs.Empty)
                End Select
            End If
            ' Starts on the first row when the table has rows.
            If viewData.Table.Rows.Count > 0 Then
                Cm.Position = 0
            End If

        Catch ex As Exception
            ErrorReport.ShowError(ex, "DocumentTransformation_Load", "")
            Exit Sub
        End Try
        ' Cleared only after a successful load. From now on, choosing a modifying option can show
        ' the confirmation prompt.
        isLoading = False
    End Sub

    ''' <summary>
    ''' Saves state whenever the form closes, whether through OK or otherwise.
    ''' </summary>
    Private Sub DocumentTransformation_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        SaveControlsState()
    End Sub

    ''' <summary>
    ''' Does nothing without a current row. Otherwise it records the selected document numbers and
    ''' the source and target types, then sets DialogResult to OK only when the user has every
    ''' permission the target requires. A denied target shows a message and the dialog stays open.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        If Not dgView.CurrentRow Is Nothing Then
            Dim Permissions() As String

            ' Sized to the number of selected rows; for example, three selected rows fill indexes
            ' 0 to 2 from the DocumentNo column, in SelectedRows order.
            ReDim m_docNumbers(dgView.SelectedRows.Count - 1)

            For i As Integer = 0 To dgView.SelectedRows.Count - 1
                m_docNumbers(i) = CInt(dgView.SelectedRows(i).Cells("DocumentNo").Value)
            Next

            ' The source caption becomes a numeric code here rather than a TOperType, and
            ' SourceOperType returns that code unchanged.
            Select Case cbTransformFrom.SelectedItem.ToString
                Case Resources.Dictionary.GetResource("strDeliveryOp")
                    m_srcOperType = 1
                Case Resources.Dictionary.GetResource("strSaleOp")
                    m_srcOperType = 2
                Case Resources.Dictionary.GetResource("strConsigGivingTooltip")
                    m_srcOperType = 15
                Case Resources.Dictionary.GetResource("mnuOperReceiveConsignationGive.Text")
                    m_srcOperType = 41
                Case Resources.Dictionary.GetResource("strHelpConsigAcct")
                    m_srcOperType = 16
                Case Resources.Dictionary.GetResource("mnuOperReceiveConsignationAccounting.Text")
                    m_srcOperType = 42
                Case Resources.Dictionary.GetResource("strRequest")
                    m_srcOperType = 12
                Case Resources.Dictionary.GetResource("strOffer")
                    m_srcOperType = 13
                Case Resources.Dictionary.GetResource("strProformInvoice")
                    m_srcOperType = 14
                Case Resources.Dictionary.GetResource("strOrderOp")
                    m_srcOperType = 19
                Case Resources.Dictionary.GetResource("strWasteOp")
                    m_srcOperType = 3
                Case Resources.Dictionary.GetResource("strWriteOutToolbar")
                    m_srcOperType = 11
                Case Resources.Dictionary.GetResource("strTransferOp")
                    m_srcOperType = 7
                Case Resources.Dictionary.GetResource("strRefund")
                    m_srcOperType = 34
                Case Resources.Dictionary.GetResource("strDebitNote")
                    m_srcOperType = 26
                Case Resources.Dictionary.GetResource("strCreditNote")
                    m_srcOperType = 27
                Case Resources.Dictionary.GetResource("strReceivedDebitNote")
                    m_srcOperType = 37
                Case Resources.Dictionary.GetResource("strReceivedCreditNote")
                    m_srcOperType = 38
                Case Resources.Dictionary.GetResource("strProductionToolbar")
                    m_srcOperType = 6
                Case Resources.Dictionary.GetResource("strComplexProductionTooltip")
                    m_srcOperType = 25
                Case Resources.Dictionary.GetResource("strRevisionOp")
                    m_srcOperType = 4
            End Select

            ' Each target caption sets the target type and lists the menu permission keys that
            ' must all be available.
            Select Case cbTransformTo.SelectedItem.ToString
                Case Resources.Dictionary.GetResource("strDeliveryOp")
                    m_ToOperType = TOperType.Delivery
                    Permissions = New String() {"mnuOperations", "mnuOperDeliveries"}
                Case Resources.Dictionary.GetResource("mnuEditDocsAdvancedPurchase.Text")
                    m_ToOperType = TOperType.Delivery
                    m_isAdvancedPurchase = True
                    Permissions = New String() {"mnuOperations", "mnuOperManagement", "mnuOperManagementAdvancedPurchase"}
                Case Resources.Dictionary.GetResource("strSaleOp")
                    m_ToOperType = TOperType.Sale
                    Permissions = New String() {"mnuOperations", "mnuOperSales"}
                Case Resources.Dictionary.GetResource("strRequest")
                    m_ToOperType = TOperType.Request
                    Permissions = New String() {"mnuOperations", "mnuOperManagement", "mnuOperManagementRequests"}
                Case Resources.Dictionary.GetResource("strOffer")
                    m_ToOperType = TOperType.Offer
                    Permissions = New String() {"mnuOperations", "mnuOperManagement", "mnuOperManagementOffers"}
                Case Resources.Dictionary.GetResource("strProformInvoice")
                    m_ToOperType = TOperType.ProformaInvoice
                    Permissions = New String() {"mnuOperations", "mnuOperManagement", "mnuOperManagementProforms"}
                Case Resources.Dictionary.GetResource("strOrderOp")
                    m_ToOperType = TOperType.Order
                    Permissions = New String() {"mnuOperations", "mnuOperManagement", "mnuOperManagementOrders"}
                Case Resources.Dictionary.GetResource("strWarrantyCard")
                    m_ToOperType = TOperType.WarrantyCard
                    Permissions = New String() {"mnuOperations", "mnuOperManagement", "mnuOperManagementGuarantees"}
                Case Resources.Dictionary.GetResource("strConsigGivingTooltip")
                    m_ToOperType = TOperType.ConsignationGiving
                    Permissions = New String() {"mnuOperations", "mnuOperConsignation", "mnuOperIssueConsign", "mnuOperConsignationGive"}
                Case Resources.Dictionary.GetResource("mnuOperReceiveConsignationGive.Text")
                    m_ToOperType = TOperType.ReceiveConsignationGiving
                    Permissions = New String() {"mnuOperations", "mnuOperConsignation", "mnuOperReceiveConsign", "mnuOperReceiveConsignationGive"}
                Case Resources.Dictionary.GetResource("strTransferOp")
                    m_ToOperType = TOperType.Transfer
                    Permissions = New String() {"mnuOperations", "mnuOperTransfer"}
                Case Resources.Dictionary.GetResource("strWasteOp")
                    m_ToOperType = TOperType.Waste
                    Permissions = New String() {"mnuOperations", "mnuOperWaste"}
                Case Resources.Dictionary.GetResource("strWriteOutToolbar")
                    m_ToOperType = TOperType.WriteOut
                    Permissions = New String() {"mnuOperations", "mnuOperWriteOut"}
                Case Resources.Dictionary.GetResource("strRefund")
                    m_ToOperType = TOperType.Refund
                    Permissions = New String() {"mnuOperations", "mnuOperRefund"}
                Case Resources.Dictionary.GetResource("strDebitNote")
                    m_ToOperType = TOperType.DebitNote
                    Permissions = New String() {"mnuOperations", "mnuOperNotes", "mnuOperDebitNote"}
                Case Resources.Dictionary.GetResource("strCreditNote")
                    m_ToOperType = TOperType.CreditNote
                    Permissions = New String() {"mnuOperations", "mnuOperNotes", "mnuOperCreditNote"}
                Case Resources.Dictionary.GetResource("strReceivedDebitNote")
                    m_ToOperType = TOperType.ReceivedDebitNote
                    Permissions = New String() {"mnuOperations", "mnuOperReceiveNotes", "mnuOperReceiveDebitNote"}
                Case Resources.Dictionary.GetResource("strReceivedCreditNote")
                    m_ToOperType = TOperType.ReceivedCreditNote
                    Permissions = New String() {"mnuOperations", "mnuOperReceiveNotes", "mnuOperReceiveCreditNote"}
                Case Resources.Dictionary.GetResource("strRevision")
                    m_ToOperType = TOperType.Revision
                    Permissions = New String() {"mnuEdit", "mnuEditAdministrate", "mnuEditAdminRevision"}
                ' A caption with no case here leaves m_ToOperType unchanged and uses no permission
                ' keys.
                Case Else
                    Permissions = New String() {}
            End Select

            ' Stops at the first denied key; an empty list leaves Permitted True.
            Dim Permitted As Boolean = True
            For Each ControlKey As String In Permissions
                ' Only PermisionType.Available counts as allowed for a key.
                Permitted = UserSecurity.Security.GetControlSetting(ControlKey) = PermisionType.Available
                If Not Permitted Then Exit For
            Next

            If Permitted Then
                ' Setting DialogResult on the modal dialog closes it.
                Me.DialogResult = DialogResult.OK
            Else
                ' The target caption is inserted into the localized denial text.
                MIMessageBox.Show(String.Format(Resources.Dictionary.GetResource("strTransformationDenied"), cbTransformTo.SelectedItem), Resources.Dictionary.GetResource("strWarning"))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reloads the list for the new source type, between Busy(True) and Busy(False).
    ''' </summary>
    Private Sub cbTransformFrom_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbTransformFrom.SelectedIndexChanged
        Busy(True)
        LoadData()
        Busy(False)
    End Sub

    ''' <summary>
    ''' Shared by all five sort buttons. When the grid has a current row and the table has rows, it
    ''' remembers that row's Acct, applies the sort of the button that became checked (its Tag holds
    ''' the column name), and moves back to the same document. The event for the button being
    ''' unchecked changes no sort but still finds the row again. IsChanged is always set, so the
    ''' Click that follows does not toggle the direction.
    ''' </summary>
    Private Sub rdButtons_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdbByDocument.CheckedChanged, rdbByCompany.CheckedChanged, rdbByDate.CheckedChanged, rdbByOperator.CheckedChanged, rdbBySum.CheckedChanged
        If Not IsNothing(dgView.DataSource) AndAlso Not dgView.CurrentRow Is Nothing AndAlso viewData.Table.Rows.Count > 0 Then
            Dim myAcct As Long

            myAcct = GetAcct(dgView.CurrentRow.Index)
            If CType(sender, MIRadioButton).Checked Then
                strSortColumn = CType(sender, MIRadioButton).Tag.ToString
                viewData.Sort = GetSortString()
            End If
            ' Find filters only its own copy of the view, so the rows shown stay the same.
            Find("Acct", CType(myAcct, String))
        End If
        IsChanged = True
        dgView.Focus()
    End Sub

    ''' <summary>
    ''' Handles clicks on all five sort buttons, not only the company one. A click that did not move
    ''' the check reaches ChangeSorting with the same key and reverses the direction. IsChanged is
    ''' reset either way.
    ''' </summary>
    Private Sub rdbByCompany_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdbByCompany.Click, rdbByDate.Click, rdbByDocument.Click, rdbByOperator.Click, rdbBySum.Click
        If Not IsChanged Then
            ChangeSorting(strSortColumn, CType(sender, MIRadioButton).Tag.ToString, sender)
        End If
        IsChanged = False
    End Sub

    ''' <summary>
    ''' Builds the incremental search text from keys typed on the form. Backspace removes the last
    ''' character, characters from code 32 up are appended, other control characters change nothing,
    ''' and leading spaces are trimmed before Find runs. For example, the text Ab followed by
    ''' Backspace gives A, and Find then looks for partner names starting with A. Enter and line
    ''' feed are only marked as handled.
    ''' </summary>
    Private Sub ChooseDocumentForm_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Dim sSearchText As String
        If (e.KeyChar = Chr(Keys.LineFeed)) Or (e.KeyChar = Chr(Keys.Return)) Then
            e.Handled = True
        Else
            sSearchText = lbSearch.Text

            If (Asc(e.KeyChar) = 8 And sSearchText.Length > 0) Then
                sSearchText = sSearchText.Substring(0, sSearchText.Length - 1)
            ElseIf (Asc(e.KeyChar) >= 32) Then
                sSearchText = sSearchText & e.KeyChar
            End If
            sSearchText = sSearchText.TrimStart()
            Find(sSearchText)
            lbSearch.Text = sSearchText
        End If
    End Sub

    ''' <summary>
    ''' Applies the current search text again, so switching between filtering and jumping takes
    ''' effect at once. Without search text the view is left as it is.
    ''' </summary>
    Private Sub chbFilter_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chbFilter.CheckedChanged
        If lbSearch.Text <> String.Empty Then
            Find(lbSearch.Text)
        End If
        dgView.Focus()
    End Sub

    ''' <summary>
    ''' Any change of date range reloads the list for the current source type.
    ''' </summary>
    Private Sub ucDateFilter_DateFilterChanged(sender As Object, e As System.EventArgs) Handles ucDateFilter.DateFilterChanged
        LoadData()
    End Sub

    ''' <summary>
    ''' Ignores changes while disabled, so forced NoChange selections do not overwrite the
    ''' remembered choice. Once loading is over, moving from NoChange to a modifying option asks for
    ''' confirmation unless the configuration value is non-zero. Ticking the box stores 2 in the
    ''' configuration and saves it; Cancel returns the combo to NoChange.
    ''' </summary>
    Private Sub cbModifySourceDoc_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbModifySourceDoc.SelectedIndexChanged
        If cbModifySourceDoc.Enabled = False Then
            Exit Sub
        End If
        If Not isLoading Then
            Dim checkBoxIsChecked As Boolean = CType(m_config.DocumentModifyIsAllowed, UInt32) <> 0
            ' The prompt appears only when the previous choice was index 0 and the new one is a
            ' later row; switching between two modifying options does not ask.
            If Not checkBoxIsChecked AndAlso cbModifySourceDocSelectedIndex = 0 AndAlso cbModifySourceDoc.SelectedIndex > 0 Then
                Dim msgResult As MIMessageBox.DialogResult = MIMessageBox.Show(String.Format(Resources.Dictionary.GetResource("strDocumentModifiedISAllowed"), cbModifySourceDoc.Text), Resources.Dictionary.GetResource("strAttention"), MIMessageBox.MIMessageBoxButtons.OKCancelCheckBox, MIMessageBox.MIMessageBoxIcon.Question, Resources.Dictionary.GetResource("strDontAskMeAgain"), checkBoxIsChecked)
                If MIMessageBox.CheckBoxChecked Then
                    m_config.DocumentModifyIsAllowed = 2
                    m_config.SaveChanges(dbApplication)
                End If
                If msgResult = MIMessageBox.DialogResult.Cancel Then
                    ' Setting the index runs this handler again. The new index is 0, so no prompt
                    ' is shown there and the remembered index becomes 0.
                    cbModifySourceDoc.SelectedIndex = 0
                End If
            End If
        End If
        ' Remembered on every change while the combo is enabled, including during loading.
        cbModifySourceDocSelectedIndex = cbModifySourceDoc.SelectedIndex
    End Sub

    ''' <summary>
    ''' The wheel opens a closed drop-down instead of changing the selection, and the event is
    ''' marked as handled only in that case.
    ''' </summary>
    Private Sub ComboBoxModifySourceDoc_MouseWheel(sender As Object, e As MouseEventArgs) Handles cbModifySourceDoc.MouseWheel
        Dim comboBox As MIComboBox = CType(sender, MIComboBox)
        If comboBox IsNot Nothing AndAlso Not comboBox.DroppedDown Then
            comboBox.DroppedDown = True
            CType(e, HandledMouseEventArgs).Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Up and Down open a closed drop-down instead of changing the selection. Other keys, and arrow
    ''' keys while the list is open, go to the form's OnKeyDown, which raises the form's KeyDown
    ''' handler for Enter and F5.
    ''' </summary>
    Private Sub ComboBoxModifySourceDoc_KeyDown(sender As Object, e As KeyEventArgs) Handles cbModifySourceDoc.KeyDown
        Dim comboBox As MIComboBox = CType(sender, MIComboBox)
        If comboBox IsNot Nothing Then
            Select Case e.KeyCode
                Case Keys.Up, Keys.Down
                    If Not comboBox.DroppedDown Then
                        comboBox.DroppedDown = True
                        e.Handled = True
                    Else
                        Me.OnKeyDown(e)
                    End If
                Case Else
                    Me.OnKeyDown(e)
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Whenever viewData reports a change, the sort is rebuilt from strSortColumn and m_Order, so
    ''' the view keeps the dialog's current order.
    ''' </summary>
    Private Sub OnListChanged(ByVal sender As Object, ByVal args As ListChangedEventArgs) Handles viewData.ListChanged
        viewData.Sort = GetSortString()
    End Sub

    Private Sub dgView_ColumnWidthChanged(sender As Object, e As DataGridViewColumnEventArgs) Handles dgView.ColumnWidthChanged
        isResizing = True
    End Sub

    ''' <summary>
    ''' A double-click confirms like OK when the grid has rows, unless the last mouse-up was on a
    ''' column header.
    ''' </summary>
    Private Sub dgView_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles dgView.DoubleClick
        If dgView.RowCount >= 1 Then
            If Not isHeaderClicked Then
                btnOK_Click(sender, e)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Turns a header click into a click on the matching sort button. The sender is replaced by
    ''' that button for columns 0, 1, 3, 4 and 5. Column 2 (Object) has no button, so the sender
    ''' stays the grid and only isHeaderClicked is set. The button is then checked, ChangeSorting
    ''' reverses the direction if its key was already the sort key, and the sort is applied while
    ''' keeping the current document.
    ''' </summary>
    Private Sub dgView_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dgView.MouseUp
        Dim ht As DataGridView.HitTestInfo =
           CType(sender, MIDataGridView).HitTest(e.X, e.Y)

        ' With no rows, neither flag is touched, so isResizing stays set until a later mouse-up.
        If dgView.RowCount < 1 Then Exit Sub


        If ht.Type = DataGridViewHitTestType.ColumnHeader AndAlso Not isResizing Then
            isHeaderClicked = True

            ' The old key is captured before Checked is set, because checking the button raises
            ' CheckedChanged, which already moves strSortColumn to the new key.
            Dim OldSort As String = strSortColumn
            Select Case ht.ColumnIndex
                Case 0
                    sender = rdbByDocument
                Case 1
                    sender = rdbByCompany
                Case 3
                    sender = rdbByDate
                Case 4
                    sender = rdbByOperator
                Case 5
                    sender = rdbBySum
            End Select

            If TypeOf sender Is MIRadioButton Then
                CType(sender, MIRadioButton).Checked = True
                ChangeSorting(OldSort, CType(sender, MIRadioButton).Tag.ToString, "")
                rdButtons_CheckedChanged(sender, New EventArgs())
                ' rdButtons_CheckedChanged set IsChanged; clearing it here means the next real
                ' button click is not ignored.
                IsChanged = False
            End If
        Else
            isHeaderClicked = False
        End If
        isResizing = False
    End Sub

    ''' <summary>
    ''' Changes the text color of rows whose IsDefault column is True: skin colors when a skin is
    ''' applied, otherwise the window color for selected rows and a fixed RGB color for the rest.
    ''' Rows without the column, with a null value or with False keep the default style, and header
    ''' cells (index -1) are skipped.
    ''' </summary>
    Private Sub dgView_CellFormatting(ByVal sender As Object, ByVal e As DataGridViewCellFormattingEventArgs) Handles dgView.CellFormatting
        If e.RowIndex > -1 Then
            Dim oRowView As DataRowView = CType(dgView.Rows(e.RowIndex).DataBoundItem, DataRowView)
            If oRowView IsNot Nothing Then
                If oRowView.DataView.Table.Columns.Contains("IsDefault") Then
                    If Not IsDBNull(CType(dgView.Rows(e.RowIndex).DataBoundItem,
                                          DataRowView).Item("IsDefault")) Then
                        If CType(CType(dgView.Rows(e.RowIndex).DataBoundItem,
                                       DataRowView).Item("IsDefault"), Boolean) Then
                            If SkinManager.ApplySkin Then
                                If dgView.Rows(e.RowIndex).Selected Then
                                    e.CellStyle.ForeColor = SkinManager.RegObjectDefaultForeColorSelected
                                Else
                                    e.CellStyle.ForeColor = SkinManager.RegObjectDefaultForeColor
                                End If
                            Else
                                If dgView.Rows(e.RowIndex).Selected Then
                                    e.CellStyle.ForeColor = SystemColors.Window
                                Else
                                    e.CellStyle.ForeColor = Color.FromArgb(18, 130, 224)
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub

#End Region

End Class
End Namespace
