Namespace WarehousePro.Entities

    ''' <summary>
    ''' A currency as a list item (a row of the currencies table): PaymentsEditForm binds a list of
    ''' them to its currency combo (DisplayMember Name, ValueMember ID) and reads CurrencyID and
    ''' ExchangeRate of the one chosen.
    ''' </summary>
    Public Class Currency
        Public Property ID As Integer
        ''' <summary>The sign or short name (BGN, EUR...).</summary>
        Public Property Name As String
        Public Property Description As String
        ''' <summary>Units of the default currency for one unit of this one.</summary>
        Public Property ExchangeRate As Double

        ''' <summary>The currency's ID in the currencies table.</summary>
        Public ReadOnly Property CurrencyID As Integer
            Get
                Return ID
            End Get
        End Property
    End Class

End Namespace
