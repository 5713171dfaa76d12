' Designer-side part of a form class: it declares the form's combo box, text box, check box, label
' and group box fields, and releases the component container on disposal. It also holds a database
' reference shared by all instances, plus a per-instance configuration and flag.
Imports System.Data.SqlDbType
Imports Telbebex.CommonLibrary
Imports Telbebex.Controls
Imports Telbebex.CommonModule
Imports Telbebex.Data
Imports Telbebex.DatabaseLayer
Imports Telbebex.MsgBox
Imports Telbebex.Nomenclatures
Imports Telbebex.Reports
Imports Telbebex.WarehousePro.ClsTests
Imports System.Security.Cryptography
Imports System.Collections.Generic
Imports Telbebex.Setup


Namespace WarehousePro

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class ExportToAccountingForm
	Inherits Controls.MIForm

	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		' Finally guarantees the base form's Dispose still runs even when disposing the container
		' throws.
		Try
			' The container is disposed only on an explicit Dispose call and only if it was ever
			' created, since it stays Nothing when no components were added.
			If disposing AndAlso components IsNot Nothing Then
				components.Dispose()
			End If
		Finally
			MyBase.Dispose(disposing)
		End Try
	End Sub

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	''' <summary>
	''' WithEvents lets Handles clauses bind to these controls, and assigning a new control to a
	''' field moves those handlers to it.
	''' </summary>
	Friend WithEvents cmbReceivedInvoicesFilter As Controls.MIComboBox
	Friend WithEvents cmbPurchasesFilter As Controls.MIComboBox
	Friend WithEvents cmbIssuedInvoicesFilter As Controls.MIComboBox
	Friend WithEvents cmbSalesFilter As Controls.MIComboBox
	Friend WithEvents cmbCashStatementFilter As Controls.MIComboBox
	Friend WithEvents cmbDebitNotesFilter As Controls.MIComboBox
	Friend WithEvents cmbCreditNotesFilter As Controls.MIComboBox
	Friend WithEvents lblObject As Controls.MILabel
	Friend WithEvents cmbObjects As Controls.MIComboBox
	Friend WithEvents grpPurchases As Controls.MIGroupBox
	Friend WithEvents tbReceiveCreditNotesDateTo As Controls.MITextBox
	Friend WithEvents tbReceiveCreditNotesDateFrom As Controls.MITextBox
	Friend WithEvents cmbReceiveCreditNotesFilter As Controls.MIComboBox
	Friend WithEvents chbReceiveCreditNotes As Controls.MICheckBox
	Friend WithEvents tbReceiveDebitNotesDateTo As Controls.MITextBox
	Friend WithEvents tbReceiveDebitNotesDateFrom As Controls.MITextBox
	Friend WithEvents cmbReceiveDebitNotesFilter As Controls.MIComboBox
	Friend WithEvents chbReceiveDebitNotes As Controls.MICheckBox
	Friend WithEvents grpSales As Controls.MIGroupBox

	''' <summary>
	''' Shared, so every instance of the form reads and writes the same Database reference.
	''' </summary>
	Private Shared dbAppl As Telbebex.Data.Database
	Private config As Telbebex.Setup.Configuration
	Private serializationFlag As Boolean

End Class
End Namespace
