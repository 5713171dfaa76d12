Namespace Data

    ''' <summary>
    ''' What a transformation does to its source documents (DocumentTransformationForm's choice,
    ''' operations.TrackSourceDocumentChanges).
    ''' </summary>
    Public Enum TModifySourceDoc
        ''' <summary>The source documents stay as they are.</summary>
        NoChange = 0
        ''' <summary>The source documents are used up entirely.</summary>
        DeleteSourceDoc = 1
        ''' <summary>The source rows are reduced by the quantities of the same goods.</summary>
        DeleteChangeSourceDoc = 2
        ''' <summary>The transformed rows of the source documents are used up.</summary>
        DeleteChangeTransformed = 3
    End Enum

End Namespace
