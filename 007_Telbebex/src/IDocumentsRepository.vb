''' <summary>
''' Contract with one parameterless GetDocument call that returns a DocumentDto.
''' </summary>
Public Interface IDocumentsRepository

    Function GetDocument() As DocumentDto

End Interface
