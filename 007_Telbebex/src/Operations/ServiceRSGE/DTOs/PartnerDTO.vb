Imports Telbebex.Operations.ServiceRSGE.Infrastructure

Namespace Operations.ServiceRSGE.DTOs

	''' <summary>
	''' Carries a partner's name and TIN. Both stay Nothing until set.
	''' </summary>
	Friend Class PartnerDTO

		Public Sub New()
		End Sub

#Region "Properties"
		' Represent partner name.
		Friend Property Name As String
		' Represent partner TIN.
		Friend Property TIN As String
#End Region

	End Class

End Namespace
