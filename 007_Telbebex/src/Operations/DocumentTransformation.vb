' Shows a dialog for choosing documents of one operation type and a target operation type to
' transform them into, and hands the choice back to the caller through read-only properties.
' Choosing a source type in cbTransformFrom calls LoadData, which maps the shown caption back to
' an operation type and a price column name; LoadOperations then fetches a DataView from
' documentsDBL for the date range and binds it to dgView. The sort column and direction
' (strSortColumn, m_Order) are shared by the radio buttons, header clicks, the descending check
' box and the incremental search, and every re-sort calls Find to keep the same document selected.
' On OK the selected document numbers are collected and the user's permission on the target's menu
' entries is checked before DialogResult is set. Control state is loaded from a file in the Load
' handler before the grid columns are built, because column weights come from it, and is written
' back on every close.
Option Strict On
Imports Telbebex.Resources
Imports Telbebex.Common
Imports Telbebex.Security
Imports Telbebex.CommonDatabase
Imports Telbebex.Data
Imports Telbebex.Setup
Imports System.Environment
Imports Telbebex.Controls

Namespace Operations

	''' <summary>
	''' Used as a modal dialog: the caller reads SelectedOperType, SourceOperType, DocNumbers,
	''' IsAdvancedPurchase and DeleteSourceDocument after it closes with DialogResult.OK.
	''' </summary>
	Public Class DocumentTransformation
		Inherits Controls.MIForm

#Region "Fields"

		Private m_Dataset As DataSet
		''' <summary>
		''' The document list currently bound to the grid; it is replaced on each load. Because it
		''' is declared WithEvents, assigning a new view moves the ListChanged handler
		''' (OnListChanged) to that view.
		''' </summary>
		Private WithEvents viewData As DataView
		''' <summary>
		''' Primary sort column, one of Acct, Company, DocDate, OperatorName or Total. It starts as
		''' Nothing, which VB's string = treats as equal to String.Empty, so the first
		''' LoadOperations sets it to Acct.
		''' </summary>
		Private strSortColumn As String
		''' <summary>
		''' Holds the five key values of the first match found by Find, always in the order Acct,
		''' Company, DocDate, OperatorName, Total; GetSearchArray reorders them to match the current
		''' sort.
		''' </summary>
		Private SearchArray As Object() = New Object(4) {}
		''' <summary>
		''' Currency manager for viewData in the grid's binding context; setting Position moves the
		''' grid's current row. It is rebound each time viewData is replaced.
		''' </summary>
		Public Cm As CurrencyManager
		Private DocumentID As Long
		''' <summary>
		''' Target operation type chosen in btnOK_Click and returned by SelectedOperType.
		''' </summary>
		Private m_ToOperType As CommonModule.TOperType

		''' <summary>
		''' Document numbers of the grid rows selected when OK was clicked; Nothing until then.
		''' </summary>
		Private m_docNumbers As Integer()
		Private m_srcOperType As Integer

		''' <summary>
		''' Set to True in btnOK_Click when the advanced purchase entry is the target; the target
		''' type is then still delivery.
		''' </summary>
		Private m_isAdvancedPurchase As Boolean
#End Region

#Region "Properties"

		''' <summary>
		''' Either empty or " DESC", with the leading space, so GetSortString can append it straight
		''' after the primary column name; ChangeSorting toggles between the two.
		''' </summary>
		Private m_Order As String = String.Empty
		''' <summary>
		''' Set by rdButtons_CheckedChanged so that the Click which follows a switch to a different
		''' radio button does not also toggle the direction. Clicking the button that is already
		''' checked raises no CheckedChanged, so the flag stays False and the click reverses the
		''' order.
		''' </summary>
		Private IsChanged As Boolean = False
		''' <summary>
		''' True after a mouse-up on a column header, so that a double click on a header does not
		''' confirm the dialog.
		''' </summary>
		Private isHeaderClicked As Boolean = False
		Private dbApplication As Database
		Private m_config As Configuration
		''' <summary>
		''' Set when a column width changes, so the mouse-up that ends a column resize is not taken
		''' as a header click that sorts; dgView_MouseUp clears it each time.
		''' </summary>
		Private isResizing As Boolean
		''' <summary>
		''' Persisted control state, loaded from stateFileName in the Load handler and saved in
		''' SaveControlsState.
		''' </summary>
		Private _statePersistency As ElementStatePersistency
		''' <summary>
		''' While False, LoadData returns at once; LoadControlsState uses it to restore combo
		''' indices without a reload for each one.
		''' </summary>
		Private refreshData As Boolean = True
		Private stateFileName As String

		''' <summary>
		''' Data access object that supplies the document lists for a given operation type and date
		''' range.
		''' </summary>
		Private documentsDBL As ChooseDocument_DBL
		''' <summary>
		''' The user's last real choice in cbModifySourceDoc. While the combo is disabled it shows
		''' index 0 and this value is kept, to be restored when the combo is enabled again and to be
		''' saved on close.
		''' </summary>
		Private cbModifySourceDocSelectedIndex As Integer

#End Region

#Region "Constructors"

		''' <summary>
		''' Only stores the database and configuration and creates the helpers; nothing is loaded
		''' until the Load event.
		''' </summary>
		Public Sub New(ByVal dbApp As Database, ByVal currentConfig As Configuration)
			MyBase.New()
			InitializeComponent()
			dbApplication = dbApp
			m_config = currentConfig
			_statePersistency = New ElementStatePersistency()
			documentsDBL = New ChooseDocument_DBL(dbApp, currentConfig)
		End Sub

#End Region

#Region "Functions and Subs"

		''' <summary>
		''' Appends one localized caption per operation type, in argument order, so a combo's
		''' indices follow the order of the arguments. Saved state stores SelectedIndex, and
		''' LoadData and btnOK_Click map captions back by comparing them with the same resource
		''' strings, so captions and order must stay consistent with those methods.
		''' </summary>
		Private Sub FillCombo(ByRef cmb As Controls.MIComboBox, ByVal ParamArray operTypes() As CommonModule.TOperType)
			Dim itemIndex As Integer
			For itemIndex = 0 To operTypes.GetLength(0) - 1
				Select Case operTypes(itemIndex)
					Case CommonModule.TOperType.OPER_DELIVERY
						cmb.Items.Add(Dictionary.GetResource("strDeliveryOp"))
						' Only the target combo gets the advanced purchase entry, placed right
						' after delivery, which shifts every later index in that combo by one.
						If cmb.Name = "cbTransformTo" Then
							cmb.Items.Add(Dictionary.GetResource("mnuEditDocsAdvancedPurchase.Text"))
						End If
					Case CommonModule.TOperType.OPER_SALE
						cmb.Items.Add(Dictionary.GetResource("strSaleOp"))
					Case CommonModule.TOperType.OPER_HELPCONSIGNMENT
						cmb.Items.Add(Dictionary.GetResource("strHelpConsigAcct"))
					Case CommonModule.TOperType.OPER_REQUEST
						cmb.Items.Add(Dictionary.GetResource("strRequest"))
					Case CommonModule.TOperType.OPER_OFFER
						cmb.Items.Add(Dictionary.GetResource("strOffer"))
					Case CommonModule.TOperType.OPER_PROFORM
						cmb.Items.Add(Dictionary.GetResource("strProformInvoice"))
					Case CommonModule.TOperType.OPER_ORDER
						cmb.Items.Add(Dictionary.GetResource("strOrderOp"))
					Case CommonModule.TOperType.OPER_GUARANTEE_CARD
						cmb.Items.Add(Dictionary.GetResource("strWarrantyCard"))
					Case CommonModule.TOperType.OPER_CONSIGNMENT
						cmb.Items.Add(Dictionary.GetResource("strConsigGivingTooltip"))
					Case CommonModule.TOperType.OPER_TRANSFER
						cmb.Items.Add(Dictionary.GetResource("strTransferOp"))
					Case CommonModule.TOperType.OPER_WASTE
						cmb.Items.Add(Dictionary.GetResource("strWasteOp"))
					Case CommonModule.TOperType.OPER_WRITEOFF
						cmb.Items.Add(Dictionary.GetResource("strWriteOutToolbar"))
					Case CommonModule.TOperType.OPER_DEBIT_NOTE
						cmb.Items.Add(Dictionary.GetResource("strDebitNote"))
					Case CommonModule.TOperType.OPER_CREDIT_NOTE
						cmb.Items.Add(Dictionary.GetResource("strCreditNote"))
					Case CommonModule.TOperType.OPER_REFUND
						cmb.Items.Add(Dictionary.GetResource("strRefund"))
					Case CommonModule.TOperType.OPER_PRODUCTION
						cmb.Items.Add(Dictionary.GetResource("strProductionToolbar"))
					Case CommonModule.TOperType.OPER_COMPLEX_PRODUCTION
						cmb.Items.Add(Dictionary.GetResource("strComplexProductionTooltip"))
					Case CommonModule.TOperType.OPER_REVISION
						cmb.Items.Add(Dictionary.GetResource("strRevisionOp"))
					' An unlisted type only asserts in debug builds and adds no item, so the
					' indices of the later items move down.
					Case Else
						Debug.Assert(False, "The resource for the target operation is not set!")
				End Select
			Next
		End Sub

		''' <summary>
		''' Adjusts widths and positions with fixed pixel values so that longer captions fit in some
		''' languages; any other language keeps the designer layout.
		''' </summary>
		Private Sub LocalizeControlsByLanguage()
			Select Case CType(m_config.Language, CommonModule.TLanguage)
				Case CommonModule.TLanguage.liEnglish
					lblInto.Width = 36
				Case CommonModule.TLanguage.liFrench
					lblInto.Width = 42
					lblInto.Location = New System.Drawing.Point(lblInto.Location.X - 2, lblInto.Location.Y)
				' Bulgarian: the left-hand controls shrink by 10 pixels and the buttons, sort
				' group and search controls move into a right-hand column at x 482–490.
				Case CommonModule.TLanguage.liBulgarian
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

					cbTransformFrom.Location = New System.Drawing.Point(110, 8)
					lblInto.Location = New System.Drawing.Point(275, 9)
					cbTransformTo.Location = New System.Drawing.Point(316, 8)
					btnOK.Location = New System.Drawing.Point(490, 7)
					btnCancel.Location = New System.Drawing.Point(490, 36)
					grpSortOrder.Location = New System.Drawing.Point(482, 212)
					lbSearchText.Location = New System.Drawing.Point(482, 325)
					lbSearch.Location = New System.Drawing.Point(482, 341)
					chbFilter.Location = New System.Drawing.Point(482, 357)
				' Russian: the document radio button gets a double-height row (26) and the other
				' buttons move down 17 pixels apart, so the sort group is made taller.
				Case CommonModule.TLanguage.liRussian
					grpSortOrder.Width = 96
					rdbByDocument.Width = 88
					rdbByCompany.Width = 88
					rdbByDate.Width = 88
					rdbByOperator.Width = 88
					rdbBySum.Width = 88
					lbSearch.Width = 96

					grpSortOrder.Height = 118
					rdbByDocument.Height = 26

					grpSortOrder.Location = New System.Drawing.Point(492, 202)
					rdbByCompany.Location = New System.Drawing.Point(4, 43)
					rdbByDate.Location = New System.Drawing.Point(4, 60)
					rdbByOperator.Location = New System.Drawing.Point(4, 77)
					rdbBySum.Location = New System.Drawing.Point(4, 94)
				Case CommonModule.TLanguage.liGerman
					lbSearchText.Height = 26

					grpSortOrder.Location = New System.Drawing.Point(492, 202)

					lbSearchText.Location = New System.Drawing.Point(492, 315)
				Case Else
			End Select
		End Sub

		''' <summary>
		''' Maps the source caption to an operation type and a price column name and loads the
		''' matching documents. Only request, offer, proforma and order sources enable the
		''' modify-source choice. OK is enabled only when the loaded table has rows.
		''' </summary>
		Private Sub LoadData()
			If refreshData = False Then
				Return
			End If

			' Disabled first so that only the four branches that set it back to enabled leave it
			' usable.
			cbModifySourceDoc.Enabled = False

			' Needs a selected item in cbTransformFrom, since SelectedItem.ToString() is called on
			' it; the caption is compared with the same resource strings that FillCombo used.
			Dim operation As String = cbTransformFrom.SelectedItem.ToString()
			If operation = Dictionary.GetResource("strDeliveryOp") Then
				' The second argument is the price column name passed to the data layer; each
				' source type uses either PriceIn or PriceOut.
				LoadOperations(CommonModule.TOperType.OPER_DELIVERY, "PriceIn")
			ElseIf operation = Dictionary.GetResource("strSaleOp") Then
				LoadOperations(CommonModule.TOperType.OPER_SALE, "PriceOut")
			ElseIf operation = Dictionary.GetResource("strConsigGivingTooltip") Then
				LoadOperations(CommonModule.TOperType.OPER_CONSIGNMENT, "PriceOut")
			ElseIf operation = Dictionary.GetResource("strHelpConsigAcct") Then
				LoadOperations(CommonModule.TOperType.OPER_HELPCONSIGNMENT, "PriceOut")
			ElseIf operation = Dictionary.GetResource("strRequest") Then
				cbModifySourceDoc.Enabled = True
				LoadOperations(CommonModule.TOperType.OPER_REQUEST, "PriceIn")
			ElseIf operation = Dictionary.GetResource("strOffer") Then
				cbModifySourceDoc.Enabled = True
				LoadOperations(CommonModule.TOperType.OPER_OFFER, "PriceOut")
			ElseIf operation = Dictionary.GetResource("strProformInvoice") Then
				cbModifySourceDoc.Enabled = True
				LoadOperations(CommonModule.TOperType.OPER_PROFORM, "PriceOut")
			ElseIf operation = Dictionary.GetResource("strOrderOp") Then
				cbModifySourceDoc.Enabled = True
				LoadOperations(CommonModule.TOperType.OPER_ORDER, "PriceOut")
			ElseIf operation = Dictionary.GetResource("strWasteOp") Then
				LoadOperations(CommonModule.TOperType.OPER_WASTE, "PriceIn")
			ElseIf operation = Dictionary.GetResource("strWriteOutToolbar") Then
				LoadOperations(CommonModule.TOperType.OPER_WRITEOFF, "PriceIn")
			ElseIf operation = Dictionary.GetResource("strTransferOp") Then
				LoadOperations(CommonModule.TOperType.OPER_TRANSFER, "PriceIn")
			ElseIf operation = Dictionary.GetResource("strDebitNote") Then
				LoadOperations(CommonModule.TOperType.OPER_DEBIT_NOTE, "PriceOut")
			ElseIf operation = Dictionary.GetResource("strCreditNote") Then
				LoadOperations(CommonModule.TOperType.OPER_CREDIT_NOTE, "PriceIn")
			ElseIf operation = Dictionary.GetResource("strRefund") Then
				LoadOperations(CommonModule.TOperType.OPER_REFUND, "PriceOut")
			ElseIf operation = Dictionary.GetResource("strProductionToolbar") Then
				LoadOperations(CommonModule.TOperType.OPER_PRODUCTION, "PriceIn")
			ElseIf operation = Dictionary.GetResource("strComplexProductionTooltip") Then
				LoadOperations(CommonModule.TOperType.OPER_COMPLEX_PRODUCTION, "PriceIn")
			ElseIf operation = Dictionary.GetResource("strRevisionOp") Then
				LoadOperations(CommonModule.TOperType.OPER_REVISION, "PriceIn")
			Else
				' A caption that matches no branch leaves the grid unbound, which also disables OK
				' below.
				dgView.DataSource = Nothing
			End If

			' Checks the row count of the underlying table, not of the filtered view, so an active
			' search filter that hides every row still leaves OK enabled.
			If Not IsNothing(dgView.DataSource) AndAlso CType(dgView.DataSource, DataView).Table.Rows.Count > 0 Then
				btnOK.Enabled = True
				dgView.Focus()
			Else
				btnOK.Enabled = False
			End If

			' When enabled, the remembered choice comes back; otherwise index 0 (no change) is
			' shown. The SelectedIndexChanged handler records only while the combo is enabled, so
			' the remembered value survives.
			If cbModifySourceDoc.Enabled Then
				cbModifySourceDoc.SelectedIndex = cbModifySourceDocSelectedIndex
			Else
				cbModifySourceDoc.SelectedIndex = 0
			End If
		End Sub

		''' <summary>
		''' Fetches a new view for the type, price column and current date range, and binds it to
		''' the grid.
		''' </summary>
		Private Sub LoadOperations(ByVal opType As CommonModule.TOperType, ByVal strPrice As String)
			Try
				viewData = documentsDBL.GetTransformationDocumentsList(opType, strPrice, _
					ucDateFilter.FormattedDateFrom, ucDateFilter.FormattedDateTo)

				' On the first load the sort column defaults to Acct. Later loads keep the chosen
				' column and apply the sort string only if the returned view has no sort.
				If strSortColumn = String.Empty Then
					strSortColumn = "Acct"
					viewData.Sort = GetSortString()
				ElseIf viewData.Sort = String.Empty Then
					viewData.Sort = GetSortString()
				End If

				dgView.DataSource = viewData
				' Stops the grid from offering a new-row line or deleting rows.
				viewData.AllowNew = False
				viewData.AllowDelete = False
				' A currency manager belongs to one data source, so it is taken again for the new
				' view; Find uses it to move the selection.
				Cm = CType(dgView.BindingContext(viewData), CurrencyManager)
			Catch e As Exception
				ErrorReport.ShowError(e, "DocumentTransformation.LoadData", "")
			End Try
		End Sub

		''' <summary>
		''' Builds a condition suffix in which each clause begins with " AND ", so it can be
		''' appended after an existing WHERE. Example: object ID 3 and only a from-date F give " AND
		''' operations.ObjectID = 3 AND operations.Date &gt;= 'F'".
		''' </summary>
		Private Function GetDynamicFilter() As String
			Dim strFilter As String = String.Empty

			Dim lObjectID As Integer = m_config.GetObjectID(dbApplication, True)

			' Zero or a negative ID adds no object condition.
			If lObjectID > 0 Then
				strFilter = " AND " & _
				"operations.ObjectID" & " = " & CStr(lObjectID)
			End If

			' The four branches cover every combination of the two bounds; with neither bound the
			' string stays as it is.
			If (ucDateFilter.FormattedDateFrom Is Nothing) AndAlso _
				(ucDateFilter.FormattedDateTo Is Nothing) Then
				strFilter += ""
			ElseIf (Not (ucDateFilter.FormattedDateFrom Is Nothing)) AndAlso _
				(ucDateFilter.FormattedDateTo Is Nothing) Then
				strFilter += " AND operations.Date >= '" & _
					ucDateFilter.FormattedDateFrom & "'"
			ElseIf (ucDateFilter.FormattedDateFrom Is Nothing) AndAlso _
				(Not (ucDateFilter.FormattedDateTo Is Nothing)) Then
				strFilter += " AND operations.Date <= '" & _
					ucDateFilter.FormattedDateTo & "'"
			ElseIf (Not (ucDateFilter.FormattedDateFrom Is Nothing)) AndAlso _
				(Not (ucDateFilter.FormattedDateTo Is Nothing)) Then
				strFilter += " AND operations.Date >= '" & _
					ucDateFilter.FormattedDateFrom & "' AND " & _
					"operations.Date <= '" & _
					ucDateFilter.FormattedDateTo & "'"
			End If

			Return strFilter
		End Function

		''' <summary>
		''' Creates new DataGridViewColumns in order to keep a specific order of sorting
		''' When the user clicks on the column header new sort will be applied to all columns
		''' </summary>
		Private Sub CreateDataGridViewColumns()
			' Multi-select lets btnOK_Click gather several documents at once from SelectedRows.
			dgView.MultiSelect = True
			Dim colDocumentNo As New Controls.MIDataGridViewTextBoxColumn()
			colDocumentNo.HeaderText = Resources.Dictionary.GetResource("strHeaderTextDocument")
			colDocumentNo.Name = "DocumentNo"
			colDocumentNo.DataPropertyName = "Acct"
			' The weight is read from saved state under the DataPropertyName, with 40 as default;
			' SaveControlsState writes under the same key, so the two must stay in sync.
			colDocumentNo.FillWeight = GetColumnWeight("Acct", 40)
			' Pads the number to ten digits, e.g. 42 is shown as 0000000042.
			colDocumentNo.DefaultCellStyle.Format = "0000000000"
			colDocumentNo.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
			' Programmatic mode means a header click does not sort by itself; dgView_MouseUp maps
			' header clicks to the radio buttons and GetSortString.
			colDocumentNo.SortMode = DataGridViewColumnSortMode.Programmatic
			dgView.Columns.Add(colDocumentNo)

			Dim colPartner As New Controls.MIDataGridViewTextBoxColumn()
			colPartner.SortMode = DataGridViewColumnSortMode.Programmatic
			colPartner.HeaderText = Resources.Dictionary.GetResource("strHeaderTextPartner")
			colPartner.Name = "Partner"
			colPartner.DataPropertyName = "Company"
			colPartner.FillWeight = GetColumnWeight("Company", 60)
			dgView.Columns.Add(colPartner)

			' The object column has index 2, which dgView_MouseUp does not map to a radio button,
			' so clicking its header does not change the sort.
			Dim colObject As New Controls.MIDataGridViewTextBoxColumn()
			colObject.SortMode = DataGridViewColumnSortMode.Programmatic
			colObject.HeaderText = Resources.Dictionary.GetResource("strObject")
			colObject.Name = "Object"
			colObject.DataPropertyName = "ObjectName"
			colObject.FillWeight = GetColumnWeight("ObjectName", 50)
			dgView.Columns.Add(colObject)

			Dim colDocumentDate As New Controls.MIDataGridViewTextBoxColumn()
			colDocumentDate.SortMode = DataGridViewColumnSortMode.Programmatic
			colDocumentDate.HeaderText = Resources.Dictionary.GetResource("strHeaderTextDate")
			colDocumentDate.Name = "DocumentDate"
			colDocumentDate.DataPropertyName = "DocDate"
			colDocumentDate.FillWeight = GetColumnWeight("DocDate", 30)
			' Dates use the system short date pattern and format provider rather than the thread
			' culture.
			colDocumentDate.DefaultCellStyle.FormatProvider = CommonModule.SystemDTFI()
			colDocumentDate.DefaultCellStyle.Format = CommonModule.SystemDTFI().ShortDatePattern
			colDocumentDate.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
			dgView.Columns.Add(colDocumentDate)

			Dim colOperator As New Controls.MIDataGridViewTextBoxColumn()
			colOperator.SortMode = DataGridViewColumnSortMode.Programmatic
			colOperator.HeaderText = Resources.Dictionary.GetResource("strOperator")
			colOperator.Name = "OperatorName"
			colOperator.DataPropertyName = "OperatorName"
			colOperator.FillWeight = GetColumnWeight("OperatorName", 40)
			dgView.Columns.Add(colOperator)


			Dim colDocumentSum As New Controls.MIDataGridViewTextBoxColumn()
			colDocumentSum.SortMode = DataGridViewColumnSortMode.Programmatic
			colDocumentSum.HeaderText = Resources.Dictionary.GetResource("strRPTValue")
			colDocumentSum.Name = "DocumentSum"
			colDocumentSum.DataPropertyName = "Total"
			colDocumentSum.FillWeight = GetColumnWeight("Total", 30)
			' Totals are shown with two decimals, e.g. 12.5 as 12.50.
			colDocumentSum.DefaultCellStyle.Format = "0.00"
			colDocumentSum.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
			dgView.Columns.Add(colDocumentSum)

			' Header height grows to fit headers that wrap onto more lines.
			dgView.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize

			' Stays True only when every column weight is one of the default values 30, 40, 50 or
			' 60.
			Dim isDefaultWeight As Boolean = True
			Dim weights As New List(Of Single)
			' The weights are copied first and written back after the minimum widths are set, so
			' that the proportions of the columns are kept.
			For Each column As DataGridViewColumn In dgView.Columns
				weights.Add(column.FillWeight)
				If (column.FillWeight <> 30 AndAlso column.FillWeight <> 40 AndAlso column.FillWeight <> 50 AndAlso column.FillWeight <> 60) Then
					isDefaultWeight = False
				End If
			Next
			'due to the fact that NEW!!! culture will set by default the current OS culture we need to set
			' the column width manually even though just.
			If isDefaultWeight Then
				Dim gridGraphics As Graphics = dgView.CreateGraphics()

				Dim strings As String()
				Dim currentStr As String
				Dim length As Integer
				Dim maxWidth As Integer

				For Each column As DataGridViewColumn In dgView.Columns
					maxWidth = 0
					' The minimum width is the widest single word of the header plus 13 pixels, so
					' a header may wrap at spaces but no word is cut. For a two-word header the
					' longer word's measured width plus 13 is used.
					strings = column.HeaderText.Split(New Char() {" "c})
					For Each currentStr In strings
						length = CInt(gridGraphics.MeasureString(currentStr, dgView.ColumnHeadersDefaultCellStyle.Font).Width) + 13
						If length > maxWidth Then
							maxWidth = length
						End If
					Next
					column.MinimumWidth = maxWidth
				Next
				Dim i As Integer = 0
				For Each column As DataGridViewColumn In dgView.Columns
					column.FillWeight = weights(i)
					i += 1
				Next
			End If
		End Sub

		''' <summary>
		''' Returns the saved fill weight for a column, or the default, converted to Single.
		''' </summary>
		Private Function GetColumnWeight(ByVal columnName As String, ByVal defaultWeight As Single) As Single
			Return CSng(_statePersistency.ReadState(columnName, "FillWeight", defaultWeight))
		End Function

		''' <summary>
		''' Builds the modify-source choices as text/value rows. With Lot on there are two rows,
		''' otherwise three; in both cases index 0 is NoChange, which LoadData and LoadControlsState
		''' rely on when they force index 0.
		''' </summary>
		Private Sub FillCbModifySourceDoc()
			Dim dt As New DataTable()

			dt.Columns.AddRange(New DataColumn() {New DataColumn("Text", GetType(String)), New DataColumn("ModifySourceDoc", GetType(TModifySourceDoc))})

			dt.Rows.Add(Dictionary.GetResource("strNoChange"), TModifySourceDoc.NoChange)

			If m_config.Lot Then
				dt.Rows.Add(Dictionary.GetResource("chbDeleteSourceDoc.Text"), TModifySourceDoc.DeleteSourceDoc)
			Else
				'The option 'Delete source document' should work only in case of a changed document resulting from transformation, based on a lot.
				dt.Rows.Add(Dictionary.GetResource("strDeleteChangeSourceDoc"), TModifySourceDoc.DeleteChangeSourceDoc)
				dt.Rows.Add(Dictionary.GetResource("strDeleteChangeTransformed"), TModifySourceDoc.DeleteChangeTransformed)
			End If

			' DeleteSourceDocument reads SelectedValue through ValueMember and casts it to
			' TModifySourceDoc.
			cbModifySourceDoc.DataSource = dt
			cbModifySourceDoc.DisplayMember = "Text"
			cbModifySourceDoc.ValueMember = "ModifySourceDoc"
		End Sub

		''' <summary>
		''' Must run after the combos and the modify-source list are filled, because the saved
		''' values are indices into them.
		''' </summary>
		Private Sub LoadControlsState()
			_statePersistency.ReadTypeProperties("DocumentTransformation", Me)

			' Suppresses the reload that the source combo's SelectedIndexChanged would otherwise
			' start while the indices are restored.
			refreshData = False
			cbTransformFrom.SelectedIndex = CType(_statePersistency.ReadState("FilterFrom", "SelectedIndex", 0), Integer)
			cbTransformTo.SelectedIndex = CType(_statePersistency.ReadState("FilterTo", "SelectedIndex", 0), Integer)
			Dim selectedIndex As Integer = CType(_statePersistency.ReadState("ModifySourceDoc", "SelectedIndex", 0), Integer)

			' A saved index past the end falls back to 0; e.g. index 2 saved without Lot, then
			' restored with Lot on, where only indices 0–1 exist.
			If selectedIndex > (cbModifySourceDoc.Items.Count - 1) Then
				cbModifySourceDoc.SelectedIndex = 0
			Else
				cbModifySourceDoc.SelectedIndex = selectedIndex
			End If

			' If the combo is disabled, the restored choice is kept in the field and NoChange is
			' shown in its place.
			If Not cbModifySourceDoc.Enabled Then
				cbModifySourceDocSelectedIndex = cbModifySourceDoc.SelectedIndex
				cbModifySourceDoc.SelectedIndex = 0
			End If

			' Loading is allowed again before the date filter is restored, so the date range
			' change can load data.
			refreshData = True

			ucDateFilter.DateRangeSelectedIndex = CType(_statePersistency.ReadState("DateFilter", "SelectedIndex", 1), Integer)
			' Only when the selected range has ID 5 are the explicit saved dates restored, after
			' which the list is loaded directly.
			If ucDateFilter.SelectedDateRange.ID = 5 Then
				ucDateFilter.DateFrom = CType(_statePersistency.ReadState("FilterByDate", "DateFrom", Date.Now), Date)
				ucDateFilter.DateTo = CType(_statePersistency.ReadState("FilterByDate", "DateTo", Date.Now), Date)
				LoadData()
			End If

			' Setting a radio button to Checked raises CheckedChanged, which re-sorts the loaded
			' view by that button's Tag.
			chbOrderDesc.Checked = CType(_statePersistency.ReadState("SortType", "IsDesc", False), Boolean)
			chbFilter.Checked = CType(_statePersistency.ReadState("chbFilter", "Checked", False), Boolean)

			If CType(_statePersistency.ReadState("rdbByDocument", "Checked", False), Boolean) Then
				rdbByDocument.Checked = True
			End If

			If CType(_statePersistency.ReadState("rdbByCompany", "Checked", False), Boolean) Then
				rdbByCompany.Checked = True
			End If

			If CType(_statePersistency.ReadState("rdbByDate", "Checked", False), Boolean) Then
				rdbByDate.Checked = True
			End If

			If CType(_statePersistency.ReadState("rdbBySum", "Checked", False), Boolean) Then
				rdbBySum.Checked = True
			End If
		End Sub

		''' <summary>
		''' Writes every persisted setting and the column weights into the state object, then saves
		''' it to the file.
		''' </summary>
		Private Sub SaveControlsState()
			_statePersistency.WriteTypeProperties("DocumentTransformation", Me)
			_statePersistency.WriteState("FilterFrom", "SelectedIndex", cbTransformFrom.SelectedIndex)
			_statePersistency.WriteState("FilterTo", "SelectedIndex", cbTransformTo.SelectedIndex)
			' The remembered choice is put back into the combo before it is written, so the saved
			' index is the user's real choice even when the combo was showing NoChange while
			' disabled.
			cbModifySourceDoc.SelectedIndex = cbModifySourceDocSelectedIndex
			_statePersistency.WriteState("ModifySourceDoc", "SelectedIndex", cbModifySourceDoc.SelectedIndex)


			_statePersistency.WriteState("DateFilter", "SelectedIndex", ucDateFilter.DateRangeSelectedIndex)
			' The dates are stored as formatted strings and converted back to Date in
			' LoadControlsState.
			_statePersistency.WriteState("FilterByDate", "DateFrom", ucDateFilter.FormattedDateFrom)
			_statePersistency.WriteState("FilterByDate", "DateTo", ucDateFilter.FormattedDateTo)


			_statePersistency.WriteState("chbFilter", "Checked", chbFilter.Checked)
			_statePersistency.WriteState("SortType", "IsDesc", chbOrderDesc.Checked)
			_statePersistency.WriteState("rdbByDocument", "Checked", rdbByDocument.Checked)
			_statePersistency.WriteState("rdbByCompany", "Checked", rdbByCompany.Checked)
			_statePersistency.WriteState("rdbByDate", "Checked", rdbByDate.Checked)
			_statePersistency.WriteState("rdbBySum", "Checked", rdbBySum.Checked)

			' Weights are keyed by DataPropertyName, the same keys GetColumnWeight reads.
			For Each column As DataGridViewColumn In dgView.Columns
				If Not String.IsNullOrEmpty(column.DataPropertyName) Then
					_statePersistency.WriteState(column.DataPropertyName, "FillWeight", column.FillWeight)
				End If
			Next

			_statePersistency.Save(stateFileName)
		End Sub

		''' <summary>
		''' Searches a separate view over the same table with the same sort, so the RowFilter on
		''' viewData is untouched. Int32 columns match by equality ("Acct=42"); string columns match
		''' by prefix ("Ab" finds "Abc Ltd"). The first match's keys are then looked up in viewData
		''' and the current row is moved there.
		''' </summary>
		Private Sub Find(ByVal Field As String, ByVal Value As String)
			Dim dv As New DataView(viewData.Table)
			dv.Sort = viewData.Sort

			' For a column of any other type no filter is set, so the first row in sort order is
			' taken.
			If dv.Table.Columns.Item(Field).DataType.FullName = "System.Int32" Then
				dv.RowFilter = Field & "=" & Value
			ElseIf dv.Table.Columns.Item(Field).DataType.FullName = "System.String" Then
				dv.RowFilter = Field & " LIKE '" & QualifyRowFilter(Value) & "%'"
			End If

			If dv.Count > 0 Then
				SearchArray(0) = dv(0)("Acct")
				SearchArray(1) = dv(0)("Company")
				SearchArray(2) = dv(0)("DocDate")
				SearchArray(3) = dv(0)("OperatorName")
				SearchArray(4) = dv(0)("Total")

				' DataView.Find needs key values in the same order as the sort columns, which
				' GetSearchArray supplies; it returns -1 when nothing matches.
				Dim iRet As Integer = viewData.Find(Me.GetSearchArray())
				If (iRet <= dv.Table.Rows.Count) And (iRet >= 0) Then
					Me.Cm.Position = iRet
				End If
			End If
		End Sub

		''' <summary>
		''' Puts the primary sort column first and the others in the order GetSortString uses.
		''' Example: "Company" gives {Company, Acct, DocDate, OperatorName, Total}, matching
		''' "Company, Acct, DocDate, OperatorName, Total". Any other column returns Nothing.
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
			End Select
			Return Nothing
		End Function

		''' <summary>
		''' Reads Acct from viewData at the grid's row index, which works because the grid is bound
		''' to that view in the same order; on failure it shows the error and returns 0.
		''' </summary>
		Private Function GetAcct(ByVal rowIndex As Integer) As Long
			Dim lAcct As Long

			Try
				lAcct = CType(viewData(rowIndex)("Acct"), Long)
			Catch e As Exception
				ErrorReport.ShowError(e, "DocumentTransformation.GetAcct", "")
				lAcct = 0
			End Try

			Return lAcct
		End Function

		''' <summary>
		''' Changes only the direction: when the same column is chosen again it toggles m_Order and
		''' the check box. A different column is left to rdButtons_CheckedChanged, which keeps the
		''' current direction.
		''' </summary>
		Private Sub ChangeSorting(ByVal oldCol As String, ByVal newCol As String, ByVal Sender As Object)
			If oldCol = newCol Then
				Select Case m_Order
					Case " DESC"
						m_Order = String.Empty
						chbOrderDesc.Checked = False
					Case ""
						m_Order = " DESC"
						chbOrderDesc.Checked = True
				End Select
				' An empty-string sender skips the re-sort here; the Load handler and
				' dgView_MouseUp pass "" and re-sort themselves afterwards.
				If Sender.ToString() <> "" Then
					rdButtons_CheckedChanged(Sender, New System.EventArgs())
				End If
			End If
		End Sub

		''' <summary>
		''' Builds the sort string from the primary column plus m_Order, followed by the other
		''' columns ascending as tie-breakers. Example: DocDate with " DESC" gives "DocDate DESC,
		''' Acct, Company, OperatorName, Total". The match is case-insensitive, and an unknown
		''' column falls back to Acct.
		''' </summary>
		Private Function GetSortString() As String
			Dim strOrder As String = String.Empty
			Select Case strSortColumn.ToUpperInvariant()
				Case "Acct".ToUpperInvariant()
					strOrder = "Acct" & m_Order & ", Company, DocDate, OperatorName, Total"
				Case "Company".ToUpperInvariant()
					strOrder = "Company" & m_Order & ", Acct, DocDate, OperatorName, Total"
				Case "DocDate".ToUpperInvariant()
					strOrder = "DocDate" & m_Order & ", Acct, Company, OperatorName, Total"
				Case "Total".ToUpperInvariant()
					strOrder = "Total" & m_Order & ", Acct, Company, DocDate, OperatorName"
				Case "OperatorName".ToUpperInvariant()
					strOrder = "OperatorName" & m_Order & ", Acct, Company, DocDate, Total"
				Case Else
					strOrder = "Acct" & m_Order & ", Company, DocDate, OperatorName, Total"
			End Select
			Return strOrder
		End Function

		''' <summary>
		''' Runs incremental search: numeric text works on Acct and any other text on Company. It
		''' either filters the view (filter box checked) or clears the filter and moves to the first
		''' match.
		''' </summary>
		Private Sub Find(ByVal Search As String)
			If CommonModule.MI_IsNumber(Search) Then
				' The column is set before the radio button is checked, so the CheckedChanged it
				' raises sorts by this column using the current direction.
				strSortColumn = "Acct"
				viewData.Sort = "Acct, Company, DocDate, OperatorName, Total"
				rdbByDocument.Checked = True

				If chbFilter.Checked Then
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
					' A leading asterisk turns the prefix match into a contains match: "*bank"
					' gives "Company LIKE '%bank%'".
					If Search.Length > 0 AndAlso (Search.Substring(0, 1) = "*") Then
						viewData.RowFilter = "Company LIKE '%" & QualifyRowFilter(Search.Substring(1)) & "%'"
					Else
						viewData.RowFilter = "Company LIKE '" & QualifyRowFilter(Search) & "%'"
					End If
				Else
					viewData.RowFilter = String.Empty
					Find("Company", Search)
				End If

			End If
		End Sub

		''' <summary>
		''' Enter confirms like OK when OK is enabled. F5 reloads the list and then returns the
		''' selection to the document that was current.
		''' </summary>
		Private Sub DocumentTransformation_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
			Select Case e.KeyData
				'if press enter than OK button click
				Case Keys.Return
					If btnOK.Enabled Then
						btnOK_Click(sender, e)
					End If
				Case Keys.F5
					Dim lastSelectedRowAcct As Long
					' With no rows the remembered number stays 0.
					If (viewData.Table.Rows.Count > 0) Then
						lastSelectedRowAcct = GetAcct(dgView.CurrentRow.Index)
					End If

					LoadData()

					If viewData.Table.Rows.Count > 0 Then
						Find("Acct", CStr(lastSelectedRowAcct))
					End If
			End Select
		End Sub

		''' <summary>
		''' The order of the steps matters: the state file is loaded before the columns are built
		''' (weights), the combos and modify list are filled before LoadControlsState (indices), and
		''' the descending direction is applied last.
		''' </summary>
		Private Sub DocumentTransformation_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
			Try
				LocalizeControlsByLanguage()
				CommonModule.SetHelpKeyword(Me, Dictionary.GetResource("strHelpDocTransform"))

				dgView.Type = Controls.MIDataGridView.DataGridViewType.ComboBoxDataGridView

				stateFileName = String.Concat("Transformation2_XML.dat")

				_statePersistency.Load(stateFileName)
				CreateDataGridViewColumns()

				cbTransformTo.Items.Clear()

				' Argument order sets the combo indices that are saved and restored, so reordering
				' changes what a saved index selects.
				FillCombo(cbTransformFrom, CommonModule.TOperType.OPER_SALE, _
				  CommonModule.TOperType.OPER_DELIVERY, CommonModule.TOperType.OPER_PRODUCTION, _
				  CommonModule.TOperType.OPER_COMPLEX_PRODUCTION, CommonModule.TOperType.OPER_TRANSFER, _
					CommonModule.TOperType.OPER_WASTE, CommonModule.TOperType.OPER_WRITEOFF, _
				  CommonModule.TOperType.OPER_REFUND, CommonModule.TOperType.OPER_DEBIT_NOTE, CommonModule.TOperType.OPER_CREDIT_NOTE, _
				  CommonModule.TOperType.OPER_CONSIGNMENT, CommonModule.TOperType.OPER_HELPCONSIGNMENT, _
				  CommonModule.TOperType.OPER_ORDER, CommonModule.TOperType.OPER_OFFER, _
				  CommonModule.TOperType.OPER_PROFORM, CommonModule.TOperType.OPER_REQUEST, CommonModule.TOperType.OPER_REVISION)


				FillCombo(cbTransformTo, CommonModule.TOperType.OPER_SALE, _
				CommonModule.TOperType.OPER_DELIVERY, CommonModule.TOperType.OPER_TRANSFER, _
				CommonModule.TOperType.OPER_WASTE, CommonModule.TOperType.OPER_WRITEOFF, _
				CommonModule.TOperType.OPER_REFUND, CommonModule.TOperType.OPER_DEBIT_NOTE, CommonModule.TOperType.OPER_CREDIT_NOTE, _
				CommonModule.TOperType.OPER_CONSIGNMENT, CommonModule.TOperType.OPER_ORDER, _
				CommonModule.TOperType.OPER_OFFER, CommonModule.TOperType.OPER_PROFORM, _
				CommonModule.TOperType.OPER_REQUEST, CommonModule.TOperType.OPER_GUARANTEE_CARD, _
				CommonModule.TOperType.OPER_REVISION)

				FillCbModifySourceDoc()
				LoadControlsState()

				Cm = CType(dgView.BindingContext(viewData), CurrencyManager)
				' When descending was saved, ChangeSorting with the same column toggles m_Order
				' from empty to " DESC". The empty-string sender skips its own re-sort, and the
				' matching radio handler is called here to sort and re-find the row. OperatorName
				' has no case, so it is not re-sorted here.
				If chbOrderDesc.Checked = True Then
					ChangeSorting(strSortColumn, strSortColumn, String.Empty)
					Select Case strSortColumn.ToUpperInvariant()
						Case "Acct".ToUpperInvariant() : rdButtons_CheckedChanged(rdbByDocument, EventArgs.Empty)
						Case "Company".ToUpperInvariant() : rdButtons_CheckedChanged(rdbByCompany, EventArgs.Empty)
						Case "DocDate".ToUpperInvariant() : rdButtons_CheckedChanged(rdbByDate, EventArgs.Empty)
						Case "Total".ToUpperInvariant() : rdButtons_CheckedChanged(rdbBySum, EventArgs.Empty)
						Case Else
					End Select
				End If

				' Selects the first row when data is present.
				If viewData.Table.Rows.Count > 0 Then
					Cm.Position = 0
				End If
			Catch ex As Exception
				ErrorReport.ShowError(ex, "DocumentTransformation_Load", "")
			End Try
		End Sub

		''' <summary>
		''' State is saved on every close, whether the dialog was confirmed or cancelled.
		''' </summary>
		Private Sub DocumentTransformation_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
			SaveControlsState()
		End Sub

		''' <summary>
		''' Collects the selected document numbers and maps the source and target captions to
		''' operation types. The target also yields the menu keys the user must hold. DialogResult
		''' is set, which closes the modal form, only when every key grants the increasing
		''' permission.
		''' </summary>
		Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
			If dgView.CurrentRow Is Nothing Then
				Return
			End If
			Dim formsToActivate As String()
			Dim pageName As String

			' The array is sized to the selected row count and filled in SelectedRows order from
			' the DocumentNo cell.
			m_docNumbers = New Integer(dgView.SelectedRows.Count - 1) {}
			For i As Integer = 0 To dgView.SelectedRows.Count - 1
				m_docNumbers(i) = CType(dgView.SelectedRows(i).Cells("DocumentNo").Value, Integer)
			Next

			' Captions are compared with the same resource strings used by FillCombo and LoadData,
			' so all three must match.
			Dim srcOp As String = cbTransformFrom.SelectedItem.ToString()
			If srcOp = Dictionary.GetResource("strDeliveryOp") Then
				m_srcOperType = CommonModule.TOperType.OPER_DELIVERY
			ElseIf srcOp = Dictionary.GetResource("strSaleOp") Then
				m_srcOperType = CommonModule.TOperType.OPER_SALE
			ElseIf srcOp = Dictionary.GetResource("strConsigGivingTooltip") Then
				m_srcOperType = CommonModule.TOperType.OPER_CONSIGNMENT
			ElseIf srcOp = Dictionary.GetResource("strHelpConsigAcct") Then
				m_srcOperType = CommonModule.TOperType.OPER_HELPCONSIGNMENT
			ElseIf srcOp = Dictionary.GetResource("strRequest") Then
				m_srcOperType = CommonModule.TOperType.OPER_REQUEST
			ElseIf srcOp = Dictionary.GetResource("strOffer") Then
				m_srcOperType = CommonModule.TOperType.OPER_OFFER
			ElseIf srcOp = Dictionary.GetResource("strProformInvoice") Then
				m_srcOperType = CommonModule.TOperType.OPER_PROFORM
			ElseIf srcOp = Dictionary.GetResource("strOrderOp") Then
				m_srcOperType = CommonModule.TOperType.OPER_ORDER
			ElseIf srcOp = Dictionary.GetResource("strWasteOp") Then
				m_srcOperType = CommonModule.TOperType.OPER_WASTE
			ElseIf srcOp = Dictionary.GetResource("strWriteOutToolbar") Then
				m_srcOperType = CommonModule.TOperType.OPER_WRITEOFF
			ElseIf srcOp = Dictionary.GetResource("strTransferOp") Then
				m_srcOperType = 7
			ElseIf srcOp = Dictionary.GetResource("strRefund") Then
				m_srcOperType = CommonModule.TOperType.OPER_REFUND
			ElseIf srcOp = Dictionary.GetResource("strDebitNote") Then
				m_srcOperType = CommonModule.TOperType.OPER_DEBIT_NOTE
			ElseIf srcOp = Dictionary.GetResource("strCreditNote") Then
				m_srcOperType = CommonModule.TOperType.OPER_CREDIT_NOTE
			ElseIf srcOp = Dictionary.GetResource("strProductionToolbar") Then
				m_srcOperType = CommonModule.TOperType.OPER_PRODUCTION
			ElseIf srcOp = Dictionary.GetResource("strComplexProductionTooltip") Then
				m_srcOperType = CommonModule.TOperType.OPER_COMPLEX_PRODUCTION
			ElseIf srcOp = Dictionary.GetResource("strRevisionOp") Then
				m_srcOperType = CommonModule.TOperType.OPER_REVISION
			Else
				Debug.Assert(False, "Source OperType for the selected operation is not set!")
			End If

			Dim destOp As String = cbTransformTo.SelectedItem.ToString()
			If destOp = Dictionary.GetResource("strDeliveryOp") Then
				m_ToOperType = CommonModule.TOperType.OPER_DELIVERY

				formsToActivate = New String() {"mnuOperations", "mnuOperDeliveries"}
			ElseIf destOp = Dictionary.GetResource("mnuEditDocsAdvancedPurchase.Text") Then
				m_ToOperType = CommonModule.TOperType.OPER_DELIVERY
				m_isAdvancedPurchase = True

				formsToActivate = New String() {"mnuOperations", "mnuOperManagement", "mnuOperManagementAdvancedPurchase"}
			ElseIf destOp = Dictionary.GetResource("strSaleOp") Then
				m_ToOperType = CommonModule.TOperType.OPER_SALE

				formsToActivate = New String() {"mnuOperations", "mnuOperSales"}
			ElseIf destOp = Dictionary.GetResource("strRequest") Then
				m_ToOperType = CommonModule.TOperType.OPER_REQUEST

				formsToActivate = New String() {"mnuOperations", "mnuOperManagement", "mnuOperManagementRequests"}
			ElseIf destOp = Dictionary.GetResource("strOffer") Then
				m_ToOperType = CommonModule.TOperType.OPER_OFFER
				formsToActivate = New String() {"mnuOperations", "mnuOperManagement", "mnuOperManagementOffers"}
			ElseIf destOp = Dictionary.GetResource("strProformInvoice") Then
				m_ToOperType = CommonModule.TOperType.OPER_PROFORM

				formsToActivate = New String() {"mnuOperations", "mnuOperManagement", "mnuOperManagementProforms"}
			ElseIf destOp = Dictionary.GetResource("strOrderOp") Then
				m_ToOperType = CommonModule.TOperType.OPER_ORDER

				formsToActivate = New String() {"mnuOperations", "mnuOperManagement", "mnuOperManagementOrders"}
			ElseIf destOp = Dictionary.GetResource("strWarrantyCard") Then
				m_ToOperType = CommonModule.TOperType.OPER_GUARANTEE_CARD

				formsToActivate = New String() {"mnuOperations", "mnuOperManagement", "mnuOperManagementGuarantees"}
			ElseIf destOp = Dictionary.GetResource("strConsigGivingTooltip") Then
				m_ToOperType = CommonModule.TOperType.OPER_CONSIGNMENT

				formsToActivate = New String() {"mnuOperations", "mnuOperConsignation", "mnuOperConsignationGive"}
			ElseIf destOp = Dictionary.GetResource("strTransferOp") Then
				m_ToOperType = CommonModule.TOperType.OPER_TRANSFER

				formsToActivate = New String() {"mnuOperations", "mnuOperTransfer"}
			ElseIf destOp = Dictionary.GetResource("strWasteOp") Then
				m_ToOperType = CommonModule.TOperType.OPER_WASTE

				formsToActivate = New String() {"mnuOperations", "mnuOperWaste"}
			ElseIf destOp = Dictionary.GetResource("strWriteOutToolbar") Then
				m_ToOperType = CommonModule.TOperType.OPER_WRITEOFF

				formsToActivate = New String() {"mnuOperations", "mnuOperWriteOut"}
			ElseIf destOp = Dictionary.GetResource("strRefund") Then
				m_ToOperType = CommonModule.TOperType.OPER_REFUND

				formsToActivate = New String() {"mnuOperations", "mnuOperRefund"}
			ElseIf destOp = Dictionary.GetResource("strDebitNote") Then
				m_ToOperType = CommonModule.TOperType.OPER_DEBIT_NOTE

				formsToActivate = New String() {"mnuOperations", "mnuOperNotes", "mnuOperDebitNote"}
			ElseIf destOp = Dictionary.GetResource("strCreditNote") Then
				m_ToOperType = CommonModule.TOperType.OPER_CREDIT_NOTE

				formsToActivate = New String() {"mnuOperations", "mnuOperNotes", "mnuOperCreditNote"}
			ElseIf destOp = Dictionary.GetResource("strRevision") Then
				m_ToOperType = CommonModule.TOperType.OPER_REVISION

				formsToActivate = New String() {"mnuEdit", "mnuEditAdministrate", "mnuEditAdminRevision"}
			Else
				formsToActivate = New String() {}
				Debug.Assert(False, "Destination OperType for the selected operation is not set!")
			End If
			' The loop stops at the first key that does not grant increasing permission; e.g.
			' advanced purchase needs all three of its keys to pass.
			Dim allowTransform As Boolean = True
			For Each pageName In formsToActivate
				allowTransform = (UserSecurity.Security.GetControlSetting(pageName) = PermisionType.increasing)
				If Not allowTransform Then
					Exit For
				End If
			Next

			If allowTransform Then
				Me.DialogResult = DialogResult.OK
			Else
				' The denial message is built by inserting the target caption into the localized
				' format string.
				MIMessageBox.Show(String.Format(Dictionary.GetResource("strTransformationDenied"), cbTransformTo.SelectedItem), Dictionary.GetResource("strWarning"))
			End If
		End Sub

		''' <summary>
		''' Reloads for the new source type with the busy indicator shown around the load.
		''' </summary>
		Private Sub cbTransformFrom_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbTransformFrom.SelectedIndexChanged
			CommonModule.Busy(True)
			LoadData()
			CommonModule.Busy(False)
		End Sub

		''' <summary>
		''' Raised for both the button being unchecked and the one being checked; only the checked
		''' one changes the sort column from its Tag, which must hold one of the names GetSortString
		''' knows. The previously current document is then found again, so the selection follows it.
		''' </summary>
		Private Sub rdButtons_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdbByDate.CheckedChanged, rdbByCompany.CheckedChanged, rdbBySum.CheckedChanged, rdbByOperator.CheckedChanged, rdbByDocument.CheckedChanged
			If Not IsNothing(dgView.DataSource) AndAlso dgView.CurrentRow IsNot Nothing Then
				Dim lastSelectedRowAcct As Long

				If (viewData.Table.Rows.Count > 0) Then
					lastSelectedRowAcct = GetAcct(dgView.CurrentRow.Index)

					'Change the sort
					If CType(sender, Controls.MIRadioButton).Checked Then
						strSortColumn = CType(sender, Controls.MIRadioButton).Tag.ToString()
						viewData.Sort = GetSortString()
					End If
					Find("Acct", CStr(lastSelectedRowAcct))
				End If
			End If
			' Tells the Click that follows that this was a switch to a new button, so the
			' direction is not toggled.
			IsChanged = True
			dgView.Focus()
		End Sub

		''' <summary>
		''' Toggles the direction only when the click did not change the checked button, i.e. the
		''' same button was clicked again; then resets the flag.
		''' </summary>
		Private Sub rdbByCompany_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdbByOperator.Click, rdbByDocument.Click, rdbBySum.Click, rdbByDate.Click, rdbByCompany.Click
			If Not IsChanged Then
				ChangeSorting(strSortColumn, CType(sender, Controls.MIRadioButton).Tag.ToString(), sender)
			End If
			IsChanged = False
		End Sub

		''' <summary>
		''' Enter and line feed are swallowed here, since KeyDown already handles Return. Backspace
		''' removes the last character, printable characters are appended, and other control
		''' characters are ignored. Leading spaces are trimmed and the search runs on every
		''' keystroke.
		''' </summary>
		Private Sub ChooseDocumentForm_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
			If e.KeyChar = Chr(Keys.LineFeed) Or e.KeyChar = Chr(Keys.Return) Then
				e.Handled = True
			Else
				Dim strSearch As String = lbSearch.Text
				' Keys.Back has the value 8, the backspace character code.
				If (Asc(e.KeyChar) = Keys.Back) And (strSearch.Length > 0) Then
					strSearch = strSearch.Substring(0, strSearch.Length - 1)
				ElseIf (Asc(e.KeyChar) >= 32) Then
					strSearch &= e.KeyChar
				End If
				strSearch = strSearch.TrimStart()
				Find(strSearch)
				lbSearch.Text = strSearch
			End If
		End Sub

		''' <summary>
		''' Running the current search again applies or removes the row filter to match the new box
		''' state.
		''' </summary>
		Private Sub chbFilter_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chbFilter.CheckedChanged
			If lbSearch.Text <> String.Empty Then
				Find(lbSearch.Text)
			End If
			dgView.Focus()
		End Sub

		Private Sub ucDateFilter_DateFilterChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ucDateFilter.DateFilterChanged
			' Load Data
			LoadData()
		End Sub

		''' <summary>
		''' The choice is recorded only while enabled, so forcing index 0 on a disabled combo does
		''' not overwrite the user's choice.
		''' </summary>
		Private Sub cbModifySourceDoc_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbModifySourceDoc.SelectedIndexChanged
			If cbModifySourceDoc.Enabled Then
				cbModifySourceDocSelectedIndex = cbModifySourceDoc.SelectedIndex
			End If
		End Sub

		Public ReadOnly Property SelectedOperType() As CommonModule.TOperType
			Get
				Return m_ToOperType
			End Get
		End Property

		''' <summary>
		''' Returned as Integer; btnOK_Click fills it when OK is clicked.
		''' </summary>
		Public ReadOnly Property SourceOperType() As Integer
			Get
				Return m_srcOperType
			End Get
		End Property

		''' <summary>
		''' Nothing until OK has been clicked.
		''' </summary>
		Public ReadOnly Property DocNumbers() As Integer()
			Get
				Return m_docNumbers
			End Get
		End Property

		Public ReadOnly Property IsAdvancedPurchase() As Boolean
			Get
				Return m_isAdvancedPurchase
			End Get
		End Property

		''' <summary>
		''' Returns NoChange whenever the combo is disabled, whatever it shows; otherwise returns
		''' the selected enum value.
		''' </summary>
		Public ReadOnly Property DeleteSourceDocument() As TModifySourceDoc
			Get
				If Not cbModifySourceDoc.Enabled Then
					Return TModifySourceDoc.NoChange
				End If

				Return CType(cbModifySourceDoc.SelectedValue, TModifySourceDoc)
			End Get
		End Property

		''' <summary>
		''' Applies the current sort string again on each change of the list, so the view stays
		''' ordered by the chosen column and direction.
		''' </summary>
		Private Sub OnListChanged(ByVal sender As Object, ByVal args As ComponentModel.ListChangedEventArgs) Handles viewData.ListChanged
			viewData.Sort = GetSortString()
		End Sub

		Private Sub dgView_ColumnWidthChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewColumnEventArgs) Handles dgView.ColumnWidthChanged
			isResizing = True
		End Sub

		''' <summary>
		''' A double click on a row confirms the dialog; it is ignored with no rows or right after a
		''' header click.
		''' </summary>
		Private Sub dgView_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgView.DoubleClick
			If dgView.RowCount < 1 OrElse isHeaderClicked Then
				Return
			End If
			btnOK_Click(sender, e)
		End Sub

		''' <summary>
		''' On a header click, maps the column index to its radio button and checks it, which raises
		''' CheckedChanged when the button changes. ChangeSorting is passed "" so it only toggles
		''' the direction when the column is the same one. The explicit handler call then sorts and
		''' re-finds the current row. IsChanged is reset because no radio Click follows.
		''' </summary>
		Private Sub dgView_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles dgView.MouseUp
			Dim hti As DataGridView.HitTestInfo = CType(sender, Controls.MIDataGridView).HitTest(e.X, e.Y)
			If dgView.RowCount < 1 Then
				Return
			End If
			If hti.Type = DataGridViewHitTestType.ColumnHeader AndAlso Not isResizing Then
				isHeaderClicked = True
				Dim strOldSortColumn As String = strSortColumn
				Select Case hti.ColumnIndex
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

				' An unmapped column such as index 2 leaves the sender as the grid, so this test
				' fails and the sort is unchanged.
				If TypeOf (sender) Is Controls.MIRadioButton Then
					CType(sender, Controls.MIRadioButton).Checked = True
					ChangeSorting(strOldSortColumn, CType(sender, Controls.MIRadioButton).Tag.ToString(), "")
					rdButtons_CheckedChanged(sender, New EventArgs())
					IsChanged = False
				End If
			Else
				isHeaderClicked = False
			End If
			' Cleared on every mouse-up, so only the mouse-up right after a resize is ignored.
			isResizing = False
		End Sub

		''' <summary>
		''' Gives rows whose data has an IsDefault column set to True a distinct text color. With
		''' skins on, the skin's colors are used; without them the window color is used when the row
		''' is selected and a fixed RGB color otherwise.
		''' </summary>
		Private Sub dgView_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles dgView.CellFormatting
			' The header row has index -1 and is skipped.
			If e.RowIndex > -1 Then
				Dim currentRow As DataRowView = CType(dgView.Rows(e.RowIndex).DataBoundItem, DataRowView)
				If Not currentRow Is Nothing Then
					If currentRow.DataView.Table.Columns.Contains("IsDefault") AndAlso Not IsDBNull(CType(dgView.Rows(e.RowIndex).DataBoundItem, DataRowView).Item("IsDefault")) AndAlso CBool(CType(dgView.Rows(e.RowIndex).DataBoundItem, DataRowView).Item("IsDefault")) Then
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
		End Sub

#End Region

	End Class
End Namespace
