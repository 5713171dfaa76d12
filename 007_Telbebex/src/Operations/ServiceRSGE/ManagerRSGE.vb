' Adds a checkable menu item named RSGE to a context menu, but only when the country is Georgia.
' Later, if that item exists and is checked, it opens a modal data-exchange form for the given
' database. AddContextMenuItem must run first, and the two methods share only that item name.
Imports Telbebex.Data
Imports Telbebex.Common.CommonModule
Imports Telbebex.Resources

Namespace Operations.ServiceRSGE
	Friend NotInheritable Class ManagerRSGE
		Public Shared Sub AddContextMenuItem(country As TCountry, ByRef mnuOptionsContext As System.Windows.Forms.ContextMenu)
			If country = TCountry.Georgia Then
				mnuOptionsContext.MenuItems.Add(New Telbebex.Controls.MIMenuItem(Dictionary.GetResource("DataExchangeRSGEForm.Text"), Sub(sender As Object, e As EventArgs) CType(sender, Telbebex.Controls.MIMenuItem).Checked = Not CType(sender, Telbebex.Controls.MIMenuItem).Checked) With {.Name = "RSGE"})
			End If
		End Sub

		Friend Shared Sub PostProcess(mnuOptionsContext As System.Windows.Forms.ContextMenu, databaseApplication As Database)
			If mnuOptionsContext.MenuItems.ContainsKey("RSGE") AndAlso mnuOptionsContext.MenuItems("RSGE").Checked Then
				Using ExchangeForm As DataExchangeRSGEForm = New DataExchangeRSGEForm(databaseApplication)
					ExchangeForm.ShowDialog()
				End Using
			End If
		End Sub
	End Class
End Namespace
