' Sets up the offer form's options on load for every state except Edit. It shows the options
' button, hides receipt printing, and decides whether the include-VAT menu is usable and checked.
Imports Telbebex.Common
Imports Telbebex.Resources

Namespace Operations
    ''' <summary>
    ''' UI, interacting to the user
    ''' </summary>
    Public Class OfferForm
        Inherits OperationsForm

        Public Sub New(ByVal opOffer As Offer)
            MyBase.New(opOffer)

            InitializeComponent()
        End Sub

        Private Sub OfferForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
            If m_operation.OperState <> TOperationState.Edit Then
                btnOptions.Visible = True
                If Not mnuIncludeVAT.Enabled Then mnuIncludeVAT.Checked = False
                ' The menu is enabled only for VAT-registered configurations where the user has
                ' the sales permission for this menu name; it is unchecked whenever disabled.
                mnuIncludeVAT.Enabled = (m_operation.Config.VATRegistration AndAlso Security.UserSecurity.Security.GetControlSetting("mnuOperSales" & mnuIncludeVAT.Name) = PermisionType.Available)

                mnuPrintReceipt.Visible = False

                ' For the Austrian and VAT-free German country settings, a checked include-VAT
                ' menu is clicked once through PerformClick, so its click handling runs.
                If (m_operation.Config.Country = TCountry.CountryAustriaVienna Or m_operation.Config.Country = TCountry.CountryAustriaLinz Or m_operation.Config.Country = TCountry.CountryGermany_noVAT) AndAlso mnuIncludeVAT.Checked Then mnuIncludeVAT.PerformClick()
                If Not mnuIncludeVAT.Enabled Then mnuIncludeVAT.Checked = False
            End If
        End Sub
    End Class
End Namespace
