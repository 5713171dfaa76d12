Namespace Operations
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RevisionForm
    Inherits Telbebex.Operations.OperationsForm

    ''' <summary>Cleans used resources.</summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        RemoveHandler dgView.ColumnHeaderMouseClick, AddressOf Me.dgView_ColumnHeaderMouseClick
        RemoveHandler dgView.CurrentCellChanged, AddressOf Me.dgView_CurrentCellChanged

        RemoveHandler mnuAutoFillQuantities.Click, AddressOf mnuAutoFillQuantities_Click

        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'lblPartner
        '
        Me.tbPartner.Visible = False
        Me.lblPartner.Visible = False
        '
        'RevisionForm
        '
        Me.Name = "RevisionForm"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
End Namespace
