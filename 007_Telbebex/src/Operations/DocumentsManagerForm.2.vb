' Sets up the documents manager form: the constructor creates and loads the goods, partner, object
' and user nomenclatures, and the Load handler then wires them into the filter textboxes'
' autocomplete. Load also restores the saved form and grid layout and picks up any column width
' tables that the restore left in the grids' Tag properties. It then builds the grid columns and
' sets the thread cultures. The nomenclatures must exist and be loaded before Load runs, because
' InitAutoComplete reads their AutoCompleteSource.
Imports System.ComponentModel
Imports System.Data.OleDb
Imports System.Threading
Imports System.Math
Imports Spire
Imports Spire.Pdf
Imports System.Drawing.Printing

Imports FPBase
Imports Telbebex.Data
Imports Telbebex.Common.CommonModule
Imports Telbebex.Common.DBModule
Imports Telbebex.Common.Serialization
Imports Telbebex.Controls
Imports Telbebex.Controls.MessageForm
Imports Telbebex.Setup
Imports Telbebex.Setup.Configuration
Imports Telbebex.Nomenclatures
Imports Telbebex.Reports
Imports Telbebex.Operations.Documents
Imports Telbebex.Common


Namespace Operations
Partial Public Class DocumentsManagerForm
    Inherits Telbebex.Controls.MIForm

    ''' <summary>
    ''' Fixed set of eleven operation types.
    ''' </summary>
    Private operTypes As New List(Of TOperType) From {TOperType.Sale, TOperType.otPurchase, TOperType.otVendorPayoff,
                                                  TOperType.otInvoice, TOperType.otWage, TOperType.otTransformation,
                                                  TOperType.otInventory, TOperType.otPrepayment, TOperType.otOperatePayments,
                                                  TOperType.otCashOutcomeOrder, TOperType.otCashIncomeOrder}

#Region "Declarations"
    Private m_SelectedOperations As New List(Of OperationResultInfo)
    Private m_Accts As New List(Of String)

    Private m_DataLoading As Boolean = False

    ' Colums collections
    Private itemsColumnsWidthCollection As New Hashtable

    ''' <summary>
    ''' Becomes True only as the last step of the Load handler, after the grids and cultures are set
    ''' up.
    ''' </summary>
    Private m_Loaded As Boolean = False

#End Region
    ''' <summary>
    ''' The database handles and configuration are assigned first because InitNomenclatures passes
    ''' them to each nomenclature, and InitNomenclatures must run before LoadNomenclatures, which
    ''' calls Load on the objects it creates.
    ''' </summary>
    Public Sub New(ByVal dbApp As Database, ByVal dbRep As Database, ByVal currentConfig As Configuration)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        dbApplication = dbApp
        dbReplication = dbRep
        m_config = currentConfig
        InitNomenclatures()
        LoadNomenclatures()
    End Sub

    ''' <summary>
    ''' Requires InitNomenclatures to have run; otherwise these fields are Nothing.
    ''' </summary>
    Private Sub LoadNomenclatures()
        m_goods.Load()
        m_partners.Load()
        m_objects.Load()
        m_users.Load()
    End Sub

    Private Sub InitNomenclatures()
        m_goods = New Goods(dbApplication, dbReplication, m_config)
        m_partners = New Partners(dbApplication, dbReplication, m_config)
        m_objects = New Objects(dbApplication, dbReplication, m_config)
        m_users = New Users(dbApplication, dbReplication, m_config)
    End Sub

    ''' <summary>
    ''' Each filter textbox suggests and appends from its matching nomenclature's
    ''' AutoCompleteSource, so this depends on the collections loaded in the constructor.
    ''' </summary>
    Private Sub InitAutoComplete()

        tbPartner.AutoCompleteSource = AutoCompleteSource.CustomSource
        tbPartner.AutoCompleteMode = AutoCompleteMode.SuggestAppend
        tbPartner.AutoCompleteCustomSource = m_partners.AutoCompleteSource

        tbObject.AutoCompleteSource = AutoCompleteSource.CustomSource
        tbObject.AutoCompleteMode = AutoCompleteMode.SuggestAppend
        tbObject.AutoCompleteCustomSource = m_objects.AutoCompleteSource

        tbUser.AutoCompleteSource = AutoCompleteSource.CustomSource
        tbUser.AutoCompleteMode = AutoCompleteMode.SuggestAppend
        tbUser.AutoCompleteCustomSource = m_users.AutoCompleteSource

        tbItem.AutoCompleteSource = AutoCompleteSource.CustomSource
        tbItem.AutoCompleteMode = AutoCompleteMode.SuggestAppend
        tbItem.AutoCompleteCustomSource = m_goods.AutoCompleteSource
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)

        If disposing Then
            ' free other state (managed objects).
            If components IsNot Nothing Then components.Dispose()
            ' Only the operations width table is cleared here; the items table is left as is.
            If operationsColumnsWidthCollection IsNot Nothing Then
                operationsColumnsWidthCollection.Clear()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private Sub DocumentsManagerForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        ' The form is translated before the comboboxes, autocomplete and date filter are
        ' initialized, and the saved layout is restored after that.
        TranslateForm()

        'Componets
        InitComboboxes()
        InitAutoComplete()
        InitDateFilter()

        ChangeButtonsState()
        LockUser()

        'Configurations
        Restore("docManager.dat", Me, dgvOperations, dgvItems)

        'Set columns prop
        Dim operationsCollection, itemsCollection As Hashtable
        ' A Tag is used only when its type is exactly Hashtable, because the check compares
        ' GetType rather than testing inheritance; any other Tag yields Nothing.
        operationsCollection = If(dgvOperations.Tag IsNot Nothing AndAlso dgvOperations.Tag.[GetType]() Is GetType(Hashtable), DirectCast(dgvOperations.Tag, Hashtable), Nothing)
        itemsCollection = If(dgvItems.Tag IsNot Nothing AndAlso dgvItems.Tag.[GetType]() Is GetType(Hashtable), DirectCast(dgvItems.Tag, Hashtable), Nothing)
        ' When no saved table is found, the existing default collection is kept rather than being
        ' replaced with Nothing.
        If operationsCollection IsNot Nothing Then
            operationsColumnsWidthCollection = operationsCollection
        End If
        If itemsCollection IsNot Nothing Then
            itemsColumnsWidthCollection = itemsCollection
        End If


        ' The columns are built only after the width tables have been chosen from the restored
        ' Tags.
        InitDataGridOperationsColumns()
        InitDataGridItemsColumns()

        ' The UI culture follows the configured language, while the formatting culture is set
        ' separately by SetCultureBG.
        Thread.CurrentThread.CurrentUICulture = SetUICulture(GetCultureName(m_config.Language, False))
        Thread.CurrentThread.CurrentCulture = SetCultureBG()
        m_Loaded = True
    End Sub

End Class 'DocumentsManagerForm
End Namespace
