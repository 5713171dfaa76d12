Imports Telbebex.Data
Imports Telbebex.Setup

Namespace Nomenclatures

    ''' <summary>A currency of the currencies table.</summary>
    Public Structure TCurrency
        Public ID As Integer
        ''' <summary>The sign or short name (BGN, EUR...).</summary>
        Public Currency As String
        Public Description As String
        ''' <summary>Units of the default currency for one unit of this one.</summary>
        Public ExchangeRate As Double
        Public Deleted As Boolean
    End Structure

    ''' <summary>
    ''' The currencies (table currencies). Currency 1 is the default currency of the program,
    ''' kept in the shared DefaultCurrency by every Load.
    ''' </summary>
    Public Class Currency
        Inherits Nomenclature

        Private m_currency As TCurrency
        Private Shared s_defaultCurrency As TCurrency

        Public Sub New(ByVal dbApp As Database, ByVal dbRepl As Database, ByVal config As Configuration)
            MyBase.New(dbApp, dbRepl, config, "currencies", Nothing)
        End Sub

        Protected Overrides ReadOnly Property KeyColumns() As String()
            Get
                Return New String() {"Currency", "Description"}
            End Get
        End Property

        Protected Overrides ReadOnly Property NameColumn() As String
            Get
                Return "Currency"
            End Get
        End Property

        Protected Overrides Property Current() As Object
            Get
                Return m_currency
            End Get
            Set(ByVal value As Object)
                m_currency = DirectCast(value, TCurrency)
            End Set
        End Property

        ''' <summary>The current currency.</summary>
        Public Property Currency() As TCurrency
            Get
                Return m_currency
            End Get
            Set(ByVal value As TCurrency)
                m_currency = value
            End Set
        End Property

        ''' <summary>The default currency (ID 1), as the last Load read it.</summary>
        Public Shared ReadOnly Property DefaultCurrency() As TCurrency
            Get
                Return s_defaultCurrency
            End Get
        End Property

        ''' <summary>Loads the currencies; the default one becomes the current currency.</summary>
        Public Overrides Sub Load()
            MyBase.Load()
            If Find(1L) = INomenclature.SearchResultsType.SingleResult Then s_defaultCurrency = m_currency
        End Sub

    End Class

End Namespace
