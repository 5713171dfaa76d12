Imports System.Windows.Forms
Imports Telbebex.Common.CommonModule
Imports Telbebex.Operations
Imports Telbebex.Operations.PriceRules
Imports Telbebex.Setup
Imports Xunit

''' <summary>
''' Price rules: a rule of the price rules table applied to a sale line on the warehouse database (MariaDB), as the
''' sale form applies them, the interpreter on the rows of a document, and the price rules window of the main window.
''' </summary>
Public Class PriceRulesTests
    Implements IDisposable

    ''' <summary>
    ''' A discount of 10 on each row whose good reaches 10 units in the document. It is shared by an
    ''' interpreter test and the script check.
    ''' </summary>
    Private Const QuantityDiscount As String = "IF (goodqttysum>=10) THEN discount = 10"

    Private ReadOnly m_Key As Integer = TestData.UniqueNumber()
    ''' <summary>
    ''' Opened only by the tests that use the database; the interpreter tests leave it Nothing.
    ''' </summary>
    Private m_Database As Data.Database

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Tests that never opened the database have nothing to clean up.
        If m_Database Is Nothing Then Return
        ' The LIKE pattern also catches the second rule, whose name adds " b".
        m_Database.ExecuteNonQuery("DELETE FROM pricerules WHERE Name LIKE ?", "Rule " & m_Key & "%")
        m_Database.ExecuteNonQuery("DELETE FROM goods WHERE Code = ?", "G" & m_Key)
        TestData.Remove(m_Database, m_Key)
        m_Database.Dispose()
    End Sub

    ''' <summary>A document row of qtty units of the good at price, as the operations hand them to the interpreter.</summary>
    Private Shared Function Row(ByVal rowNumber As Integer, ByVal goodID As Integer, ByVal qtty As Double, ByVal price As Double) As TRowData
        ' PriceSum is qtty times price. The text fields are empty strings rather than Nothing, and
        ' New Double(9) gives ten price groups, indexes 0 to 9.
        Return New TRowData With {.RowNumber = rowNumber, .GoodID = goodID, .GroupCode = String.Empty, .Qtty = qtty, .Price = price,
                                  .PriceSum = qtty * price, .PriceGroups = New Double(9) {}, .LotSerialNumber = String.Empty,
                                  .LotLocation = String.Empty}
    End Function

    Private Shared Function Rule(ByVal name As String, ByVal script As String, Optional ByVal priority As Integer = 0) As TRuleStructure
        ' Each rule is active. Priority defaults to 0 where a test has a single rule.
        Return New TRuleStructure With {.Name = name, .Script = script, .Active = True, .Priority = priority}
    End Function

    <Fact>
    Public Sub QuantityDiscount_AppliedToASaleLine()
        m_Database = TestData.OpenDatabase()
        Dim userID As Integer = TestData.AddUser(m_Database, m_Key)
        ' The good the rule names, with a sale price of 2.00.
        m_Database.ExecuteNonQuery("INSERT INTO goods (Code, Name, Name2, PriceOut2) VALUES (?, ?, ?, ?)", "G" & m_Key, "Water", "Water", 2.0)
        Dim goodID As Integer = CInt(m_Database.ExecuteScalar("SELECT ID FROM goods WHERE Code = ?", "G" & m_Key))
        ' Enabled -1 marks an active rule, as the window test's checks of -1 and 0 show.
        m_Database.ExecuteNonQuery("INSERT INTO pricerules (Name, Formula, Enabled, Priority) VALUES (?, ?, ?, ?)",
                                   "Rule " & m_Key, "IF (good=" & goodID & ") AND (goodqttysum>=10) THEN discount = 10", -1, 1)
        Dim sale As New Sale(m_Database, m_Database, New Configuration() With {.ActiveUserID = userID})
        sale.PartnerID = 1
        sale.ObjectID = 1
        sale.OperatorID = userID
        ' 12 units reach the rule's limit of 10, so the line should get the 10 discount.
        sale.AddOperationRow(New OperationData With {.GoodID = goodID, .Name = "Water", .Quantity = 12, .PriceOut = 2.0, .VATValue = 0.2})

        ' Must report success, or ApplyPriceRules would have no rules to apply.
        Assert.True(sale.LoadPriceRules())
        sale.ApplyPriceRules()

        Assert.Equal(10.0, CDbl(sale.OperationTable.Rows(0)("Discount")), 6)
        ' The rule sets the discount only; the quantity stays at 12.
        Assert.Equal(12.0, CDbl(sale.OperationTable.Rows(0)("Quantity")), 6)
    End Sub

    <Fact>
    Public Sub PriceRulesWindow_OfTwoRules_OpensFromTheProductionMenu_AndARuleEditedThereSaves()
        m_Database = TestData.OpenDatabase()
        Dim userID As Integer = TestData.AddUser(m_Database, m_Key)
        ' Two rules, so the window opens with more than one in its list.
        For Each name As String In {"Rule " & m_Key, "Rule " & m_Key & " b"}
            m_Database.ExecuteNonQuery("INSERT INTO pricerules (Name, Formula, Enabled, Priority) VALUES (?, ?, ?, ?)", name, "IF (goodqttysum>=10) THEN Discount=10", -1, 1)
        Next
        Dim messages As New List(Of String)
        Using main As MainForm = TestData.OpenMainWindow(userID)
            ' Production > Price rules: the window fills its list of the rules as it opens (with two it ended the program).
            Dim production As ToolStripMenuItem = main.MainMenuStrip.Items.OfType(Of ToolStripMenuItem)().First(Function(menu) menu.Text = "&Production")
            production.DropDownItems.OfType(Of ToolStripMenuItem)().First(Function(item) item.Text = "Price rules").PerformClick()
            Dim window As PriceRulesForm = Assert.Single(main.MdiChildren.OfType(Of PriceRulesForm)())
            ' The first rule, Edit rule: Next through the wizard to its last step, Is active off, Finish; then OK.
            Dim rules As CheckedListBox = DocumentsTestData.Find(Of CheckedListBox)(window, "clbRulesNames")
            ' The row is picked by name, since the test does not fix the order the list shows.
            rules.SelectedIndex = rules.Items.Cast(Of DataRowView)().ToList().FindIndex(Function(row) CStr(row("Name")) = "Rule " & m_Key)
            Using DocumentsTestData.WhenShown(Of PriceRulesEditForm)(
                Sub(edit)
                    ' Three clicks on Next bring the wizard from its first step to its last.
                    For stepNumber As Integer = 1 To 3
                        DocumentsTestData.Find(Of Button)(edit, "btnNext").PerformClick()
                    Next
                    DocumentsTestData.Find(Of CheckBox)(edit, "cbIsActive").Checked = False
                    DocumentsTestData.Find(Of Button)(edit, "btnFinish").PerformClick()
                End Sub, messages)
                Dim toolbar As ToolBar = DocumentsTestData.Find(Of ToolBar)(window, "tsRules")
                ' The old ToolBar's buttons have no PerformClick, so the protected OnButtonClick
                ' is called through reflection. The second button is Edit rule.
                GetType(ToolBar).GetMethod("OnButtonClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(toolbar, {New ToolBarButtonClickEventArgs(toolbar.Buttons(1))})
            End Using
            ' OK in the rules window saves the edited rule.
            DocumentsTestData.Find(Of Button)(window, "btnOK").PerformClick()
        End Using

        ' The dismissed messages are joined into the failure text, so a failed save shows why.
        Assert.True(0 = CInt(m_Database.ExecuteScalar("SELECT Enabled FROM pricerules WHERE Name = ?", "Rule " & m_Key)), String.Join(" | ", messages))
        ' The other rule was not edited and stays enabled.
        Assert.Equal(-1, CInt(m_Database.ExecuteScalar("SELECT Enabled FROM pricerules WHERE Name = ?", "Rule " & m_Key & " b")))
    End Sub

    <Fact>
    Public Sub Interpreter_AppliesARule_OnlyWhereItsConditionHolds()
        Dim parameter As New PriceRuleParameter()
        ' Good 1 with 12 units reaches the limit of 10; good 2 with 3 units does not.
        parameter.Goods.Add(Row(0, 1, 12, 2.0))
        parameter.Goods.Add(Row(1, 2, 3, 5.0))
        Dim interpreter As New PRInterpretator(parameter, New ArrayList From {Rule("Ten and more", QuantityDiscount)})

        interpreter.GetResult()

        Dim many As TRowData = CType(interpreter.Parameter.Goods(0), TRowData)
        Dim few As TRowData = CType(interpreter.Parameter.Goods(1), TRowData)
        Assert.Equal(10.0, many.Discount)
        ' Only the changed row is marked Changed, so a caller can tell which rows the rule
        ' touched.
        Assert.Equal(RowState.Changed, many.State)
        Assert.Equal(0.0, few.Discount)
        Assert.Equal(RowState.NotChanged, few.State)
        ' Each test here reads the first rule run at index 1 of Results.
        Assert.Equal(PRInterpretator.Result.Success, CType(interpreter.Results(1), PRInterpretator.TResultStructure).RuleResult)
    End Sub

    <Fact>
    Public Sub Interpreter_DateTerm_HoldsOnlyFromItsDate()
        ' The document's time falls after the first rule's start day and before the second's.
        Dim parameter As New PriceRuleParameter() With {.DateTime = New Date(2024, 3, 10, 12, 0, 0)}
        parameter.Goods.Add(Row(0, 1, 1, 2.0))
        Dim rules As New ArrayList From {Rule("March", "IF (date>=01.03.2024) THEN discount = 5", 1),
                                         Rule("Later", "IF (date>=20.03.2024) THEN discount = 7", 2)}
        Dim interpreter As New PRInterpretator(parameter, rules)

        interpreter.GetResult()

        Assert.Equal(5.0, CType(interpreter.Parameter.Goods(0), TRowData).Discount)
        Assert.Equal(PRInterpretator.Result.Success, CType(interpreter.Results(1), PRInterpretator.TResultStructure).RuleResult)
        ' The later rule runs but changes no row, so it is marked NotAffected rather than failed.
        Assert.Equal(PRInterpretator.Result.NotAffected, CType(interpreter.Results(2), PRInterpretator.TResultStructure).RuleResult)
    End Sub

    <Fact>
    Public Sub Interpreter_NotTerm_AndPriceFormula_AndPriorityOrder()
        Dim parameter As New PriceRuleParameter()
        parameter.Goods.Add(Row(0, 1, 12, 2.0))
        parameter.Goods.Add(Row(1, 2, 3, 5.0))
        ' Priority 1 runs first and halves every price but good 2's; priority 2 then takes 1 off what the first left.
        Dim rules As New ArrayList From {Rule("Minus one", "IF (good>=1) THEN price = price - 1", 2),
                                         Rule("Half", "IF (NOT good=2) THEN price = price * 0.5", 1)}
        Dim interpreter As New PRInterpretator(parameter, rules)

        interpreter.GetResult()

        Assert.Equal(0.0, CType(interpreter.Parameter.Goods(0), TRowData).Price, 6)
        Assert.Equal(4.0, CType(interpreter.Parameter.Goods(1), TRowData).Price, 6)
        Assert.Equal("Half", CType(interpreter.Results(1), PRInterpretator.TResultStructure).RuleName)
    End Sub

    ' Adding a bracket of negative result; subtracting an integer division.
    <Theory>
    <InlineData(5.0, "price + (1 - 3)", 3.0)>
    <InlineData(10.0, "price - 7 \ 2", 7.0)>
    Public Sub Interpreter_PriceFormula_WorksOutItsOperatorsInOrder(ByVal price As Double, ByVal formula As String, ByVal expected As Double)
        ' Traces: 5 + (1 - 3) = 5 - 2 = 3. For 10 - 7 \ 2, the integer division 7 \ 2 gives 3, and
        ' 10 - 3 = 7.
        Dim parameter As New PriceRuleParameter()
        parameter.Goods.Add(Row(0, 1, 1, price))
        Dim interpreter As New PRInterpretator(parameter, New ArrayList From {Rule("Formula", "IF (good>=1) THEN price = " & formula)})

        interpreter.GetResult()

        Assert.Equal(expected, CType(interpreter.Parameter.Goods(0), TRowData).Price, 6)
    End Sub

    <Fact>
    Public Sub Interpreter_PriceFormula_OfTheGlobalSum()
        Dim parameter As New PriceRuleParameter()
        parameter.Goods.Add(Row(0, 1, 2, 5.0))
        parameter.Goods.Add(Row(1, 2, 3, 10.0))
        ' varglobalsum is the document's total: 2 × 5.00 + 3 × 10.00 = 40, so good 1's price
        ' becomes 40 / 10 = 4.00.
        Dim interpreter As New PRInterpretator(parameter, New ArrayList From {Rule("Tenth of all", "IF (good=1) THEN price = varglobalsum / 10")})

        interpreter.GetResult()

        Assert.Equal(4.0, CType(interpreter.Parameter.Goods(0), TRowData).Price, 6)
    End Sub

    <Fact>
    Public Sub Interpreter_ContainsGroupTerm_WithARowOfAGoodWithoutGroup()
        Dim parameter As New PriceRuleParameter()
        Dim noGroup As TRowData = Row(0, 1, 1, 5.0)
        ' A good without a group comes in with a GroupCode of Nothing rather than an empty string.
        noGroup.GroupCode = Nothing
        parameter.Goods.Add(noGroup)
        Dim grouped As TRowData = Row(1, 2, 1, 5.0)
        grouped.GroupCode = "12"
        parameter.Goods.Add(grouped)
        Dim interpreter As New PRInterpretator(parameter, New ArrayList From {Rule("Group 12", "IF (containsggroup=12) THEN discount = 5")})
        Dim messages As New List(Of String)

        ' Closes and records any message box the interpreter opens, such as an error on the
        ' missing group.
        Using DocumentsTestData.CloseMessages(messages)
            interpreter.GetResult()
        End Using

        Assert.Empty(messages)
        ' The term holds for the document as a whole: a row of group 12 is present, so the
        ' groupless row takes the discount too.
        Assert.Equal(5.0, CType(interpreter.Parameter.Goods(0), TRowData).Discount)
        Assert.Equal(5.0, CType(interpreter.Parameter.Goods(1), TRowData).Discount)
    End Sub

    <Fact>
    Public Sub EvaluateScript_AcceptsARunnableRule_AndRefusesAMalformedOne()
        Dim rule As New PriceRule()

        ' Accepted: known terms, an IF with a bracketed condition, and a known action.
        Assert.True(rule.EvaluateScript(QuantityDiscount))
        ' NOT, AND and the message action are accepted.
        Assert.True(rule.EvaluateScript("IF (partner=5) AND (NOT operation=2) THEN message Welcome"))
        ' Refused scripts, line by line: an unknown term, an unknown action, an unclosed bracket,
        ' and an action with no IF.
        Assert.False(rule.EvaluateScript("IF (colour=red) THEN discount = 10"))
        Assert.False(rule.EvaluateScript("IF (goodqttysum>=10) THEN rebate = 10"))
        Assert.False(rule.EvaluateScript("IF (goodqttysum>=10 THEN discount = 10"))
        Assert.False(rule.EvaluateScript("discount = 10"))
    End Sub

End Class
