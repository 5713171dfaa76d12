' Collects SUB_WAYBILL children under SUB_WAYBILLS, starting either empty or from an array.
Namespace Operations.ServiceRSGE.Models
	<System.Xml.Serialization.XmlRoot(ElementName:="SUB_WAYBILLS")> _
	Public Class SubWaybills
		Public Sub New()
			Waybills = New List(Of SubWaybill)()
		End Sub

		Public Sub New(ByVal waybills As SubWaybill())
			Me.Waybills = New List(Of SubWaybill)()
			' Items are copied one by one, so replacing array slots later leaves this list
			' unchanged.
			For i As Integer = 0 To waybills.Length - 1
				Me.Waybills.Add(waybills(i))
			Next
		End Sub

		<System.Xml.Serialization.XmlElement(ElementName:="SUB_WAYBILL")> _
		Public Waybills As List(Of SubWaybill)
	End Class
End Namespace
