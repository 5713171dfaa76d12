' Shows the payment types in a grid and lets the user add, edit and delete them through buttons,
' F2, F3, Delete or a double-click. The PaymentTypes object built on Load holds both databases and
' is the shared source for loading, the in-use check and deletion, so Load must run before any
' other handler. Edit and delete refuse rows with ID 1 to 5 and show a warning instead. After an
' edit dialog returns OK, or a delete is confirmed, the grid is reloaded from the database.
Imports Telbebex.Common.CommonModule
Imports Telbebex.Controls
Imports Telbebex.Data
Imports Telbebex.Resources

Namespace Operations
Public Class PaymentTypesForm

#Region " Declarations "

	''' <summary>
	''' Created in the Load handler rather than the constructor, so it is Nothing until the form has
	''' loaded.
	''' </summary>
	Private objPaymentTypes As PaymentTypes
    Private dbApplication As Database
    Private dbReplication As Database

#End Region

#Region " Designer "

	Public Sub New(ByVal dbApp As Database, ByVal dbRepl As Database)
		' This call is required by the Windows Form Designer.
		InitializeComponent()

		' Add any initialization after the InitializeComponent() call.
		dbApplication = dbApp
		dbReplication = dbRepl
		dgView.Type = Telbebex.Controls.MIDataGridView.DataGridViewType.Full

		dgView.MultiSelect = False
		CreateDataGridViewColumns()
		' With auto-generation off, setting the data source in Load keeps the grid to the two
		' columns built just above.
		dgView.AutoGenerateColumns = False
	End Sub

#End Region

#Region " Events "

    Private Sub PaymentTypesForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
		SetHelpKeyword(Me, Dictionary.GetResource("strHelpPaymentTypes"))

		objPaymentTypes = New PaymentTypes(dbApplication, dbReplication)
		dgView.DataSource = objPaymentTypes.GetPaymentTypes()
	End Sub

	Private Sub PaymentTypesForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
		' KeyData includes modifier keys, so only the bare key matches here; Shift+F2, for
		' example, falls through and does nothing.
		Select Case e.KeyData
			Case Keys.F2
				btnNew_Click(sender, e)
			Case Keys.F3
				btnEdit_Click(sender, e)
			Case Keys.Delete
				btnDelete_Click(sender, e)
		End Select
	End Sub

	Private Sub btnNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNew.Click
		Dim frmEdit As New PaymentTypesEditForm(dbApplication, dbReplication)
		If frmEdit.ShowDialog = DialogResult.OK Then
			' Passing True makes BindData move the selection to the last row after reloading.
			BindData(True)
		End If
	End Sub

	Private Sub btnEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEdit.Click
		Dim ID As Integer, ptID As Integer

        ' With no current row, ID stays 0, which passes the guard below, so the edit form is
        ' opened with ID 0.
        If dgView.CurrentRow IsNot Nothing Then
            ' The bound rows must expose ID and PaymentMethod columns, read through the
            ' DataRowView behind the current grid row.
            With CType(dgView.CurrentRow.DataBoundItem, DataRowView)
                ID = CInt(.Item("ID"))
                ptID = CInt(.Item("PaymentMethod"))
            End With
        End If

        ' Delete uses the same ID list, so a change here should be made in both handlers.
        If ID = 1 OrElse _
        ID = 2 OrElse _
        ID = 3 OrElse _
        ID = 4 OrElse _
        ID = 5 Then
            MIMessageBox.Show(Dictionary.GetResource("strServicePaymentTypeError"), _
                              Dictionary.GetResource("strWarning"), _
                              MIMessageBox.MIMessageBoxButtons.OK, _
                              MIMessageBox.MIMessageBoxIcon.Error)
            Return
        End If

        Dim frmEdit As New PaymentTypesEditForm(dbApplication, dbReplication, ID)
		If frmEdit.ShowDialog = DialogResult.OK Then
            BindData()
		End If
    End Sub

	Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
		Dim ID As Integer

        If dgView.CurrentRow IsNot Nothing Then
            With CType(dgView.CurrentRow.DataBoundItem, DataRowView)
                ID = CInt(.Item("ID"))
            End With
        End If

        If ID = 1 OrElse _
        ID = 2 OrElse _
        ID = 3 OrElse _
        ID = 4 OrElse _
        ID = 5 Then
            MIMessageBox.Show(Dictionary.GetResource("strServicePaymentTypeError"), _
                              Dictionary.GetResource("strWarning"), _
                              MIMessageBox.MIMessageBoxButtons.OK, _
                              MIMessageBox.MIMessageBoxIcon.Error)
            Return
        End If

        ' Checked before the confirmation prompt, so the user is never asked to confirm a deletion
        ' that would then be refused.
        If objPaymentTypes.PaymentTypeUsedInOperation(ID) Then
            MIMessageBox.Show(Dictionary.GetResource("strPaymentTypeUsedError"), _
                              Dictionary.GetResource("strWarning"), _
                              MIMessageBox.MIMessageBoxButtons.OK, _
                              MIMessageBox.MIMessageBoxIcon.Error)
            Return
        End If

        If MIMessageBox.Show(Dictionary.GetResource("strConfirmPaymentTypeDeleting"), _
             Dictionary.GetResource("strWarning"), _
             MIMessageBox.MIMessageBoxButtons.YesNo, _
             MIMessageBox.MIMessageBoxIcon.Warning) = MIMessageBox.DialogResult.Yes Then

            objPaymentTypes.Delete(ID)
            BindData()
        End If
    End Sub

	Private Sub dgView_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgView.DoubleClick
		btnEdit_Click(sender, e)
	End Sub

#End Region

#Region " Private methods "

	Private Sub CreateDataGridViewColumns()
		Dim dgvColumn As New MIDataGridViewTextBoxColumn
		With dgvColumn
			.HeaderText = Dictionary.GetResource("strHeaderName")
			.Name = "Name"
            ' DataPropertyName binds the column to the column of the same name in the table
            ' returned by GetPaymentTypes.
            .DataPropertyName = "Name"
			.FillWeight = 60
		End With
		dgView.Columns.Add(dgvColumn)

		dgvColumn = New MIDataGridViewTextBoxColumn
		With dgvColumn
			.HeaderText = Dictionary.GetResource("strHeaderTextType")
			.Name = "TypeName"
            .DataPropertyName = "TypeName"
			.FillWeight = 40
		End With
		dgView.Columns.Add(dgvColumn)
	End Sub

	Private Sub BindData(Optional ByVal selectItem As Boolean = False)
        dgView.DataSource = objPaymentTypes.GetPaymentTypes()

		If selectItem Then
			' Subtracting 2 skips the grid's trailing new-row placeholder when it exists; with 5
			' records and a placeholder, Rows.Count is 6 and index 4 is chosen, and without it
			' Count is 5 and index 4 is chosen again.
			dgView.CurrentCell = dgView.Rows(dgView.Rows.Count - If(dgView.NewRowIndex >= 0, 2, 1)).Cells(0)
			dgView.Rows(dgView.Rows.Count - If(dgView.NewRowIndex >= 0, 2, 1)).Selected = True
		End If
    End Sub

#End Region

End Class
End Namespace
