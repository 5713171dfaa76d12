Imports Telbebex.Common.CommonModule

Namespace Operations.ServiceRSGE.Helpers

	''' <summary>Class for the serialization of Waybill in the XML format.</summary>
	Friend NotInheritable Class WaybillSerializer

		''' <summary>
		'''   Serializes <paramref name="waybill"/> in the XML format.
		''' </summary>
		''' <param name="waybill">Object to be serialized.</param>
		''' <returns>Serialized waybill in XML format.</returns>
		Public Shared Function Serialize(waybill As Models.Waybill) As Xml.XmlNode
            Dim xmlDocument As New Xml.XmlDocument()
            ' Removes the xsi and xsd namespace declarations that XML serialization adds, so the
            ' returned WAYBILL element carries neither.
            xmlDocument.LoadXml(XMLSerialize(waybill).Replace($"xmlns:xsi=""{"http://www.w3.org/2001/XMLSchema-instance"}""", "").Replace($"xmlns:xsd=""{"http://www.w3.org/2001/XMLSchema"}""", ""))
            Return xmlDocument("WAYBILL")
        End Function

	End Class

End Namespace
