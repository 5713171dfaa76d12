' Holds the state of an operations document form built on MIForm: designer menu items, the data
' collections an operation draws on, and flags that steer editing, deletion, grouping, saving and
' printing. Two BindingSource fields and a draft creator carry grid data, and one semaphore is
' shared by every instance of the class. Native entry points from Serialization.dll are declared
' at the end; RY2_Read and RY2_Close take an integer handle.
Imports System.Threading
Imports System.ComponentModel
Imports Telbebex.Controls
Imports Telbebex.Common
Imports Telbebex.Common.CommonModule
Imports Telbebex.Common.MessageDialog
Imports Telbebex.Setup.Configuration
Imports Telbebex.Setup.Configuration.MainConfiguration
Imports Telbebex.Nomenclatures
Imports Telbebex.Nomenclatures.ChangeCalculateData
Imports Telbebex.Setup.Configuration.GeneralDeclarations.TLots
Imports Telbebex.Reports.Reports
Imports Telbebex.WarehousePro
Imports Telbebex.WarehousePro.ExchangeInfoWithServer
Namespace Operations
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class OperationsForm
    Inherits MIForm

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets handlers bind to these menu items through Handles clauses; assigning a new
    ''' item to a field moves those handlers from the old item to the new one.
    ''' </summary>
    Friend WithEvents mnuPrintBarcodes As Telbebex.Controls.MIMenuItem
    Friend WithEvents mnuOperInvoicePublish As Telbebex.Controls.MIMenuItem
    Friend WithEvents mnuWithoutZeroQuantities As Telbebex.Controls.MIMenuItem
    Friend WithEvents mnuSendDocByEMail As Telbebex.Controls.MIMenuItem
    Friend WithEvents mnuTransferPriceOut As Telbebex.Controls.MIMenuItem
    Friend WithEvents mnuAutomaticRequest As Telbebex.Controls.MIMenuItem
    Friend WithEvents mnuAutoFillQuantities As Telbebex.Controls.MIMenuItem
    Friend WithEvents lblUSN As Telbebex.Controls.MILabel

    ''' <summary>
    ''' These fields are Protected, so derived forms share the references to the operation and its
    ''' related goods, partners, objects, users and currency.
    ''' </summary>
    Protected m_operation As operations
    Protected m_goods As Goods
    Protected m_partners As Partners
    Protected m_objects As Objects
    Protected m_users As Users
    Protected m_currency As Currency


    Private additionalColumns As TAdditionalColumns
    Private htColumnsWidthCollection As Hashtable

    Protected operatorLock As Common.CommonModule.OperatorLockMode

    Private paymentMethod As TPaymentMethod

    Protected paintInvalidData As Boolean
    ''' <summary>
    ''' Deletion state is split across three Boolean fields, each starting as False.
    ''' </summary>
    Private deletingRowsFlag As Boolean
    Private isDeletionConfirmed As Boolean
    Private cannotDeleteAllRowsFlag As Boolean

    Private Const serializationIndex As String = "3"

    Private Const locationChangeOnLoad As Integer = 30

    Protected oldMeasure As String

    Protected previousCol As Integer
    Protected previousRow As Integer

    Protected qttyStringFormat As String
    Protected priceStringFormat As String

    Protected isPriceInHidden As Boolean
    Protected isLotActive As Boolean

    Protected printAction As PrintAction

    Protected IsSavingStarted As Boolean

    Private m_IsJalrilor As Boolean

    Private fromKeyDown As Boolean
    Private disableKeys As Boolean
    Protected customerEmail As String
    Protected customerPhone As String
    Protected customerTaxNumber As String

    Protected goodsLoaded As Boolean
    Protected isTouchScreen As Boolean

    ''     This flag indicates whether the Invoice should group the
    ''     similar items into one row. When this flag is ON the items with
    ''     same Good, Lot and Price are combined in one row.
    Protected isGroupSimilarItems As Boolean

    ''This flag indicates that the method DataGridViewOperations_ColumnHeaderMouseClick
    ''is called from automatic grouping
    Protected m_isGroupingStarted As Boolean

    Protected currentCellText As String

    Protected createNewOperationFlag As Boolean
    Protected createAdvancedPaymentFlag As Boolean
    ''' <summary>
    ''' The field is nullable, so Nothing stays distinct from an explicit True or False choice about
    ''' printing a receipt.
    ''' </summary>
    Protected mustPrintReceipt As Boolean?

    Private m_BindingSourceOperations As BindingSource
    Private m_BindingSourceLots As BindingSource

    Protected FPPrint As PrintToFiscalPrinterBase

    Protected RefundParams As RefundParameters

    Private m_AutoIncrementUSN As Integer

    ''' <summary>
    ''' Both events are public, so code outside the form can subscribe; the delegate types fix their
    ''' arguments.
    ''' </summary>
    Public Event m_FormClosed As m_FormClosedEventHandler

    Public Event ReportItemValueChanged As ReportItemValueChangedEventHandler

    Private draft As DraftCreator
    ''' <summary>
    ''' The field is Shared, so one semaphore reference is common to every OperationsForm instance
    ''' in the process; nothing here creates it, so it stays Nothing until assigned.
    ''' </summary>
    Private Shared m_Semaphore As Threading.Semaphore

    Private lastSortedColumn As String
    Private lastSortDirection As String

    Private m_autoFillPartner As Boolean

    Private m_hasKeepOldLocation As Boolean

    Private m_closingFlag As Boolean

#Region "Check Serialization.dll"

    ''' <summary>
    ''' A Declare without Ansi or Unicode marshals strings as ANSI, and the entry point is resolved
    ''' on the first call, which fails at run time if the library or export is absent.
    ''' </summary>
    Private Declare Function RY2_Find Lib "Serialization.dll" () As Integer

    ''' <summary>
    ''' Because hid is ByRef, the native function can hand a value back to the caller alongside its
    ''' Integer result.
    ''' </summary>
    Private Declare Function RY2_Open Lib "Serialization.dll" (ByVal mode As Integer, ByVal uid As UInteger, ByRef hid As UInteger) As Integer

    ''' <summary>
    ''' Because the String is passed ByRef, the native side can replace the caller's string with
    ''' what it reads.
    ''' </summary>
    Private Declare Function RY2_Read Lib "Serialization.dll" (ByVal handle As Integer, ByVal block_index As Integer, ByRef buffer512 As String) As Integer

    Private Declare Sub RY2_Close Lib "Serialization.dll" (ByVal handle As Integer)

#End Region


End Class
End Namespace
