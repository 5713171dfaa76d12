' Drives the order entry form for an Order operation. On load for any state other than Edit, it
' shows the options button, hides receipt printing, and sets the include-VAT item from VAT
' registration and the user's permission. For Bulgaria, Greece and Serbia it unchecks that item
' through a click. RefreshQuantity fills each row's StoreQuantity column, either from lot stock
' summed per good and lot or from the good's quantity.
Option Strict On
Option Explicit On

Namespace Operations
Public Class OrderForm
	Private m_order As Order
    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <param name="opOrder">Order</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal opOrder As Order)
        MyBase.New(opOrder)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        m_order = opOrder

        ' Add any initialization after the InitializeComponent() call.
    End Sub

	Private Sub OrderForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) _
                            Handles MyBase.Load
		If m_operation.OperState <> Common.CommonModule.TOperationState.Edit Then
			Me.btnOptions.Visible = True
			' A disabled item is unchecked before its Enabled state is worked out again, so an old
			' check mark is not kept.
			If Me.mnuIncludeVAT.Enabled = False Then Me.mnuIncludeVAT.Checked = False
			' The permission key uses the "mnuOperSales" prefix plus the item name, and the item
			' is enabled only when it is Available and VAT registration is on.
			Me.mnuIncludeVAT.Enabled = (m_operation.Config.VATRegistration AndAlso Security.UserSecurity.Security.GetControlSetting("mnuOperSales" & Me.mnuIncludeVAT.Name) = Common.PermisionType.Available)
            Me.mnuPrintReceipt.Visible = False

			If m_operation.Config.Country = Common.CommonModule.TCountry.Bulgaria _
                Or m_operation.Config.Country = Common.CommonModule.TCountry.Greece _
                Or m_operation.Config.Country = Common.CommonModule.TCountry.Serbia Then
				If Me.mnuIncludeVAT.Checked Then
					' PerformClick runs the item's click handling, not only its check state.
					Me.mnuIncludeVAT.PerformClick()
				End If
			End If
			If Me.mnuIncludeVAT.Enabled = False Then Me.mnuIncludeVAT.Checked = False
		End If
	End Sub

    ''' <summary>
    ''' Refresh goods quantities in goods pricelist 
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub RefreshQuantity()

        ' Calculate quantities
        If isLotActive Then
            ' Tracks the goods already loaded, so FillGoodLots runs once per distinct GoodID even
            ' when several rows share it.
            Dim goodIDlist As New List(Of Integer)
            m_operation.LotsInOperation.Clear()

            For Each row As DataRow In m_operation.OperationTable.Rows
                If Not goodIDlist.Contains(CInt(row("GoodID"))) Then
                    goodIDlist.Add(CInt(row("GoodID")))
                    m_operation.FillGoodLots(CInt(row("GoodID")))
                End If
            Next

            ' Every StoreQuantity is reset to 0 so the additions below start from zero, not from
            ' an earlier refresh.
            For Each row As DataRow In m_operation.OperationTable.Rows
                row("StoreQuantity") = 0
            Next

            For Each r As DataRow In m_operation.LotsInOperation.Rows
                ' Only the first row matching the lot's good and lot name is updated, because of
                ' Exit For; a later duplicate row keeps 0.
                For Each row As DataRow In m_operation.OperationTable.Rows
                    Dim od As OperationData = m_operation.GetOperationRow(row)
                    If CInt(r("GoodID")) = od.GoodID AndAlso r("LotName").ToString = od.Lot Then

                        ' After the reset, the values are equal only when the lot's StoreQtty is
                        ' 0; for example, 0 and 5 gives 0 + 5 = 5.
                        If od.StoreQuantity = CDbl(r("StoreQtty")) Then
                            Exit For ' no need to modify it

                        Else
                            od.StoreQuantity += CDbl(r("StoreQtty"))
                            m_operation.ModifyOperationRow(row, od)
                            Exit For

                        End If
                    End If
                Next
            Next

        Else
            'Дали е коректно завъдено в множеството?
            Dim od As OperationData
            For Each row As DataRow In m_operation.OperationTable.Rows
                od = m_operation.GetOperationRow(row)
                m_goods.Find(od.GoodID)

                ' Rows with GoodID 0 or less are left alone, although Find is still called for
                ' them.
                If od.StoreQuantity <> m_goods.Good.Qtty And od.GoodID > 0 Then
                    od.StoreQuantity = m_goods.Good.Qtty
                    m_operation.ModifyOperationRow(row, od)
                End If
            Next
        End If

    End Sub
End Class
End Namespace
