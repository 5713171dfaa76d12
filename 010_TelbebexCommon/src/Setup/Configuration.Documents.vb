Namespace Setup

    Partial Public Class Configuration

        ''' <summary>The lot list is printed with a document (when the warehouse keeps lots).</summary>
        Public Property PrintLot() As Boolean
            Get
                Return DbBoolean(Key.PrintLot, False)
            End Get
            Set(ByVal value As Boolean)
                SetDbBoolean(Key.PrintLot, value)
            End Set
        End Property

    End Class

End Namespace
