' Declares the state of an MIForm-derived form for moving warehouse data in and out. That state
' includes datasets, Hashtable lookups, ArrayList collections of record IDs, and designer controls
' that pair From/To text boxes with combo boxes for each document kind. It also holds file name
' constants and three BackgroundWorker fields. None of the reference-type fields has an
' initializer, so each one stays Nothing until it is assigned.
Imports System.ComponentModel

Imports Telbebex.Common
Imports Telbebex.Controls
Imports Telbebex.Nomenclatures

Namespace WarehousePro
    Partial Public Class ImportExportOperations
        Inherits Telbebex.Controls.MIForm

#Region "Declarations"

        Private dsImportExport As DataSet
        Private dsInvoices As DataSet
        Private dsTemp As DataSet
        ''' <summary>
        ''' Shared, unlike the other datasets and tables, so every instance of the form sees the
        ''' same table and a change made through one is visible from another.
        ''' </summary>
        Private Shared dtDescription As DataTable

        ''' <summary>
        ''' Both flags have no initializer, so they read False until something sets them.
        ''' </summary>
        Private operationsLogExists As Boolean
        Private invoicesLogExists As Boolean


        Private htGoods As Hashtable
        Private htPartners As Hashtable
        Private htObjects As Hashtable
        Private htUsers As Hashtable
        Private htCurrencies As Hashtable
        Private htOperations As Hashtable
        Private htLots As Hashtable
        Private htObjectsInCashBook As Hashtable

        Private arrExistingGoodsIDs As ArrayList
        Private arrNonExistingGoodsIDs As ArrayList
        Private arrNonExistingPartnersIDs As ArrayList
        Private arrNonExistingObjectsIDs As ArrayList
        Private arrNonExistingUsersIDs As ArrayList

        Private arrPaymentTypesOldIDs As ArrayList
        Private arrPaymentTypesNewIDs As ArrayList

        Private m_UserName As String

        Private m_partners As Partners
        Private m_objects As Objects
        Private m_users As Users
        Private m_goods As Goods
        Private m_operation As Telbebex.Operations.operations


        ''' <summary>
        ''' Protected rather than Private, so forms derived from this class can read and set the
        ''' lock mode directly.
        ''' </summary>
        Protected operatorLock As CommonModule.OperatorLockMode

        Private dbApplication As Telbebex.Data.Database
        ''' <summary>
        ''' Raising this event with no handler attached does nothing, because VB's RaiseEvent skips
        ''' a Nothing delegate.
        ''' </summary>
        Public Event RecalculationProgressChanged As RecalculationProgressChangedEventHandler


        Private config As Telbebex.Setup.Configuration

        ''' <summary>
        ''' Bare file names with no directory part. Where the file lands depends on the path they
        ''' are combined with, or on the current directory if they are used alone.
        ''' </summary>
        Private Const operationsFile As String = "transfer.log"
        Private Const invoicesFile As String = "transferInvoices.log"
#End Region

        'Required by the Windows Form Designer
        Private components As System.ComponentModel.IContainer

        ''' <summary>
        ''' Friend and WithEvents, so any code in the assembly can reach these controls, and
        ''' handlers declared with Handles follow whichever instance is assigned.
        ''' </summary>
        Friend WithEvents btnCancel As Telbebex.Controls.MIButton
        Friend WithEvents btnOKtbpImport1 As Telbebex.Controls.MIButton
        Friend WithEvents tabImportExport As Telbebex.Controls.MITabControl
        Friend WithEvents tbpImport1 As System.Windows.Forms.TabPage
        Friend WithEvents tbpExport1 As System.Windows.Forms.TabPage
        Friend WithEvents TelbebexToolTip As System.Windows.Forms.ToolTip
        Friend WithEvents tbDeliveryTo As Telbebex.Controls.MITextBox
        Friend WithEvents tbDeliveryFrom As Telbebex.Controls.MITextBox
        Friend WithEvents lblDeliveryTo As Telbebex.Controls.MILabel
        Friend WithEvents lblDelivery As Telbebex.Controls.MILabel
        Friend WithEvents cmbDeliveryDocorDate As Telbebex.Controls.MIComboBox
        Friend WithEvents tbSaleTo As Telbebex.Controls.MITextBox
        Friend WithEvents tbSaleFrom As Telbebex.Controls.MITextBox
        Friend WithEvents lblSale As Telbebex.Controls.MILabel
        Friend WithEvents cmbSaleDocorDate As Telbebex.Controls.MIComboBox
        Friend WithEvents lblSaleTo As Telbebex.Controls.MILabel
        Friend WithEvents tbTransferTo As Telbebex.Controls.MITextBox
        Friend WithEvents tbTransferFrom As Telbebex.Controls.MITextBox
        Friend WithEvents lblTransfer As Telbebex.Controls.MILabel
        Friend WithEvents cmbTransferDocorDate As Telbebex.Controls.MIComboBox
        Friend WithEvents lblTransferTo As Telbebex.Controls.MILabel
        Friend WithEvents tbWasteTo As Telbebex.Controls.MITextBox
        Friend WithEvents tbWasteFrom As Telbebex.Controls.MITextBox
        Friend WithEvents lblWaste As Telbebex.Controls.MILabel
        Friend WithEvents cmbWasteDocorDate As Telbebex.Controls.MIComboBox
        Friend WithEvents lblWasteTo As Telbebex.Controls.MILabel
        Friend WithEvents tbWriteOutTo As Telbebex.Controls.MITextBox
        Friend WithEvents tbWriteOutFrom As Telbebex.Controls.MITextBox
        Friend WithEvents lblWriteOut As Telbebex.Controls.MILabel
        Friend WithEvents cmbWriteOutDocorDate As Telbebex.Controls.MIComboBox
        Friend WithEvents lblWriteOutTo As Telbebex.Controls.MILabel
        Friend WithEvents tbOfferTo As Telbebex.Controls.MITextBox

#Region "MWPLight Declarations"
        ''' <summary>
        ''' The percent sign is a literal character in this constant, and nothing in the string
        ''' replaces it. The export name beside it has no such marker.
        ''' </summary>
        Private Const dbImportFileName As String = "Transfer_%.imp"
        Private Const dbExportFileName As String = "Transfer.exp"

        Private Const newPartnerPrefix As String = "NewPartner:"
        Private Const newItemPrefix As String = "NewItem:"

        Private pathToDBFile As String

        Private ImportFiles As ArrayList

        Private statusMessage As String

        ''' <summary>
        ''' WithEvents lets handlers bind through Handles clauses. Reassigning the field detaches
        ''' them from the old worker and attaches them to the new one.
        ''' </summary>
        Private WithEvents bgwExchangeDataWHPL As BackgroundWorker

        ' Background worker variables. Use as little as possible.
        Private currentTableName As String
        Private currentImportFile As String
        Private goodsInstance As Goods
        Private docsCount As Integer
        Private currentDocIndex As Integer
        Private htDocNumbers As Hashtable
#End Region

#Region "Melsatix Declarations"

        ''' <summary>
        ''' Two separate workers, so export and import can each carry their own DoWork, progress and
        ''' completion handlers.
        ''' </summary>
        Private WithEvents bgwMelsatixExport As BackgroundWorker
        Private WithEvents bgwMelsatixImport As BackgroundWorker

#End Region

    End Class
End Namespace
