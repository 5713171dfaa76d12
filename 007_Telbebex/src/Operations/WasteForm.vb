Imports Telbebex.Common.CommonModule
Imports Telbebex.Controls
Imports Telbebex.Resources
Imports Telbebex.Nomenclatures

Imports System.ComponentModel

Namespace Operations
Public Class WasteForm
#Region "Constructors"
    ''' <summary>
    ''' Creates the instance of the class WasteForm associated with specified operation
    ''' </summary>
    ''' <param name="opNote">The operation to which the instance of the WasteForm should be associated</param>
    Public Sub New(ByVal opNote As operations)
        ' This call is required by the Windows Form Designer.
        MyBase.New(opNote)
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
    End Sub
#End Region

    Private Sub WasteForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        btnOptions.Visible = True

        ' Only the send-by-email item stays visible in the options menu.
        For Each itm As MIMenuItem In mnuOptionsContext.MenuItems
            If itm.Name <> mnuSendDocByEMail.Name Then
                itm.Visible = False
            End If
        Next

        ' Only for these three countries. PerformClick runs the item's click handling instead of
        ' just setting Checked.
        If (m_operation.Config.Country = TCountry.Bulgaria Or m_operation.Config.Country = TCountry.Ukraine Or _
            m_operation.Config.Country = TCountry.Vietnam) AndAlso mnuIncludeVAT.Checked Then
            mnuIncludeVAT.PerformClick()
        End If
    End Sub
End Class
End Namespace
