Namespace Operations

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TradeShopForm
    Inherits SaleForm

    ' Форма (форма UserControl) переопределяет метод Dispose для очистки списка компонентов.
    <DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    ' Является обязательной для конструктора форм Windows Forms
    Private components As System.ComponentModel.IContainer

    ' Примечание: следующая процедура является обязательной для конструктора форм Windows Forms
    ' Для ее изменения используйте конструктор форм Windows Form.  
    ' Не изменяйте ее в редакторе исходного кода.
    <DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
        AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    End Sub

End Class

End Namespace
