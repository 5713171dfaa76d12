Namespace WarehousePro

    ''' <summary>
    ''' Rules of the items list that the import shares with the item forms.
    ''' </summary>
    Public NotInheritable Class ItemsService

        Private Const ChainFieldLength As Integer = 15

        Private Sub New()
        End Sub

        ''' <summary>
        ''' Catalog3 of an item: the chains' article numbers in fixed 15-character fields, in the order
        ''' Metro, Billa, Kaufland, Carrefour, Baumax, HIT, Piccadilly, Plus, Maxima, Mercator,
        ''' Bricolage, Praktiker (the fields the operations read with Mid(Catalog3, start, 15), so every
        ''' field stands, blank or not). A longer value is cut to its field; no chain at all gives "".
        ''' </summary>
        Public Shared Function GetCatalog3ChainFormattedString(ByVal ParamArray chains() As String) As String
            Dim result As New System.Text.StringBuilder(chains.Length * ChainFieldLength)
            If chains.All(Function(chain) String.IsNullOrWhiteSpace(chain)) Then Return String.Empty
            For Each chain As String In chains
                Dim value As String = If(chain, String.Empty)
                If value.Length > ChainFieldLength Then value = value.Substring(0, ChainFieldLength)
                result.Append(value.PadRight(ChainFieldLength))
            Next
            Return result.ToString()
        End Function

    End Class

End Namespace
