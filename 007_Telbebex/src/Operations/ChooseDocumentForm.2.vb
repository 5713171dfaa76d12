Imports System.Data.OleDb
Imports Telbebex.Data
Imports Telbebex.Common.CommonModule
Imports Telbebex.Common

Namespace Operations
Partial Public Class ChooseDocumentForm
    Inherits Telbebex.Controls.MIForm

    ''' <summary>
    ''' These two are created at field initialization, before InitializeComponent runs. The other
    ''' controls are assigned there.
    ''' </summary>
    Friend WithEvents rdbByInvoiceNumber As New Telbebex.Controls.MIRadioButton
    Friend WithEvents rdbByExternalInvoiceNumber As New Telbebex.Controls.MIRadioButton

  ''' <summary>
  ''' Creates an instance of the form. 
  ''' </summary>
  ''' <param name="dbApp">The database containing documents.</param>
  ''' <param name="dbRepl">Database for the replicated objects.</param>
  Public Sub New(ByVal dbApp As Database, ByVal dbRepl As Database, ByVal currentConfig As Telbebex.Setup.Configuration)
    MyBase.New()

    InitializeComponent()
    dbApplication = dbApp
    dbReplication = dbRepl
    m_Config = currentConfig
    _statePersistency = New ElementStatePersistency()

    ' Document queries are built on the replication database, not the application one. This line
    ' reads m_Config, so the assignment above must come first.
    documentsDBL = New ChooseDocument_DBL(dbRepl, m_Config)
  End Sub

#Region "Data specific functions"

#Region "Attributes"

  Private m_Dataset As New DataSet

#End Region

  ''' <summary>
  ''' Declared with upper bound 6, so the array has seven slots, indexes 0 through 6.
  ''' </summary>
  Private SearchArray(6) As Object
#End Region

#Region "Properties"

  ''' <summary>
  ''' The array containing the selected accounts.
  ''' </summary>
  Private m_SelectedItems As New ArrayList

  ''' <summary>
  ''' The selected rows order.
  ''' </summary>
  Private m_Order As String = String.Empty

#End Region

#Region "Properties"

  ''' <summary>
  ''' Gets the selected accounts.
  ''' </summary>
  ''' <value>The array containing the selected accounts.</value>
  Public ReadOnly Property SelectedItems() As ArrayList
    Get
      ' Returns the live list, so changes the caller makes alter this form's selection.
      Return m_SelectedItems
    End Get
  End Property

  ''' <summary>
  ''' Gets the accounts array.
  ''' </summary>
  Public ReadOnly Property Accounts() As SelectedAccountDetails()
    Get
      ' Returns the array reference itself, not a copy.
      Return m_Accounts
    End Get
  End Property

  ''' <summary>
  ''' Gets the chosen document number.
  ''' </summary>
  Public ReadOnly Property SelectedDocNumber() As Long
    Get
      ' Until assigned, the field keeps the Long default of 0.
      Return m_SelectedDocNumber
    End Get
  End Property

  ''' <summary>
  ''' Gets the chosen document type.
  ''' </summary>
  Public ReadOnly Property SelectedDocumentType() As Integer
    Get
      Return m_SelectedDocType
    End Get
  End Property

  ''' <summary>
  ''' Gets the corresponding TOperType value.
  ''' </summary>
  Public ReadOnly Property SelectedOperType() As TOperType
    Get
      Return m_SelectedOpertype
    End Get
  End Property

  ''' <summary>
  ''' Gets the chosen document date.
  ''' </summary>
  Public ReadOnly Property SelectedDocDate() As DateTime
    Get
      ' Until assigned, the field keeps DateTime.MinValue.
      Return m_SelectedDocDate
    End Get
  End Property

  ''' <summary>
  ''' Indicates whether the <c>Shift</c> was pressed.
  ''' </summary>
  Public Property IgnoreInvoiceCheck() As Boolean
    Get
      ' This property and the Shift flag share one field, so setting IgnoreInvoiceCheck from
      ' outside sets the same flag the Shift state uses.
      Return m_ShiftPressed
    End Get
    Set(ByVal Value As Boolean)
      m_ShiftPressed = Value
    End Set
  End Property

  ''' <summary>
  ''' Starts as an empty list, so it is not Nothing until a caller assigns one. The setter below can
  ''' still store Nothing.
  ''' </summary>
  Private m_ListFilterOperationAccts As List(Of Integer) = New List(Of Integer)

  Public WriteOnly Property ListFilterOperationAccts() As List(Of Integer)
    Set(ByVal value As List(Of Integer))
      ' Stores the caller's list reference. Later changes the caller makes to that list show up
      ' here.
      m_ListFilterOperationAccts = value
    End Set
  End Property

  ''' <summary>
  ''' Gets or sets the selected document type.
  ''' </summary>
  Public Property ChosenDocumentType() As DocumentType
    Get
      Return m_ChosenDocumentType
    End Get
    Set(ByVal Value As DocumentType)
      m_ChosenDocumentType = Value
    End Set
  End Property


#End Region

#Region "Events"

  Private IsChanged As Boolean = False
#End Region

  Private isHeaderClicked As Boolean = False

  Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
    ProcessOK()
  End Sub
End Class
End Namespace
