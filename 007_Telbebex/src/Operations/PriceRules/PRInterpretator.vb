' Interprets price rules written as small scripts and applies them to the goods rows held in a
' PriceRuleParameter. Each script is a run of parenthesized conditions, then "then", then one
' action. GetResult sorts the rules and runs ApplyRule on each one. ApplyRule parses the script
' with LoadRule and checks the document-level terms in GlobalTerms. For each eligible row it then
' checks LocalTerm and runs ExecuteRuleAction, and it runs ExecuteGlobalCommands once if any row
' qualified. All arithmetic goes through EvaluateExpression, which substitutes values from a
' per-rule variable dictionary that must be filled first. The goods list is shared and changed in
' place, so a later rule sees the rows, prices and quantities that earlier rules left.
Imports IntVar = System.Int32
Imports DblVar = System.Double
Imports BolVar = System.Boolean
Imports StrVar = System.String
Imports DateVar = System.DateTime
Imports VB = Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports System.Globalization
Imports Telbebex.Common.CommonModule
Imports Telbebex.Controls
Imports Telbebex.Nomenclatures
Namespace Operations.PriceRules
    ''' <summary>
    ''' Holds the rules, the shared parameter and the per-rule variable dictionary, and produces one
    ''' TResultStructure per rule applied, in priority order.
    ''' </summary>
    Public Class PRInterpretator
        ''' <summary>
        ''' Shared input and output: GlobalTerms and LocalTerm read its values, and the actions
        ''' change its Goods list and PaymentTransaction directly.
        ''' </summary>
        Private m_parameter As PriceRuleParameter
        ''' <summary>
        ''' Expected to hold TRuleStructure items; GetResult sorts this list in place and the For
        ''' Each there casts each item, so an item of another type throws inside GetResult's Try.
        ''' </summary>
        Private m_priceRulesCollection As ArrayList
        ''' <summary>
        ''' ExpressionType matches these words as case-insensitive prefixes of the action text, so
        ''' any action that begins with one of them counts as a command. Both ExecuteRuleAction and
        ''' ExecuteGlobalCommands take the word before the first space.
        ''' </summary>
        Private arrCommands() As StrVar = {"addgood", "addglobalgood", "message", "email", "stop", "exit", "payment",
                                           "createoperation", "createglobaloperation", "absolutediscount", "playwav",
                                           "changecheapestitemspricefromgroup", "changecheapestitemsdiscountfromgroup"}
        ''' <summary>
        ''' The only left-hand names that make an action an assignment; SetOperandValue handles
        ''' exactly these three names.
        ''' </summary>
        Private arrLeftSideOperand() As StrVar = {"price", "discount", "purchasepricein"}
        ''' <summary>
        ''' Filled by GetResult with one TResultStructure per rule that ran, in the order the rules
        ''' ran; ShowPreview reads it.
        ''' </summary>
        Private m_results As New VB.Collection
        ''' <summary>
        ''' A fresh Calculator is made for each EvaluateExpression call and cleared after it, so no
        ''' calculator state carries from one expression to the next.
        ''' </summary>
        Private m_calculator As Calculator
        ''' <summary>
        ''' Reset for each rule in ApplyRule and set once any row qualifies; when it stays False the
        ''' rule's result is forced to NotAffected.
        ''' </summary>
        Private m_bAffected As BolVar
        ''' <summary>
        ''' Maps variable names to values for the rule being applied. It is rebuilt by
        ''' InitDescriptionVariables for each rule and read by ReplaceDescriptionVariables and
        ''' GlobalTerms.
        ''' </summary>
        Dim m_dictDescriptionVariables As SortedDictionary(Of String, DblVar)
        ''' <summary>
        ''' Replaces the rule list as a whole; the list is not copied, so the sort in GetResult
        ''' reorders the caller's own ArrayList.
        ''' </summary>
        Public WriteOnly Property PriceRulesCollection() As ArrayList
            Set(ByVal Value As ArrayList)
                m_priceRulesCollection = Value
            End Set
        End Property
        ''' <summary>
        ''' The same object is read and changed throughout a run, so after GetResult the caller
        ''' reads the changed goods and the PaymentTransaction total from it.
        ''' </summary>
        Public Property Parameter() As PriceRuleParameter
            Get
                Return m_parameter
            End Get
            Set(ByVal Value As PriceRuleParameter)
                m_parameter = Value
            End Set
        End Property
        ''' <summary>
        ''' Holds TResultStructure values; it is cleared at the start of every GetResult call.
        ''' </summary>
        Public ReadOnly Property Results() As VB.Collection
            Get
                Return m_results
            End Get
        End Property

        ''' <summary>
        ''' Starts with an empty parameter and no rules, so GetResult does nothing until
        ''' PriceRulesCollection is set.
        ''' </summary>
        Sub New()
            m_parameter = New PriceRuleParameter
            m_priceRulesCollection = New ArrayList
        End Sub
        ''' <summary>
        ''' Keeps both references as given; the rule list is later sorted in place and the
        ''' parameter's goods are changed in place.
        ''' </summary>
        Sub New(ByVal ruleParameter As PriceRuleParameter, ByVal collectionRules As ArrayList)
            m_parameter = ruleParameter
            m_priceRulesCollection = collectionRules
        End Sub

        ''' <summary>
        ''' RuleResult values that ApplyRule and the actions set; GetResult stops on StopOperation
        ''' or ExitRules, and ShowPreview looks for Success or Payment.
        ''' </summary>
        Public Enum Result
            ''' <summary>
            ''' Being zero, this is also the RuleResult of a new TResultStructure until some step
            ''' assigns another value.
            ''' </summary>
            PriceRuleError = 0
            Message
            Email
            StopOperation
            ExitRules
            Success
            NotAffected
            Payment
            CreateOperation
            PlayWAV
        End Enum


        ''' <summary>
        ''' Runs every rule once in priority order. Any exception is reported through ErrorReport
        ''' and ends the run, leaving Results holding only the rules finished so far.
        ''' </summary>
        Public Sub GetResult()
            Try
                ' Sorting comes first, so the order of Results and the order in which rules change
                ' the goods both follow RulePriorityComparer, not the order the caller supplied.
                SortByPriority()
                m_results.Clear()
                ' PaymentTransaction is reset so that the payment command adds up only this run's
                ' amounts.
                m_parameter.PaymentTransaction = 0
                For Each itmRule As TRuleStructure In m_priceRulesCollection
                    Dim resRule As TResultStructure = ApplyRule(itmRule)
                    m_results.Add(resRule)
                    ' The stopping rule's own result is added before the loop ends, so Results
                    ' ends with that rule and the lower-priority rules never run.
                    If resRule.RuleResult = Result.StopOperation Or resRule.RuleResult = Result.ExitRules Then Exit For
                Next
            Catch ex As Exception
                ErrorReport.ShowError(ex, "Telbebex.Operations.PriceRule.Result()", "")
            End Try
        End Sub

        Private Sub SortByPriority()
            ' Sorts the caller's list in place using RulePriorityComparer.
            m_priceRulesCollection.Sort(New RulePriorityComparer)
        End Sub

        ''' <summary>
        ''' Applies one rule. It parses the script, fills the variable dictionary, checks global
        ''' terms, then runs the action on each qualifying row, and finally runs any global command
        ''' once. Returns one result whose RuleResult comes from the last row's action, from the
        ''' global command, or NotAffected.
        ''' </summary>
        Private Function ApplyRule(ByVal ruleX As TRuleStructure) As TResultStructure
            Dim pr As New PriceRule
            Dim resX As New TResultStructure
            Dim bAtLeastOneAffectedRow As Boolean = False
            pr = LoadRule(ruleX)
            resX.RuleName = ruleX.Name
            resX.Message = String.Empty
            ' Reset here because it is a field shared by all rules; without this a rule that
            ' touched nothing could inherit the previous rule's affected flag.
            m_bAffected = False
            ' Must run before GlobalTerms, because some global terms read dictionary entries such
            ' as varGlobalQuantity and PaymentSumInclOperation.
            InitDescriptionVariables()
            Dim globalTermsState As TermsState = GlobalTerms(pr)
            ' A failed global term skips the row loop, so no row is touched and the rule ends as
            ' NotAffected. A rule without global terms still reaches the loop.
            If globalTermsState = TermsState.AllTermsValid OrElse globalTermsState = TermsState.NoTerms Then
                ' Runs after the global check, so varAffected* values are still zero while the
                ' global terms are evaluated and only hold counts once the actions run.
                CalculateGlobalDescriptionVariables(pr, globalTermsState)
                For itmRow As IntVar = 0 To m_parameter.Goods.Count - 1
                    Dim rwData As TRowData = m_parameter.Goods(itmRow)
                    ' Rows without a good and rows added by rules are skipped, so a rule never
                    ' reprices items that it or an earlier rule added.
                    If rwData.GoodID <> 0 AndAlso _
                        rwData.State <> RowState.AddedItem AndAlso _
                        rwData.State <> RowState.CreateOperation Then

                        ' LocalTerm runs before CalculateLocalVariables, so a local term's
                        ' right-hand expression sees the per-row variables left from the previous
                        ' qualifying row, or zeros.
                        Dim localTermsState As TermsState = LocalTerm(rwData, pr)
                        ' A row qualifies when all its local terms pass, or when the rule has no
                        ' local terms but its global terms all pass. For example, a rule with only
                        ' (documentsum >= 100) on a 150 document touches every eligible row, while
                        ' a rule with no terms at all touches none.
                        If localTermsState = TermsState.AllTermsValid OrElse _
                            (localTermsState = TermsState.NoTerms AndAlso globalTermsState = TermsState.AllTermsValid) Then
                            CalculateLocalVariables(rwData)
                            ' Only an unchanged row takes the state returned by the action, so a
                            ' row already marked Changed keeps that state.
                            If rwData.State = RowState.NotChanged Then
                                rwData.State = ExecuteRuleAction(pr.ActionString, rwData, resX)
                            Else
                                ExecuteRuleAction(pr.ActionString, rwData, resX)
                            End If
                            ' Stores the edited row back into Goods, as the code does wherever a
                            ' row read from the list is changed.
                            m_parameter.Goods(itmRow) = rwData
                            m_bAffected = True
                            bAtLeastOneAffectedRow = True
                        End If
                    End If
                Next
            End If
            ' Global commands run at most once per rule, and only after at least one row met the
            ' terms.
            If bAtLeastOneAffectedRow Then
                Dim resultGlobalCommands As Result = Result.NotAffected
                ' For a per-row action no case matches and the call returns False, so RuleResult
                ' keeps the value the last row's ExecuteRuleAction set.
                If ExecuteGlobalCommands(pr.ActionString, resultGlobalCommands) Then
                    resX.RuleResult = resultGlobalCommands
                End If
            End If
            ' Overrides anything set above when no row qualified, so a rule whose terms failed
            ' always reports NotAffected.
            If Not m_bAffected Then resX.RuleResult = Result.NotAffected
            Return resX
        End Function

        ''' <summary>
        ''' Runs the document-wide commands once, with everything after the first space as their
        ''' argument. It returns True only when the action was one of these five commands.
        ''' Exceptions are reported and give False, leaving the caller's result as it was.
        ''' </summary>
        Private Function ExecuteGlobalCommands(ByVal sScript As StrVar, ByRef ruleResult As Result) As BolVar
            Dim bResult As Boolean = False
            Try
                ' An action with no space cannot be a global command and is ignored here.
                Dim nPos As IntVar = sScript.IndexOf(" ")
                If nPos >= 0 Then
                    Select Case sScript.Substring(0, nPos).ToLower
                        Case "addglobalgood"
                            AddNewGoods(sScript.Substring(nPos + 1))
                            ruleResult = Result.Success
                            bResult = True
                        Case "createglobaloperation"
                            AddNewOperationGoods(sScript.Substring(nPos + 1))
                            ruleResult = Result.CreateOperation
                            bResult = True
                        Case "absolutediscount"
                            SetAbsoluteDiscount(sScript.Substring(nPos + 1))
                            ruleResult = Result.Success
                            bResult = True
                        Case "changecheapestitemspricefromgroup"
                            ChangeCheapestItemFromGroup(sScript.Substring(nPos + 1), False)
                            ruleResult = Result.Success
                            bResult = True
                        Case "changecheapestitemsdiscountfromgroup"
                            ChangeCheapestItemFromGroup(sScript.Substring(nPos + 1), True)
                            ruleResult = Result.Success
                            bResult = True
                    End Select
                End If
            Catch ex As Exception
                ErrorReport.ShowError(New Exception("Global command execute exception."), "Telbebex.Operations.PriceRule.PRInterpretator.ExecuteGlobalCommands()", "")
            End Try
            Return bResult
        End Function

        ''' <summary>
        ''' Checks the document-level terms one kind at a time and returns InvalidTerm at the first
        ''' one that fails. Most checks run only when the parameter carries a value (a non-zero ID,
        ''' a non-empty code, a set date, a sum other than Double.MinValue), so a term whose
        ''' parameter is missing is passed over rather than failed.
        ''' </summary>
        Private Function GlobalTerms(ByVal prX As PriceRule) As TermsState
            ' Stays NoTerms when the rule has no global terms; it becomes AllTermsValid only after
            ' every check below has passed.
            Dim bResult As TermsState = TermsState.NoTerms
            If prX.Terms.HasGlobalTerms Then
                ' The operation term is always checked when present; CompareOperation returns True
                ' if the parameter's OperType is in the listed types.
                If prX.Terms.HasTerm("operation") AndAlso Not CompareOperation(prX.Terms.FindTerms("operation")) Then
                    Return TermsState.InvalidTerm
                End If
                ' Partner, object and user IDs go through the Integer overload of
                ' CompareParameter, so each term is a numeric comparison such as (partner = 12).
                If m_parameter.PartnerID <> 0 AndAlso prX.Terms.HasTerm("partner") AndAlso
                    Not CompareParameter(m_parameter.PartnerID, prX.Terms.FindTerms("partner")) Then
                    Return TermsState.InvalidTerm
                End If
                ' Group codes match by prefix, ignoring case: a partner group "0102" passes
                ' (partnergroup = 01).
                If m_parameter.PartnerGroupCode <> String.Empty AndAlso prX.Terms.HasTerm("partnergroup") AndAlso
                    Not CompareParameterGroup(m_parameter.PartnerGroupCode, prX.Terms.FindTerms("partnergroup")) Then
                    Return TermsState.InvalidTerm
                End If
                If m_parameter.ObjectID <> 0 AndAlso prX.Terms.HasTerm("object") AndAlso
                    Not CompareParameter(m_parameter.ObjectID, prX.Terms.FindTerms("object")) Then
                    Return TermsState.InvalidTerm
                End If
                If m_parameter.ObjectGroupCode <> String.Empty AndAlso prX.Terms.HasTerm("objectgroup") AndAlso
                    Not CompareParameterGroup(m_parameter.ObjectGroupCode, prX.Terms.FindTerms("objectgroup")) Then
                    Return TermsState.InvalidTerm
                End If
                If m_parameter.UserID <> 0 AndAlso prX.Terms.HasTerm("user") AndAlso
                    Not CompareParameter(m_parameter.UserID, prX.Terms.FindTerms("user")) Then
                    Return TermsState.InvalidTerm
                End If
                If m_parameter.UserGroupCode <> String.Empty AndAlso prX.Terms.HasTerm("usergroup") AndAlso Not CompareParameterGroup(m_parameter.UserGroupCode, prX.Terms.FindTerms("usergroup")) Then Return TermsState.InvalidTerm
                ' A DateTime of Nothing skips the date, time and weekday terms altogether, so they
                ' pass.
                If m_parameter.DateTime <> Nothing Then
                    ' The date term compares only the calendar day, because the time part is set
                    ' to midnight before comparing.
                    If prX.Terms.HasTerm("date") AndAlso Not CompareParameter(New Date(m_parameter.DateTime.Year, m_parameter.DateTime.Month, m_parameter.DateTime.Day, 0, 0, 0), prX.Terms.FindTerms("date")) Then Return TermsState.InvalidTerm
                    ' The time term passes the full DateTime; the Date overload of
                    ' CompareParameter then moves the rule's clock time onto that same day.
                    If prX.Terms.HasTerm("time") AndAlso Not CompareParameter(m_parameter.DateTime, prX.Terms.FindTerms("time")) Then Return TermsState.InvalidTerm
                    If prX.Terms.HasTerm("weekdays") AndAlso Not CompareWeekDay(m_parameter.DateTime, prX.Terms.FindTerms("weekdays")) Then Return TermsState.InvalidTerm
                End If
                ' Sums equal to Double.MinValue count as not supplied and skip their term.
                If m_parameter.DocumentSum <> DblVar.MinValue AndAlso prX.Terms.HasTerm("documentsum") AndAlso Not CompareParameter(m_parameter.DocumentSum, prX.Terms.FindTerms("documentsum")) Then Return TermsState.InvalidTerm
                If m_parameter.TurnoverSum <> DblVar.MinValue AndAlso prX.Terms.HasTerm("turnoversum") AndAlso Not CompareParameter(m_parameter.TurnoverSum, prX.Terms.FindTerms("turnoversum")) Then Return TermsState.InvalidTerm
                ' The payment sum is compared with its sign flipped: a PaymentSum of -150 is
                ' tested against the term as 150.
                If m_parameter.PaymentSum <> DblVar.MinValue AndAlso prX.Terms.HasTerm("paymentssum") AndAlso Not CompareParameter(m_parameter.PaymentSum * -1, prX.Terms.FindTerms("paymentssum")) Then Return TermsState.InvalidTerm
                If m_parameter.UnpaidDocumentsSum <> DblVar.MinValue AndAlso prX.Terms.HasTerm("unpaiddocumentssum") AndAlso Not CompareParameter(m_parameter.UnpaidDocumentsSum, prX.Terms.FindTerms("unpaiddocumentssum")) Then Return TermsState.InvalidTerm
                ' The goods-content, boolean and month-sum terms below are checked whenever they
                ' appear, whether or not the parameter sets those values.
                If prX.Terms.HasTerm("containsgood") AndAlso Not ContainsGood(prX.Terms.FindTerms("containsgood")) Then Return TermsState.InvalidTerm
                If prX.Terms.HasTerm("containsggroup") AndAlso Not ContainsGoodsGroup(prX.Terms.FindTerms("containsggroup")) Then Return TermsState.InvalidTerm
                If prX.Terms.HasTerm("monthturnoversum") AndAlso Not CompareParameter(m_parameter.MonthTurnoverSum, prX.Terms.FindTerms("monthturnoversum")) Then Return TermsState.InvalidTerm

                If prX.Terms.HasTerm("duplicatedrows") AndAlso Not CompareBoolean(m_parameter.DuplicatedRows, prX.Terms.FindTerms("duplicatedrows")) Then Return TermsState.InvalidTerm
                If prX.Terms.HasTerm("insufficientqtty") AndAlso Not CompareBoolean(m_parameter.InsufficientQtty, prX.Terms.FindTerms("insufficientqtty")) Then Return TermsState.InvalidTerm
                If prX.Terms.HasTerm("lossprice") AndAlso Not CompareBoolean(m_parameter.LossPrice, prX.Terms.FindTerms("lossprice")) Then Return TermsState.InvalidTerm
                If prX.Terms.HasTerm("advancepaymentbalance") AndAlso Not CompareParameter(m_parameter.AdvancePaymentBalance, prX.Terms.FindTerms("advancepaymentbalance")) Then Return TermsState.InvalidTerm
                If prX.Terms.HasTerm("advpaymentbalanceinobject") AndAlso Not CompareParameter(m_parameter.AdvancePaymentBalanceInObject, prX.Terms.FindTerms("advpaymentbalanceinobject")) Then Return TermsState.InvalidTerm
                ' The compared value is the month's turnover plus this document's sum: 900 plus
                ' 100 is tested as 1000.
                If prX.Terms.HasTerm("monthturnoversumincloperation") AndAlso Not CompareParameter(m_parameter.MonthTurnoverSum + m_parameter.DocumentSum, prX.Terms.FindTerms("monthturnoversumincloperation")) Then Return TermsState.InvalidTerm

                ' Reads the dictionary, which InitDescriptionVariables filled with the total Qtty
                ' of all rows before this call.
                If prX.Terms.HasTerm("globalquantitysum") AndAlso Not CompareParameter(m_dictDescriptionVariables.Item("varGlobalQuantity"), prX.Terms.FindTerms("globalquantitysum")) Then Return TermsState.InvalidTerm
                If prX.Terms.HasTerm("paymentsumincloperation") AndAlso Not CompareParameter(m_dictDescriptionVariables.Item("PaymentSumInclOperation"), prX.Terms.FindTerms("paymentsumincloperation")) Then Return TermsState.InvalidTerm
                If prX.Terms.HasTerm("lastmonthturnoversum") AndAlso Not CompareParameter(m_parameter.LastMonthTurnoverSum, prX.Terms.FindTerms("lastmonthturnoversum")) Then Return TermsState.InvalidTerm
                ' Each birthday in the parameter's list is measured against the month and day of
                ' the second argument, within the term's "<=" day window.
                If prX.Terms.HasTerm("partnersbirthday") AndAlso Not CompareDayAndMonth(m_parameter.PartnersBirthDay, statusBarTag, prX.Terms.FindTerms("partnersbirthday")) Then Return TermsState.InvalidTerm

                ' The term names its own group code, as in (ggroupqtty 01 >= 5), and the summed
                ' quantity of that group is compared.
                If prX.Terms.HasTerm("ggroupqtty") AndAlso Not CompareParameterGGroupQtty(prX.Terms.FindTerms("ggroupqtty")) Then Return TermsState.InvalidTerm

                ' Reached only when no check above returned early.
                bResult = TermsState.AllTermsValid
            End If
            GlobalTerms = bResult
        End Function

        ''' <summary>
        ''' Sums Qtty over rows whose GroupCode starts with groupCode, ignoring case; rows with no
        ''' group code are skipped. Rows in groups "0101" and "0102" with quantities 2 and 3 give 5
        ''' for code "01".
        ''' </summary>
        Private Function GGroupQtty(ByVal groupCode As String) As DblVar
            Dim result As Double = 0
            For Each rwData As TRowData In m_parameter.Goods
                If Not String.IsNullOrEmpty(rwData.GroupCode) AndAlso rwData.GroupCode.ToLower.StartsWith(groupCode.ToLower) Then result += rwData.Qtty
            Next
            Return result
        End Function

        ''' <summary>
        ''' Moves a given quantity of units from a group's rows into new rows that carry a new price
        ''' or a new discount. The argument is "group, quantity, value", and the last two may be
        ''' expressions. A group of "-1" takes all rows. The source rows are reduced, and the new
        ''' rows are merged back by GroupItemRows.
        ''' </summary>
        Private Sub ChangeCheapestItemFromGroup(ByVal paramScript As StrVar, ByVal changeDiscount As Boolean)
            ' Any argument that does not split into exactly three comma parts is ignored without
            ' error.
            Dim arrParams() As StrVar = paramScript.Split(","c)
            If arrParams.Length = 3 Then
                Dim groupCode As StrVar = arrParams(0).Trim
                Dim qttyRemaining As DblVar = EvaluateExpression(arrParams(1).Trim)
                Dim changedDiscountValue As DblVar = EvaluateExpression(arrParams(2).Trim)
                Dim groupRows As New ArrayList
                Dim rowsToAdd As New ArrayList
                ' "-1" copies the whole goods list into the working list, whatever each row's
                ' group.
                If groupCode = "-1" Then
                    groupRows = New ArrayList(m_parameter.Goods)
                Else
                    For Each rwData As TRowData In m_parameter.Goods
                        If Not String.IsNullOrEmpty(rwData.GroupCode) AndAlso rwData.GroupCode.ToLower.StartsWith(groupCode.ToLower) Then groupRows.Add(rwData)
                    Next
                End If
                ' Rows are used up in the order TRowDataQttyComparer gives, so that comparer
                ' decides which units get the new value.
                groupRows.Sort(New TRowDataQttyComparer)
                Dim newPrice As DblVar = 0
                Dim newDiscount As DblVar = 0
                For Each rwData As TRowData In groupRows
                    If qttyRemaining > 0 Then
                        ' In discount mode each row keeps its own price and gets the new discount;
                        ' in price mode the value becomes the price and the discount is cleared.
                        If changeDiscount Then
                            newPrice = rwData.Price
                            newDiscount = changedDiscountValue
                        Else
                            newPrice = changedDiscountValue
                            newDiscount = 0
                        End If
                        ' Example: quantity 2 over row A (Qtty 1) then row B (Qtty 5). A gives its
                        ' 1 unit and drops to 0, leaving 1; then B gives 1 unit and drops to 4,
                        ' and the loop stops.
                        If rwData.Qtty >= qttyRemaining Then
                            rowsToAdd.Add(ItemToAdd(rwData.GoodID, qttyRemaining, newPrice, , newDiscount))
                            ' The row in Goods is found again by value and reduced there.
                            RemoveItemQttyAt(m_parameter.Goods.IndexOf(rwData), qttyRemaining)
                            rwData.Qtty -= qttyRemaining
                            rwData.State = RowState.Changed
                            qttyRemaining = 0
                            Exit For
                        Else
                            rowsToAdd.Add(ItemToAdd(rwData.GoodID, rwData.Qtty, newPrice, , newDiscount))
                            RemoveItemQttyAt(m_parameter.Goods.IndexOf(rwData), rwData.Qtty)
                            qttyRemaining -= rwData.Qtty
                            rwData.Qtty = 0
                            rwData.State = RowState.Changed
                        End If
                    Else
                        Exit For
                    End If
                Next
                ' New rows are merged only after the loop, so the reduced quantities are already
                ' in Goods when GroupItemRows looks for a row to reuse.
                GroupItemRows(rowsToAdd)
            End If
        End Sub

        ''' <summary>
        ''' Takes qtty units from the row at itmRow and marks it Changed.
        ''' </summary>
        Private Sub RemoveItemQttyAt(ByVal itmRow As IntVar, ByVal qtty As DblVar)
            Dim goodRow As TRowData = m_parameter.Goods(itmRow)
            ' If the row holds fewer units than asked, it is left as it was but is still written
            ' back.
            If goodRow.Qtty >= qtty Then
                goodRow.Qtty -= qtty
                goodRow.State = RowState.Changed
            End If
            m_parameter.Goods(itmRow) = goodRow
        End Sub

        ''' <summary>
        ''' Puts each new row into Goods: it reuses an emptied row of the same good, or adds to a
        ''' row with the same price and discount, or else appends. For example, row A emptied to
        ''' Qtty 0 takes over the new price and quantity, while a Qtty 4 row at price 20 does not
        ''' join a new row at price 0.
        ''' </summary>
        Private Sub GroupItemRows(ByVal newRowsList As ArrayList)
            Dim isRowGrouped As Boolean = False
            For Each rwData As TRowData In newRowsList
                isRowGrouped = False
                For itmRow As IntVar = 0 To Parameter.Goods.Count - 1
                    Dim goodData As TRowData = m_parameter.Goods(itmRow)
                    ' The scan stops at the first row of the same good that can take the new row;
                    ' a row of that good with another price and discount is passed over.
                    If goodData.GoodID = rwData.GoodID Then
                        ' An emptied row is overwritten, which keeps the list from growing when a
                        ' row's whole quantity was moved.
                        If goodData.Qtty = 0 Then
                            goodData.Price = rwData.Price
                            goodData.Discount = rwData.Discount
                            goodData.Qtty = rwData.Qtty
                            m_parameter.Goods(itmRow) = goodData
                            isRowGrouped = True
                            Exit For
                        Else
                            If goodData.Price = rwData.Price AndAlso
                            goodData.Discount = rwData.Discount Then
                                goodData.Qtty += rwData.Qtty
                                m_parameter.Goods(itmRow) = goodData
                                isRowGrouped = True
                                Exit For
                            End If
                        End If
                    End If
                Next itmRow
                ' No row of the same good could take it, so the new row is appended with the state
                ' ItemToAdd gave it.
                If Not isRowGrouped Then m_parameter.Goods.Add(rwData)
            Next
        End Sub

        ''' <summary>
        ''' Every containsgood term must be met, since the results are joined with And. The ID after
        ''' "=" is converted to Integer implicitly, so non-numeric text throws.
        ''' </summary>
        Private Function ContainsGood(ByVal ruleTerms As VB.Collection) As BolVar
            Dim result As Boolean = True
            Dim goodID As Integer = 0
            For Each trm As TPriceRuleTerm In ruleTerms
                goodID = trm.Term.Substring(trm.Term.IndexOf("=") + 1).Trim
                Dim foundResult As Boolean = False
                For Each rwData As TRowData In m_parameter.Goods
                    ' With a plain term this finds a row whose GoodID equals the term's ID. With a
                    ' Not term the test is flipped, and any row with a different GoodID sets
                    ' foundResult.
                    If Not (rwData.GoodID = goodID) Xor trm.Logic Then
                        foundResult = True
                        Exit For
                    End If
                Next
                result = result And foundResult
            Next
            Return result
        End Function

        ''' <summary>
        ''' Every containsggroup term must be met. A plain term needs some row whose group code
        ''' starts with the term's code, and a Not term needs no such row.
        ''' </summary>
        Private Function ContainsGoodsGroup(ByVal ruleTerms As VB.Collection) As BolVar
            Dim result As Boolean = True
            Dim groupCode As String = String.Empty
            For Each trm As TPriceRuleTerm In ruleTerms
                groupCode = trm.Term.Substring(trm.Term.IndexOf("=") + 1).Trim
                Dim foundResult As Boolean = False
                For Each rwData As TRowData In m_parameter.Goods
                    ' Only the row's code is lowered, because LoadRule already lowercased the
                    ' whole term text.
                    If Not String.IsNullOrEmpty(rwData.GroupCode) AndAlso rwData.GroupCode.ToLower.StartsWith(groupCode) Then
                        foundResult = True
                        Exit For
                    End If
                Next
                ' Assigns the result of the comparison, so a plain term is met when a matching row
                ' exists and a Not term when none does.
                foundResult = foundResult = trm.Logic
                result = result And foundResult
            Next
            Return result
        End Function

        ''' <summary>
        ''' Checks the row-level terms. Unlike GlobalTerms it does not stop at the first failure; it
        ''' keeps evaluating and only sets InvalidTerm. Returns NoTerms when the rule has no local
        ''' terms at all.
        ''' </summary>
        Private Function LocalTerm(ByVal rowX As TRowData, ByVal prX As PriceRule) As TermsState
            If prX.Terms.HasLocalTerms Then
                LocalTerm = TermsState.AllTermsValid
                ' The good term is a numeric comparison on GoodID, so (good = 15) matches rows of
                ' good 15.
                If rowX.GoodID <> 0 AndAlso prX.Terms.HasTerm("good") AndAlso
                    Not CompareParameter(rowX.GoodID, prX.Terms.FindTerms("good")) Then LocalTerm = TermsState.InvalidTerm
                If rowX.GroupCode <> String.Empty AndAlso prX.Terms.HasTerm("goodgroup") AndAlso
                    Not CompareParameterGroup(rowX.GroupCode, prX.Terms.FindTerms("goodgroup")) Then LocalTerm = TermsState.InvalidTerm
                ' SumGoodQtty is consulted before each of these three terms, and a zero sum for
                ' the row's good skips the term, so it passes.
                If m_parameter.SumGoodQtty(rowX.GoodID) <> 0 AndAlso
                    prX.Terms.HasTerm("goodqttysum") AndAlso
                    Not CompareParameter(m_parameter.SumGoodQtty(rowX.GoodID), prX.Terms.FindTerms("goodqttysum")) Then LocalTerm = TermsState.InvalidTerm
                If m_parameter.SumGoodQtty(rowX.GoodID) <> 0 AndAlso
                    prX.Terms.HasTerm("price") AndAlso
                    Not CompareParameter(rowX.Price, prX.Terms.FindTerms("price")) Then LocalTerm = TermsState.InvalidTerm
                If m_parameter.SumGoodQtty(rowX.GoodID) <> 0 AndAlso
                    prX.Terms.HasTerm("purchasepricein") AndAlso
                    Not CompareParameter(rowX.PriceIn, prX.Terms.FindTerms("purchasepricein")) Then LocalTerm = TermsState.InvalidTerm
                ' String terms use CompareParameter(String), an equality test that ignores case;
                ' an empty lot value skips the term.
                If rowX.LotSerialNumber <> String.Empty AndAlso prX.Terms.HasTerm("lotserialnumber") AndAlso Not CompareParameter(rowX.LotSerialNumber, prX.Terms.FindTerms("lotserialnumber")) Then LocalTerm = TermsState.InvalidTerm
                ' A lot end date term fails when the row has no end date, whereas most other local
                ' terms are skipped when the row lacks the value.
                If prX.Terms.HasTerm("lotenddate") Then
                    If rowX.LotEndDate = Nothing Then
                        LocalTerm = TermsState.InvalidTerm
                    Else
                        If Not CompareParameter(rowX.LotEndDate, prX.Terms.FindTerms("lotenddate")) Then LocalTerm = TermsState.InvalidTerm
                    End If
                End If
                If prX.Terms.HasTerm("lotproductiondate") Then
                    If rowX.LotProductionDate = Nothing Then
                        LocalTerm = TermsState.InvalidTerm
                    Else
                        If Not CompareParameter(rowX.LotProductionDate, prX.Terms.FindTerms("lotproductiondate")) Then LocalTerm = TermsState.InvalidTerm
                    End If
                End If
                If rowX.LotLocation <> String.Empty AndAlso prX.Terms.HasTerm("lotlocation") AndAlso Not CompareParameter(rowX.LotLocation, prX.Terms.FindTerms("lotlocation")) Then LocalTerm = TermsState.InvalidTerm

                ' Checks barcodes, catalog numbers or description against one value, chosen by the
                ' term's flag string.
                If rowX.GoodID <> 0 AndAlso prX.Terms.HasTerm("additionalgoodvalue") AndAlso Not CompareParameterAdditionalGoodValue(rowX, prX.Terms.FindTerms("additionalgoodvalue")) Then LocalTerm = TermsState.InvalidTerm

            Else
                LocalTerm = TermsState.NoTerms
            End If
        End Function

        ''' <summary>
        ''' Each term must match (or, for a Not term, must not match) the value as text, ignoring
        ''' case; all terms must hold, and an empty collection gives True.
        ''' </summary>
        Private Function CompareParameter(ByVal Param As StrVar, ByVal colTerms As VB.Collection) As BolVar
            For Each trm As TPriceRuleTerm In colTerms
                Dim strTrm As StrVar = trm.Term.Substring(trm.Term.IndexOf("=") + 1).Trim
                ' CompareMethod.Text makes "ABC" and "abc" compare as equal, giving 0.
                Dim nComp As IntVar = StrComp(Param, strTrm, CompareMethod.Text)
                If trm.Logic Then
                    If nComp <> 0 Then Return False
                Else
                    If nComp = 0 Then Return False
                End If
            Next
            Return True
        End Function

        ''' <summary>
        ''' Compares a number with each term and needs every term to hold. The right-hand side is an
        ''' expression that may name variables. Example: (documentsum &gt;= 100) with 150 passes,
        ''' and (not documentsum &gt;= 100) with 150 fails.
        ''' </summary>
        Private Function CompareParameter(ByVal Param As DblVar, ByVal colTerms As VB.Collection) As BolVar
            For Each trm As TPriceRuleTerm In colTerms
                Dim nPos As IntVar = -1
                Dim oper As StrVar
                ' For "<=" and ">=" nPos is set to the index of the "=" sign, so the expression
                ' always starts one character after nPos.
                If trm.Term.IndexOf(">=") > -1 Then
                    nPos = trm.Term.IndexOf(">=") + 1
                    oper = ">"
                ElseIf trm.Term.IndexOf("<=") > -1 Then
                    nPos = trm.Term.IndexOf("<=") + 1
                    oper = "<"
                Else
                    nPos = trm.Term.IndexOf("=")
                    oper = "="
                End If
                Dim RuleSum As DblVar
                ' With no "=" in the term nPos stays -1 and RuleSum keeps its default of 0.
                If nPos > 0 Then
                    Dim expression As StrVar = trm.Term.Substring(nPos + 1).Trim
                    RuleSum = EvaluateExpression(ReplaceDescriptionVariables(expression))
                End If
                ' "<" and ">" here mean "at most" and "at least", since they come only from "<="
                ' and ">="; a plain "=" is an exact Double comparison.
                Select Case oper
                    Case "<"
                        If (Param <= RuleSum) = trm.Logic Then Continue For
                        Return False
                    Case ">"
                        If (Param >= RuleSum) = trm.Logic Then Continue For
                        Return False
                    Case "="
                        If (Param = RuleSum) = trm.Logic Then Continue For
                        Return False
                    Case Else
                        ErrorReport.ShowError(New Exception("Comparing rule parameters error"), Me.GetType.ToString & ".CompareParameter()")
                End Select
            Next
            Return True
        End Function

        ''' <summary>
        ''' Returns True if any term's Logic equals the flag, and False for an empty collection.
        ''' </summary>
        Private Function CompareBoolean(ByVal value As BolVar, ByVal colTerms As VB.Collection) As BolVar
            Dim bResult As Boolean = False
            If colTerms.Count > 0 Then
                For Each trm As TPriceRuleTerm In colTerms
                    ' (lossprice) passes when LossPrice is True and (not lossprice) passes when it
                    ' is False.
                    If Not (trm.Logic Xor value) Then bResult = True
                Next
            End If
            Return bResult
        End Function

        ''' <summary>
        ''' Reads a seven-character mask with Monday first and passes if the given day's character
        ''' is "1". For example, "1111100" passes weekdays and fails weekends.
        ''' </summary>
        Private Function CompareWeekDay(ByVal Param As DateVar, ByVal colTerms As VB.Collection) As BolVar
            CompareWeekDay = False
            If colTerms.Count > 0 Then
                Dim strTrm As StrVar = "0000000"
                ' Only the last term's mask is kept, since each pass overwrites strTrm.
                For Each trm As TPriceRuleTerm In colTerms
                    strTrm = trm.Term.Substring(trm.Term.IndexOf("=") + 1).Trim
                Next
                ' A mask shorter than seven characters fails every day.
                If strTrm.Length > 6 Then
                    Select Case Param.DayOfWeek
                        Case DayOfWeek.Monday
                            If strTrm(0) = "1" Then Return True
                        Case DayOfWeek.Tuesday
                            If strTrm(1) = "1" Then Return True
                        Case DayOfWeek.Wednesday
                            If strTrm(2) = "1" Then Return True
                        Case DayOfWeek.Thursday
                            If strTrm(3) = "1" Then Return True
                        Case DayOfWeek.Friday
                            If strTrm(4) = "1" Then Return True
                        Case DayOfWeek.Saturday
                            If strTrm(5) = "1" Then Return True
                        Case DayOfWeek.Sunday
                            If strTrm(6) = "1" Then Return True
                    End Select
                End If
            End If
        End Function

        ''' <summary>
        ''' Returns True if the parameter's OperType appears in any term's comma list after "="; for
        ''' example, (operation = 2,14) passes for OperType 14. Each list item goes through CInt, so
        ''' non-numeric items throw.
        ''' </summary>
        Private Function CompareOperation(ByVal colTerms As VB.Collection) As BolVar
            Dim OperTypes() As StrVar = {""}
            For Each trm As TPriceRuleTerm In colTerms
                Dim nPos As IntVar = trm.Term.IndexOf("=") + 1
                If nPos > 0 Then OperTypes = trm.Term.Substring(nPos).Split(","c)
                If OperTypes.Length > 0 Then
                    For Each Oper As StrVar In OperTypes
                        If m_parameter.OperType = CInt(Oper) Then Return True
                    Next
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' Like the Double overload but for dates. The term text is parsed with ru-RU culture after
        ''' words like "today" are replaced, and every term must hold.
        ''' </summary>
        Private Function CompareParameter(ByVal Param As DateVar, ByVal colTerms As VB.Collection) As BolVar
            For Each trm As TPriceRuleTerm In colTerms
                Dim nPos As IntVar = -1
                Dim oper As StrVar
                If trm.Term.IndexOf(">=") > -1 Then
                    nPos = trm.Term.IndexOf(">=") + 1
                    oper = ">"
                ElseIf trm.Term.IndexOf("<=") > -1 Then
                    nPos = trm.Term.IndexOf("<=") + 1
                    oper = "<"
                Else
                    nPos = trm.Term.IndexOf("=")
                    oper = "="
                End If
                Dim strTrm As StrVar = ReplaceDescriptionVariables(trm.Term.Substring(nPos + 1).Trim)
                ' The date is parsed before nPos is checked.
                Dim RuleDate As DateVar = DateTime.Parse(strTrm, New CultureInfo("ru-RU", True))
                Dim RuleTime As DateVar
                If nPos > 0 Then
                    ' For a time term only the clock time is taken from the rule and set onto
                    ' Param's own day, so (time >= 18:00) compares times of day on the same date.
                    If trm.Term.Trim.ToLower.StartsWith("time") Then
                        RuleTime = New DateVar(Param.Year, Param.Month, Param.Day, RuleDate.Hour, RuleDate.Minute, RuleDate.Second)
                    Else
                        RuleTime = RuleDate
                    End If
                End If
                Select Case oper
                    Case "<"
                        If (DateVar.Compare(Param, RuleTime) <= 0) = trm.Logic Then Continue For
                        Return False
                    Case ">"
                        If (DateVar.Compare(Param, RuleTime) >= 0) = trm.Logic Then Continue For
                        Return False
                    Case "="
                        If (DateVar.Compare(Param, RuleTime) = 0) = trm.Logic Then Continue For
                        Return False
                    Case Else
                        ErrorReport.ShowError(New Exception("Comparing rule parameters error"), Me.GetType.ToString & ".CompareParameter()")
                End Select
            Next
            Return True
        End Function

        ''' <summary>
        ''' True only when both dates are equal; with both Nothing the guard fails and the result is
        ''' False.
        ''' </summary>
        Private Function CompareParameter(ByVal Param1 As DateVar, ByVal Param2 As DateVar) As BolVar
            CompareParameter = False
            If Not Param1 = Nothing Or Not Param2 = Nothing Then
                If DateVar.Compare(Param1, Param2) = 0 Then Return True
            End If
        End Function

        ''' <summary>
        ''' Passes when any birthday in Param1 lies within interval days of Param2's month and day,
        ''' moved into that birthday's year. An empty or Nothing list fails.
        ''' </summary>
        Private Function CompareDayAndMonth(ByVal Param1 As DateVar(), ByVal Param2 As DateVar, ByVal colTerms As VB.Collection) As BolVar
            Dim bResult As Boolean = False
            Dim dateFrom As Date = Nothing
            Dim dateTo As Date = Nothing
            If Not Param1 Is Nothing AndAlso Param1.Length > 0 Then
                Dim interval As Integer
                For Each trm As TPriceRuleTerm In colTerms
                    ' The day window comes from the number after "<="; a term without "<=" keeps
                    ' the interval from an earlier term, or 0.
                    If trm.Term.Contains("<=") Then
                        If Not Integer.TryParse(trm.Term.Substring(trm.Term.IndexOf("<=") + 2), interval) Then
                            interval = 0
                        End If
                    End If
                    ' Example: birthday 1990-03-10, Param2 on 8 March, interval 3 gives a window
                    ' from 1990-03-05 to 1990-03-11, so it passes.
                    For Each rulePartnersBirthday As DateVar In Param1
                        dateFrom = New DateVar(rulePartnersBirthday.Year, Param2.Month, Param2.Day)
                        dateFrom = dateFrom.AddDays(-1 * interval)
                        dateTo = New DateVar(rulePartnersBirthday.Year, Param2.Month, Param2.Day)
                        dateTo = dateTo.AddDays(interval)
                        If rulePartnersBirthday >= dateFrom AndAlso _
                            rulePartnersBirthday <= dateTo Then
                            bResult = True
                            Exit For
                        End If
                    Next
                Next
            End If
            Return bResult
        End Function

        ''' <summary>
        ''' Widens the integer and uses the Double overload, so ID terms can use "&gt;=" and "&lt;="
        ''' as well as "=".
        ''' </summary>
        Private Function CompareParameter(ByVal Param As IntVar, ByVal colTerms As VB.Collection) As BolVar
            Return CompareParameter(CType(Param, Double), colTerms)
        End Function

        ''' <summary>
        ''' Group matching by prefix, ignoring case; every term must hold and an empty collection
        ''' gives True.
        ''' </summary>
        Private Function CompareParameterGroup(ByVal Param As StrVar, ByVal colTerms As VB.Collection) As BolVar
            For Each trm As TPriceRuleTerm In colTerms
                Dim strTrm As StrVar = trm.Term.Substring(trm.Term.IndexOf("=") + 1).Trim
                ' The Xor returns False when a plain term's prefix is missing or a Not term's
                ' prefix is present; a code "0102" passes (goodgroup = 01) and fails (not
                ' goodgroup = 01).
                If trm.Logic Xor Param.ToLower.StartsWith(strTrm.ToLower) Then Return False
            Next
            Return True
        End Function

        ''' <summary>
        ''' Each term has the form "name = flags;value", with one character between "=" and the
        ''' flags. The row passes a term if any flagged field equals the value, ignoring case. Every
        ''' term must hold, plain or negated.
        ''' </summary>
        Private Function CompareParameterAdditionalGoodValue(ByVal rowData As TRowData, ByVal colTerms As VB.Collection) As BolVar
            For Each trm As TPriceRuleTerm In colTerms
                Dim operPos As Integer = trm.Term.IndexOf("=")
                ' Example: "additionalgoodvalue = 1000001;abc" has "=" at 20 and ";" at 29, giving
                ' a flag length of 7, flags "1000001" and value "abc".
                Dim fieldFlagsLength As Integer = trm.Term.IndexOf(";") - operPos - 2
                Dim fieldFlags As String = trm.Term.Substring(operPos + 2, fieldFlagsLength).Trim
                Dim fieldValue As String = trm.Term.Substring(operPos + fieldFlagsLength + 3).Trim.ToLower
                Dim comparisonResult As Boolean = False
                ' Flags by position: 0 Barcode1, 1 Barcode2, 2 the comma list in Barcode3, 3
                ' Catalog1, 4 Catalog2, 5 Catalog3 split into 15-character pieces, 6 Description.
                ' All seven characters are read when no earlier field matched.
                If fieldFlags(0) = "1" Then comparisonResult = rowData.Barcode1.ToLower = fieldValue
                If Not comparisonResult AndAlso fieldFlags(1) = "1" Then comparisonResult = rowData.Barcode2.ToLower = fieldValue
                If Not comparisonResult AndAlso fieldFlags(2) = "1" Then
                    Dim barcodes() As String = rowData.Barcode3.ToLower.Split(","c)
                    For Each barcode As String In barcodes
                        If barcode.Trim.ToLower = fieldValue Then
                            comparisonResult = True
                            Exit For
                        End If
                    Next
                End If
                If Not comparisonResult AndAlso fieldFlags(3) = "1" Then comparisonResult = rowData.Catalog1.ToLower = fieldValue
                If Not comparisonResult AndAlso fieldFlags(4) = "1" Then comparisonResult = rowData.Catalog2.ToLower = fieldValue
                If Not comparisonResult AndAlso fieldFlags(5) = "1" Then
                    ' Pads Catalog3 on the left up to the next multiple of 15, adding a full 15
                    ' when the length is already a multiple. A 20-character value becomes 30
                    ' characters, and a comma is then inserted at 15, giving two pieces that are
                    ' trimmed and compared.
                    If rowData.Catalog3.Length < 105 AndAlso rowData.Catalog3.Length > 0 AndAlso rowData.Catalog3.Substring(0, 1) <> " " Then
                        Dim remainder As Integer = (15 - rowData.Catalog3.Length Mod 15)
                        rowData.Catalog3 = rowData.Catalog3.PadLeft(rowData.Catalog3.Length + remainder)
                    End If
                    ' The upper bound is fixed when the loop starts, so the inserted commas do not
                    ' extend the loop.
                    For i As Integer = 15 To rowData.Catalog3.Length - 1 Step 16
                        rowData.Catalog3 = rowData.Catalog3.Insert(i, ",")
                    Next
                    Dim catalogList() As String = rowData.Catalog3.Split(","c)
                    For Each value As String In catalogList
                        If value.Trim.ToLower = fieldValue Then
                            comparisonResult = True
                            Exit For
                        End If
                    Next
                End If
                If Not comparisonResult AndAlso fieldFlags(6) = "1" Then comparisonResult = rowData.Description.ToLower = fieldValue
                ' A plain term needs a match and a Not term needs none; any term that fails ends
                ' the check with False.
                If trm.Logic Xor comparisonResult Then Return False
            Next
            Return True
        End Function

        ''' <summary>
        ''' Each term names a group and a comparison, as in (ggroupqtty 01 &gt;= 5). The group's
        ''' summed quantity from GGroupQtty is compared like a number, and every term must hold.
        ''' </summary>
        Private Function CompareParameterGGroupQtty(ByVal colTerms As VB.Collection) As BolVar
            Dim result As Double = 0
            For Each trm As TPriceRuleTerm In colTerms
                Dim nPos As IntVar = -1
                Dim oper As StrVar
                If trm.Term.IndexOf(">=") > -1 Then
                    nPos = trm.Term.IndexOf(">=") + 1
                    oper = ">"
                ElseIf trm.Term.IndexOf("<=") > -1 Then
                    nPos = trm.Term.IndexOf("<=") + 1
                    oper = "<"
                Else
                    nPos = trm.Term.IndexOf("=")
                    oper = "="
                End If
                Dim firstSpacePos As Integer = trm.Term.IndexOf(" ")
                ' The group code lies between the first space and the operator. For "ggroupqtty
                ' 0102 >= 5" the space is at 10 and "=" at 17, so six characters " 0102 " are
                ' taken and trimmed to "0102".
                Dim groupCode As String = trm.Term.Substring(firstSpacePos, nPos - firstSpacePos - 1).Trim
                result = GGroupQtty(groupCode)
                Dim RuleSum As DblVar
                If nPos > 0 Then
                    Dim expression As StrVar = trm.Term.Substring(nPos + 1).Trim
                    RuleSum = EvaluateExpression(ReplaceDescriptionVariables(expression))
                End If
                Select Case oper
                    Case "<"
                        If (result <= RuleSum) = trm.Logic Then Continue For
                        Return False
                    Case ">"
                        If (result >= RuleSum) = trm.Logic Then Continue For
                        Return False
                    Case "="
                        If (result = RuleSum) = trm.Logic Then Continue For
                        Return False
                    Case Else
                        ErrorReport.ShowError(New Exception("Comparing rule parameters error"), "Telbebex.Operations.PriceRule.PRInterpretator.CompareParameter()", "")
                End Select
            Next
            Return True
        End Function

        ''' <summary>
        ''' Splits the script at "then": each parenthesized piece before it becomes a term, and the
        ''' text after it becomes the action. Terms are lowercased, and a leading "not" sets Logic
        ''' to False.
        ''' </summary>
        Private Function LoadRule(ByVal ruleX As TRuleStructure) As PriceRule
            Dim pr As New PriceRule
            Dim strTrm As StrVar
            ' Scanning starts at index 2, so the first two characters of the script are never
            ' searched for terms.
            Dim nStPos As IntVar = 2
            Dim nEndPos As IntVar = ruleX.Script.ToLower.IndexOf("then")
            While nStPos < nEndPos
                ' Both searches are limited to the text before "then", and the first ")" ends the
                ' term, so a term cannot hold parentheses of its own.
                Dim nBrackOpen As IntVar = ruleX.Script.IndexOf("(", nStPos, nEndPos - nStPos)
                Dim nBrackClose As IntVar = ruleX.Script.IndexOf(")", nStPos, nEndPos - nStPos)
                If nBrackOpen > -1 And nBrackClose > -1 Then
                    strTrm = ruleX.Script.Substring(nBrackOpen + 1, nBrackClose - nBrackOpen - 1)
                    nStPos = nBrackClose + 1
                    Dim cond As TPriceRuleTerm
                    ' "(not price >= 10)" becomes Logic False with Term "price >= 10"; three
                    ' characters are cut, then the rest is trimmed.
                    If strTrm.Trim.ToLower.StartsWith("not") Then
                        cond.Logic = False
                        cond.Term = strTrm.Trim.ToLower.Substring(3).Trim
                    Else
                        cond.Logic = True
                        cond.Term = strTrm.Trim.ToLower
                    End If
                    pr.Terms.TermsCollection.Add(cond)
                Else
                    nStPos = nEndPos
                End If
            End While
            pr.Caption = ruleX.Name
            If ruleX.Script.Length > 0 Then
                ' The action keeps its original case, since only the terms were lowercased; the
                ' four characters of "then" are skipped.
                pr.ActionString = ruleX.Script.Substring(nEndPos + 4).Trim
            End If
            Return pr
        End Function

        ''' <summary>
        ''' True if any rule in the last run ended in Success or Payment; rules that only sent a
        ''' message or stopped do not count.
        ''' </summary>
        Public Function ShowPreview() As BolVar
            For Each resRule As TResultStructure In m_results
                If resRule.RuleResult = Result.Success Or
                    resRule.RuleResult = Result.Payment Then Return True
            Next
            Return False
        End Function

        ''' <summary>
        ''' Builds a new dictionary for each rule: row-level names start at 0, document-level names
        ''' take the parameter's values, and the three varGlobal totals are summed over all goods
        ''' rows. The key order comes from DescriptionVariablesComparer, which also sets the order
        ''' in which ReplaceDescriptionVariables substitutes names.
        ''' </summary>
        Private Sub InitDescriptionVariables()
            m_dictDescriptionVariables = New SortedDictionary(Of String, Double)(New DescriptionVariablesComparer)
            With m_dictDescriptionVariables
                .Clear()
                .Add("Qtty", 0)
                .Add("Price", 0)
                .Add("QuantitySum", 0)
                .Add("Discount", 0)
                .Add("PrcSum", 0)
                .Add("LastSalePrc", 0)
                .Add("GoodPrcIn", 0)
                .Add("GoodPrcOut01", 0)
                .Add("GoodPrcOut02", 0)
                .Add("GoodPrcOut03", 0)
                .Add("GoodPrcOut04", 0)
                .Add("GoodPrcOut05", 0)
                .Add("GoodPrcOut06", 0)
                .Add("GoodPrcOut07", 0)
                .Add("GoodPrcOut08", 0)
                .Add("GoodPrcOut09", 0)
                .Add("GoodPrcOut10", 0)
                ' Counts every row in Goods, including rows added by earlier rules.
                .Add("varGlobalRows", m_parameter.Goods.Count)
                .Add("varGlobalQuantity", 0)
                .Add("varGlobalSum", 0)
                .Add("varGlobalPriceSum", 0)
                .Add("varAffectedRows", 0)
                .Add("varAffectedQuantity", 0)
                .Add("varAffectedSum", 0)
                .Add("varAffectedPriceSum", 0)
                .Add("DocumentSum", m_parameter.DocumentSum)
                .Add("TurnoverSum", m_parameter.TurnoverSum)
                .Add("PaymentsSum", m_parameter.PaymentSum)
                .Add("PaymentSumInclOperation", m_parameter.DocumentSum + m_parameter.PaymentSum)
                .Add("UnpaidDocumentsSum", m_parameter.UnpaidDocumentsSum)
                .Add("MonthTurnoverSum", m_parameter.MonthTurnoverSum)
                .Add("LastMonthTurnoverSum", m_parameter.LastMonthTurnoverSum)
                .Add("AdvancePaymentBalance", m_parameter.AdvancePaymentBalance)
                .Add("AdvPaymentBalanceInObject", m_parameter.AdvancePaymentBalanceInObject)
                .Add("MonthTurnoverSumInclOperation", m_parameter.DocumentSum + m_parameter.MonthTurnoverSum)
                ' varGlobalPriceSum adds unit prices, not line sums: two rows priced 10 and 5 give
                ' 15 whatever their quantities.
                For Each rowX As TRowData In m_parameter.Goods
                    .Item("varGlobalQuantity") += rowX.Qtty
                    .Item("varGlobalSum") += rowX.PriceSum
                    .Item("varGlobalPriceSum") += rowX.Price
                Next
            End With
        End Sub

        ''' <summary>
        ''' Fills the varAffected* totals over the rows this rule would touch, using the same
        ''' qualification test as ApplyRule. This lets an action read, for example, how many units
        ''' the rule affects before it changes any of them.
        ''' </summary>
        Private Sub CalculateGlobalDescriptionVariables(ByVal prX As PriceRule, ByVal globalTermsState As TermsState)
            Dim localTermsState As TermsState
            With m_dictDescriptionVariables
                .Item("varGlobalRows") = m_parameter.Goods.Count
                .Item("varAffectedRows") = 0
                .Item("varAffectedQuantity") = 0
                .Item("varAffectedSum") = 0
                .Item("varAffectedPriceSum") = 0
                ' The row scan only happens when the action text names one of these variables;
                ' otherwise the totals stay 0.
                If HaveAffectedRowsVariables(prX) Then
                    For Each rowX As TRowData In m_parameter.Goods
                        ' Only rows in state NotChanged or Changed are counted.
                        If rowX.State = RowState.NotChanged Or rowX.State = RowState.Changed Then
                            localTermsState = LocalTerm(rowX, prX)
                            If localTermsState = TermsState.AllTermsValid OrElse
                                (localTermsState = TermsState.NoTerms AndAlso globalTermsState = TermsState.AllTermsValid) Then
                                ' Example: qualifying rows with Qtty 2 and 3 give varAffectedRows
                                ' 2 and varAffectedQuantity 5.
                                .Item("varAffectedRows") = CInt(.Item("varAffectedRows")) + 1
                                .Item("varAffectedQuantity") += rowX.Qtty
                                .Item("varAffectedSum") += rowX.PriceSum
                                .Item("varAffectedPriceSum") += rowX.Price
                            End If
                        End If
                    Next
                End If
            End With
        End Sub

        ''' <summary>
        ''' Searches the lowercased action for any varAffected* name; it matches by substring, so
        ''' the name only has to appear somewhere in the action text.
        ''' </summary>
        Private Function HaveAffectedRowsVariables(ByVal prX As PriceRule) As Boolean
            Dim strAction As StrVar = prX.ActionString.ToLower
            Return strAction.Contains("varaffectedrows") Or
                   strAction.Contains("varaffectedquantity") Or
                   strAction.Contains("varaffectedsum") Or
                   strAction.Contains("varaffectedpricesum")
        End Function

        ''' <summary>
        ''' Sets the row-level variables from one row before its action runs; they stay in the
        ''' dictionary until the next qualifying row overwrites them.
        ''' </summary>
        Private Sub CalculateLocalVariables(ByVal rowX As TRowData)
            With m_dictDescriptionVariables
                .Item("Qtty") = rowX.Qtty
                .Item("Price") = rowX.Price
                ' QuantitySum comes from m_parameter.SumGoodQtty for the row's good, whereas Qtty
                ' is this row's own quantity.
                .Item("QuantitySum") = m_parameter.SumGoodQtty(rowX.GoodID)
                .Item("Discount") = rowX.Discount
                .Item("PrcSum") = rowX.PriceSum
                .Item("LastSalePrc") = rowX.LastSalePrice
                .Item("GoodPrcIn") = rowX.PriceIn
                ' PriceGroups must have at least ten entries, since indexes 0 to 9 are read.
                .Item("GoodPrcOut01") = rowX.PriceGroups(0)
                .Item("GoodPrcOut02") = rowX.PriceGroups(1)
                .Item("GoodPrcOut03") = rowX.PriceGroups(2)
                .Item("GoodPrcOut04") = rowX.PriceGroups(3)
                .Item("GoodPrcOut05") = rowX.PriceGroups(4)
                .Item("GoodPrcOut06") = rowX.PriceGroups(5)
                .Item("GoodPrcOut07") = rowX.PriceGroups(6)
                .Item("GoodPrcOut08") = rowX.PriceGroups(7)
                .Item("GoodPrcOut09") = rowX.PriceGroups(8)
                .Item("GoodPrcOut10") = rowX.PriceGroups(9)
            End With
        End Sub

        ''' <summary>
        ''' Resolves names in the expression to numbers, then computes the text with the Calculator.
        ''' </summary>
        Private Function EvaluateExpression(ByVal expression As String) As DblVar
            expression = ReplaceDescriptionVariables(expression)
            ' A new Calculator for each call keeps nested calls independent;
            ' ReplaceDescriptionVariables can itself call GGroupQtty but never EvaluateExpression.
            m_calculator = New Calculator
            Dim calculationResult As Double = m_calculator.CalcString(expression)
            m_calculator = Nothing
            Return calculationResult
        End Function

        ''' <summary>
        ''' Lowercases the expression and replaces date words with the current date, one ggroupqtty
        ''' reference with its group total, and each dictionary key with its value. Values become
        ''' text through default conversion. Where one name contains another, as TurnoverSum inside
        ''' MonthTurnoverSum, the key order decides which replacement happens first.
        ''' </summary>
        Private Function ReplaceDescriptionVariables(ByVal expression As String) As StrVar
            Dim replacementResult As String = expression.ToLower
            ' The dates are written with the current culture's default format; the Date overload
            ' of CompareParameter then parses them with ru-RU culture.
            If replacementResult.ToLower.Contains("today") Then
                replacementResult = replacementResult.Replace("today", Now.Date.ToString)
            End If
            If replacementResult.ToLower.Contains("tomorrow") Then
                replacementResult = replacementResult.Replace("tomorrow", Now.Date.AddDays(1).ToString)
            End If
            If replacementResult.ToLower.Contains("yesterday") Then
                replacementResult = replacementResult.Replace("yesterday", Now.Date.AddDays(-1).ToString)
            End If
            ' Only the first ggroupqtty is replaced. The code starts 11 characters after the name
            ' and runs to the next space. For example, "ggroupqtty 01 * 2" becomes "5 * 2" when
            ' group 01 holds 5 units.
            If replacementResult.Contains(("ggroupqtty")) Then
                Dim groupCode As String = String.Empty
                Dim firstPos As Integer = replacementResult.IndexOf("ggroupqtty")
                Dim rest As String = replacementResult.Substring(firstPos + 11)
                If rest.IndexOf(" ") > 0 Then
                    Dim lastPos As Integer = firstPos + 11 + rest.IndexOf(" ")
                    groupCode = rest.Substring(0, rest.IndexOf(" ")).Trim
                    replacementResult = replacementResult.Substring(0, firstPos) & GGroupQtty(groupCode) & replacementResult.Substring(lastPos)
                Else
                    groupCode = rest.Trim
                    replacementResult = replacementResult.Substring(0, firstPos) & GGroupQtty(groupCode)
                End If
            End If
            ' Matching ignores case because both sides are lowercased; a key that appears nowhere
            ' in the text leaves it unchanged.
            For Each itmKey As String In m_dictDescriptionVariables.Keys
                If replacementResult.ToLower.Contains(itmKey.ToLower) Then
                    replacementResult = replacementResult.ToLower.Replace(itmKey.ToLower, m_dictDescriptionVariables.Item(itmKey))
                End If
            Next
            Return replacementResult
        End Function

        ''' <summary>
        ''' Runs the action on one row and returns the state the row should take. An assignment such
        ''' as "price = price * 0.9" writes the row through rowX. A command only fills resX. Any
        ''' exception, including an unknown action, is reported and turned into PriceRuleError.
        ''' </summary>
        Private Function ExecuteRuleAction(ByVal sScript As StrVar, ByRef rowX As TRowData, ByRef resX As TResultStructure) As RowState
            ExecuteRuleAction = RowState.NotChanged
            Try
                ' ExpressionType checks commands before assignments, so an action that begins with
                ' a command word is never treated as an assignment.
                Select Case ExpressionType(sScript)
                    Case ExpresionType.Expression
                        sScript = sScript.ToLower
                        Dim ValueExpression As StrVar = sScript.Substring(sScript.IndexOf("=") + 1).Trim
                        Dim LeftOperand As StrVar = sScript.Substring(0, sScript.IndexOf("=")).Trim
                        If ValidateExpression(ValueExpression) Then
                            Dim calculatedValue As Double = 0
                            ' Проверка за rnd
                            If ValueExpression.StartsWith("rnd") Then
                                ' "rnd" needs one character after it before the expression; the
                                ' result goes through Math.Round, whose default rounds halves to
                                ' even, so "rnd price * 0.9" with price 15 gives 13.5 and then 14.
                                If ValueExpression.Length > 4 Then
                                    calculatedValue = Math.Round(EvaluateExpression(ValueExpression.Substring(4).Trim))
                                Else
                                    calculatedValue = 0
                                End If
                            Else
                                calculatedValue = EvaluateExpression(ValueExpression)
                            End If
                            ' A NaN result leaves the row unchanged and marks the rule as an
                            ' error; the row is still reported as Changed below.
                            If Not DblVar.IsNaN(calculatedValue) Then
                                SetOperandValue(rowX, LeftOperand, calculatedValue)
                                resX.RuleResult = Result.Success
                            Else
                                ErrorReport.ShowError(New Exception, "ExecuteRuleAction() - Rule Calculation Error", "")
                                resX.RuleResult = Result.PriceRuleError
                            End If
                            ' Returned after any valid assignment, even when the new value equals
                            ' the old one.
                            ExecuteRuleAction = RowState.Changed
                        Else
                            ErrorReport.ShowError(New Exception, "ExecuteRuleAction() - Rule Validation Error", "")
                            resX.RuleResult = Result.PriceRuleError
                        End If
                    Case ExpresionType.Command
                        ' A command with no space gives -1 here and Substring throws, which the
                        ' Catch turns into PriceRuleError.
                        Dim ncmdPos As IntVar = sScript.IndexOf(" ")
                        Select Case sScript.Substring(0, ncmdPos).ToLower
                            Case "exit"
                                resX.Message = sScript.Substring(ncmdPos + 1)
                                resX.RuleResult = Result.ExitRules
                            Case "stop"
                                resX.Message = sScript.Substring(ncmdPos + 1)
                                resX.RuleResult = Result.StopOperation
                            Case "message"
                                resX.Message = sScript.Substring(ncmdPos + 1)
                                If resX.Message.Contains("{") AndAlso resX.Message.Contains("}") Then
                                    ' Намирам всички изрази от вида {выражение} и ги заменям със стойността, получена след оценяването на израза.
                                    Dim iStartFrom As Integer
                                    Dim iBracketEnd As Integer
                                    ' Replaces each {expression} in turn, leftmost first, with its
                                    ' computed value: "message Saved {discount} percent" becomes
                                    ' "message" text "Saved 10 percent" for a discount of 10.
                                    While resX.Message.Contains("{") AndAlso resX.Message.Contains("}")
                                        iStartFrom = resX.Message.IndexOf("{")
                                        iBracketEnd = resX.Message.IndexOf("}", iStartFrom)
                                        Dim StrExpr As String
                                        StrExpr = EvaluateExpression(resX.Message.Substring(iStartFrom + 1, iBracketEnd - iStartFrom - 1)).ToString
                                        resX.Message = resX.Message.Substring(0, iStartFrom) & StrExpr & resX.Message.Substring(iBracketEnd + 1)
                                    End While
                                End If
                                resX.RuleResult = Result.Message
                            Case "email"
                                resX.Message = sScript.Substring(ncmdPos + 1)
                                resX.RuleResult = Result.Email
                            Case "addgood"
                                AddNewGoods(sScript.Substring(ncmdPos + 1))
                                resX.RuleResult = Result.Success
                            Case "payment"
                                ' Payments add up across all rows and rules of one GetResult run,
                                ' because PaymentTransaction is reset only there.
                                m_parameter.PaymentTransaction += EvaluateExpression(sScript.Substring(ncmdPos + 1))
                                resX.RuleResult = Result.Payment
                            Case "createoperation"
                                AddNewOperationGoods(sScript.Substring(ncmdPos + 1))
                                resX.RuleResult = Result.CreateOperation
                            Case "playwav"
                                ' Stores the argument text in Message and sets no other value.
                                resX.RuleResult = Result.PlayWAV
                                resX.Message = sScript.Substring(ncmdPos + 1)
                        End Select
                    Case Else
                        Throw New Exception("Syntax error")
                End Select
            Catch ex As Exception
                resX.Message = ex.Message
                resX.RuleResult = Result.PriceRuleError
                ErrorReport.ShowError(ex, "ExecuteRuleAction() - Rule Calculation Error", "")
            End Try
        End Function

        ''' <summary>
        ''' Adds new sale rows from "goodID;qtty;price" entries separated by "|", such as
        ''' "15;2;price * 0.5|16;1;priceout". Quantity and price are expressions, so names like
        ''' price resolve to the current row's values. "priceout" stores -1 as the price. Missing
        ''' parts throw.
        ''' </summary>
        Private Sub AddNewGoods(ByVal sScript As StrVar)
            Dim GoodID As IntVar = 0
            Dim Qtty As DblVar = 1
            Dim Price As DblVar = 0
            Dim strGood As StrVar
            Dim nPos As IntVar
            Do
                ' The loop ends after the entry with no "|" following it.
                nPos = sScript.IndexOf("|")
                If nPos > -1 Then strGood = sScript.Substring(0, nPos) Else strGood = sScript
                Dim pos As IntVar = strGood.IndexOf(";")
                If pos > -1 Then
                    ' The ID part is converted with CType, so non-numeric text throws, and the
                    ' error is caught by the calling action.
                    GoodID = CType(strGood.Substring(0, pos), Integer)
                    strGood = strGood.Substring(pos + 1)
                Else
                    Throw New Exception("Wrong ADDGOOD GoodID parameters!")
                End If
                pos = strGood.IndexOf(";")
                If pos > -1 Then
                    Qtty = EvaluateExpression(strGood.Substring(0, pos))
                    strGood = strGood.Substring(pos + 1)
                Else
                    Throw New Exception("Wrong ADDGOOD Qtty parameters!")
                End If
                If strGood.Trim.ToLower = "priceout" Then
                    Price = -1
                Else
                    Price = EvaluateExpression(strGood)
                End If
                ' Entries whose quantity works out to zero or less are dropped without error.
                If Qtty > 0 Then m_parameter.Goods.Add(ItemToAdd(GoodID, Qtty, Price))
                sScript = sScript.Substring(nPos + 1)
            Loop While nPos > -1
        End Sub

        ''' <summary>
        ''' Adds rows for another operation type from "type;goodID;qtty;price" entries separated by
        ''' "|". Except for the leading type, it works the same way as AddNewGoods.
        ''' </summary>
        Private Sub AddNewOperationGoods(ByVal sScript As StrVar)
            Dim typeOfOper As TOperType
            Dim operGoodID As IntVar = 0
            Dim Qtty As DblVar = 1
            Dim Price As DblVar = 0
            Dim operGood As StrVar
            Dim nPos As IntVar
            Do
                nPos = sScript.IndexOf("|")
                If nPos > -1 Then operGood = sScript.Substring(0, nPos) Else operGood = sScript
                Dim pos As IntVar = operGood.IndexOf(";")
                If pos > -1 Then
                    ' The type part converts to TOperType through CType, so it is written as the
                    ' enum's number.
                    typeOfOper = CType(operGood.Substring(0, pos), TOperType)
                    operGood = operGood.Substring(pos + 1)
                Else
                    Throw New Exception("Wrong CreateOperation OperType parameters!")
                End If
                pos = operGood.IndexOf(";")
                If pos > -1 Then
                    operGoodID = CType(operGood.Substring(0, pos), Integer)
                    operGood = operGood.Substring(pos + 1)
                Else
                    Throw New Exception("Wrong CreateOperation GoodID parameters!")
                End If

                pos = operGood.IndexOf(";")
                If pos > -1 Then
                    Qtty = EvaluateExpression(operGood.Substring(0, pos))
                    operGood = operGood.Substring(pos + 1)
                Else
                    Throw New Exception("Wrong ADDGOOD Qtty parameters!")
                End If
                If operGood.Trim.ToLower = "priceout" Then
                    Price = -1
                Else
                    Price = EvaluateExpression(operGood)
                End If
                ' The operation type is passed on, so ItemToAdd marks these rows CreateOperation
                ' unless the type is Sale.
                If Qtty > 0 Then m_parameter.Goods.Add(ItemToAdd(operGoodID, Qtty, Price, typeOfOper))
                sScript = sScript.Substring(nPos + 1)
            Loop While nPos > -1
        End Sub

        ''' <summary>
        ''' Builds a rule-added row. Its state marks it as added, so ApplyRule skips it and later
        ''' rules never reprice it.
        ''' </summary>
        Private Function ItemToAdd(ByVal GoodID As Integer, ByVal Qtty As Double, ByVal Price As Double, Optional ByVal operType As TOperType = TOperType.Sale, Optional ByVal discount As Double = 0) As TRowData
            ItemToAdd = New TRowData
            ' RowNumber -1 marks the row as not coming from the document's own rows.
            ItemToAdd.RowNumber = -1
            ItemToAdd.GoodID = GoodID
            ItemToAdd.Qtty = Qtty
            ItemToAdd.Price = Price
            ItemToAdd.Discount = discount
            ' PriceSum is fixed at creation; GroupItemRows later changes Qtty and Price of merged
            ' rows without recomputing it.
            ItemToAdd.PriceSum = Qtty * Price
            ItemToAdd.OperType = operType
            ' Only Sale rows become AddedItem; any other type gives CreateOperation.
            If operType = TOperType.Sale Then
                ItemToAdd.State = RowState.AddedItem
            Else
                ItemToAdd.State = RowState.CreateOperation
            End If
            ItemToAdd.Currency = Currency.DefaultCurrency.Currency
            ItemToAdd.CurrencyRate = 1
        End Function

        Private Function ValidateExpression(ByVal sExpression As StrVar) As BolVar
            ValidateExpression = True
        End Function

        ''' <summary>
        ''' Maps an operand name to a row value. Here "qtty" gives the summed quantity for the row's
        ''' good, not the row's own quantity, and unknown names give 0.
        ''' </summary>
        Private Function GetOperandValue(ByVal rowX As TRowData, ByVal sName As StrVar) As DblVar
            Select Case sName.ToLower
                Case "qtty"
                    GetOperandValue = m_parameter.SumGoodQtty(rowX.GoodID)
                Case "price"
                    GetOperandValue = rowX.Price
                Case "qttysum"
                    GetOperandValue = rowX.QttySum
                Case "discount"
                    GetOperandValue = rowX.Discount
                Case "pricesum"
                    GetOperandValue = rowX.PriceSum
                Case "lastsaleprc"
                    GetOperandValue = rowX.LastSalePrice
                Case "goodprcin"
                    GetOperandValue = rowX.PriceIn
                Case "goodprcout01"
                    GetOperandValue = rowX.PriceGroups(0)
                Case "goodprcout02"
                    GetOperandValue = rowX.PriceGroups(1)
                Case "goodprcout03"
                    GetOperandValue = rowX.PriceGroups(2)
                Case "goodprcout04"
                    GetOperandValue = rowX.PriceGroups(3)
                Case "goodprcout05"
                    GetOperandValue = rowX.PriceGroups(4)
                Case "goodprcout06"
                    GetOperandValue = rowX.PriceGroups(5)
                Case "goodprcout07"
                    GetOperandValue = rowX.PriceGroups(6)
                Case "goodprcout08"
                    GetOperandValue = rowX.PriceGroups(7)
                Case "goodprcout09"
                    GetOperandValue = rowX.PriceGroups(8)
                Case "goodprcout10"
                    GetOperandValue = rowX.PriceGroups(9)
                Case Else
                    GetOperandValue = 0
            End Select
        End Function

        ''' <summary>
        ''' Writes one of the three assignable fields. Any other name leaves the row as it was, and
        ''' the function always returns True.
        ''' </summary>
        Private Function SetOperandValue(ByRef rowX As TRowData, ByVal sName As StrVar, ByVal dValue As DblVar) As BolVar
            SetOperandValue = True
            Select Case sName.ToLower
                Case "price"
                    rowX.Price = dValue
                Case "discount"
                    rowX.Discount = dValue
                Case "purchasepricein"
                    rowX.PriceIn = dValue
            End Select
        End Function

        ''' <summary>
        ''' Kinds of action returned by ExpressionType; ExpressionError makes ExecuteRuleAction
        ''' throw a syntax error.
        ''' </summary>
        Friend Enum ExpresionType
            ExpressionError = 0
            Expression = 1
            Command = 2
        End Enum

        ''' <summary>
        ''' Classifies an action. It is a command if it starts with a word from arrCommands, and an
        ''' assignment if the text before the first "=" is one of the assignable names, such as
        ''' "discount = 5".
        ''' </summary>
        Friend Function ExpressionType(ByVal sScript As StrVar) As ExpresionType
            For Each ItmStr As StrVar In arrCommands
                If sScript.ToLowerInvariant.StartsWith(ItmStr) Then Return ExpresionType.Command
            Next
            ' Only the first "=" splits the action, so "price = price = 1" still counts as an
            ' assignment of price.
            If sScript.IndexOf("=") > -1 Then
                Dim lsOperand As StrVar = sScript.Substring(0, sScript.IndexOf("=")).Trim
                For Each itmStr As StrVar In arrLeftSideOperand
                    If lsOperand.ToLowerInvariant = itmStr Then Return ExpresionType.Expression
                Next
            End If
            Return ExpresionType.ExpressionError
        End Function

#Region "ExtendedFunctions"
        ''' <summary>
        ''' Runs only as the absolutediscount global command. The amount is computed once, so any
        ''' variable names in it take the dictionary values left after the row loop.
        ''' </summary>
        Private Sub SetAbsoluteDiscount(ByVal absoluteDiscountString As StrVar)
            Dim absoluteDiscount As Double = EvaluateExpression(absoluteDiscountString)
            Dim change As Double = 0
            For itmRow As Integer = 0 To m_parameter.Goods.Count - 1
                Dim rwData As TRowData = m_parameter.Goods(itmRow)
                ' Spreads the absolute amount over the rows by each row's share of DocumentSum,
                ' then turns that share into a cut per unit. Example: DocumentSum 200, Price 50,
                ' Discount 0 and Qtty 2 give a net line of 100, which is a share of 0.5. An
                ' absolute discount of 20 then takes 10 from the line, which is 5 per unit, so the
                ' price becomes 45. With DocumentSum 0 this gives a non-finite double,
                ' not an exception.
                change = (rwData.Price - (rwData.Price * rwData.Discount / 100)) / m_parameter.DocumentSum * absoluteDiscount
                rwData.Price = rwData.Price - change
                ' Every row in Goods is changed, including rows added by rules.
                m_parameter.Goods.Item(itmRow) = rwData
            Next
        End Sub
#End Region

        ''' <summary>
        ''' One rule's outcome. Message holds the argument of message, email, stop, exit or playwav,
        ''' or an exception text after an error.
        ''' </summary>
        Structure TResultStructure
            Dim RuleName As StrVar
            Dim RuleResult As Result
            Dim Message As StrVar
        End Structure
    End Class
End Namespace
