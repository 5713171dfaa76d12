' Keeps a set of price-rule terms in a Visual Basic Collection and answers questions about the
' condition names they use. CompareTerm turns a term's text into one name and matches it exactly,
' ignoring case. FindTerms, HasTerm, HasGlobalTerms, HasLocalTerms and GlobalTerms all rely on it,
' checking against a given name or one of two fixed name lists. LocalTerms and DeleteTerm instead
' match on a prefix and skip names followed by "group". The constructor creates an empty
' collection, and the property can replace it.
Namespace Operations.PriceRules
  Public Class TermsCollectionClass

    ''' <summary>
    ''' Lower-case names checked by HasLocalTerms (exact match) and LocalTerms (prefix match).
    ''' </summary>
    Dim LocalProperties() As String = {"good", "goodgroup", "goodqttysum", "lotserialnumber", _
        "lotenddate", "lotproductiondate", "lotlocation", "price", "purchasepricein", "additionalgoodvalue"}

    ''' <summary>
    ''' Lower-case names checked by HasGlobalTerms and GlobalTerms through CompareTerm.
    ''' </summary>
    Dim GlobalProperties() As String = {"partner", "partnergroup", "object", "objectgroup", "user", _
        "usergroup", "time", "date", "documentsum", "turnoversum", "paymentssum", "weekdays", _
        "unpaiddocumentssum", "containsgood", "containsggroup", "operation", "monthturnoversum", "duplicatedrows", _
        "insufficientqtty", "lossprice", "advancepaymentbalance", "advpaymentbalanceinobject", "monthturnoversumincloperation", _
        "globalquantitysum", "paymentsumincloperation", "lastmonthturnoversum", "partnersbirthday", "ggroupqtty"}

    ''' <summary>
    ''' Every item must be a TPriceRuleTerm, or the For Each loops below throw on the cast.
    ''' </summary>
    Private m_termsCollection As Microsoft.VisualBasic.Collection   'TPriceRuleTerm

    'Terms collection
    Public Property TermsCollection() As Microsoft.VisualBasic.Collection
      Get
        Return m_termsCollection
      End Get
      Set(ByVal value As Microsoft.VisualBasic.Collection)
        m_termsCollection = value
      End Set
    End Property

    Public Sub New()
      m_termsCollection = New Collection
    End Sub

    ''' <summary>
    ''' Finds Term, which contains "TermName"
    ''' </summary>
    ''' <param name="sName">Term name to be found</param>
    ''' <returns>Returns collection of TPriceRuleTerm</returns>
    Public Function FindTerms(ByVal sName As String) As Microsoft.VisualBasic.Collection
      ' Matching terms are added in collection order, and an empty result means no match.
      Dim cResultTerms As New Microsoft.VisualBasic.Collection
      For Each itemTerm As TPriceRuleTerm In m_termsCollection
        If Me.CompareTerm(itemTerm, sName) Then
          cResultTerms.Add(itemTerm)
        End If
      Next
      Return cResultTerms
    End Function

    Public Function HasTerm(ByVal sName As String) As Boolean
      For Each itemTerm As TPriceRuleTerm In m_termsCollection
        If Me.CompareTerm(itemTerm, sName) = True Then Return True
      Next
      Return False
    End Function

    Public Function HasTerm(ByVal sName As String, ByVal bLogic As Boolean) As Boolean
      For Each itemTerm As TPriceRuleTerm In m_termsCollection
        ' A term counts only if its name matches and its Logic flag equals bLogic.
        If Me.CompareTerm(itemTerm, sName) And itemTerm.Logic = bLogic Then Return True
      Next
      Return False
    End Function

    Public Function HasGlobalTerms() As Boolean
      For Each oTerm As TPriceRuleTerm In m_termsCollection
        For Each sTerm As String In GlobalProperties
          If Me.CompareTerm(oTerm, sTerm) = True Then Return True
        Next
      Next
      Return False
    End Function

    Public Function HasLocalTerms() As Boolean
      For Each oTerm As TPriceRuleTerm In m_termsCollection
        For Each sTerm As String In LocalProperties
          If Me.CompareTerm(oTerm, sTerm) = True Then Return True
        Next
      Next
      Return False
    End Function

    Public Function GlobalTerms() As Microsoft.VisualBasic.Collection
      Dim resultCollection As New Microsoft.VisualBasic.Collection
      For Each oTerm As TPriceRuleTerm In m_termsCollection
        For Each sTerm As String In GlobalProperties
          If Me.CompareTerm(oTerm, sTerm) = True Then
            resultCollection.Add(oTerm)
            ' Stops after the first matching name, so each term is added at most once.
            Exit For
          End If
        Next
      Next
      Return resultCollection
    End Function

    Private Function CompareTerm(ByVal Term As TPriceRuleTerm, ByVal TermName As String) As Boolean
      ' The operators are tried in this order. For "price >= 5", ">" is found first, giving
      ' "price".
      Dim fullTermNames() As String = {">", "<", "="}
      Dim sName As String = String.Empty
      For Each term1 As String In fullTermNames
        If Term.Term.IndexOf(term1) > -1 Then
          sName = Term.Term.Substring(0, Term.Term.IndexOf(term1)).Trim

          ' Text before the operator is cut at its first space, so "price abc > 3" becomes
          ' "price".
          If Not sName.Contains(" ") Then
            Exit For
          Else
            sName = sName.Substring(0, sName.IndexOf(" "))
            Exit For
          End If
        End If
      Next

      ' With no operator the whole term text is compared, so "price 5" does not match "price".
      If sName.ToLowerInvariant.Trim = String.Empty Then
        sName = Term.Term
      End If

      If sName.ToLowerInvariant.Trim = TermName.ToLowerInvariant.Trim Then
        Return True
      End If

      Return False
    End Function

    Public Function LocalTerms() As Microsoft.VisualBasic.Collection
      Dim resultCollection As New Microsoft.VisualBasic.Collection
      For Each locRuleTerm As TPriceRuleTerm In m_termsCollection
        For Each sTerm As String In LocalProperties
          ' This is a prefix match. For "goodgroup=3", the "good" entry is rejected by the group
          ' check, and the later "goodgroup" entry then accepts it.
          If locRuleTerm.Term.ToLower.Trim.StartsWith(sTerm) And Not locRuleTerm.Term.ToLower.Trim.StartsWith(sTerm.ToLower & "group") Then
            resultCollection.Add(locRuleTerm)
            Exit For
          End If
        Next
      Next
      Return resultCollection
    End Function

    Public Function DeleteTerm(ByVal sName As String, ByVal bLogic As Boolean) As Boolean
      Dim iItemsCount As Integer
      Dim bDelete As Boolean = False

      ' The guard keeps Item(1) from being read on an empty collection, because the Do loop runs
      ' at least once.
      If m_termsCollection.Count > 0 Then
        iItemsCount = 1
        Do
          If CType(m_termsCollection.Item(iItemsCount), TPriceRuleTerm).Term.ToLower.StartsWith(sName.ToLower) And Not CType(m_termsCollection.Item(iItemsCount), TPriceRuleTerm).Term.ToLower.Trim.StartsWith(sName.ToLower & "group") And CType(m_termsCollection.Item(iItemsCount), TPriceRuleTerm).Logic = bLogic Then
            ' Collection indexes start at 1. After a removal the index stays the same, since the
            ' next item moves into that position.
            m_termsCollection.Remove(iItemsCount)
            bDelete = True
          Else
            iItemsCount = iItemsCount + 1
          End If
        Loop While (iItemsCount <= m_termsCollection.Count())
      End If
      ' True if at least one term was removed. For example, with "price>1" and "pricegroup=2",
      ' both with Logic True, DeleteTerm("price", True) removes only the first and returns True.
      Return bDelete
    End Function

  End Class
End Namespace
