' Shows a consignment return or receipt in the shared operations form and adapts its controls to
' the operation type. The constructor fills the header and grid from a renewed consignment. The
' Load handler then locks the header fields and shows either navigation or options. PaintData
' flags quantities against the consigned amounts. Moving to another document reloads the
' consignment, its fields and its goods in that order, and SaveChanges saves only when the
' connection check passes.
Imports Telbebex.Common
Imports Telbebex.Database
Imports Telbebex.Common.CommonModule
Imports Telbebex.Resources
Imports Telbebex.Controls
Imports Newtonsoft.Json
Namespace Operations
    Public Class ConsignationReturnForm
        Inherits OperationsForm

        ''' <summary>
        ''' For a renewed consignment, the partner, object and operator fields and the grid are
        ''' filled from the operation before InitializeComponent runs. Otherwise they stay as the
        ''' base form leaves them.
        ''' </summary>
        Sub New(ByVal op As ConsignationReturn)
            MyBase.New(op)

            If op.IsConsignRenew Then
                LoadNomenclatures()
                tbPartner.Text = op.PartnerName
                tbObject.Text = op.ObjectName
                tbOperator.Text = op.OperatorName
                dgView.DataSource = op.OperationTable
            End If
            InitializeComponent()
            m_consignReturn = op
        End Sub

        ''' <summary>
        ''' Holds the operation passed to the constructor, typed as a consignment return. It is
        ''' assigned last in the constructor, so the members that read it are the ones that run from
        ''' Load onward.
        ''' </summary>
        Private m_consignReturn As ConsignationReturn

        Public ReadOnly Property ConsignReturn As ConsignationReturn
            Get
                Return m_consignReturn
            End Get
        End Property

        Private Sub ConsignationSaleForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
            InitConsignationReturnControls()
        End Sub

        Private Sub InitConsignationReturnControls()
            ' Partner and object come from the consignment, so they are not editable, and the grid
            ' takes no new rows.
            tbPartner.Enabled = False
            tbObject.Enabled = False
            dgView.AllowNewRow = False

            If isLotActive Then
                dgLots.ReadOnly = m_consignReturn.Options.ReadOnlyLots
            End If

            ' Document navigation and the options button are complementary: consignment receipts
            ' (ConsignationInc) get options but no navigation, and the returns get the reverse: the
            ' navigation loads the consignment a return gives back (GoToNextDocument).
            btnDocLast.Visible = (m_consignReturn.OperType <> TOperType.ConsignationInc)
            btnDocNext.Visible = (m_consignReturn.OperType <> TOperType.ConsignationInc)
            btnDocFirst.Visible = (m_consignReturn.OperType <> TOperType.ConsignationInc)
            btnDocPrevious.Visible = (m_consignReturn.OperType <> TOperType.ConsignationInc)
            btnOptions.Visible = (m_consignReturn.OperType = TOperType.ConsignationInc)

            ' In the options menu, every entry is hidden except auto-fill.
            If btnOptions.Visible Then
                For Each item As MIMenuItem In mnuOptionsContext.MenuItems
                    item.Visible = False
                Next
                mnuAutoFillQuantities.Visible = True
            End If
        End Sub

        Private Sub mnuAutoFill_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAutoFillQuantities.Click
            ' Copies each row's consigned quantity into its entered quantity and overwrites
            ' anything typed. For example, a row consigned at 12 gets 12.
            For Each row As DataGridViewRow In dgView.Rows
                row.Cells.Item("Quantity").Value = row.Cells.Item("ConsigQuantity").Value
            Next
        End Sub

        Protected Overrides Sub PaintData(ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs)
            If TypeOf dgView.Rows(e.RowIndex).DataBoundItem Is DataRowView Then
                Dim row As DataRowView = CType(dgView.Rows(e.RowIndex).DataBoundItem, DataRowView)

                ' The tooltip is cleared on every formatting pass, so a warning disappears once
                ' the quantity no longer triggers it.
                dgView.Rows(e.RowIndex).Cells.Item("Quantity").ToolTipText = String.Empty
                If CBool(row.Item("PaintDuplicate")) AndAlso dgView.Columns.Contains("Name") AndAlso e.ColumnIndex = dgView.Columns("Name").Index Then
                    e.CellStyle.ForeColor = Color.Red
                End If
                ' Quantity checks apply only outside Edit state and only when the PaintQtty option
                ' is on. A quantity above the consigned one, such as 5 against 3, turns red with a
                ' tooltip naming the item, and also its lot when lots are configured. Otherwise,
                ' on a return, a nonzero quantity on a row flagged PaintQtty turns red with a
                ' not-enough tooltip.
                If e.ColumnIndex = dgView.Columns("Quantity").Index AndAlso m_operation.OperState <> TOperationState.Edit AndAlso m_operation.Options.PaintQtty Then
                    If CDbl(row.Item("Quantity")) > CDbl(row.Item("ConsigQuantity")) Then
                        e.CellStyle.ForeColor = Color.Red
                        If m_operation.Config.Lot Then
                            dgView.Rows(e.RowIndex).Cells.Item("Quantity").ToolTipText = String.Format(Dictionary.GetResource("strInvalidConsigQuantityLots"), row.Item("Name"), row.Item("LotName"))
                        Else
                            dgView.Rows(e.RowIndex).Cells.Item("Quantity").ToolTipText = String.Format(Dictionary.GetResource("strInvalidConsigQuantity"), row.Item("Name"))
                        End If
                    ElseIf m_operation.OperType = TOperType.ConsignationReturn AndAlso CBool(row.Item("PaintQtty")) AndAlso Val(row.Item("Quantity")) <> 0 Then
                        e.CellStyle.ForeColor = Color.Red
                        If m_operation.Config.Lot Then
                            dgView.Rows(e.RowIndex).Cells.Item("Quantity").ToolTipText = String.Format(m_operation.GetResourceString("strInvalidEnoughQttyLots"), row.Item("Name"), row.Item("LotName"))
                        Else
                            dgView.Rows(e.RowIndex).Cells.Item("Quantity").ToolTipText = String.Format(m_operation.GetResourceString("strInvalidEnoughQtty"), row.Item("Name"))
                        End If
                    End If
                End If
            End If
        End Sub

        Protected Overrides Sub GoToNextDocument(ByVal nextDocNumber As Integer)
            ' In Edit, New and View states the number is taken as a consignment to load, and a
            ' number of -1 or below loads nothing. Other states fall back to the base navigation.
            Select Case m_consignReturn.OperState
                Case TOperationState.Edit, TOperationState.New, TOperationState.View
                    Busy(True)
                    If nextDocNumber > -1 Then
                        m_consignReturn.ConsignationDocNumber = nextDocNumber
                        m_consignReturn.LoadConsignation(m_consignReturn.ConsignationDocNumber)
                        FillOperationFields()
                        ' The goods of the consignment's location, as a location chosen in its field loads them.
                        LoadGoods(False)
                        lblCaption.Text = m_operation.GetCaptionText
                    End If
                Case Else
                    MyBase.GoToNextDocument(nextDocNumber)
            End Select
        End Sub

        Protected Overrides Sub FocusOnDataGridView()
            ' A header field's Leave as an edit in the grid ends (Mono passes the focus through it) keeps the cell the user is on.
            If ActiveControl Is dgView AndAlso dgView.CurrentCell IsNot Nothing Then Return
            dgView.Focus()
            ' Assumes the grid has at least one row and a Quantity column. Editing starts in the
            ' first row's quantity cell.
            dgView.CurrentCell = dgView.Rows(0).Cells("Quantity")
            dgView.CurrentCell.Selected = True
            dgView.BeginEdit(False)
        End Sub

        Public Sub SaveChanges()
            ' When the connection check fails, nothing is saved and no message is raised here.
            If m_operation.CheckConnection Then SaveOperation()
        End Sub

    End Class
End Namespace
