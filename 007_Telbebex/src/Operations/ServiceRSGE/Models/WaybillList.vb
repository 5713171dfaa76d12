' Holds WAYBILL elements under WAYBILL_LIST; the empty constructor leaves Waybills Nothing, the
' other keeps the given list.
Namespace Operations.ServiceRSGE.Models
	<System.Xml.Serialization.XmlRoot(ElementName:="WAYBILL_LIST")> _
	Public Class WaybillList
		Public Sub New()
		End Sub

		Public Sub New(ByVal waybills As List(Of Waybill))
			Me.Waybills = waybills
		End Sub

		<System.Xml.Serialization.XmlElement(ElementName:="WAYBILL")> _
		Public Waybills As List(Of Waybill)
	End Class
End Namespace
