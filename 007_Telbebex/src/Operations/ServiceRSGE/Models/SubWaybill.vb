' Pairs a sub-waybill ID with its waybill number as strings for XmlSerializer; the empty
' constructor serves deserialization and the two-argument one builds entries in code.
Namespace Operations.ServiceRSGE.Models
	<System.Xml.Serialization.XmlRoot(ElementName:="SUB_WAYBILL")> _
	Public Class SubWaybill
		Public Sub New()
		End Sub

		Public Sub New(ByVal id As String, ByVal waybillNumber As String)
			Me.Id = id
			Me.WaybillNumber = waybillNumber
		End Sub

		<System.Xml.Serialization.XmlElement(ElementName:="ID")> _
		Public Id As String

		<System.Xml.Serialization.XmlElement(ElementName:="WAYBILL_NUMBER")> _
		Public WaybillNumber As String
	End Class
End Namespace
