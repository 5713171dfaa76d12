' Opens a consignment document, either directly or built from a consignation return. The return's
' rows, lots, partner, operator and object are copied into a new Consign, which is handed to the
' base operations form. The two load paths set up the options menu: the form's Load event and the
' OnOperationsFormLoad override both adjust the VAT and price menu items. After a price update on
' an edited document, purchase prices can be recalculated. The document number reported by the
' Consign's nextDocNumber event is kept for building the caption.
Imports Telbebex.Common
Imports Telbebex.Common.CommonModule
Imports Telbebex.Controls
Imports Telbebex.Operations
Imports System.Windows.Forms
Imports System.Data

Namespace Operations
Public Class ConsignForm
    Inherits Telbebex.Operations.OperationsForm

    Private m_consign As Consign
    ''' <summary>
    ''' Set only through SetDocNumber. With the first constructor no handler is attached, so it
    ''' stays 0 and the caption shows "0000000000".
    ''' </summary>
    Private m_docNumber As Integer

    Public Sub New(ByVal op As Consign)
        MyBase.New(op)
        InitializeComponent()

        m_consign = op
    End Sub

    ''' <summary>
    ''' Passes the converted return to the base constructor, then reads the Consign back from
    ''' MyBase.Operation so both refer to the same object. With isRenew, goods and names are loaded
    ''' and the grid is bound at once.
    ''' </summary>
    Public Sub New(ByVal op As ConsignationReturn, ByVal isRenew As Boolean)
        MyBase.New(InitConsignData(op))
        InitializeComponent()

        m_consign = DirectCast(MyBase.Operation, Consign)

        If isRenew Then
            LoadNomenclatures()
            LoadGoods(False)
            tbPartner.Text = op.PartnerName
            tbObject.Text = op.ObjectName
            tbOperator.Text = op.OperatorName

            dgView.DataSource = m_consign.OperationTable
        End If
        AddHandler m_consign.nextDocNumber, AddressOf SetDocNumber
    End Sub

    Private Sub ConsignForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        InitConsignControls()
        If m_operation.OperState <> TOperationState.Edit Then
            btnOptions.Visible = True
            If Not mnuIncludeVAT.Enabled Then
                'Setup can change the config after operation is loaded
                mnuIncludeVAT.Checked = False
            End If
            ' The item is enabled only when the config has VAT registration and the user's
            ' permission for this item, keyed under the sales menu, is Available.
            mnuIncludeVAT.Enabled = m_operation.Config.VATRegistration AndAlso _
                                    (Security.UserSecurity.Security.GetControlSetting("mnuOperSales" & mnuIncludeVAT.Name) = PermisionType.Available)
            mnuPrintReceipt.Visible = False
            ' For Bulgaria, Serbia and Montenegro, a checked VAT item is clicked, which runs its
            ' handler just as a user click would.
            If (m_operation.Config.Country = TCountry.Bulgaria Or _
                m_operation.Config.Country = TCountry.Serbia Or _
                m_operation.Config.Country = TCountry.Montenegro) AndAlso _
               mnuIncludeVAT.Checked Then
                mnuIncludeVAT.PerformClick()
            End If
            If Not mnuIncludeVAT.Enabled Then _
                mnuIncludeVAT.Checked = False
        End If
    End Sub

    Private Sub mnuUpdateSalePrices_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuUpdateSalePrices.Click
        mnuUpdateSalePrices.Checked = Not mnuUpdateSalePrices.Checked
        DirectCast(m_operation, Consign).UpdateSalePrices = mnuUpdateSalePrices.Checked
    End Sub

    ''' <summary>
    ''' Copies the return's rows and lots into a new Consign built on the same databases and config,
    ''' then copies the partner, operator and object IDs.
    ''' </summary>
    Private Shared Function InitConsignData(ByVal op As ConsignationReturn) As Consign
        Dim newConsign As Consign
        newConsign = New Consign(op.DatabaseApplication, op.DatabaseReplication, op.Config, False)
        Dim row As DataRow
        Dim count As Integer = 0
        For Each row In op.OperationTable.Rows
            newConsign.OperationTable.ImportRow(row)
            ' The counter indexes the row just imported. This lines up only while the new table
            ' starts empty: the third imported row is row 2. Each row is stamped with the current
            ' time.
            newConsign.OperationTable.Rows(count)("UserRealTime") = Date.Now
            count += 1
        Next

        ' Lots are copied only when the return has a lot set, and only from its "Lots" table.
        If op.OperationLots IsNot Nothing Then
            For Each row In op.OperationLots.Tables.Item("Lots").Rows
                newConsign.OperationLots.Tables.Item("Lots").ImportRow(row)
            Next
        End If

        newConsign.PartnerID = op.PartnerID
        newConsign.OperatorID = op.OperatorID
        newConsign.ObjectID = op.ObjectID
        Return newConsign
    End Function

    ''' <summary>
    ''' An edited document keeps its partner, object and existing rows, so those fields are locked
    ''' and no new grid row can be added.
    ''' </summary>
    Private Sub InitConsignControls()
        If m_consign.OperState = TOperationState.Edit Then
            tbPartner.Enabled = False
            tbObject.Enabled = False
            dgView.AllowNewRow = False
        End If
    End Sub

    ''' <summary>
    ''' True when no Delivery or ReceiveConsignationGiving operation has a higher Acct than
    ''' docNumber. For example, for document 50 with a delivery at Acct 51, the scalar is not
    ''' Nothing, so the result is False.
    ''' </summary>
    Private Function IsLastPurchase(ByVal docNumber As Integer) As Boolean
        Dim query As String = "SELECT ID FROM operations WHERE (OperType = ? OR OperType = ?) AND Acct > ?"
        Return m_operation.DatabaseApplication.ExecuteScalar(query, CInt(TOperType.Delivery), CInt(TOperType.ReceiveConsignationGiving), docNumber) Is Nothing
    End Function

    Protected Overrides Sub OnOperationsFormLoad()
        MyBase.OnOperationsFormLoad()
        ' Consignation giving hides the sale price option. Other types set up VAT and the sale
        ' price menu only when not editing.
        If m_operation.OperType = TOperType.ConsignationGiving Then
            mnuUpdateSalePrices.Visible = False
        Else
            If m_operation.OperState <> TOperationState.Edit Then
                btnOptions.Visible = True
                If Not mnuIncludeVAT.Enabled Then
                    'Setup can change the config after operation is loaded
                    mnuIncludeVAT.Checked = False
                End If
                mnuIncludeVAT.Enabled = m_operation.Config.VATRegistration AndAlso _
                                        (Security.UserSecurity.Security.GetControlSetting("mnuOperSales" & mnuIncludeVAT.Name) = PermisionType.Available)
                mnuPrintReceipt.Visible = False
                mnuUpdateSalePrices.Text = Resources.Dictionary.GetResource("lblAllowChangeSalePrice.Text")
                ' Pushes the menu's current check state to the Consign at once, so the setting
                ' applies even if the user never clicks the item.
                DirectCast(m_operation, Consign).UpdateSalePrices = mnuUpdateSalePrices.Checked
                If (m_operation.Config.Country = TCountry.Bulgaria Or _
                    m_operation.Config.Country = TCountry.Serbia Or _
                    m_operation.Config.Country = TCountry.Montenegro) AndAlso _
                   mnuIncludeVAT.Checked Then
                    mnuIncludeVAT.PerformClick()
                End If
                If Not mnuIncludeVAT.Enabled Then _
                    mnuIncludeVAT.Checked = False
                If m_operation.OperState = TOperationState.Edit AndAlso m_operation.Config.VATPrice Then
                    mnuCaluclatePriceByVAT.Checked = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' For consignation giving the base handles it. Otherwise a recalculation is offered only when
    ''' editing with lots inactive.
    ''' </summary>
    Protected Overrides Sub PostUpdatePrices()
        If m_operation.OperType = TOperType.ConsignationGiving Then
            MyBase.PostUpdatePrices()
        Else
            Dim question As String = m_operation.GetResourceString("strConfirmPriceRecalculation")
            Dim recalculate As New RecalculatePriceIn(m_operation.DatabaseApplication, m_operation.Config)

            Select Case m_operation.OperState
                Case TOperationState.Edit
                    If Not isLotActive Then
                        Select Case m_operation.Config.WorkMethod
                            Case Setup.Configuration.TWorkMethod.Stock
                                ' The default button is the second one (No), so pressing Enter
                                ' leaves prices unchanged.
                                If MIMessageBox.Show(question, m_operation.GetResourceString("strWarning"), MIMessageBox.MIMessageBoxButtons.YesNo, MIMessageBox.MIMessageBoxIcon.Question, MIMessageBox.MessageBoxDefaultButtonEx.Button2) = MIMessageBox.DialogResult.Yes Then
                                    recalculate.RecalculateDocument(TOperType.ReceiveConsignationGiving, m_operation.DocNumber, False)
                                End If
                            Case Setup.Configuration.TWorkMethod.ObjectStore
                                ' In object-store mode the offer is made only when documents are
                                ' not numbered per object and no later purchase-type document
                                ' exists.
                                If Not m_operation.Config.DocsByObjects AndAlso IsLastPurchase(m_operation.DocNumber) Then
                                    If MIMessageBox.Show(question, m_operation.GetResourceString("strWarning"), MIMessageBox.MIMessageBoxButtons.YesNo, MIMessageBox.MIMessageBoxIcon.Question, MIMessageBox.MessageBoxDefaultButtonEx.Button2) = MIMessageBox.DialogResult.Yes Then
                                        'Recalculate purchase prices accordingly to consign
                                        recalculate.RecalculateDocument(TOperType.ReceiveConsignationGiving, m_operation.DocNumber, False)
                                    End If
                                End If
                        End Select
                    End If
            End Select
        End If
    End Sub

    ''' <summary>
    ''' When editing, editing starts on the first row's Quantity cell, which needs at least one row
    ''' in the grid.
    ''' </summary>
    Protected Overrides Sub FocusOnDataGridView()
        If m_consign.OperState = TOperationState.Edit Then
            dgView.Focus()
            dgView.CurrentCell = dgView.Rows(0).Cells("Quantity")
            dgView.CurrentCell.Selected = True
            dgView.BeginEdit(False)
        Else
            MyBase.FocusOnDataGridView()
        End If
    End Sub

    ''' <summary>
    ''' A fixed set of display columns becomes read-only for the whole grid. The operation's own
    ''' read-only columns are then locked only in the current row's cells.
    ''' </summary>
    Protected Overrides Sub RestoreInvalidRow()
        Dim noEdit() As String = m_operation.GetReadOnlyColumns()
        ' Set all columns editable except these
        For Each column As DataGridViewColumn In dgView.Columns
            Select Case column.DataPropertyName
                Case "RowNumber", "DisplaySum", "ConsigPrice", "Code", "Barcode1", "Catalog1", "StoreQuantity"
                    column.ReadOnly = True
                Case Else
                    column.ReadOnly = False
            End Select
        Next

        For Each column As String In noEdit
            ' Columns can be optional and when missing don't throw error here
            If dgView.Columns.Contains(column) Then
                dgView.CurrentRow.Cells(column).ReadOnly = True
            End If
        Next

        If isLotActive Then
            dgLots.ReadOnly = m_operation.Options.ReadOnlyLots
        End If

    End Sub

    Public Sub SaveChanges()
        ' Saves only when the operation's connection check passes.
        If m_operation.CheckConnection Then
            SaveOperation()
        End If
    End Sub

    Private Sub SetDocNumber(ByVal docNumber As Integer)
        m_docNumber = docNumber
    End Sub

    Public Function GetCaption() As String
        ' Builds the caption as the caption text, a space, the "No" resource, the 10-digit padded
        ' number, "/" and the short date. For example, number 42 gives "0000000042/" followed by
        ' the date.
        Return String.Format("{0} {3}{1}/{2}", _
                             m_consign.GetCaptionText, _
                             Format(m_docNumber, "0000000000"), _
                             m_consign.DocDate.ToString("d", SystemDTFI), Resources.Dictionary.GetResource("strNo"))
    End Function
End Class
End Namespace
