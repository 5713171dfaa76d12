Namespace WarehousePro
Partial Public Class ImportListsForm

    ''' <summary>
    ''' The wizard's pages, in the order LocalizeWizardControls gives ImportWizard.Pages: the file,
    ''' the parameters (with the prices) and the preview with the import.
    ''' </summary>
    Private Enum ImportPanels
        ImportFile = 0
        EditPrices = 1
        Finish = 2
    End Enum

End Class
End Namespace
