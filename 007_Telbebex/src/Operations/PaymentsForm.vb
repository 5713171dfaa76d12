' Holds the state and setup for a form that lists payments: a dataset with a view over it, filter,
' sort and search state, two database handles and a configuration. The three-argument constructor
' stores both databases and the configuration and creates a new state-persistency helper. The
' parameterless constructor only builds the designer controls. Dispose frees the designer
' container and the payment dataset, then hands off to the base form's Dispose.
Namespace Operations

    Partial Public Class PaymentsForm
        Inherits Controls.MIForm

#Region "Fields"

        ''' <summary>
        ''' Created along with the form, so it is not Nothing when Dispose checks it.
        ''' </summary>
        Private dsPayment As DataSet = New DataSet
        Private WithEvents m_Dataview As DataView
        Private filterString As String = String.Empty

        Private isDownload As Boolean = False
        Private strSortColumn As String
        ''' <summary>
        ''' In Visual Basic the 6 is the upper index, so this array has seven slots, 0 through 6,
        ''' each starting as Nothing.
        ''' </summary>
        Private SearchArray() As Object = New Object(6) {}

        Public Cm As CurrencyManager
        Private m_formResult As DialogResult
        Private priceFormat As String
        Private dbApplication As Data.Database
        Private dbReplication As Data.Database
        Private m_char As String
        Private sortingOrder As String = String.Empty
        Private isChanged As Boolean = False
        Private isHeaderClicked As Boolean = False

        Private config As Setup.Configuration

        Const Vers As String = "02"
        Private isColumnResized As Boolean
        Private stateFileName As String

        Private _statePersistency As Common.ElementStatePersistency
        Private isExporting As Boolean
        Private foundPartnerByCard As Boolean

#End Region

#Region "Controls"

        'Required by the Windows Form Designer
        Private components As System.ComponentModel.IContainer

        Friend WithEvents dgView As Controls.MIDataGridView
        Friend WithEvents lbSearch As Controls.MILabel
        Friend WithEvents btnOK As Controls.MIButton
        Friend WithEvents TelbebexToolTip As System.Windows.Forms.ToolTip
        Friend WithEvents lbSearchText As Controls.MILabel
        Friend WithEvents grpSortOrder As Controls.MIGroupBox
        Friend WithEvents lblPaymentsShortcuts As Controls.MILabel
        Friend WithEvents chbFilter As Controls.MICheckBox
        Friend WithEvents rdbByDocument As Controls.MIRadioButton
        Friend WithEvents rdbByCompany As Controls.MIRadioButton
        Friend WithEvents rdbByOperType As Controls.MIRadioButton
        Friend WithEvents rdbByRemaining As Controls.MIRadioButton
        Friend WithEvents rdbByInvoiceNo As Controls.MIRadioButton
        Friend WithEvents rdbByExternalInvoiceNo As Controls.MIRadioButton
        Friend WithEvents rdbByObject As Controls.MIRadioButton
        Friend WithEvents btnPay As Controls.MIButton
        Friend WithEvents btnEdit As Controls.MIButton
        Friend WithEvents cbPaymentStatus As Controls.MIComboBox
        Friend WithEvents chbOrderDesc As Controls.MICheckBox
        Friend WithEvents btnNotice As Controls.MIButton
        Friend WithEvents ucDateFilter As Controls.MIDateFilter
        Friend WithEvents btnGroupPayment As Controls.MIButton

#End Region

        ''' <summary>
        ''' Only reads and writes m_formResult, with no checks; it starts as the default
        ''' DialogResult value.
        ''' </summary>
        Public Property FormResult() As DialogResult
            Get
                Return m_formResult
            End Get
            Set(ByVal value As DialogResult)
                m_formResult = value
            End Set
        End Property

        ''' <summary>
        ''' Only builds the controls, so dbApplication, dbReplication, config and _statePersistency
        ''' stay Nothing.
        ''' </summary>
        Public Sub New()
            InitializeComponent()
        End Sub

        ''' <summary>
        ''' Keeps the given references as they are, with no Nothing check, and gives each form
        ''' instance its own persistency helper.
        ''' </summary>
        Public Sub New(ByVal dbApp As Data.Database, _
                       ByVal dbRepl As Data.Database, _
                       ByVal currentConfig As Setup.Configuration)

            InitializeComponent()

            dbApplication = dbApp
            dbReplication = dbRepl

            config = currentConfig

            _statePersistency = New Common.ElementStatePersistency()
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            ' The dataset is disposed only inside this branch, so it is freed only on an explicit
            ' dispose and only when a components container exists.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
                If dsPayment IsNot Nothing Then dsPayment.Dispose()
            End If

            ' Runs on every path, including disposing False, so the base form always gets to free
            ' its own resources.
            MyBase.Dispose(disposing)
        End Sub

    End Class

End Namespace
