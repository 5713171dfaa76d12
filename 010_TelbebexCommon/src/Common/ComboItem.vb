Namespace Common

    ''' <summary>
    ''' An entry of a combo box: Name is shown, Value identifies the entry and Type carries a text the
    ''' caller needs with it (CashBookForm keeps the expense type name there).
    ''' </summary>
    Public Class ComboItem

        Public Property Value As Integer
        Public Property Name As String
        Public Property Type As String

        Public Sub New()
        End Sub

        Public Sub New(ByVal value As Integer, ByVal name As String, ByVal type As String)
            Me.Value = value
            Me.Name = name
            Me.Type = type
        End Sub

        ''' <summary>The text a combo box shows for the entry.</summary>
        Public Overrides Function ToString() As String
            Return Name
        End Function

    End Class

End Namespace
