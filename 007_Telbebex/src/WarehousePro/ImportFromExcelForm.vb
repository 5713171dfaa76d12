' Declares the designer-side half of a partial form: its child controls, its private working
' state, and its disposal. The controls include four WizardPage panels, a WizardControl, combo
' boxes, text boxes, check boxes, navigation buttons, and grids for parameters and preview. The
' fields hold an xlsgen engine, workbook and worksheet, DataTables, a DataView, database and
' configuration references, and pricing flags. Dispose releases the components container before
' handing off to the base class.
Imports Telbebex.Common
Imports Telbebex.Controls
Imports Telbebex.Data
Imports Telbebex.DictionaryProvider
Imports Telbebex.Nomenclatures
Imports Telbebex.Reports
Imports Telbebex.Setup

Imports xlsgen

Namespace WarehousePro
    <Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
    Partial Public Class ImportFromExcelForm
        Inherits MIForm

        ''' <summary>
        ''' Designer-owned container. Dispose frees it only when it is not Nothing, so it may stay
        ''' unassigned if no component was ever added.
        ''' </summary>
        Private components As System.ComponentModel.IContainer

        ''' <summary>
        ''' WithEvents lets handlers bind to these controls through Handles clauses, and rebinds
        ''' those handlers whenever a field is reassigned.
        ''' </summary>
        Friend WithEvents pnlImportFile As Telbebex.Controls.WizardPage
        Friend WithEvents btnBrowse As Telbebex.Controls.MIButton
        Friend WithEvents btnOpen As Telbebex.Controls.MIButton
        Friend WithEvents lblTitleImport As Telbebex.Controls.MILabel
        Friend WithEvents tbImportFile As Telbebex.Controls.MITextBox
        Friend WithEvents lblImportFile As Telbebex.Controls.MILabel
        Friend WithEvents lblObject As Telbebex.Controls.MILabel
        Friend WithEvents lblPartner As Telbebex.Controls.MILabel
        Friend WithEvents lblLine As Telbebex.Controls.MILabel
        Friend WithEvents cmbOperation As Telbebex.Controls.MIComboBox
        Friend WithEvents lblOperation As Telbebex.Controls.MILabel
        Friend WithEvents cmbUser As Telbebex.Controls.MIComboBox
        Friend WithEvents cmbObject As Telbebex.Controls.MIComboBox
        Friend WithEvents tbPartners As Telbebex.Controls.MITextBox
        Friend WithEvents lblOperator As Telbebex.Controls.MILabel
        Friend WithEvents pnlParams As Telbebex.Controls.WizardPage
        Friend WithEvents dgParams As Telbebex.Controls.MIDataGridViewOperations
        Friend WithEvents lblParamsInfo As Telbebex.Controls.MILabel
        Friend WithEvents btnFinish As Telbebex.Controls.MIButton
        Friend WithEvents btnBack As Telbebex.Controls.MIButton
        Friend WithEvents btnNext As Telbebex.Controls.MIButton
        Friend WithEvents btnCancel As Telbebex.Controls.MIButton
        Friend WithEvents chbPreview As Telbebex.Controls.MICheckBox
        Friend WithEvents chbAddNewItems As Telbebex.Controls.MICheckBox
        Friend WithEvents pnlPreview As Telbebex.Controls.WizardPage
        Friend WithEvents dgPreview As Telbebex.Controls.MIDataGridView
        Friend WithEvents lblUserCaption As Telbebex.Controls.MILabel
        Friend WithEvents lblObjectCaption As Telbebex.Controls.MILabel
        Friend WithEvents lblPartnerCaption As Telbebex.Controls.MILabel
        Friend WithEvents lblUserPreview As Telbebex.Controls.MILabel
        Friend WithEvents lblObjectPreview As Telbebex.Controls.MILabel
        Friend WithEvents lblPartnerPreview As Telbebex.Controls.MILabel
        Friend WithEvents lblTotalVAT As Telbebex.Controls.MILabel
        Friend WithEvents lblVATShort As Telbebex.Controls.MILabel
        Friend WithEvents lblTotal As Telbebex.Controls.MILabel
        Friend WithEvents pnlFinish As Telbebex.Controls.WizardPage
        Friend WithEvents lblFinishInfo As Telbebex.Controls.MILabel
        Friend WithEvents lblTopSeparator As Telbebex.Controls.MILabel
        Friend WithEvents lblObjectFrom As Telbebex.Controls.MILabel
        Friend WithEvents ImportWizard As Telbebex.Controls.WizardControl
        Friend WithEvents cmbObjectFrom As Telbebex.Controls.MIComboBox

#Region "Private variables"

        Private currentPanelIndex As Integer
        ''' <summary>
        ''' The engine, workbook and worksheet are typed as xlsgen interfaces and classes, so any
        ''' code touching them depends on that library being registered.
        ''' </summary>
        Private xlsApp As CoXlsEngineClass
        Private objWorkbook As IXlsWorkbook
        Private objWorksheet As IXlsWorksheet

        ''' <summary>
        ''' A constant bare file name with no directory part, so any path built from it alone
        ''' resolves against the process's current directory.
        ''' </summary>
        Private Const tempFile As String = "~tmpxls.xls"

        Private isExcelLoaded As Boolean
        Private isInit As Boolean
        Private dtOperationDetails As DataTable
        Private dtPreview As DataTable
        Private defaultVATValue As Double
        Private curr As Currency
        Private m_OperType As TOperType
        Private m_objectID, m_userID As Integer
        Private dvGoods As DataView
        Private partnersInstance As Partners
        Private m_rowIndices As ValidationRowIndex
        Private dbApplication As Database
        Private m_Config As Configuration
        Private dtSetup As DataTable
        Private hasSetupSheet As Boolean

        ''' <summary>
        ''' Setup sheet name, kept next to the dtSetup and hasSetupSheet fields declared above.
        ''' </summary>
        Private Const setupSheetName As String = "Setup"
        ''' <summary>
        ''' Both limits are compile-time constants equal to 30, so changing either one requires a
        ''' rebuild.
        ''' </summary>
        Private Const maxColSeek As Integer = 30
        Private Const maxRowSeek As Integer = 30

        ''' <summary>
        ''' Constant integer offsets, declared next to initialFormSize, which holds a Size.
        ''' </summary>
        Private Const expandX As Integer = 300
        Private Const expandY As Integer = 50
        Private initialFormSize As Size

        Private m_partnerPriceGroup As GoodPriceGroup
        Private m_isAdvancedPurchase As Boolean
        Private m_isCreditNoteBySum As Boolean

#End Region ' #Private variables#

        ''' <summary>
        ''' DebuggerNonUserCode makes the debugger step over this method by default.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            ' The components are released only on the explicit path (disposing True). On the
            ' finalizer path they are skipped, because managed objects may already have been
            ' finalized.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
            ' The base class is called last and unconditionally, so MIForm's own cleanup runs on
            ' both paths.
            MyBase.Dispose(disposing)
        End Sub
    End Class
End Namespace
