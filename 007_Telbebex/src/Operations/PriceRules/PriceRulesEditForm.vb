' Runs a four-step wizard dialog that creates, edits or copies one price rule held in m_priceRule.
' Init first checks list items to match the rule's existing terms and action string, while the
' initialization flag keeps the check handlers idle. After that, each check or uncheck opens a
' picker or value dialog and adds or deletes terms in m_priceRule.Terms, or rewrites ActionString,
' and refreshes the text preview. Finish checks the rule name, replaces the operation term with
' one built from the checked operations, stores caption and active flag, and returns OK so the
' caller can read the PriceRule property. The PriceRule setter must run before the form loads for
' an existing rule to be edited.
Imports Telbebex.Common
Imports Telbebex.Common.CommonModule
Imports Telbebex.Controls.ErrorReport
Imports Telbebex.Controls.MIMessageBox
Imports Telbebex.Data
Imports Telbebex.Data.Values
Imports Telbebex.Nomenclatures
Imports Telbebex.Resources
Imports Telbebex.Setup

Namespace Operations.PriceRules
Public Class PriceRulesEditForm
	Inherits Controls.MIForm

#Region " Private Fields "
	''' <summary>
	''' The rule being built. It stays Nothing until the PriceRule setter runs or Init creates a new
	''' default rule, and every handler writes into it directly.
	''' </summary>
	Dim m_priceRule As PriceRule

	''' <summary>
	''' Picker data loaded once by LoadNomenclatures. The Partner, Object, User and Good pickers
	''' read their selection back from these objects after OK.
	''' </summary>
	Dim m_goods As Goods
	Dim m_partners As Partners
	Dim m_objects As Objects
	Dim m_users As Users
	Dim dbApplication As Database
	Dim dbReplication As Database
	Dim config As Configuration

	''' <summary>
	''' Wizard page index, 0 to 3. Only the Back and Next buttons change it, and SetWizardState's
	''' button enabling is what keeps it inside that range.
	''' </summary>
	Dim currentWizardStep As Integer
	''' <summary>
	''' True only while Init fills the check lists. MakeRuleTerms, clbActions_ItemCheck and
	''' SetOperTypeRestrictionTerm do nothing while it is set, so checks restored from the stored
	''' rule open no dialogs and add no duplicate terms.
	''' </summary>
	Dim initialization As Boolean
	''' <summary>
	''' Names of the other rules, supplied by the caller. DuplicateName compares against them
	''' case-insensitively after trimming.
	''' </summary>
	Private m_colRuleNames As Collection
	''' <summary>
	''' Chooses how the name is handled. Edit lets the rule keep its own name, and Copy makes Init
	''' suffix the name until it is unique.
	''' </summary>
	Private m_ruleState As ТRuleState = ТRuleState.New
#End Region

#Region " Public Properties "
	''' <summary>
	''' Passed to PriceRulesValueForm to pick what kind of value it asks for. The action and
	''' condition handlers choose the member that matches the list item.
	''' </summary>
	Enum ValueType
		Hour
		[Date]
		OperationSum
		Turnover
		Quantity
		Duty
		Message
		Price
		Discount
		Email
		Promotion
		WeekDay
		UnpaidDocumentsSum
		PurchasePriceIn
		PriceOut
		AdditionalGoodValue
	End Enum

	''' <summary>
	''' Mode passed to the constructor. It affects only name handling in Init and DuplicateName.
	''' </summary>
	Enum ТRuleState
		[New]
		Edit
		Copy
	End Enum

	''' <summary>
	''' The getter returns the structure of the working rule, so it reflects every change the wizard
	''' has made. The setter replaces the working rule.
	''' </summary>
	Public Property PriceRule() As TRuleStructure
		Get
			Return m_priceRule.GetRuleStructure
		End Get

		Set(ByVal value As TRuleStructure)
			' Wrapping the structure in a new PriceRule before Load makes Init take its else
			' branch and restore the lists from this rule.
			m_priceRule = New PriceRule(value)
		End Set
	End Property
#End Region

#Region " Private Methods "
	''' <summary>
	''' Stores the two databases and the configuration that the pickers and the preview need.
	''' Nothing is loaded here. Work starts in the Load handler.
	''' </summary>
	Public Sub New(ByVal dbApp As Database, ByVal dbRepl As Database, ByVal cfg As Configuration,
					  names As Microsoft.VisualBasic.Collection, state As ТRuleState)
		' This call is required by the Windows Form Designer.
		InitializeComponent()

		' Add any initialization after the InitializeComponent() call.
		dbApplication = dbApp
		dbReplication = dbRepl
		config = cfg
		m_colRuleNames = names
		m_ruleState = state
		' Cleared so that LoadNomenclatures, which loads only Nothing fields, loads each of these
		' once on Load.
		m_goods = Nothing
		m_partners = Nothing
		m_objects = Nothing
		m_users = Nothing
	End Sub

	''' <summary>
	''' Restores the whole wizard from m_priceRule. The order of items added to each list must match
	''' the index cases in MakeRuleTerms, clbActions_ItemCheck and SetOperTypeRestrictionTerm,
	''' because those handlers work only from the item index.
	''' </summary>
	Private Sub Init()
		initialization = True
		' A new rule starts with one positive term, "operation = 2", and is active by default.
		If m_priceRule Is Nothing Then
			m_priceRule = New PriceRule()
			m_priceRule.Terms.TermsCollection.Add(New TPriceRuleTerm() With {.Logic = True, .Term = "operation = 2"})
			cbIsActive.Checked = True
		Else
			' The rule name is shown trimmed. In Copy state it then serves as the base for the
			' unique copy name.
			tbPriceRuleName.Text = m_priceRule.Caption.Trim
			'следи за дублираща се стойност
			If m_ruleState = ТRuleState.Copy Then
				Dim count As Integer
				Dim newName As String
				' The first try has no number and later ones add it. If "Promo" and its first copy
				' name both exist, the result is "Promo - " plus the copy text plus " (2)". In
				' Copy state DuplicateName exempts no name, so the source rule's own name never
				' passes.
				Do
					count += 1
					newName = tbPriceRuleName.Text & " - " & GetResource("strCopy") &
												(If(count = 1, String.Empty, " (" & count & ")"))
				Loop While DuplicateName(newName)
				' This name is only shown in the box. The rule's Caption changes only when Finish
				' is pressed.
				tbPriceRuleName.Text = newName
			End If
			cbIsActive.Checked = m_priceRule.Enabled
		End If

		' The second HasTerm argument True restores checks for positive conditions. Indices 0 to
		' 20 here are the same as the cases in MakeRuleTerms.
		With m_priceRule.Terms
			clbRuleConditions.Items.Clear()
			clbRuleConditions.Items.Add(GetResource("strSortPartner"), .HasTerm("Partner", True))
			clbRuleConditions.Items.Add(GetResource("strPartnerGroup"), .HasTerm("PartnerGroup", True))
			clbRuleConditions.Items.Add(GetResource("strObject"), .HasTerm("Object", True))
			clbRuleConditions.Items.Add(GetResource("strObjectGroup"), .HasTerm("ObjectGroup", True))
			clbRuleConditions.Items.Add(GetResource("strUser"), .HasTerm("User", True))
			clbRuleConditions.Items.Add(GetResource("strUserGroup"), .HasTerm("UserGroup", True))
			clbRuleConditions.Items.Add(GetResource("strHeaderGoodName"), .HasTerm("Good", True))
			clbRuleConditions.Items.Add(GetResource("strGoodGroup"), .HasTerm("GoodGroup", True))
			clbRuleConditions.Items.Add(GetResource("strHour"), .HasTerm("Time", True))
			clbRuleConditions.Items.Add(GetResource("strHeaderTextDate"), .HasTerm("Date", True))
			clbRuleConditions.Items.Add(GetResource("strOperationSum"), .HasTerm("DocumentSum", True))
			clbRuleConditions.Items.Add(GetResource("strTurnover"), .HasTerm("TurnOverSum", True))
			clbRuleConditions.Items.Add(GetResource("strGoodQtty"), .HasTerm("GoodQttySum", True))
			clbRuleConditions.Items.Add(GetResource("strPartnerDuty"), .HasTerm("PaymentsSum", True))
			clbRuleConditions.Items.Add(GetResource("strWeekDays"), .HasTerm("WeekDays", True))
			clbRuleConditions.Items.Add(GetResource("strUnpaidDocumentsSum"), .HasTerm("UnpaidDocumentsSum", True))

			clbRuleConditions.Items.Add(GetResource("strContainsItem"), .HasTerm("ContainsGood", True))
			clbRuleConditions.Items.Add(GetResource("strContainsItemsGroup"), .HasTerm("ContainsGGroup", True))
			clbRuleConditions.Items.Add(GetResource("strSalePriceLong"), .HasTerm("Price", True))
			clbRuleConditions.Items.Add(GetResource("strDeliveryPriceLong"), .HasTerm("PurchasePriceIn", True))
			clbRuleConditions.Items.Add(GetResource("strAdditionalGoodValue"), .HasTerm("AdditionalGoodValue", True))
			' Next is enabled only if a stored rule already has a condition. A new rule starts
			' with Next disabled until something is checked.
			If clbRuleConditions.CheckedItems.Count > 0 Then btnNext.Enabled = True
		End With

		' The five operations, in the order that SetOperTypeRestrictionTerm turns back into
		' TOperType values by index 0 to 4.
		With clbOperations.Items
			.Clear()
			.Add(GetResource("strSaleOp"), m_priceRule.ActiveinOperation(TOperType.Sale))
			.Add(GetResource("strConsigGivingTooltip"), m_priceRule.ActiveinOperation(TOperType.ConsignationGiving))
			.Add(GetResource("strDeliveryOp"), m_priceRule.ActiveinOperation(TOperType.Delivery))
			.Add(GetResource("strOrderOp"), m_priceRule.ActiveinOperation(TOperType.Order))
			.Add(GetResource("strOffer"), m_priceRule.ActiveinOperation(TOperType.Offer))
		End With

		' The action string is matched in lower case against the prefixes that
		' clbActions_ItemCheck writes, such as "Stop " or "Price=". The space or equals sign is
		' part of each test, so "email " cannot match a bare word.
		With m_priceRule.ActionString.ToLowerInvariant
			clbActions.Items.Clear()
			clbActions.Items.Add(GetResource("strStopOperation"), .Contains("stop "))
			clbActions.Items.Add(GetResource("strStopPriceRules"), .Contains("exit "))
			clbActions.Items.Add(GetResource("strMessage"), .Contains("message "))
			clbActions.Items.Add(GetResource("strSendEmail"), .Contains("email "))
			' Promotion can be stored under either prefix, depending on whether the rule had local
			' terms when it was set, so both count as the same checked action.
			clbActions.Items.Add(GetResource("strPromotion"), .Contains("addgood ") Or .Contains("addglobalgood "))
			clbActions.Items.Add(GetResource("strChangePrice"), .Contains("price="))
			clbActions.Items.Add(GetResource("strChangeDiscount"), .Contains("discount="))
			clbActions.Items.Add(GetResource("strChangePurchasePrice"), .Contains("purchasepricein="))
		End With


		' Exceptions are the False-logic terms. Their eight items use the same indices 0 to 7 as
		' the condition list, so MakeRuleTerms serves both lists.
		With m_priceRule.Terms
			clbExceptions.Items.Clear()
			clbExceptions.Items.Add(GetResource("strSortPartner"), .HasTerm("Partner", False))
			clbExceptions.Items.Add(GetResource("strPartnerGroup"), .HasTerm("PartnerGroup", False))
			clbExceptions.Items.Add(GetResource("strObject"), .HasTerm("Object", False))
			clbExceptions.Items.Add(GetResource("strObjectGroup"), .HasTerm("ObjectGroup", False))
			clbExceptions.Items.Add(GetResource("strUser"), .HasTerm("User", False))
			clbExceptions.Items.Add(GetResource("strUserGroup"), .HasTerm("UserGroup", False))
			clbExceptions.Items.Add(GetResource("strHeaderGoodName"), .HasTerm("Good", False))
			clbExceptions.Items.Add(GetResource("strGoodGroup"), .HasTerm("GoodGroup", False))
		End With

		'Първа стъпка от помощника за нови правила
		currentWizardStep = 0
		' Clearing the flag from here on lets every check change reach m_priceRule.
		initialization = False
	End Sub

	''' <summary>
	''' Loads each of the four nomenclatures only if its field is still Nothing, so calling it again
	''' costs nothing. The Load handler calls it after Init, before any picker can be opened.
	''' </summary>
	Private Sub LoadNomenclatures()
		If m_goods Is Nothing Then
			m_goods = New Goods(dbApplication, dbReplication, config)
			m_goods.Load()
		End If
		If m_partners Is Nothing Then
			m_partners = New Partners(dbApplication, dbReplication, config)
			m_partners.Load()
		End If
		If m_objects Is Nothing Then
			m_objects = New Objects(dbApplication, dbReplication, config)
			m_objects.Load()
		End If
		If m_users Is Nothing Then
			m_users = New Users(dbApplication, dbReplication, config)
			m_users.Load()
		End If
	End Sub

	''' <summary>
	''' Конфигурира съответните елементи в зависимост от текущата стъпка
	''' </summary>
	Private Sub SetWizardState()
		' Shows the panel for the current step and sets the buttons. Step 0 holds conditions, step
		' 1 holds actions, step 2 is always passable, and only the last step enables Finish.
		Select Case currentWizardStep
			Case 0
				btnBack.Enabled = False
				pnStep1.Visible = True
				pnStep2.Visible = False
				pnStep3.Visible = False
				pnStep4.Visible = False
				'бутон "Напред" се разрешава ако има поне едно избрано условие
				If clbRuleConditions.CheckedItems.Count > 0 Then
					btnNext.Enabled = True
				Else
					btnNext.Enabled = False
				End If
			Case 1
				btnBack.Enabled = True
				pnStep1.Visible = False
				pnStep2.Visible = True
				pnStep3.Visible = False
				pnStep4.Visible = False
				If clbActions.CheckedItems.Count > 0 Then
					btnNext.Enabled = True
				Else
					btnNext.Enabled = False
				End If
			Case 2
				' Next stays enabled here with no test, so the step can be passed with no item
				' checked.
				btnNext.Enabled = True
				btnFinish.Enabled = False
				pnStep1.Visible = False
				pnStep2.Visible = False
				pnStep3.Visible = True
				pnStep4.Visible = False
			' Next is disabled on the last step, which also bounds currentWizardStep at 3.
			Case 3
				btnNext.Enabled = False
				btnFinish.Enabled = True
				pnStep1.Visible = False
				pnStep2.Visible = False
				pnStep3.Visible = False
				pnStep4.Visible = True
		End Select
		' Moves the selection to the first item of the new step's list, if there is one.
		InitializeStepWindow()
	End Sub

	''' <summary>
	'''  Създава терма за работа (ограничения правилото да важи само за определени операции)
	''' </summary>
	''' <remarks>Изпълнява се при обработка на бутона "Finish" </remarks>
	Private Sub SetOperTypeRestrictionTerm()
		' Runs only from Finish. If no operation is checked, the existing operation term,
		' including the default "operation = 2", is left as it was.
		If Not initialization Then
			Dim operType As String = String.Empty
			If clbOperations.CheckedIndices.Count > 0 Then
				operType = "operation = "
				' CheckedIndices holds list positions. Each one maps to a TOperType value followed
				' by a comma. For example, checking items 0 and 2 gives "operation = " plus the
				' Sale value, a comma, the Delivery value and a comma.
				For Each itm As Integer In clbOperations.CheckedIndices
					Select Case itm
						Case 0
							operType &= TOperType.Sale & ","
						Case 1
							operType &= TOperType.ConsignationGiving & ","
						Case 2
							operType &= TOperType.Delivery & ","
						Case 3
							operType &= TOperType.Order & ","
						Case 4
							operType &= TOperType.Offer & ","
					End Select
				Next

				Dim newTerm As New TPriceRuleTerm()
				newTerm.Logic = True
				' Substring drops the one trailing comma, leaving a comma-separated list of values
				' after "operation = ".
				newTerm.Term = operType.Substring(0, operType.Length - 1)
				' Any previous positive operation term is removed first, so the rule keeps a
				' single operation restriction that matches the current checks.
				If m_priceRule.Terms.HasTerm("operation") Then
					m_priceRule.Terms.DeleteTerm("operation", True)
				End If
				m_priceRule.Terms.TermsCollection.Add(newTerm)
			End If
		End If
	End Sub

	''' <summary>
	''' Създава терма за работа въз основа на избраните условие / изключение от съотвения списък с изборни елементи.
	''' </summary>
	''' <param name="e">Параметър на командата. Съдържа коя точно стойност в списъка е избрана да промени състоянието си (бита CheckState).</param>
	''' <param name="logic">true -  термът е "основно условие" за работа на правилото
	'''			            false - термът е "изключение" (не се прилага правилото врху съотв. елемент)</param>
	''' <remarks>Изпълнява се при Check события фникцията за списъка с условия и списъка с изключения.
	''' </remarks>
	Private Sub MakeRuleTerms(ByVal e As ItemCheckEventArgs, ByVal logic As Boolean)
		' Handles one check change for either list. Checking opens a picker or value dialog and
		' appends terms with the given logic. Cancelling sets e.NewValue to Unchecked, so the item
		' stays unchecked. Unchecking deletes every term of that name with the same logic, so
		' removing an exception leaves a condition on the same field in place.
		If Not initialization Then
			Dim ruleTerm As New TPriceRuleTerm
			' The index is the position that Init gave the item. Reordering either list without
			' changing these cases would attach terms to the wrong field.
			Select Case e.Index
				Case 0 'Партньор
					If e.NewValue = CheckState.Checked Then
						' The picker works on the shared m_partners object, and the chosen partner
						' is read from m_partners.Partner after OK. This needs LoadNomenclatures
						' to have run first.
						Dim partnerForm As New PartnersForm(m_partners, False, True)
						If partnerForm.ShowDialog = DialogResult.OK Then
							'добавяме нов терм [Partner = id]
							ruleTerm.Logic = logic
							ruleTerm.Term = "Partner = " & m_partners.Partner.ID
							m_priceRule.Terms.TermsCollection.Add(ruleTerm)
						Else
							'нулираме избраното условие
							e.NewValue = CheckState.Unchecked
						End If
						partnerForm.Dispose()
					Else
						'изтриваме термове за [Partner = id]
						m_priceRule.Terms.DeleteTerm("Partner", logic)
					End If


				Case 1 'Група партньори
					If e.NewValue = CheckState.Checked Then
						' The group pickers are created here from the two databases and return
						' their choice through SelectedGroup.Code, not an ID.
						Dim partnerGroupForm As New GroupsForm(dbApplication, dbReplication, enNomencGroups.Partners, Nothing, False)
						If partnerGroupForm.ShowDialog = DialogResult.OK Then
							'добавяме нов терм [GroupP = code]
							ruleTerm.Logic = logic
							ruleTerm.Term = "PartnerGroup = " & partnerGroupForm.SelectedGroup.Code
							m_priceRule.Terms.TermsCollection.Add(ruleTerm)
						Else
							'нулираме избраното условие
							e.NewValue = CheckState.Unchecked
						End If
						partnerGroupForm.Dispose()
					Else
						'изтриваме термове за [PartnerGroup = id]
						m_priceRule.Terms.DeleteTerm("PartnerGroup", logic)
					End If


				Case 2 'Обект
					If e.NewValue = CheckState.Checked Then
						Dim objectsForm As New ObjectsForm(m_objects, False, True)
						If objectsForm.ShowDialog = DialogResult.OK Then
							'добавяме нов терм [Object = id]
							ruleTerm.Logic = logic
							ruleTerm.Term = "Object = " & m_objects.Object.ID
							m_priceRule.Terms.TermsCollection.Add(ruleTerm)
						Else
							'нулираме избраното условие
							e.NewValue = CheckState.Unchecked
						End If
						objectsForm.Dispose()
					Else
						'изтриваме термове за [Object = id]
						m_priceRule.Terms.DeleteTerm("Object", logic)
					End If


				Case 3 ' Група обекти
					If e.NewValue = CheckState.Checked Then
						Dim objectGroupForm As New GroupsForm(dbApplication, dbReplication, enNomencGroups.Objects, Nothing, False)
						If objectGroupForm.ShowDialog = DialogResult.OK Then
							'добавяме нов терм [ObjectGroup = code]
							ruleTerm.Logic = logic
							ruleTerm.Term = "ObjectGroup = " & objectGroupForm.SelectedGroup.Code
							m_priceRule.Terms.TermsCollection.Add(ruleTerm)
						Else
							'нулираме избраното условие
							e.NewValue = CheckState.Unchecked
						End If
						objectGroupForm.Dispose()
					Else
						'изтриваме термове за [ObjectGroup = id]
						m_priceRule.Terms.DeleteTerm("ObjectGroup", logic)
					End If


				Case 4 'ПОтребител
					If e.NewValue = CheckState.Checked Then
						Dim userForm As New UsersForm(m_users, False, True)
						If userForm.ShowDialog = DialogResult.OK Then
							'добавяме нов терм [User = id]
							ruleTerm.Logic = logic
							ruleTerm.Term = "User = " & m_users.User.ID
							m_priceRule.Terms.TermsCollection.Add(ruleTerm)
						Else
							'нулираме избраното условие
							e.NewValue = CheckState.Unchecked
						End If
						userForm.Dispose()
					Else
						'изтриваме термове за [User = id]
						m_priceRule.Terms.DeleteTerm("User", logic)
					End If


				Case 5 ' Група потребители
					If e.NewValue = CheckState.Checked Then
						Dim userGroupForm As New GroupsForm(dbApplication, dbReplication, enNomencGroups.Users, Nothing, False)
						If userGroupForm.ShowDialog = DialogResult.OK Then
							'добавяме нов терм [UserGroup = code]
							ruleTerm.Logic = logic
							ruleTerm.Term = "UserGroup = " & userGroupForm.SelectedGroup.Code
							m_priceRule.Terms.TermsCollection.Add(ruleTerm)
						Else
							'нулираме избраното условие
							e.NewValue = CheckState.Unchecked
						End If
						userGroupForm.Dispose()
					Else
						'изтриваме термове за [UserGroup = code]
						m_priceRule.Terms.DeleteTerm("UserGroup", logic)
					End If


				Case 6 ' Стока
					If e.NewValue = CheckState.Checked Then
						Dim goodsForm As New GoodsForm(m_goods, False, True)
						If goodsForm.ShowDialog = DialogResult.OK Then
							'добавяме нов терм [Good = id]
							ruleTerm.Logic = logic
							ruleTerm.Term = "Good = " & m_goods.Good.ID
							m_priceRule.Terms.TermsCollection.Add(ruleTerm)
						Else
							'нулираме избраното условие
							e.NewValue = CheckState.Unchecked
						End If
						goodsForm.Dispose()
					Else
						'изтриваме термове за [Good = id]
						m_priceRule.Terms.DeleteTerm("Good", logic)
					End If


				Case 7 'Група стоки
					If e.NewValue = CheckState.Checked Then
						Dim goodGroupForm As New GroupsForm(dbApplication, dbReplication, enNomencGroups.Goods, Nothing, False)
						If goodGroupForm.ShowDialog = DialogResult.OK Then
							'добавяме нов терм [GoodGroup = code]
							ruleTerm.Logic = logic
							ruleTerm.Term = "GoodGroup = " & goodGroupForm.SelectedGroup.Code
							m_priceRule.Terms.TermsCollection.Add(ruleTerm)
						Else
							'нулираме избраното условие
							e.NewValue = CheckState.Unchecked
						End If
						goodGroupForm.Dispose()
					Else
						'изтриваме термове за [GoodGroup = code]
						m_priceRule.Terms.DeleteTerm("GoodGroup", logic)
					End If


				Case 8 'час
					If e.NewValue = CheckState.Checked Then
						Dim valueForm As New PriceRulesValueForm(ValueType.Hour)
						If valueForm.ShowDialog = DialogResult.OK Then
							'добавяме нов терм [Time >= value]
							If valueForm.ValueFrom.Trim <> String.Empty Then
								ruleTerm.Logic = logic
								ruleTerm.Term = "Time >= " & valueForm.ValueFrom
								m_priceRule.Terms.TermsCollection.Add(ruleTerm)
							End If
							'добавяме нов терм [Time <= value]
							If valueForm.ValueTo.Trim <> String.Empty Then
								ruleTerm.Logic = logic
								ruleTerm.Term = "Time <= " & valueForm.ValueTo
								m_priceRule.Terms.TermsCollection.Add(ruleTerm)
							End If
						Else
							e.NewValue = CheckState.Unchecked
						End If
						valueForm.Dispose()
					Else
						'изтриваме термове за [Time]
						m_priceRule.Terms.DeleteTerm("Time", logic)
					End If


				Case 9 'дата
					If e.NewValue = CheckState.Checked Then
						Dim valueForm As New PriceRulesValueForm(ValueType.Date)
						If valueForm.ShowDialog = DialogResult.OK Then
							'добавяме нов терм [Date >= [value]]
							If valueForm.ValueFrom.Trim <> String.Empty Then
								ruleTerm.Logic = logic
								ruleTerm.Term = "Date >= " & valueForm.ValueFrom
								m_priceRule.Terms.TermsCollection.Add(ruleTerm)
							End If
							'добавяме нов терм [Date <= [value]]
							If valueForm.ValueTo.Trim <> String.Empty Then
								ruleTerm.Logic = logic
								ruleTerm.Term = "Date <= " & valueForm.ValueTo
								m_priceRule.Terms.TermsCollection.Add(ruleTerm)
							End If
							valueForm.Dispose()
						Else
							e.NewValue = CheckState.Unchecked
						End If
					Else
						'изтриваме термове за [Date]
						m_priceRule.Terms.DeleteTerm("Date", logic)
					End If


				Case 10 'сума в операцията
					If e.NewValue = CheckState.Checked Then
						Dim valueForm As New PriceRulesValueForm(ValueType.OperationSum)
						If valueForm.ShowDialog = DialogResult.OK Then
							'добавяме нов терм [DocumentSum >= [value]]
							If valueForm.ValueFrom.Trim <> String.Empty Then
								ruleTerm.Logic = logic
								ruleTerm.Term = "DocumentSum >= " & valueForm.ValueFrom
								m_priceRule.Terms.TermsCollection.Add(ruleTerm)
							End If
							'добавяме нов терм [DocumentSum <= [value]]
							If valueForm.ValueTo.Trim <> String.Empty Then
								ruleTerm.Logic = logic
								ruleTerm.Term = "DocumentSum <= " & valueForm.ValueTo
								m_priceRule.Terms.TermsCollection.Add(ruleTerm)
							End If
						Else
							e.NewValue = CheckState.Unchecked
						End If
						valueForm.Dispose()
					Else
						'изтриваме термове за [DocumentSum]
						m_priceRule.Terms.DeleteTerm("DocumentSum", logic)
					End If


				Case 11 'оборот
					If e.NewValue = CheckState.Checked Then
						Dim valueForm As New PriceRulesValueForm(ValueType.Turnover)
						If valueForm.ShowDialog = DialogResult.OK Then
							'добавяме нов терм TurnoverSum >= [value]
							If valueForm.ValueFrom.Trim <> String.Empty Then
								ruleTerm.Logic = logic
								ruleTerm.Term = "TurnoverSum >= " & valueForm.ValueFrom
								m_priceRule.Terms.TermsCollection.Add(ruleTerm)
							End If
							'добавяме нов терм TurnoverSum <= [value]
							If valueForm.ValueTo.Trim <> String.Empty Then
								ruleTerm.Logic = logic
								ruleTerm.Term = "TurnoverSum <= " & valueForm.ValueTo
								m_priceRule.Terms.TermsCollection.Add(ruleTerm)
							End If
						Else
							e.NewValue = CheckState.Unchecked
						End If
						valueForm.Dispose()
					Else
						'изтриваме термове за [TurnoverSum]
						m_priceRule.Terms.DeleteTerm("TurnoverSum", logic)
					End If


				Case 12 'количество стока
					If e.NewValue = CheckState.Checked Then
						Dim valueForm As New PriceRulesValueForm(ValueType.Quantity)
						If valueForm.ShowDialog = DialogResult.OK Then
							'добавяме нов терм [GoodQttySum >= [value]]
							If valueForm.ValueFrom.Trim <> String.Empty Then
								ruleTerm.Logic = logic
								ruleTerm.Term = "GoodQttySum >= " & valueForm.ValueFrom
								m_priceRule.Terms.TermsCollection.Add(ruleTerm)
							End If
							'добавяме нов терм [GoodQttySum <= [value]]
							If valueForm.ValueTo.Trim <> String.Empty Then
								ruleTerm.Logic = logic
								ruleTerm.Term = "GoodQttySum <= " & valueForm.ValueTo
								m_priceRule.Terms.TermsCollection.Add(ruleTerm)
							End If
						Else
							e.NewValue = CheckState.Unchecked
						End If
						valueForm.Dispose()
					Else
						'изтриваме термове за [GoodQttySum]
						m_priceRule.Terms.DeleteTerm("GoodQttySum", logic)
					End If


				Case 13 'задължения по документа
					If e.NewValue = CheckState.Checked Then
						Dim valueForm As New PriceRulesValueForm(ValueType.Duty)
						If valueForm.ShowDialog = DialogResult.OK Then
							'добавяме нов терм [PaymentsSum >= [value]]
							If valueForm.ValueFrom.Trim <> String.Empty Then
								ruleTerm.Logic = logic
								ruleTerm.Term = "PaymentsSum >= " & valueForm.ValueFrom
								m_priceRule.Terms.TermsCollection.Add(ruleTerm)
							End If
							'добавяме нов терм [PaymentsSum <= [value]]
							If valueForm.ValueTo.Trim <> String.Empty Then
								ruleTerm.Logic = logic
								ruleTerm.Term = "PaymentsSum <= " & valueForm.ValueTo
								m_priceRule.Terms.TermsCollection.Add(ruleTerm)
							End If
						Else
							e.NewValue = CheckState.Unchecked
						End If
						valueForm.Dispose()
					Else
						'изтриваме термове за [PaymentsSum]
						m_priceRule.Terms.DeleteTerm("PaymentsSum", logic)
					End If


				Case 14 'дни от седмицата
					If e.NewValue = CheckState.Checked Then
						Dim valueForm As New PriceRulesValueForm(ValueType.WeekDay)
						If valueForm.ShowDialog = DialogResult.OK Then
							'добавяме нов терм [Weekdays = [value]]
							If valueForm.ValueFrom.Trim <> String.Empty Then
								ruleTerm.Logic = logic
								' Only ValueFrom is used for weekdays. The dialog's ValueTo is
								' ignored here.
								ruleTerm.Term = "Weekdays = " & valueForm.ValueFrom
								m_priceRule.Terms.TermsCollection.Add(ruleTerm)
							End If
						Else
							e.NewValue = CheckState.Unchecked
						End If
						valueForm.Dispose()
					Else
						'изтриваме термове за [Weekdays]
						m_priceRule.Terms.DeleteTerm("WeekDays", logic)
					End If


				Case 15 'Сума на неплатените документи
					If e.NewValue = CheckState.Checked Then
						Dim valueForm As New PriceRulesValueForm(ValueType.UnpaidDocumentsSum)
						If valueForm.ShowDialog = DialogResult.OK Then
							'добавяме нов терм [UnpaidDocumentsSum >= [value]]
							If valueForm.ValueFrom.Trim <> String.Empty Then
								ruleTerm.Logic = logic
								ruleTerm.Term = "UnpaidDocumentsSum >= " & valueForm.ValueFrom
								m_priceRule.Terms.TermsCollection.Add(ruleTerm)
							End If
							'добавяме нов терм [UnpaidDocumentsSum <= [value]]
							If valueForm.ValueTo.Trim <> String.Empty Then
								ruleTerm.Logic = logic
								ruleTerm.Term = "UnpaidDocumentsSum <= " & valueForm.ValueTo
								m_priceRule.Terms.TermsCollection.Add(ruleTerm)
							End If
						Else
							e.NewValue = CheckState.Unchecked
						End If
						valueForm.Dispose()
					Else
						'изтриваме термове за [UnpaidDocumentsSum]
						m_priceRule.Terms.DeleteTerm("UnpaidDocumentsSum", logic)
					End If


				Case 16 'Съдържа стока
					If e.NewValue = CheckState.Checked Then
						Dim goodsForm As New GoodsForm(m_goods, False, True)
						If goodsForm.ShowDialog = DialogResult.OK Then
							'добавяме нов терм [ContainsGood = id]
							ruleTerm.Logic = logic
							ruleTerm.Term = "ContainsGood = " & m_goods.Good.ID
							m_priceRule.Terms.TermsCollection.Add(ruleTerm)
						Else
							'нулираме избраното условие
							e.NewValue = CheckState.Unchecked
						End If
						goodsForm.Dispose()
					Else
						'изтриваме термове за [ContainsGood = id]
						m_priceRule.Terms.DeleteTerm("ContainsGood", logic)
					End If


				Case 17 'Съдържа група стоки
					If e.NewValue = CheckState.Checked Then
						Dim goodGroupForm As New GroupsForm(dbApplication, dbReplication, enNomencGroups.Goods, Nothing, False)
						If goodGroupForm.ShowDialog = DialogResult.OK Then
							'добавяме нов терм [ContainsGGroup = code]
							ruleTerm.Logic = logic
							ruleTerm.Term = "ContainsGGroup = " & goodGroupForm.SelectedGroup.Code
							m_priceRule.Terms.TermsCollection.Add(ruleTerm)
						Else
							'нулираме избраното условие
							e.NewValue = CheckState.Unchecked
						End If
						goodGroupForm.Dispose()
					Else
						'изтриваме термове за [ContainsGGroup = code]
						m_priceRule.Terms.DeleteTerm("ContainsGGroup", logic)
					End If


				Case 18 ' продажна цена
					If e.NewValue = CheckState.Checked Then
						Dim valueForm As New PriceRulesValueForm(ValueType.PriceOut)
						If valueForm.ShowDialog = DialogResult.OK Then
							'добавяме нов терм [Price >= [value]]
							If valueForm.ValueFrom.Trim <> String.Empty Then
								ruleTerm.Logic = logic
								ruleTerm.Term = "Price >= " & valueForm.ValueFrom
								m_priceRule.Terms.TermsCollection.Add(ruleTerm)
							End If
							'добавяме нов терм [Price <= [value]]
							If valueForm.ValueTo.Trim <> String.Empty Then
								ruleTerm.Logic = logic
								ruleTerm.Term = "Price <= " & valueForm.ValueTo
								m_priceRule.Terms.TermsCollection.Add(ruleTerm)
							End If
						Else
							e.NewValue = CheckState.Unchecked
						End If
						valueForm.Dispose()
					Else
						'изтриваме термове за [Price]
						m_priceRule.Terms.DeleteTerm("Price", logic)
					End If


				Case 19 'доставна цена
					If e.NewValue = CheckState.Checked Then
						Dim valueForm As New PriceRulesValueForm(ValueType.PurchasePriceIn)
						If valueForm.ShowDialog = DialogResult.OK Then
							'добавяме нов терм [PurchasePriceIn >= [value]]
							If valueForm.ValueFrom.Trim <> String.Empty Then
								ruleTerm.Logic = logic
								ruleTerm.Term = "PurchasePriceIn >= " & valueForm.ValueFrom
								m_priceRule.Terms.TermsCollection.Add(ruleTerm)
							End If
							'добавяме нов терм [PurchasePriceIn <= [value]]
							If valueForm.ValueTo.Trim <> String.Empty Then
								ruleTerm.Logic = logic
								ruleTerm.Term = "PurchasePriceIn <= " & valueForm.ValueTo
								m_priceRule.Terms.TermsCollection.Add(ruleTerm)
							End If
						Else
							e.NewValue = CheckState.Unchecked
						End If
						valueForm.Dispose()
					Else
						'изтриваме термове за [PurchasePriceIn]
						m_priceRule.Terms.DeleteTerm("PurchasePriceIn", logic)
					End If

				' Uses ValueFrom alone as an equality value. A blank or whitespace entry adds no
				' term but still leaves the item checked.
				Case 20
					If e.NewValue = CheckState.Checked Then
						Dim valueForm As New PriceRulesValueForm(ValueType.AdditionalGoodValue)
						If valueForm.ShowDialog = DialogResult.OK Then
							If Not String.IsNullOrWhiteSpace(valueForm.ValueFrom) Then
								ruleTerm.Logic = logic
								ruleTerm.Term = "AdditionalGoodValue = " & valueForm.ValueFrom
								m_priceRule.Terms.TermsCollection.Add(ruleTerm)
							End If
						Else
							e.NewValue = CheckState.Unchecked
						End If
						valueForm.Dispose()
					Else
						m_priceRule.Terms.DeleteTerm("AdditionalGoodValue", logic)
					End If
			End Select 'case e.Index
		End If
	End Sub

	''' <summary>
	''' The ByRef argument receives the SQL-qualified name only on success. On a duplicate it warns
	''' the user, trims the text box and gives it focus so the name can be corrected.
	''' </summary>
	Private Function ValidateRuleName(ByRef ruleName As String) As Boolean
		Dim result As Boolean = False
		If Not DuplicateName(ruleName) Then
			ruleName = QualifySQL(ruleName)
			result = True
		Else
			Telbebex.Controls.MIMessageBox.Show(GetResource("strPriceRuleDublicateName"), GetResource("strWarning"),
							MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
			result = False
			' Only the text box is trimmed. The ruleName variable, already trimmed by the caller,
			' stays as it was.
			tbPriceRuleName.Text = tbPriceRuleName.Text.Trim
			tbPriceRuleName.Focus()
		End If
		Return result
	End Function

	''' <summary>
	''' Compares the name in lower case after trimming, so "Promo" and " promo " are the same name.
	''' </summary>
	Private Function DuplicateName(ruleName As String) As Boolean
		ruleName = ruleName.ToLowerInvariant.Trim
		' In Edit state the rule's own current caption never counts as a duplicate, so saving
		' without renaming passes even if m_colRuleNames contains that name.
		If m_ruleState = ТRuleState.Edit Then
			If ruleName = m_priceRule.Caption.ToLowerInvariant.Trim Then
				Return False
			End If
		End If
		' Any match against the supplied names is a duplicate. An empty collection gives no
		' duplicates.
		For Each s As String In m_colRuleNames
			If s.ToLowerInvariant.Trim = ruleName Then
				Return True
			End If
		Next
		Return False
	End Function


#End Region

#Region " Private Event Handlers "

	''' <summary>
	''' Init must come before LoadNomenclatures and InitializeStepWindow, so the lists exist before
	''' a selection is set. Any failure is reported through ShowError, tagged with this handler's
	''' path, and the form stays open.
	''' </summary>
	Private Sub PriceRulesEditForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
		Try
			SetHelpKeyword(Me, Me.Text)
			Init()
			LoadNomenclatures()
			InitializeStepWindow()
		Catch ex As Exception
			ShowError(ex, "operations.PriceRulesEditForm.PriceRulesEditForm_Load", "")
		End Try
	End Sub

	''' <summary>
	''' Positive conditions: terms get Logic True.
	''' </summary>
	Private Sub clbRuleConditions_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles clbRuleConditions.ItemCheck
		MakeRuleTerms(e, True)
		' ItemCheck fires before the check state is stored, so CheckedItems still shows the old
		' state. Testing NewValue as well enables Next on the first check.
		btnNext.Enabled = (clbRuleConditions.CheckedItems.Count > 0) Or e.NewValue = CheckState.Checked
		' The preview is rebuilt from the whole rule after each change, in the culture from the
		' configuration.
		rtbRulePreview.Text = m_priceRule.GetRuleDescription(dbApplication, config.CultureAbbreviation(False))
	End Sub

	''' <summary>
	''' Runs after the check state has settled, so here the checked count alone decides Next.
	''' </summary>
	Private Sub clbRuleConditions_SelectedValueChanged(sender As Object, e As EventArgs) Handles clbRuleConditions.SelectedValueChanged
		btnNext.Enabled = (clbRuleConditions.CheckedItems.Count > 0)
	End Sub

	''' <summary>
	''' Only one action can be set. ActionString holds a single prefix and value, and Init
	''' recognises exactly one prefix per item.
	''' </summary>
	Private Sub clbActions_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles clbActions.ItemCheck
		If Not initialization Then
			'Само едно действие да е избрано
			If e.NewValue = CheckState.Checked Then
				' SetItemCheckState raises this handler again for each item it clears. Those
				' nested calls only empty ActionString, and the outer call then writes the new
				' action.
				For i As Integer = 0 To clbActions.Items.Count - 1
					If i <> e.Index Then clbActions.SetItemCheckState(i, CheckState.Unchecked)
				Next
			End If
			' Clearing first means an uncheck, or a cancelled dialog, leaves the rule with no
			' action and disables Next below.
			m_priceRule.ActionString = String.Empty
			Select Case e.Index
				Case 0 'спиране на действие
					If e.NewValue = CheckState.Checked Then 'добавено
						Dim valueForm As New PriceRulesValueForm(ValueType.Message)
						If valueForm.ShowDialog = DialogResult.OK Then
							' The stop action stores the entered message after the "Stop " prefix.
							' The Exit and Message actions below follow the same form.
							m_priceRule.ActionString = "Stop " & valueForm.ValueFrom
						Else
							'прекъснато добавянето
							e.NewValue = CheckState.Unchecked
						End If
					End If
				Case 1
					If e.NewValue = CheckState.Checked Then 'добавено
						Dim valueForm As New PriceRulesValueForm(ValueType.Message)
						If valueForm.ShowDialog = DialogResult.OK Then
							m_priceRule.ActionString = "Exit " & valueForm.ValueFrom
						Else
							'прекъснато добавянето
							e.NewValue = CheckState.Unchecked
						End If
					End If
				Case 2
					If e.NewValue = CheckState.Checked Then 'добавено
						Dim valueForm As New PriceRulesValueForm(ValueType.Message)
						If valueForm.ShowDialog = DialogResult.OK Then
							m_priceRule.ActionString = "Message " & valueForm.ValueFrom
						Else
							'прекъснато добавянето
							e.NewValue = CheckState.Unchecked
						End If
					End If
				Case 3
					If e.NewValue = CheckState.Checked Then
						Dim valueForm As New PriceRulesValueForm(ValueType.Email)
						If valueForm.ShowDialog = DialogResult.OK Then
							' Email stores both dialog values joined by "|", for example "Email"
							' followed by a space, then ValueFrom, "|" and ValueTo.
							m_priceRule.ActionString = "Email " & valueForm.ValueFrom & "|" & valueForm.ValueTo
						Else
							'прекъснато добавянето
							e.NewValue = CheckState.Unchecked
						End If
					End If
				Case 4
					If e.NewValue = CheckState.Checked Then 'добавено
						Dim valueForm As New PriceRulesValueForm(ValueType.Promotion, m_goods, config.StringFormatQuantity, config.StringFormatPrice)
						If valueForm.ShowDialog = DialogResult.OK Then
							' The prefix depends on the terms present when this action is chosen.
							' Conditions changed later do not rewrite it.
							If m_priceRule.Terms.HasLocalTerms Then
								m_priceRule.ActionString = "AddGood " & valueForm.GoodsInPromotion
							Else
								m_priceRule.ActionString = "AddGlobalGood " & valueForm.GoodsInPromotion
							End If
						Else
							'прекъснато добавянето
							e.NewValue = CheckState.Unchecked
						End If
					End If
				Case 5
					If e.NewValue = CheckState.Checked Then  'добавено
						Dim valueForm As New PriceRulesValueForm(ValueType.Price)
						If valueForm.ShowDialog = DialogResult.OK Then
							m_priceRule.ActionString = "Price=" & valueForm.ValueFrom
						Else
							'прекъснато добавянето
							e.NewValue = CheckState.Unchecked
						End If
					End If
				Case 6
					If e.NewValue = CheckState.Checked Then
						Dim valueForm As New PriceRulesValueForm(ValueType.Discount)
						If valueForm.ShowDialog = DialogResult.OK Then
							m_priceRule.ActionString = "Discount=" & valueForm.ValueFrom
						Else
							'прекъснато добавянето
							e.NewValue = CheckState.Unchecked
						End If
					End If
				Case 7
					If e.NewValue = CheckState.Checked Then 'добавено
						Dim valueForm As New PriceRulesValueForm(ValueType.Price)
						If valueForm.ShowDialog = DialogResult.OK Then
							m_priceRule.ActionString = "PurchasePriceIn=" & valueForm.ValueFrom
						Else
							'прекъснато добавянето
							e.NewValue = CheckState.Unchecked
						End If
					End If
			End Select
			' Next depends on whether an action was actually stored, not on the check count, so a
			' cancelled dialog keeps Next off.
			btnNext.Enabled = m_priceRule.ActionString <> String.Empty
			rtbRulePreview.Text = m_priceRule.GetRuleDescription(dbApplication, config.CultureAbbreviation(False))
		End If
	End Sub

	''' <summary>
	''' Re-checks Next from the settled check count after a click or a selection change.
	''' </summary>
	Private Sub clbActions_SelectedValueChanged(sender As Object, e As EventArgs) Handles clbActions.SelectedValueChanged
		btnNext.Enabled = clbActions.CheckedItems.Count > 0
	End Sub

	''' <summary>
	''' Exceptions: the same term builder with Logic False.
	''' </summary>
	Private Sub clbExceptions_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles clbExceptions.ItemCheck
		MakeRuleTerms(e, False)
		rtbRulePreview.Text = m_priceRule.GetRuleDescription(dbApplication, config.CultureAbbreviation(False))
	End Sub

	''' <summary>
	''' Selects the first item of the current step's list so keyboard use starts there. The final
	''' step has no list to select.
	''' </summary>
	Private Sub InitializeStepWindow()
		Select Case currentWizardStep
			Case 0
				clbRuleConditions.SelectedIndex = 0
			Case 1
				clbActions.SelectedIndex = 0
			Case 2
				clbExceptions.SelectedIndex = 0
			Case Else
		End Select
	End Sub

	''' <summary>
	''' No bounds check is done here. Back is disabled on step 0, which keeps the index from going
	''' below 0.
	''' </summary>
	Private Sub btnBack_Click(sender As Object, e As EventArgs) Handles btnBack.Click
		currentWizardStep -= 1
		SetWizardState()
	End Sub

	''' <summary>
	''' The upper bound of 3 depends on SetWizardState disabling Next on the last step.
	''' </summary>
	Private Sub btnForward_Click(sender As Object, e As EventArgs) Handles btnNext.Click
		currentWizardStep += 1
		SetWizardState()
	End Sub

	''' <summary>
	''' All checks must pass before the rule is changed. A duplicate or empty name returns early,
	''' leaving the rule and DialogResult untouched so the user can fix the name.
	''' </summary>
	Private Sub btnFinish_Click(sender As Object, e As EventArgs) Handles btnFinish.Click
		Dim ruleName As String = tbPriceRuleName.Text.Trim
		If ValidateRuleName(ruleName) Then
			' This runs after the duplicate test, so an empty name reaches this check unless the
			' list of existing names contains an empty name.
			If tbPriceRuleName.Text.Trim = String.Empty Then
				Telbebex.Controls.MIMessageBox.Show(GetResource("strPriceRuleNameError"), GetResource("strFatalError"),
							MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
				Return
			End If
			' The operation term is built here rather than on every check of the operations list,
			' so that list's checks change the rule only when Finish is pressed.
			SetOperTypeRestrictionTerm()
			' The caption comes from the trimmed text box, not from the ruleName variable that
			' ValidateRuleName rewrote.
			m_priceRule.Caption = tbPriceRuleName.Text.Trim
			m_priceRule.Enabled = cbIsActive.Checked
			' Setting DialogResult closes a form shown with ShowDialog. The caller then reads the
			' finished rule through the PriceRule property.
			Me.DialogResult = DialogResult.OK
		End If
	End Sub

#End Region
End Class

End Namespace
