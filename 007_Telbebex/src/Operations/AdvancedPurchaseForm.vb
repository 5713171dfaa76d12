' Adapts the delivery form to AdvancedPurchase. The DisplaySum column stays writable and is
' calculated in the grid, so a line total can be typed. The options button is shown except when
' editing.
#Region " Imports "
Imports Telbebex.Controls
Imports Telbebex.Common.CommonModule
#End Region

Namespace Operations
Partial Public Class AdvancedPurchaseForm
    Inherits DeliveryForm

#Region " Declarations "

    
#End Region

#Region " Constructor and destructors "

    Sub New(ByVal opPurchase As AdvancedPurchase)
        MyBase.New(opPurchase)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.m_operation.OperationTable.Columns("DisplaySum").ReadOnly = False
    End Sub

#End Region

#Region " Methods "

    Protected Overrides Sub OnOperationsFormLoad()
        MyBase.OnOperationsFormLoad()
        CType(dgView.Columns("DisplaySum"), MIDataGridViewTextBoxColumn).PerformCalculation = True
        If m_operation.OperState <> TOperationState.Edit Then
            btnOptions.Visible = True
        End If

    End Sub

    Protected Overrides Sub SetSpecificOperationDataValues(ByRef opData As OperationData)
        ' VATValue is copied into VATPercent, which FillSpecificDataInOperationRow writes to the
        ' row's VATPercent column.
        opData.VATPercent = opData.VATValue
    End Sub

#End Region

End Class
End Namespace
