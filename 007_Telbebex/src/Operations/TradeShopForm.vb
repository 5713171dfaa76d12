Imports Telbebex.Common

Namespace Operations

Public Class TradeShopForm
    Private m_trade As TradeShop

    Public Sub New(ByVal op As TradeShop)
        MyBase.New(op)

        ' Этот вызов является обязательным для конструктора форм Windows Forms.
        InitializeComponent()

        ' Добавьте все инициализирующие действия после вызова InitializeComponent().
        m_trade = op

    End Sub

    Protected Overrides Sub ChangeOperationFieldsState()
        ' These fields stay disabled in every state for this form.
        tbObject.Enabled = False
        tbOperator.Enabled = False
        operatorLock = CommonModule.OperatorLockMode.olmHardChecked
    End Sub

    'Очистка полей ввода формы
    Protected Overrides Sub ClearControls()
        ' Dropping the note form means the next customer starts without it.
        If frmNote IsNot Nothing Then
            frmNote.Dispose()
            frmNote = Nothing
        End If
        ClosingFlag = False
        'Очищение таблицы 
        LoadGoods(False)
        lblTotalValue.Visible = False
        lblTotalVAT.Visible = False
        lblTotalSum.Visible = False
        ' A very used partner stays filled in and input goes to the grid. Otherwise the partner
        ' field is cleared for a new entry.
        If Not m_partners.Partner.IsVeryUsed Then
            tbPartner.Clear()
            tbPartner.Focus()
        Else
            FocusOnDataGridView()
        End If
    End Sub

End Class

End Namespace
