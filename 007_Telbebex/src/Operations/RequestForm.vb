' Sets up the customer request form. The constructor hands the request to the base form and builds
' the controls, and loading outside Edit trims the options menu.
Imports Telbebex.Common
Imports Telbebex.Common.CommonModule
Imports Telbebex.Controls
Imports Telbebex.Security

Namespace Operations
''' <summary>
''' Форма "Прием запроса от покупателя"
''' </summary>
Public Class RequestForm
    Sub New(ByVal opRequest As Request)
        MyBase.New(opRequest)
        InitializeComponent()
    End Sub

#Region "Form loading"
    ''' <summary>
    '''Загрузка формы
    ''' </summary>
    Private Sub RequestForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Outside Edit, the send-by-email item is the only options item left visible.
        If Not m_operation.OperState = TOperationState.Edit Then
            btnOptions.Visible = True
            For Each item As MIMenuItem In mnuOptionsContext.MenuItems
                If Not (item.Name = mnuSendDocByEMail.Name) Then
                    item.Visible = False
                End If
            Next

            If Not mnuIncludeVAT.Enabled Then
                mnuIncludeVAT.Checked = False
            End If
            ' VAT inclusion is enabled only with VAT registration and an Available setting for
            ' mnuOperSales plus the item name. It is unchecked whenever it ends up disabled.
            mnuIncludeVAT.Enabled = m_operation.Config.VATRegistration AndAlso UserSecurity.Security.GetControlSetting("mnuOperSales" & mnuIncludeVAT.Name) = PermisionType.Available

            mnuPrintReceipt.Visible = False
            If Not mnuIncludeVAT.Enabled Then
                mnuIncludeVAT.Checked = False
            End If
        End If
    End Sub
#End Region

End Class
End Namespace
