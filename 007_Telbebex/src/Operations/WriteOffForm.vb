' Defines the write-off form, which sets up its options menu on load, and a small event-argument
' class carrying a progress percentage. When the document is not being edited, the options button
' is shown and receipt printing is hidden. Include-VAT is enabled only for VAT-registered setups
' where the security setting is available. For USA, Canada and UAE, a checked include-VAT item is
' clicked once.
Imports Telbebex.Operations
Imports Telbebex.CommonModule
Imports Telbebex.ModuleCollection
Imports System.ComponentModel
Imports Telbebex.Security.UserSecurity
Imports Telbebex.BaseProgram
Imports Telbebex.UserMessages
Imports System.Data.SqlClient
Imports Telbebex.Resources.Dictionary
Imports Telbebex.Provider

Namespace Operations

#Region " Class WriteOffForm "
  Partial Public Class WriteOffForm
    Inherits OperationsForm

#Region "Member variables"

#End Region

#Region "Member procedures"

#Region "Constructor & Destructor"
    Public Sub New(ByVal opNote As operations)
      MyBase.New(opNote)

      ' This call is required by the Windows Form Designer.
      InitializeComponent()

      ' Add any initialization after the InitializeComponent() call.

    End Sub

#End Region

#Region "- event handlers -"
    '-----------------
    'заредя стойноситите на контролите във формата
    '-----------------
    Private Sub WriteOffForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

      If Me.m_operation.OperState <> TOperationState.Edit Then
        Me.btnOptions.Visible = True
        ' The first check runs against the item's state before Enabled is recalculated. The check
        ' at 465 repeats it after the permission and country adjustments.
        If mnuIncludeVAT.Enabled = False Then mnuIncludeVAT.Checked = False
        ' The permission is looked up under the sales menu key prefix combined with this item's
        ' name.
        mnuIncludeVAT.Enabled = (Me.m_operation.Config.VATRegistration AndAlso Telbebex.Security.UserSecurity.Security.GetControlSetting("mnuOperSales" & mnuIncludeVAT.Name) = Common.PermisionType.Available)

        mnuPrintReceipt.Visible = False

        If (Me.m_operation.Config.Country = TCountry.USA Or _
            Me.m_operation.Config.Country = TCountry.Canada Or _
            Me.m_operation.Config.Country = TCountry.UAE) _
           AndAlso (mnuIncludeVAT.Checked = True) Then
          ' PerformClick raises the item's click handling rather than setting Checked directly.
          mnuIncludeVAT.PerformClick()
        End If

        If mnuIncludeVAT.Enabled = False Then mnuIncludeVAT.Checked = False

      End If


    End Sub

#End Region

#End Region

  End Class
#End Region

  Public Class ProgressChangedEventArgs : Inherits EventArgs

    Private m_progressPercentage As Integer

    Public Property ProgressPercentage() As Integer
      Get
        Return Me.m_progressPercentage
      End Get
      Set(ByVal value As Integer)
        Me.m_progressPercentage = value
      End Set
    End Property

    Public Sub New()
    End Sub

  End Class

End Namespace
