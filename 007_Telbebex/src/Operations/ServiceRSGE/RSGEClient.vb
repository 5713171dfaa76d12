' Holds one shared service client and one shared user, so every caller in the process uses the
' same credentials. InitializeClient stores and serializes them before checking them with the
' service. It then shows a success or error message and returns the check's result.
Imports Telbebex.Operations.ServiceRSGE.Helpers
Imports Telbebex.Resources

Namespace Operations.ServiceRSGE
	Friend NotInheritable Class RSGEClient
		Friend Shared Client As New ge.rs.services.WayBills
		Friend Shared User As New SerializableUser
		Friend Shared Function InitializeClient(userName As [String], password As [String]) As Boolean
			User.UserName = userName
			User.Password = password
			User.Serialize()
			If Client.chek_service_user(User.UserName, User.Password, User.un_id, User.s_user_id) Then
				StatusBarHelper.DisplaySuccessMessage(Dictionary.GetResource("strServiceUserUpdated") & userName)
				Return True
			Else
				StatusBarHelper.DisplayErrorMessage(Dictionary.GetResource("strErrorInRSGEUserUpdating"))
				Return False
			End If
		End Function
	End Class
End Namespace
