'****************************************************************************************
'		CLASS NAME  : DomainModel.ECommerceCurrency
'		Inherits	: None
'		Purpose	 	: This class is created to hold data for client currencies in the DB
'****************************************************************************************
Imports Telbebex.Data

Namespace DomainModel
''' <summary>
''' Holds one currency's ID, name and rate. Load fills them from the Currencies table, SaveState
''' stores this object in the session, and the Boolean constructor copies the three fields back out
''' of it.
''' </summary>
Public Class ECommerceCurrency
    Private _currencyInfo As CurrencyInfo

    Public Sub New()
        _currencyInfo = New CurrencyInfo()
    End Sub

    ''' <summary>
    ''' The Boolean argument is never read: the copy happens whenever the session entry exists, and
    ''' it needs a current HttpContext with session state.
    ''' </summary>
    Public Sub New(ByVal bFromSession As Boolean)
        _currencyInfo = New CurrencyInfo()
        If Not System.Web.HttpContext.Current.Session("ECommerceCurrency") Is Nothing Then
            Dim savedCurrency As ECommerceCurrency = System.Web.HttpContext.Current.Session("ECommerceCurrency")

            ' Copies field by field into the new CurrencyInfo built above, so this instance does
            ' not share the stored object's CurrencyInfo.
            Me.CurrencyInformation.CurrencyID = savedCurrency.CurrencyInformation.CurrencyID
            Me.CurrencyInformation.CurrencyName = savedCurrency.CurrencyInformation.CurrencyName
            Me.CurrencyInformation.CurrencyRate = savedCurrency.CurrencyInformation.CurrencyRate
        End If
    End Sub

    Public Property CurrencyInformation() As CurrencyInfo
        Get
            Return _currencyInfo
        End Get
        Set(ByVal value As CurrencyInfo)
            _currencyInfo = value
        End Set
    End Property

    Public Function Load(ByVal db As Database, ByVal currencyName As String) As Boolean
        ' The name goes in the argument array for the ? placeholder rather than into the SQL text,
        ' and only the first matching row is read.
        Dim sqlQuery As String = "SELECT * FROM Currencies WHERE Currency = ?"
        Dim ds As DataSet = db.ExecuteDataset(sqlQuery, _
                                              New Object() {currencyName})
        If ds.Tables(0).Rows.Count > 0 Then

            ' Each value goes through ToString before CInt or CDbl, so a DBNull becomes an empty
            ' string and the conversion throws.
            Me.CurrencyInformation.CurrencyID = CInt(ds.Tables(0).Rows(0)("ID").ToString())
            Me.CurrencyInformation.CurrencyName = ds.Tables(0).Rows(0)("Currency").ToString()
            Me.CurrencyInformation.CurrencyRate = CDbl(ds.Tables(0).Rows(0)("ExchangeRate").ToString())
            Return True
        End If
        ' When no row matches, the fields keep their earlier values, which are the defaults on a
        ' new instance.
        Return False
    End Function

    Public Function SaveState(ByVal db As Database, ByVal currencyName As String) As Boolean

        ' Neither argument is used, the session keeps this very instance so later changes show
        ' there, and the result is always True.
        System.Web.HttpContext.Current.Session("ECommerceCurrency") = Me
        Return True
    End Function
End Class
End Namespace
