Namespace DomainModel
    ''' <summary>
    ''' Plain holder for a currency's ID, name and rate. Its fields start at 0, an empty string and
    ''' 0.0, so a new instance has a name that is not Nothing.
    ''' </summary>
    Public Class CurrencyInfo
        Private _currencyID As Integer = 0
        Private _currencyName As String = ""
        Private _currencyRate As Double = 0.0

#Region "Properties"

        Public Property CurrencyID() As Integer
            Get
                Return _currencyID
            End Get
            Set(ByVal value As Integer)
                _currencyID = value
            End Set
        End Property
        Public Property CurrencyName() As String
            Get
                Return _currencyName
            End Get
            Set(ByVal value As String)
                _currencyName = value
            End Set
        End Property
        ''' <summary>
        ''' No range check is made on the rate: it stays 0.0 until a caller sets it, and any Double
        ''' is accepted.
        ''' </summary>
        Public Property CurrencyRate() As Double
            Get
                Return _currencyRate
            End Get
            Set(ByVal value As Double)
                _currencyRate = value
            End Set
        End Property

#End Region

    End Class
End Namespace
