Namespace Global

    ''' <summary>
    ''' The tree view of the program's forms. Its callers name it in the global namespace
    ''' (Global.MITreeView), so it stands outside Telbebex.Controls.
    ''' </summary>
    Public Class MITreeView
        Inherits System.Windows.Forms.TreeView
    End Class

End Namespace
