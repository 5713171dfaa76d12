' Maps a ServiceUsers XML document for XmlSerializer, with each ServiceUser child carrying ID,
' USER_NAME, UN_ID, IP and NAME as plain strings.
Namespace Operations.ServiceRSGE.Models
	<System.Xml.Serialization.XmlRoot(ElementName:="ServiceUser")> _
	Public Class ServiceUser
		<System.Xml.Serialization.XmlElement(ElementName:="ID")> _
		Public Id As String

		<System.Xml.Serialization.XmlElement(ElementName:="USER_NAME")> _
		Public UserName As String

		<System.Xml.Serialization.XmlElement(ElementName:="UN_ID")> _
		Public UnId As String

		<System.Xml.Serialization.XmlElement(ElementName:="IP")> _
		Public IP As String

		<System.Xml.Serialization.XmlElement(ElementName:="NAME")> _
		Public Name As String
	End Class

	<System.Xml.Serialization.XmlRoot(ElementName:="ServiceUsers")> _
	Public Class ServiceUsers
		''' <summary>
		''' Each ServiceUser element lands in this list directly under the root, with no wrapper
		''' element.
		''' </summary>
		<System.Xml.Serialization.XmlElement(ElementName:="ServiceUser")> _
		Public ServiceUser As List(Of ServiceUser)
	End Class
End Namespace
