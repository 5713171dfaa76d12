Imports Telbebex.Common.CommonModule
Imports Telbebex.Data
Imports Telbebex.Setup

Namespace Nomenclatures

    ''' <summary>
    ''' The partners (table partners, groups partnersgroups). Partner is the current partner; a
    ''' typed text finds one by code, company, tax numbers, card or bank account.
    ''' </summary>
    Public Class Partners
        Inherits Nomenclature

        Private m_partner As TPartner

        Public Sub New(ByVal dbApp As Database, ByVal dbRepl As Database, ByVal config As Configuration)
            MyBase.New(dbApp, dbRepl, config, "partners", "partnersgroups")
        End Sub

        Protected Overrides ReadOnly Property KeyColumns() As String()
            Get
                Return New String() {"Code", "Company", "Company2", "Bulstat", "TaxNo", "CardNumber", "BankAcct"}
            End Get
        End Property

        Protected Overrides ReadOnly Property NameColumn() As String
            Get
                Return "Company"
            End Get
        End Property

        Protected Overrides Property Current() As Object
            Get
                Return m_partner
            End Get
            Set(ByVal value As Object)
                m_partner = DirectCast(value, TPartner)
            End Set
        End Property

        Public Property Partner() As TPartner
            Get
                Return m_partner
            End Get
            Set(ByVal value As TPartner)
                m_partner = value
            End Set
        End Property

        ''' <summary>Makes the partner with this club card the current one.</summary>
        Public Function ClubCardDetected(ByVal cardNumber As String) As Boolean
            cardNumber = If(cardNumber, String.Empty).Trim()
            If cardNumber = String.Empty Then Return False
            ' Quotes in the number are doubled, so the number stays one DataView string literal.
            Dim rows() As DataRow = Table.Select(String.Format("CardNumber = '{0}'", cardNumber.Replace("'", "''")))
            ' Exactly one partner must carry the card. No match, or duplicates, return False and
            ' leave the current partner unchanged.
            If rows.Length <> 1 Then Return False
            SetCurrent(rows(0))
            Return True
        End Function

        ''' <summary>True for an IBAN whose check digits are right (ISO 13616, mod 97).</summary>
        Public Shared Function ValidateIBAN(ByVal iban As Object) As Boolean
            ' Nothing and DBNull become empty. Spaces are removed and letters upper-cased before
            ' the check.
            Dim text As String = If(iban Is Nothing OrElse IsDBNull(iban), String.Empty, iban.ToString()).Replace(" ", String.Empty).ToUpperInvariant()
            ' A value outside 15 to 34 characters, or with any other character, is rejected before
            ' any arithmetic.
            If text.Length < 15 OrElse text.Length > 34 OrElse Not text.All(AddressOf Char.IsLetterOrDigit) Then Return False
            Dim remainder As Integer
            ' The first four characters move to the end. The remainder mod 97 is then built one
            ' character at a time, so the long number is never formed.
            For Each c As Char In text.Substring(4) & text.Substring(0, 4)
                Dim value As Integer = If(Char.IsDigit(c), AscW(c) - AscW("0"c), AscW(c) - AscW("A"c) + 10)
                ' A digit adds one decimal place and a letter (A=10 through Z=35) adds two. A
                ' remainder of 5 followed by "B" gives (5*100+11) mod 97 = 511 mod 97 = 26.
                remainder = (remainder * If(value < 10, 10, 100) + value) Mod 97
            Next
            ' A valid IBAN leaves a remainder of 1.
            Return remainder = 1
        End Function

        ''' <summary>True for a Russian taxpayer number (INN) of 10 or 12 digits whose check digits are right.</summary>
        Public Shared Function ValidateINN(ByVal inn As String) As Boolean
            inn = If(inn, String.Empty).Trim()
            ' Whitespace is trimmed first and any non-digit rejects. An empty string passes this
            ' test but fails on length below.
            If Not inn.All(AddressOf Char.IsDigit) Then Return False
            Dim d() As Integer = inn.Select(Function(c) AscW(c) - AscW("0"c)).ToArray()
            ' Forms a weighted sum of the leading digits, one weight per digit from d(0), and
            ' reduces it mod 11 and then mod 10. A sum of 43 gives 43 mod 11 = 10, then 0.
            Dim check = Function(weights() As Integer) As Integer
                            Dim sum As Integer
                            For i As Integer = 0 To weights.Length - 1
                                sum += weights(i) * d(i)
                            Next
                            Return sum Mod 11 Mod 10
                        End Function
            Select Case inn.Length
                Case 10
                    Return check(New Integer() {2, 4, 10, 3, 5, 9, 4, 6, 8}) = d(9)
                Case 12
                    ' Twelve digits carry two check digits. The first ten digits must give d(10),
                    ' and the first eleven, d(10) included, must give d(11).
                    Return check(New Integer() {7, 2, 4, 10, 3, 5, 9, 4, 6, 8}) = d(10) AndAlso
                           check(New Integer() {3, 7, 2, 4, 10, 3, 5, 9, 4, 6, 8}) = d(11)
                Case Else
                    Return False
            End Select
        End Function

    End Class

End Namespace
