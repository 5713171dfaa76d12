' Holds one price rule, a script of the form IF (term) AND (NOT term) THEN action, as a list of
' parsed terms plus the action text, caption, enabled flag and priority. The constructor that
' takes a TRuleStructure parses the script into trimmed, lowercased TPriceRuleTerm entries.
' RuleScript, GetRule and GetRuleStructure rebuild the script from that state, so a round trip
' normalizes case and spacing. EvaluateScript reuses the same parser to check a script before it
' is accepted. ActiveinOperation reads the "operation" terms to decide whether the rule applies to
' an operation type. GetRuleDescription and GetRuleDescriptionList turn the terms and action into
' localized text, looking up names of partners, goods, users, objects and operation types in the
' database passed in.
Imports Telbebex.Common.CommonModule
Imports Telbebex.Resources.Dictionary

Namespace Operations.PriceRules
    Public Class PriceRule
        ' Types of terms used in rule scripts
        Public Enum TermType
            ''' <summary>
            ''' These values select, in GetTermValue, which table is queried and whether the key is
            ''' a numeric ID (Partner, Object, User, Good) or a group Code (the Group members).
            ''' </summary>
            Partner
            PartnerGroup
            [Object]
            ObjectGroup
            User
            UserGroup
            Good
            GoodGroup
        End Enum

        ' Terms of the rule
        Private m_terms As TermsCollectionClass

        ' String containing the action (or actions) that should be executed (if any)
        Private m_actionString As String

        ' Caption of the rule. Will be displayed in the port catalogue.
        Private m_caption As String

        ' Indicates whether the rule is enabled or not
        Private m_enabled As Boolean

        ' Defines rule's priority
        Private m_priority As Integer

        ''' <summary>Terms of the rule</summary>
        Public Property Terms() As TermsCollectionClass
            Get
                Return m_terms
            End Get
            Set(ByVal Value As TermsCollectionClass)
                m_terms = Value
            End Set
        End Property

        ''' <summary>
        ''' Holds the text after THEN, trimmed but not lowercased, unlike the terms;
        ''' GetActionDescriptionString lowercases its own copy when it matches commands.
        ''' </summary>
        Public Property ActionString() As String
            Get
                Return m_actionString
            End Get
            Set(ByVal Value As String)
                m_actionString = Value
            End Set
        End Property

        Public Property Caption() As String
            Get
                Return m_caption
            End Get
            Set(ByVal Value As String)
                m_caption = Value
            End Set
        End Property

        Public Property Enabled() As Boolean
            Get
                Return m_enabled
            End Get
            Set(ByVal Value As Boolean)
                m_enabled = Value
            End Set
        End Property

        ''' <summary>
        ''' The parsing constructor reads only Script, Active and Name, so Priority stays 0 after
        ''' parsing until it is set; GetRule and GetRuleStructure copy it back out.
        ''' </summary>
        Public Property Priority() As Integer
            Get
                Return m_priority
            End Get
            Set(ByVal Value As Integer)
                m_priority = Value
            End Set
        End Property

        ''' <summary>
        ''' Starts with an empty term collection and an empty action so RuleScript and the
        ''' description methods, which iterate the terms and call m_actionString.Trim, work on a new
        ''' rule; Caption stays Nothing until it is set.
        ''' </summary>
        Public Sub New()
            m_terms = New TermsCollectionClass
            m_actionString = String.Empty
        End Sub

        ''' <summary>
        ''' Copies Active and Name and splits the script into terms and action; the script must not
        ''' be Nothing, because ToLower is called on it straight away.
        ''' </summary>
        Public Sub New(ByVal ruleX As TRuleStructure)
            Me.New()

            Dim Increment As Integer = 2
            Dim i As Integer
            Dim j As Integer
            Dim curTermString As String
            ' THEN is found case-insensitively in a lowered copy of the script, which has the same
            ' length, so the index is also valid in the original text. Only the first "then"
            ' counts, and the term section ends there.
            Dim termsEnd As Integer = ruleX.Script.ToLower.IndexOf("then")

            ' Scanning starts at 2 to step over the leading "IF". Each pass takes the first "("
            ' and the first ")" inside the window from Increment up to THEN, so a term ends at its
            ' first ")" and term text cannot contain parentheses.
            While Increment < termsEnd
                i = ruleX.Script.IndexOf("(", Increment, termsEnd - Increment)
                j = ruleX.Script.IndexOf(")", Increment, termsEnd - Increment)
                ' For "IF (partner=5) AND (NOT goodgroup=A1) THEN discount=10", termsEnd is 38.
                ' The first pass takes "partner=5" (brackets at 3 and 13) and moves Increment to
                ' 14. The second pass takes "NOT goodgroup=A1" (brackets at 19 and 36). The third
                ' pass finds no pair before 38 and ends the loop.
                If i > -1 AndAlso j > -1 AndAlso j > i Then
                    curTermString = ruleX.Script.Substring(i + 1, j - i - 1)
                    Increment = j + 1

                    Dim currentTerm As TPriceRuleTerm

                    ' A leading "not" makes a negated term (Logic False) and is stripped together
                    ' with the spaces after it, so "NOT goodgroup=A1" becomes "goodgroup=a1".
                    ' Every term is stored trimmed and lowercased, and the StartsWith checks in
                    ' the other methods rely on that.
                    If curTermString.Trim.ToLower.StartsWith("not") Then
                        currentTerm.Logic = False
                        currentTerm.Term = curTermString.Trim.ToLower.Substring(3).Trim
                    Else
                        currentTerm.Logic = True
                        currentTerm.Term = curTermString.Trim.ToLower
                    End If
                    Terms.TermsCollection.Add(currentTerm)
                Else
                    ' When no full pair remains before THEN, moving Increment to termsEnd ends the
                    ' loop. Text between the bracket pairs, such as "AND", is never read, so any
                    ' joining word is accepted.
                    Increment = termsEnd
                End If
            End While

            Enabled = ruleX.Active
            Caption = ruleX.Name

            ' The action is everything after the four letters of "then", trimmed; in the example,
            ' termsEnd + 4 is 42 and the action is "discount=10". An empty or blank script keeps
            ' the empty action set by New().
            If ruleX.Script.Trim.Length > 0 Then
                ActionString = ruleX.Script.Substring(termsEnd + 4).Trim
            End If
        End Sub

        ' Gets the script of the rule
        Public Function RuleScript() As String
            ' Script begins with "IF "
            Dim result As String = "IF "

            ' Add all terms. Text of each term is put in brackets. 
            ' Spaces between terms are added as well.
            Dim i As TPriceRuleTerm
            For Each i In m_terms.TermsCollection
                ' "IF " is three characters long, so the length exceeds 4 only after a term has
                ' been written; the first term therefore gets no " AND " before it.
                If result.Length > 4 Then
                    result &= " AND "
                End If

                ' Negated terms are written back with an upper-case NOT, which the constructor
                ' strips case-insensitively, so parsing the output gives the same terms. With no
                ' terms the result is "IF  THEN " followed by the action, which EvaluateScript
                ' rejects.
                If i.Logic Then
                    result &= "(" & i.Term & ")"
                Else
                    result &= "(NOT " & i.Term & ")"
                End If
            Next

            ' Add "THEN" part of the rule
            result &= " THEN " & m_actionString
            ' For the earlier example this returns "IF (partner=5) AND (NOT goodgroup=a1) THEN
            ' discount=10", with the terms in lower case.
            Return result
        End Function

        ''' <summary>
        ''' True when sScript is a rule the interpreter can run: "IF (term) AND (NOT term) THEN
        ''' action", with at least one term, every "(" before THEN closed by its own ")", each term
        ''' naming a term the rules know (TermsCollectionClass) and the action a command or an
        ''' assignment to price, discount or purchasepricein (PRInterpretator.ExpressionType).
        ''' </summary>
        Public Function EvaluateScript(ByVal sScript As String) As Boolean
            ' Rejected scripts give False rather than an exception; Nothing and any text that does
            ' not start with "if" after trimming are refused before any parsing.
            If sScript Is Nothing OrElse Not sScript.Trim.ToLower.StartsWith("if") Then Return False
            Dim termsEnd As Integer = sScript.ToLower.IndexOf("then")
            ' Without THEN there is no term section to parse, so such a script is refused before
            ' it reaches the constructor.
            If termsEnd < 0 Then Return False

            Dim ruleX As TRuleStructure
            ruleX.Script = sScript.Trim
            ' The script goes through the same constructor that loads stored rules, so the terms
            ' and action checked below are the ones that would be kept.
            Dim parsed As New PriceRule(ruleX)
            ' Splitting on "(" gives one more piece than there are brackets, so "IF (a) AND (b) "
            ' splits into three pieces and openBrackets is 2. A term count that differs from this
            ' means some "(" had no ")" of its own: "(a (b)" has two brackets but yields one term.
            Dim openBrackets As Integer = sScript.Substring(0, termsEnd).Split("("c).Length - 1
            If parsed.Terms.TermsCollection.Count = 0 OrElse parsed.Terms.TermsCollection.Count <> openBrackets Then Return False

            ' Each term is wrapped in its own one-item collection so that HasGlobalTerms and
            ' HasLocalTerms judge that term alone; a term that neither of them recognizes rejects
            ' the whole script.
            For Each term As TPriceRuleTerm In parsed.Terms.TermsCollection
                Dim oneTerm As New TermsCollectionClass
                oneTerm.TermsCollection.Add(term)
                If Not oneTerm.HasGlobalTerms AndAlso Not oneTerm.HasLocalTerms Then Return False
            Next

            ' The action text, in its original case, goes to PRInterpretator; any expression type
            ' other than ExpressionError is accepted.
            Return New PRInterpretator().ExpressionType(parsed.ActionString) <> PRInterpretator.ExpresionType.ExpressionError
        End Function

        Public Function GetRule() As TRuleStructure
            Dim result As TRuleStructure
            ' GetRule and GetRuleStructure fill the same four fields from the current state. The
            ' script is rebuilt by RuleScript rather than kept from parsing, so it reflects any
            ' changes made through Terms and ActionString.
            result.Script = RuleScript()
            result.Name = m_caption
            result.Active = m_enabled
            result.Priority = m_priority
            Return result
        End Function

        ''' <summary>
        ''' Gets the structure of the rule.
        ''' </summary>
        Public Function GetRuleStructure() As TRuleStructure
            Dim [structure] As New TRuleStructure
            [structure].Name = Caption
            [structure].Active = Enabled
            [structure].Priority = Priority
            [structure].Script = RuleScript()
            Return [structure]
        End Function


        ''' <summary>
        ''' Gets description of the Rule
        ''' </summary>
        ''' <returns>
        ''' <para>Rule's description.</para>
        ''' </returns>
        Public Function GetRuleDescription(ByVal dbRepl As Telbebex.Data.Database, cultureAbbreviation As String) As String
            ' Each of the three sections starts with its resource header and the two-character
            ' NewLine. A section counts as filled only when its length exceeds the header length +
            ' 2, that is, when text has been appended after the header.
            Dim sRuleDescriptionStart As String = GetResource("strStartRuleDescription") & ControlChars.NewLine
            Dim sRuleDescriptionEnd As String = GetResource("strExceptRuleDescription") & ControlChars.NewLine
            Dim sOpertypeRestrictionDescription As String = GetResource("strPriceRuleOperTypeRestriction") & ControlChars.NewLine

            ' Terms starting with "operation" go to the operation-type section whatever their
            ' Logic. Other terms go to the conditions section when positive and to the exceptions
            ' section when negated.
            For Each currentTerm As TPriceRuleTerm In m_terms.TermsCollection
                If currentTerm.Term.StartsWith("operation") Then
                    ' portdemand rule is restricted to some operation type(s)
                    sOpertypeRestrictionDescription &= GetTermOperTypeRestrictionDescriptionString(currentTerm.Term, dbRepl, cultureAbbreviation)
                Else

                    ' The strAnd separator is added only when the section already holds a term, so
                    ' the first term follows its header directly.
                    If currentTerm.Logic Then
                        'add term to start of rule
                        If sRuleDescriptionStart.Length > GetResource("strStartRuleDescription").Length + 2 Then
                            sRuleDescriptionStart &= GetResource("strAnd") & ControlChars.NewLine
                        End If
                        ' currentTerm.Logic is passed as isException, so for negated terms
                        ' GetTermDescriptionString fills any {0} placeholder with the
                        ' strPriceRuleExcept text.
                        sRuleDescriptionStart &= GetTermDescriptionString(currentTerm, currentTerm.Logic, dbRepl)
                    Else
                        'add term to rule end
                        If sRuleDescriptionEnd.Length > GetResource("strExceptRuleDescription").Length + 2 Then
                            sRuleDescriptionEnd &= GetResource("strAnd") & ControlChars.NewLine
                        End If
                        sRuleDescriptionEnd &= GetTermDescriptionString(currentTerm, currentTerm.Logic, dbRepl)
                    End If
                End If
            Next

            ' The action block is appended to the conditions text, so the output order is
            ' conditions, action, exceptions, operation types.
            If m_actionString.Trim <> String.Empty Then
                'get Rule's action
                sRuleDescriptionStart &= ControlChars.NewLine & ControlChars.NewLine & _
                    GetResource("strRuleAction") & ControlChars.NewLine & GetActionDescriptionString(m_actionString, dbRepl)
            End If

            ' The exceptions section is left out entirely when no negated term other than an
            ' operation term was found.
            If sRuleDescriptionEnd.Length > GetResource("strExceptRuleDescription").Length + 2 Then
                sRuleDescriptionStart &= ControlChars.NewLine & ControlChars.NewLine & sRuleDescriptionEnd
            End If

            'evaluate whether exists 'operation=' term
            If sOpertypeRestrictionDescription.Length > GetResource("strPriceRuleOperTypeRestriction").Length + 2 Then
                ' Without an operation term, the header is followed by the strAll resource text,
                ' matching ActiveinOperation, which returns True for such a rule.
                sRuleDescriptionStart &= ControlChars.NewLine & ControlChars.NewLine & sOpertypeRestrictionDescription
            Else
                ' 'operation=' term does NOT exist
                sRuleDescriptionStart &= ControlChars.NewLine & ControlChars.NewLine & sOpertypeRestrictionDescription & _
                    GetResource("strAll")
            End If

            Return sRuleDescriptionStart
        End Function


        ''' <summary>
        ''' Gets description of the Rule as a list of strings
        ''' </summary>
        ''' <returns>
        ''' <para>Rule's description.</para>
        ''' </returns>
        Public Function GetRuleDescriptionList(ByVal dbRepl As Telbebex.Data.Database, cultureAbbreviation As String) As List(Of String)
            ' Groups the terms in the same way as GetRuleDescription, but puts a single space
            ' after each header instead of a NewLine. The "filled" test, length > header + 2,
            ' therefore needs more than one character after that space.
            Dim sRuleDescriptionStart As String = GetResource("strStartRuleDescription") & " "
            Dim sRuleDescriptionEnd As String = GetResource("strExceptRuleDescription") & " "
            Dim sOpertypeRestrictionDescription As String = GetResource("strPriceRuleOperTypeRestriction") & " "
            Dim sRuleDescriptionList As New List(Of String)

            For Each currentTerm As TPriceRuleTerm In m_terms.TermsCollection
                If currentTerm.Term.StartsWith("operation") Then
                    ' portdemand rule is restricted to some operation type(s)
                    sOpertypeRestrictionDescription &= GetTermOperTypeRestrictionDescriptionString(currentTerm.Term, dbRepl, cultureAbbreviation)
                Else

                    If currentTerm.Logic Then
                        'add term to start of rule
                        If sRuleDescriptionStart.Length > GetResource("strStartRuleDescription").Length + 2 Then
                            sRuleDescriptionStart &= GetResource("strAnd") & " "
                        End If
                        sRuleDescriptionStart &= GetTermDescriptionString(currentTerm, currentTerm.Logic, dbRepl)
                    Else
                        'add term to rule end
                        If sRuleDescriptionEnd.Length > GetResource("strExceptRuleDescription").Length + 2 Then
                            sRuleDescriptionEnd &= GetResource("strAnd") & " "
                        End If
                        sRuleDescriptionEnd &= GetTermDescriptionString(currentTerm, currentTerm.Logic, dbRepl)
                    End If
                End If
            Next

            ' The list always has four entries in this order: conditions, action, exceptions,
            ' operation types. Empty strings hold the place of a missing action or exceptions
            ' section, so callers can read the entries by position.
            sRuleDescriptionList.Add(sRuleDescriptionStart)

            If m_actionString.Trim <> String.Empty Then
                ' get Rule's action
                sRuleDescriptionList.Add(GetResource("strRuleAction") & " " & GetActionDescriptionString(m_actionString, dbRepl))
            Else
                sRuleDescriptionList.Add(String.Empty)
            End If

            ' The fourth entry below is the operation-type header with the names, or the header
            ' with the strAll text when no operation term exists.
            If sRuleDescriptionEnd.Length > GetResource("strExceptRuleDescription").Length + 2 Then
                sRuleDescriptionList.Add(sRuleDescriptionEnd)
            Else
                sRuleDescriptionList.Add(String.Empty)
            End If

            ' evaluate whether exists 'operation=' term
            If sOpertypeRestrictionDescription.Length > GetResource("strPriceRuleOperTypeRestriction").Length + 2 Then
                ' 'operation=' term exists
                sRuleDescriptionList.Add(sOpertypeRestrictionDescription)
            Else
                ' 'operation=' term does NOT exist
                sRuleDescriptionList.Add(sOpertypeRestrictionDescription & GetResource("strAll"))
            End If


            Return sRuleDescriptionList
        End Function

        Public Function ActiveinOperation(ByVal operType As Telbebex.Common.CommonModule.TOperType) As Boolean
            ' Default result is True
            ' Rule is active in every operation type unless it is restricted by "operation"
            Dim result As Boolean = True

            If m_terms.HasTerm("operation") Then
                Dim operationTerms As Collection
                Dim isEnabled As Boolean = False
                Dim operationTerm As TPriceRuleTerm

                ' isEnabled is shared across all operation terms. A match in any positive term
                ' sets it, and each negated term inverts whatever has built up so far, so the
                ' order of the terms can change the result.
                operationTerms = m_terms.FindTerms("operation")

                For Each operationTerm In operationTerms
                    ' operation should not use "not" but should use "="
                    If operationTerm.Term.Contains("=") Then
                        ' The list after the first "=" is split on commas. For "operation=1,3"
                        ' with operType 3, isEnabled becomes True; with operType 2 it stays False.
                        ' Each entry must convert with CInt, or the call throws.
                        Dim operations() As String = operationTerm.Term.Substring(operationTerm.Term.IndexOf("=") + 1).Split(","c)
                        Dim i As Integer
                        For i = 0 To operations.Length - 1
                            If CInt(operations(i)) = operType Then
                                isEnabled = True
                                Exit For
                            End If
                        Next

                        ' For "not operation=1" and operType 2 there is no match, and the
                        ' inversion makes the rule active.
                        If Not operationTerm.Logic Then isEnabled = Not isEnabled
                    End If
                Next
                ' Operation terms without "=" are skipped, so if no term has one, isEnabled is
                ' never set and the result is False.
                result = isEnabled
            End If

            Return result
        End Function

        ''' <summary>
        ''' Gets the description of the terms of the rule
        ''' </summary>
        ''' <param name="term">Structure, containing information, about the term</param>
        ''' <param name="isException">False is the rule is optional</param>
        ''' <param name="dbRepl">Database, containing nomenclatures</param>
        Private Function GetTermDescriptionString(ByVal term As TPriceRuleTerm, ByVal isException As Boolean, ByVal dbRepl As Telbebex.Data.Database) As String
            Dim descriptionResult As String = String.Empty
            Dim sTermValue As String = String.Empty

            ' Longer keywords are tested before their prefixes: partnergroup before partner,
            ' objectgroup before object, usergroup before user, and goodqttysum and goodgroup
            ' before good. Reordering these checks would send group terms to the wrong branch.
            If term.Term.ToLowerInvariant.Trim().StartsWith("partnergroup") Then
                'get term value and check if Rule is for specified PartnerGroup(s)
                descriptionResult = GetResource("strPriceRulePartnerGroup")
                ' Removing the keyword leaves the operator and the value, so "partnergroup=a1"
                ' becomes "=a1"; GetTermValue then strips the operator and looks up the group
                ' name.
                sTermValue = term.Term.ToLowerInvariant.Replace("partnergroup", String.Empty)
                descriptionResult &= GetTermValue(TermType.PartnerGroup, sTermValue, dbRepl)
            ElseIf term.Term.ToLowerInvariant.Trim().StartsWith("partner") Then
                'get term value and check if Rule is for certain Partner(s)
                descriptionResult = GetResource("strPriceRulePartner")
                sTermValue = term.Term.ToLowerInvariant.Replace("partner", String.Empty)
                descriptionResult &= GetTermValue(TermType.Partner, sTermValue, dbRepl)
            ElseIf term.Term.ToLowerInvariant.Trim().StartsWith("objectgroup") Then
                'get term value and check if Rule is for specified ObjectGroup(s)
                descriptionResult = GetResource("strPriceRuleObjectGroup")
                sTermValue = term.Term.ToLowerInvariant.Replace("objectgroup", String.Empty)
                descriptionResult &= GetTermValue(TermType.ObjectGroup, sTermValue, dbRepl)

            ElseIf term.Term.ToLowerInvariant.Trim().StartsWith("object") Then
                'get term value and check if Rule is for certain Object(s)
                descriptionResult = GetResource("strPriceRuleObject")
                sTermValue = term.Term.ToLowerInvariant.Replace("object", String.Empty)
                descriptionResult &= GetTermValue(TermType.Object, sTermValue, dbRepl)

            ElseIf term.Term.ToLowerInvariant.Trim().StartsWith("usergroup") Then
                'get term value and check if Rule is for specified UserGroup(s)
                descriptionResult = GetResource("strPriceRuleUserGroup")
                sTermValue = term.Term.ToLowerInvariant.Replace("usergroup", String.Empty)
                descriptionResult &= GetTermValue(TermType.UserGroup, sTermValue, dbRepl)

            ElseIf term.Term.ToLowerInvariant.Trim().StartsWith("user") Then
                'get term value and check if Rule is for certain User(s)
                descriptionResult = GetResource("strPriceRuleUser")
                sTermValue = term.Term.ToLowerInvariant.Replace("user", String.Empty)
                descriptionResult &= GetTermValue(TermType.User, sTermValue, dbRepl)

            ElseIf term.Term.ToLowerInvariant.Trim().StartsWith("goodqttysum") Then
                ' Quantity, sum and time terms append their operator and value unchanged, so
                ' "documentsum>100" adds ">100" after the resource text.
                descriptionResult = GetResource("strPriceRuleGoodQttySum")
                descriptionResult &= term.Term.ToLowerInvariant.Replace("goodqttysum", String.Empty)
            ElseIf term.Term.ToLowerInvariant.Trim().StartsWith("goodgroup") Then
                'get value of the term and check if Rule is for certain Good-group
                descriptionResult = GetResource("strPriceRuleGoodGroup")
                sTermValue = term.Term.ToLowerInvariant.Replace("goodgroup", String.Empty)
                descriptionResult &= GetTermValue(TermType.GoodGroup, sTermValue, dbRepl)

            ElseIf term.Term.ToLowerInvariant.Trim().StartsWith("good") Then
                'get good term value and check if Rule is for certain good(s)
                descriptionResult = GetResource("strPriceRuleGood")
                sTermValue = term.Term.ToLowerInvariant.Replace("good", String.Empty)
                descriptionResult &= GetTermValue(TermType.Good, sTermValue, dbRepl)

            ElseIf term.Term.ToLowerInvariant.Trim().StartsWith("date") Then
                ' When the part after the operator parses as a date, it is shown in the short
                ' pattern "d" of SystemDTFI. Every "date" is then removed from the lowercased text
                ' built so far. Under a UI culture whose name contains zu-ZA or en-US, the
                ' description becomes the {0} placeholder followed by the raw term.
                descriptionResult = GetResource("strPriceRuleDate")
                If term.Term.Length >= 7 Then
                    Dim termValue = term.Term.Substring(8)
                    If Date.TryParse(termValue, Date.MinValue) Then
                        termValue = CDate(termValue).ToString("d", SystemDTFI)
                        descriptionResult &= term.Term.Substring(0, 8) & termValue
                    End If
                End If
                descriptionResult = descriptionResult.ToLowerInvariant().Replace("date", String.Empty)
                ' For ZU and EN date format must be inserted in term
                If (System.Threading.Thread.CurrentThread.CurrentUICulture.Name.Contains("zu-ZA") Or _
                    System.Threading.Thread.CurrentThread.CurrentUICulture.Name.Contains("en-US")) Then
                    descriptionResult = " {0}" & term.Term
                End If

            ElseIf term.Term.ToLowerInvariant.Trim().StartsWith("time") Then
                descriptionResult = GetResource("strPriceRuleTime")
                descriptionResult &= term.Term.ToLowerInvariant.Replace("time", String.Empty)

            ElseIf term.Term.ToLowerInvariant.Trim().StartsWith("documentsum") Then
                descriptionResult = GetResource("strPriceRuleDocumentSum")
                descriptionResult &= term.Term.ToLowerInvariant.Replace("documentsum", String.Empty)

            ElseIf term.Term.ToLowerInvariant.Trim().StartsWith("turnoversum") Then
                descriptionResult = GetResource("strPriceRuleTurnoverSum")
                descriptionResult &= term.Term.ToLowerInvariant.Replace("turnoversum", String.Empty)

            ElseIf term.Term.ToLowerInvariant.Trim().StartsWith("paymentssum") Then
                descriptionResult = GetResource("strPriceRulePaymentSum")
                descriptionResult &= term.Term.ToLowerInvariant.Replace("paymentssum", String.Empty)

            ElseIf term.Term.ToLowerInvariant.Trim().StartsWith("unpaiddocumentssum") Then
                descriptionResult = GetResource("strUnpaidDocumentsSumDescription")
                descriptionResult &= term.Term.ToLowerInvariant.Replace("unpaiddocumentssum", String.Empty)

            ElseIf term.Term.ToLowerInvariant.Trim.StartsWith("weekdays") Then
                ' The value after "=" is read as seven flag characters, Monday to Sunday, and must
                ' have at least seven; "weekdays=1010000" lists Monday and Wednesday. Each name is
                ' followed by " ,", and the last two characters are cut so the list ends with the
                ' last day name.
                descriptionResult = GetResource("strWeekDays") & " : "
                Dim weekDays As String = term.Term.ToLowerInvariant.Substring(term.Term.IndexOf("=") + 1).Trim
                If weekDays(0) = "1" Then
                    descriptionResult &= GetResource("strMonday") & " ,"
                End If
                If weekDays(1) = "1" Then
                    descriptionResult &= GetResource("strTuesday") & " ,"
                End If
                If weekDays(2) = "1" Then
                    descriptionResult &= GetResource("strWednesday") & " ,"
                End If
                If weekDays(3) = "1" Then
                    descriptionResult &= GetResource("strThursday") & " ,"
                End If
                If weekDays(4) = "1" Then
                    descriptionResult &= GetResource("strFriday") & " ,"
                End If
                If weekDays(5) = "1" Then
                    descriptionResult &= GetResource("strSaturday") & " ,"
                End If
                If weekDays(6) = "1" Then
                    descriptionResult &= GetResource("strSunday") & " ,"
                End If

                If descriptionResult.EndsWith(",") Then
                    descriptionResult = descriptionResult.Substring(0, descriptionResult.Length - 2)
                End If

            ElseIf term.Term.ToLowerInvariant.Trim.StartsWith("containsgood") Then
                'get term value and check if Rule is for certain good(s)
                descriptionResult = GetResource("strContainsItemDescription") & " "
                ' containsgood and containsggroup reuse the Good and GoodGroup lookups; neither
                ' starts with "good", so the earlier branches do not catch them.
                sTermValue = term.Term.ToLowerInvariant.Replace("containsgood", String.Empty)
                descriptionResult &= GetTermValue(TermType.Good, sTermValue, dbRepl)

            ElseIf term.Term.ToLowerInvariant.Trim.StartsWith("containsggroup") Then
                'get value of the term and check if Rule is for certain Good-group
                descriptionResult = GetResource("strContainsItemsGroupDescription") & " "
                sTermValue = term.Term.ToLowerInvariant.Replace("containsggroup", String.Empty)
                descriptionResult &= GetTermValue(TermType.GoodGroup, sTermValue, dbRepl)

            ElseIf term.Term.ToLowerInvariant.Trim.StartsWith("price") Then
                ' this is restriction related to sale price of the goods, contained in document
                descriptionResult = GetResource("strPriceRuleSalePrice")
                descriptionResult &= term.Term.ToLowerInvariant.Replace("price", String.Empty)

            ElseIf term.Term.ToLowerInvariant.Trim.StartsWith("purchasepricein") Then
                ' this is restriction related to purchase price of the goods, contained in document
                descriptionResult = GetResource("strPriceRulePurchasePrice")
                descriptionResult &= term.Term.ToLowerInvariant.Replace("purchasepricein", String.Empty)

            ElseIf term.Term.ToLowerInvariant.Trim.StartsWith("additionalgoodvalue") Then
                ' this is restriction related to additional good values (barcode etc)
                Dim firstEqual = term.Term.IndexOf("=")
                ' The term is read as "=", one separator character, the flag characters, ";", then
                ' the value. For "additionalgoodvalue= 1000000;abc", firstEqual is 19 and ";" is
                ' at 28, so semicolonIndex is 7, fieldTypes is "1000000" and additionalFieldValue
                ' is "abc".
                Dim semicolonIndex As Integer = term.Term.IndexOf(";") - firstEqual - 2
                Dim fieldTypes As String = term.Term.Substring(firstEqual + 2, semicolonIndex).Trim
                Dim additionalFieldValue As String = term.Term.Substring(firstEqual + semicolonIndex + 3).Trim
                Dim sAndStatement As String = GetResource("strOr")

                descriptionResult = GetResource("strPriceRuleAdditionalGoodValue") & ": "

                ' Flags 0 to 5 select the three barcode and the three catalog columns, and flag 6
                ' selects the description. Each selected column adds its name, " = ", the quoted
                ' value and the strOr text. The trailing separator, sAndStatement.Length + 2
                ' characters with its spaces, is cut afterwards.
                If fieldTypes(0) = "1" Then descriptionResult &= GetResource("strColumnBarcode1") & " = '" & additionalFieldValue & "' " & sAndStatement & " "
                If fieldTypes(1) = "1" Then descriptionResult &= GetResource("strColumnBarcode2") & " = '" & additionalFieldValue & "' " & sAndStatement & " "
                If fieldTypes(2) = "1" Then descriptionResult &= GetResource("strColumnBarcode3") & " = '" & additionalFieldValue & "' " & sAndStatement & " "
                If fieldTypes(3) = "1" Then descriptionResult &= GetResource("strCatalog1") & " = '" & additionalFieldValue & "' " & sAndStatement & " "
                If fieldTypes(4) = "1" Then descriptionResult &= GetResource("strCatalog2") & " = '" & additionalFieldValue & "' " & sAndStatement & " "
                If fieldTypes(5) = "1" Then descriptionResult &= GetResource("strCatalog3") & " = '" & additionalFieldValue & "' " & sAndStatement & " "
                If fieldTypes(6) = "1" Then descriptionResult &= GetResource("strDescription") & " = '" & additionalFieldValue
                If descriptionResult.EndsWith(" " & sAndStatement & " ") Then
                    descriptionResult = descriptionResult.Substring(0, descriptionResult.Length - sAndStatement.Length - 2)
                End If

            End If

            ' For negated terms any {0} placeholder gets the strPriceRuleExcept text, and for
            ' positive terms it is emptied; text without a placeholder passes through unchanged. A
            ' term that matches no keyword yields an empty string.
            If Not isException Then
                descriptionResult = String.Format(descriptionResult, GetResource("strPriceRuleExcept"))
            Else
                descriptionResult = String.Format(descriptionResult, String.Empty)
            End If

            Return descriptionResult
        End Function

        ''' <summary>
        ''' Gets string, describing the operation types, on which this PriceRule is restricted
        ''' </summary>
        ''' <param name="rule">String, containing PriceRulescript </param>
        ''' <param name="dbRepl">Database, containing nomenclatures</param>
        Private Function GetTermOperTypeRestrictionDescriptionString(ByVal rule As String, ByVal dbRepl As Telbebex.Data.Database,
                                                                      ByVal cultureAbbreviation As String) As String
            Dim sOperTypes As String = String.Empty
            Dim sOperTypeResult As String = String.Empty
            ' Everything after the first "=" is a comma list of operation type IDs, and Val reads
            ' the leading number of each entry, giving 0 for non-numeric text. The name comes from
            ' the operationtype column named by cultureAbbreviation, so that argument must be a
            ' column of that table.
            Dim operationTypesArray As String() = rule.Substring(rule.IndexOf("=") + 1).Split(","c)
            For Each sOperationType As String In operationTypesArray
                sOperTypeResult = CStr(dbRepl.ExecuteScalar("SELECT " & cultureAbbreviation & " FROM operationtype WHERE ID = ?", New Object() {CInt(Val(sOperationType.Trim))}))
                sOperTypes &= sOperTypeResult & ", "
            Next
            ' Names are joined with ", " and the final separator is cut, so two names A and B give
            ' "A, B"; an empty result is returned as it is.
            If sOperTypes.Length > 2 Then
                sOperTypes = sOperTypes.Substring(0, sOperTypes.Length - 2)
            End If
            Return sOperTypes
        End Function

        ''' <summary>
        ''' Gets the value of the term of the rule as string
        ''' </summary>
        ''' <param name="trmType">Type of the term</param>
        ''' <param name="termValue">Value of the term</param>
        '''<param name="dbRepl">Database containing nomenclatures</param>
        ''' <returns>Value of the term as string</returns>
        Private Function GetTermValue(ByVal trmType As TermType, ByVal termValue As String, ByVal dbRepl As Telbebex.Data.Database) As String
            ' Comparison signs are removed so that only the key remains, so "=12" or ">=12" both
            ' become "12".
            termValue = termValue.Replace("=", String.Empty)
            termValue = termValue.Replace(">", String.Empty)
            termValue = termValue.Replace("<", String.Empty).Trim

            Dim sTypeName As String
            Dim queryString As String
            Dim values() As Object

            ' ID-based types query with Val(termValue) converted to Integer, so non-numeric text
            ' looks up ID 0. Group types query with the code string as given, already lowercased
            ' by the constructor.
            Select Case trmType
                Case TermType.Good
                    queryString = "SELECT Name FROM goods WHERE ID=?"
                    values = {CInt(Val(termValue))}
                Case TermType.GoodGroup
                    queryString = "SELECT Name FROM goodsgroups WHERE Code=?"
                    values = {termValue}
                Case TermType.Object
                    queryString = "SELECT Name FROM objects WHERE ID=?"
                    values = {CInt(Val(termValue))}
                Case TermType.ObjectGroup
                    queryString = "SELECT Name FROM objectsgroups WHERE Code=?"
                    values = {termValue}
                Case TermType.Partner
                    queryString = "SELECT Company FROM partners WHERE ID=?"
                    values = {CInt(Val(termValue))}
                Case TermType.PartnerGroup
                    queryString = "SELECT Name FROM partnersgroups WHERE Code=?"
                    values = {termValue}
                Case TermType.User
                    queryString = "SELECT Name FROM users WHERE ID=?"
                    values = {CInt(Val(termValue))}
                Case TermType.UserGroup
                    queryString = "SELECT Name FROM usersgroups WHERE Code=?"
                    values = {termValue}
                Case Else
                    Return String.Empty
            End Select

            ' Execute the query and fill the value
            Try
                ' A query error leaves the name empty instead of raising, so the description is
                ' still built; the name is always wrapped in single quotes, giving '' in that
                ' case.
                sTypeName = CStr(dbRepl.ExecuteScalar(queryString, values))
            Catch
                sTypeName = String.Empty
            End Try

            Return "'" & sTypeName & "'"
        End Function


        ''' <summary>
        ''' Gets the description string, related to the action the rule is performing.
        ''' </summary>
        ''' <param name="actionString">String, containing the list of rule actions</param>
        ''' <param name="dbRepl">Database, containing nomenclatures</param>
        Private Function GetActionDescriptionString(ByVal actionString As String, ByVal dbRepl As Telbebex.Data.Database) As String
            Dim actionDescription As String = String.Empty

            Dim sActionValue As String
            ' Commands are matched on the trimmed, lowercased action, and the argument is cut from
            ' the trimmed original text. That cut is 7 characters for "message" and 5 for "stop"
            ' and "exit", which drops the keyword plus one following character.
            If actionString.ToLowerInvariant().Trim.StartsWith("message") Then
                actionDescription = String.Format(GetResource("strRuleMessage"), actionString.Trim.Substring(7))
            ElseIf actionString.ToLowerInvariant().Trim.StartsWith("stop") Then
                actionDescription = String.Format(GetResource("strRuleStop"), actionString.Trim.Substring(5))
            ElseIf actionString.ToLowerInvariant().Trim.StartsWith("exit") Then
                actionDescription = String.Format(GetResource("strRuleExit"), actionString.Trim.Substring(5))
            ElseIf actionString.ToLowerInvariant().Trim.StartsWith("email") Then
                ' Only the text after the first "|" is shown for an email action.
                actionDescription = String.Format(GetResource("strRuleEmail"), actionString.Trim.Substring(actionString.IndexOf("|") + 1))
            ElseIf actionString.ToLowerInvariant().Trim().StartsWith("addgood") Or actionString.ToLowerInvariant().Trim().StartsWith("addglobalgood") Then
                ' addgood and addglobalgood are both described by the strRulePromotion text alone,
                ' with no arguments.
                actionDescription = String.Format(GetResource("strRulePromotion"))
            ElseIf actionString.ToLowerInvariant().Trim.StartsWith("price") Then
                ' "price = goodprcin * 1" becomes " goodprcin * 1" once "price" and "=" are
                ' removed. Because it ends with "* 1", only the text before the character
                ' preceding "*" is looked up, which gives the strDeliveryPrice text.
                sActionValue = actionString.ToLowerInvariant.Trim.Replace("price", String.Empty)
                sActionValue = sActionValue.Trim.Replace("=", String.Empty)
                Dim priceValue As String = String.Empty
                If sActionValue.EndsWith("* 1") Then
                    priceValue = GetActionDescriptionWord(sActionValue.Substring(0, sActionValue.IndexOf("*") - 1))

                Else
                    'cut formula in some parts
                    Dim formulaParts As String() = sActionValue.Split(" "c)
                    ' Other formulas are split on spaces and each token is translated, so
                    ' "goodprcout01 * 0.9" becomes the strWholesalePrice text followed by "* 0.9".
                    ' Operators and numbers come back from GetActionDescriptionWord unchanged.
                    For Each sPart As String In formulaParts
                        priceValue &= GetActionDescriptionWord(sPart) & " "
                    Next
                End If
                actionDescription = String.Format(GetResource("strRulePrice"), priceValue.Substring(0, priceValue.Length - 1))
            ElseIf actionString.ToLowerInvariant().Trim.StartsWith("discount") Then
                sActionValue = actionString.ToLowerInvariant.Trim.Replace("discount", String.Empty)
                sActionValue = sActionValue.Trim.Replace("=", String.Empty)
                ' A discount shows its value text as written after the keyword and "=" are
                ' removed.
                actionDescription = String.Format(GetResource("strRuleDiscount"), sActionValue)
            ElseIf actionString.ToLowerInvariant().Trim.StartsWith("purchasepricein") Then
                sActionValue = actionString.ToLowerInvariant.Trim.Replace("purchasepricein", String.Empty)
                sActionValue = sActionValue.Trim.Replace("=", String.Empty)
                Dim priceValue As String = String.Empty
                ' The purchasepricein branch follows the same "* 1" and token-by-token rules as
                ' the price branch above.
                If sActionValue.EndsWith("* 1") Then
                    priceValue = GetActionDescriptionWord(sActionValue.Substring(0, sActionValue.IndexOf("*") - 1))
                Else
                    'cut formula in some parts
                    Dim formulaParts As String() = sActionValue.Split(" "c)
                    For Each sPart As String In formulaParts
                        priceValue &= GetActionDescriptionWord(sPart) & " "
                    Next
                End If
                actionDescription = String.Format(GetResource("strRulePurchasePrice"), priceValue.Substring(0, priceValue.Length - 1))
            End If
            ' An action that matches none of these commands gives an empty description.
            Return actionDescription
        End Function

        ''' <summary>
        ''' Translates one formula token, trimmed and lowercased, from a price-column code to its
        ''' resource text. Any other token, including operators and numbers, is returned exactly as
        ''' passed, without trimming.
        ''' </summary>
        Private Function GetActionDescriptionWord(ByVal s As String) As String
            Dim result As String = String.Empty

            Select Case s.ToLower.Trim
                Case "goodprcin" : result = GetResource("strDeliveryPrice")
                Case "lastsaleprc" : result = GetResource("strPartnerLastSalePrice")
                Case "goodprcout01" : result = GetResource("strWholesalePrice")
                Case "goodprcout02" : result = GetResource("strGoodsPriceln")
                Case "goodprcout03" : result = GetResource("strPriceGroup2")
                Case "goodprcout04" : result = GetResource("strPriceGroup3")
                Case "goodprcout05" : result = GetResource("strGoodsPriceGroup3")
                Case "goodprcout06" : result = GetResource("strGoodsPriceGroup4")
                Case "goodprcout07" : result = GetResource("strPriceGroup6")
                Case "goodprcout08" : result = GetResource("strPriceGroup7")
                Case "goodprcout09" : result = GetResource("strPriceGroup8")
                Case "goodprcout10" : result = GetResource("strPriceGroup9")
                Case Else : result = s
            End Select

            Return result
        End Function

    End Class
End Namespace
