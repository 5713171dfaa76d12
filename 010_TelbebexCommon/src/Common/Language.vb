Namespace Common

    ''' <summary>
    ''' Imported by ImportListsForm, ChooseDocumentForm and OperationsForm; none of them calls a member
    ''' of it (the language itself is Configuration.Language, the texts are Resources.Dictionary).
    ''' </summary>
    Public Module Language
    End Module

End Namespace
