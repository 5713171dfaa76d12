' Maps WAYBILL_TYPES with repeated WAYBILL_TYPE children for XmlSerializer, each an ID and NAME
' kept as strings; Types stays Nothing until set.
Namespace Operations.ServiceRSGE.Models
	<System.Xml.Serialization.XmlRoot(ElementName:="WAYBILL_TYPE")> _
	Public Class WaybillType
		<System.Xml.Serialization.XmlElement(ElementName:="ID")> _
		Public Id As [String]

		<System.Xml.Serialization.XmlElement(ElementName:="NAME")> _
		Public Name As [String]
	End Class

	<System.Xml.Serialization.XmlRoot(ElementName:="WAYBILL_TYPES")> _
	Public Class WaybillTypesList
		<System.Xml.Serialization.XmlElement(ElementName:="WAYBILL_TYPE")> _
		Public Types As List(Of WaybillType)
	End Class
End Namespace
