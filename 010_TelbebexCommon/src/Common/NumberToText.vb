Imports System.Globalization
Imports System.Text

Namespace Common

    ''' <summary>
    ''' Writes an amount in words for the printed documents ("sum in words"): the whole units in
    ''' words, then the currency of the country and the hundredths in figures, e.g. 123.45 in English
    ''' for the USA gives "One hundred twenty-three dollars and 45 cents". Bulgarian and English texts
    ''' are written; the other languages get the English text.
    ''' </summary>
    Public NotInheritable Class NumberToText

        Private Sub New()
        End Sub

        ''' <summary>
        ''' Works on the absolute value and adds the sign word at the end, so the language helpers
        ''' only ever see non-negative parts. For example, -1234.567 in English for the USA gives
        ''' whole 1234 and cents 57, then "one thousand two hundred thirty-four dollars and 57
        ''' cents", and finally "Minus one thousand two hundred thirty-four dollars and 57 cents".
        ''' </summary>
        Public Shared Function Convert(ByVal amount As Double, ByVal language As CommonModule.TLanguage, ByVal country As CommonModule.TCountry) As String
            ' Rounding happens before the split into whole units and cents, so a carry moves into
            ' the whole part: 0.995 becomes 1.00, giving whole 1 and cents 0 rather than cents
            ' 100.
            Dim rounded As Decimal = Math.Round(CDec(Math.Abs(amount)), 2, MidpointRounding.AwayFromZero)
            Dim whole As Long = CLng(Math.Truncate(rounded))
            ' After rounding to two places, the fraction times 100 is a whole number from 0 to 99.
            Dim cents As Integer = CInt((rounded - whole) * 100)
            Dim text As String
            If language = CommonModule.TLanguage.Bulgarian Then
                text = BulgarianAmount(whole, cents, country)
            Else
                text = EnglishAmount(whole, cents, country)
            End If
            If amount < 0 Then text = If(language = CommonModule.TLanguage.Bulgarian, "минус ", "minus ") & text
            ' The text is never empty, because a zero amount still gives "zero" or "нула", so
            ' text(0) always exists.
            Return Char.ToUpper(text(0), CultureInfo.InvariantCulture) & text.Substring(1)
        End Function

#Region "English"

        ''' <summary>
        ''' Indexed directly by values 0 to 19. Index 0 is used only for the amount zero itself.
        ''' </summary>
        Private Shared ReadOnly EnglishOnes() As String = {"zero", "one", "two", "three", "four", "five", "six", "seven", "eight", "nine", "ten",
            "eleven", "twelve", "thirteen", "fourteen", "fifteen", "sixteen", "seventeen", "eighteen", "nineteen"}
        ''' <summary>
        ''' Indexed by the tens digit of a value from 20 to 99, so the first two entries are never
        ''' read.
        ''' </summary>
        Private Shared ReadOnly EnglishTens() As String = {"", "", "twenty", "thirty", "forty", "fifty", "sixty", "seventy", "eighty", "ninety"}
        ''' <summary>
        ''' Indexed by the number of three-digit groups already taken off the number: 0 for units, 1
        ''' for thousands, and so on.
        ''' </summary>
        Private Shared ReadOnly EnglishScales() As String = {"", " thousand", " million", " billion", " trillion"}

        Private Shared Function EnglishAmount(ByVal whole As Long, ByVal cents As Integer, ByVal country As CommonModule.TCountry) As String
            Dim words As String = EnglishNumber(whole)
            Dim unit As String, subunit As String
            Select Case country
                Case CommonModule.TCountry.Bulgaria
                    unit = If(whole = 1, "lev", "leva") : subunit = If(cents = 1, "stotinka", "stotinki")
                Case CommonModule.TCountry.USA, CommonModule.TCountry.USAEuro
                    unit = If(whole = 1, "dollar", "dollars") : subunit = If(cents = 1, "cent", "cents")
                Case CommonModule.TCountry.Romania
                    unit = If(whole = 1, "leu", "lei") : subunit = If(cents = 1, "ban", "bani")
                Case Else
                    ' For a country not listed here, the cents are written as a fraction of 100
                    ' with no currency names, e.g. "five and 07/100".
                    Return String.Format(CultureInfo.InvariantCulture, "{0} and {1:00}/100", words, cents)
            End Select
            Return String.Format(CultureInfo.InvariantCulture, "{0} {1} and {2:00} {3}", words, unit, cents, subunit)
        End Function

        ''' <summary>
        ''' Takes the number three digits at a time from the right. Each non-zero group is put in
        ''' front of the ones already done, with its scale word after it. A zero group is skipped,
        ''' so 1000005 gives "one million five".
        ''' </summary>
        Private Shared Function EnglishNumber(ByVal number As Long) As String
            If number = 0 Then Return EnglishOnes(0)
            Dim parts As New List(Of String)
            Dim scale As Integer = 0
            While number > 0
                Dim group As Integer = CInt(number Mod 1000)
                If group > 0 Then parts.Insert(0, EnglishHundreds(group) & EnglishScales(scale))
                number \= 1000
                scale += 1
            End While
            Return String.Join(" ", parts)
        End Function

        ''' <summary>
        ''' Expects a value from 1 to 999. For example, 342 gives "three hundred", then the rest 42
        ''' gives "forty-two", and the result is "three hundred forty-two".
        ''' </summary>
        Private Shared Function EnglishHundreds(ByVal number As Integer) As String
            Dim result As New StringBuilder
            If number >= 100 Then
                result.Append(EnglishOnes(number \ 100)).Append(" hundred")
                number = number Mod 100
                If number > 0 Then result.Append(" ")
            End If
            If number >= 20 Then
                result.Append(EnglishTens(number \ 10))
                If number Mod 10 > 0 Then result.Append("-").Append(EnglishOnes(number Mod 10))
            ElseIf number > 0 Then
                result.Append(EnglishOnes(number))
            End If
            Return result.ToString()
        End Function

#End Region

#Region "Bulgarian"

        Private Shared ReadOnly BgOnes() As String = {"нула", "един", "два", "три", "четири", "пет", "шест", "седем", "осем", "девет", "десет",
            "единадесет", "дванадесет", "тринадесет", "четиринадесет", "петнадесет", "шестнадесет", "седемнадесет", "осемнадесет", "деветнадесет"}
        Private Shared ReadOnly BgTens() As String = {"", "", "двадесет", "тридесет", "четиридесет", "петдесет", "шестдесет", "седемдесет", "осемдесет", "деветдесет"}
        Private Shared ReadOnly BgHundreds() As String = {"", "сто", "двеста", "триста", "четиристотин", "петстотин", "шестстотин", "седемстотин", "осемстотин", "деветстотин"}

        ''' <summary>
        ''' Bulgarian words with Bulgarian currency only when the country is Bulgaria. Any other
        ''' country gets the words followed by cents as a fraction of 100.
        ''' </summary>
        Private Shared Function BulgarianAmount(ByVal whole As Long, ByVal cents As Integer, ByVal country As CommonModule.TCountry) As String
            Dim words As String = BulgarianNumber(whole, False)
            If country = CommonModule.TCountry.Bulgaria Then
                ' A single lev is written out in full; any other count uses the abbreviation
                ' "лв.", and the cents always use "ст.".
                Return String.Format(CultureInfo.InvariantCulture, "{0} {1} и {2:00} ст.", words, If(whole = 1, "лев", "лв."), cents)
            End If
            Return String.Format(CultureInfo.InvariantCulture, "{0} и {1:00}/100", words, cents)
        End Function

        ''' <summary>A number in Bulgarian words; feminine gives "една"/"две" for the thousands ("две хиляди").</summary>
        Private Shared Function BulgarianNumber(ByVal number As Long, ByVal feminine As Boolean) As String
            ' Splits the number into millions, thousands and the last three digits. Millions are
            ' written by a recursive call, so 2000000 gives "два милиона". Thousands use the
            ' feminine forms, so 2005 gives "две хиляди" and "пет", which are then joined as "две
            ' хиляди и пет".
            If number = 0 Then Return BgOnes(0)
            Dim millions As Long = number \ 1000000
            Dim thousands As Integer = CInt((number \ 1000) Mod 1000)
            Dim rest As Integer = CInt(number Mod 1000)
            Dim parts As New List(Of String)
            If millions > 0 Then parts.Add(If(millions = 1, "един милион", BulgarianNumber(millions, False) & " милиона"))
            If thousands > 0 Then parts.Add(If(thousands = 1, "хиляда", BulgarianHundreds(thousands, True) & " хиляди"))
            If rest > 0 Then parts.Add(BulgarianHundreds(rest, feminine))
            ' "и" stands before the last word of the number: when the last group is one word ("пет", "сто")
            ' it joins the groups, as in "хиляда и сто"; otherwise the group has its own "и" ("хиляда сто и пет").
            If parts.Count > 1 AndAlso Not parts(parts.Count - 1).Contains(" ") Then
                Dim last As String = parts(parts.Count - 1)
                parts.RemoveAt(parts.Count - 1)
                Return String.Join(" ", parts) & " и " & last
            End If
            Return String.Join(" ", parts)
        End Function

        ''' <summary>
        ''' Expects a value from 1 to 999. When feminine is set, a final one or two becomes "една"
        ''' or "две", as needed before "хиляди".
        ''' </summary>
        Private Shared Function BulgarianHundreds(ByVal number As Integer, ByVal feminine As Boolean) As String
            Dim words As New List(Of String)
            If number >= 100 Then words.Add(BgHundreds(number \ 100))
            Dim rest As Integer = number Mod 100
            If rest >= 20 Then
                words.Add(BgTens(rest \ 10))
                If rest Mod 10 > 0 Then words.Add(BgUnit(rest Mod 10, feminine))
            ElseIf rest > 0 Then
                words.Add(BgUnit(rest, feminine))
            End If
            ' "и" stands before the last word: "сто и пет", "двадесет и три", "сто двадесет и три".
            If words.Count > 1 Then
                Dim last As String = words(words.Count - 1)
                words.RemoveAt(words.Count - 1)
                Return String.Join(" ", words) & " и " & last
            End If
            ' The list holds at least one word here, because callers pass only non-zero groups.
            Return words(0)
        End Function

        ''' <summary>
        ''' Only the units 1 and 2 have separate feminine forms; every other unit uses the shared
        ''' table.
        ''' </summary>
        Private Shared Function BgUnit(ByVal number As Integer, ByVal feminine As Boolean) As String
            If feminine AndAlso number = 1 Then Return "една"
            If feminine AndAlso number = 2 Then Return "две"
            Return BgOnes(number)
        End Function

#End Region

    End Class

End Namespace
