' Shows Yes/No question boxes whose title and text come from the resource dictionary, and turns
' the answer into a Boolean for the helpers that add partners and goods.
Namespace Operations.ServiceRSGE.Helpers

	''' <summary>Middle man that manages displaying questions to user, to close from view in order to make
	'''   it testable.</summary>
	Friend NotInheritable Class QuestionsHelper

		#Region "Methods"

		''' <summary>
		''' Only a Yes answer returns True; any other result returns False.
		''' </summary>
		Friend Shared Function AskForNewPartnerAdding() As Boolean
			Dim response = Telbebex.Controls.MIMessageBox.Show(Resources.Dictionary.GetResource("strAddNewPartnerDescription"),
													  Resources.Dictionary.GetResource("strAddNewPartnerQuestion"),
													  Telbebex.Controls.MIMessageBox.MIMessageBoxButtons.YesNo,
													  Telbebex.Controls.MIMessageBox.MIMessageBoxIcon.Question)
			If response = Telbebex.Controls.MIMessageBox.DialogResult.Yes Then
				Return True
			End If
			Return False
		End Function

		''' <summary>
		''' Works like AskForNewPartnerAdding but with the texts for adding goods; GoodsHelper asks
		''' it before adding missing goods.
		''' </summary>
		Friend Shared Function AskForNewGoodsAdding() As Boolean
			Dim response As Telbebex.Controls.MIMessageBox.DialogResult = Telbebex.Controls.MIMessageBox.Show(Resources.Dictionary.GetResource("strAddNewGoodsDescription"),
																							Resources.Dictionary.GetResource("strAddNewGoodsQuestion"),
																							Telbebex.Controls.MIMessageBox.MIMessageBoxButtons.YesNo,
																							Telbebex.Controls.MIMessageBox.MIMessageBoxIcon.Question)

			If response = Telbebex.Controls.MIMessageBox.DialogResult.Yes Then
				Return True
			End If
			Return False
		End Function

		#End Region

	End Class

End Namespace
