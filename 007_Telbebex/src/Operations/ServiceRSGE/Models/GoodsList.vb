' Holds goods as repeated GOODS children of GOODS_LIST; one constructor starts empty, the other
' stores the caller's list as is.
Namespace Operations.ServiceRSGE.Models
	<System.Xml.Serialization.XmlRoot(ElementName:="GOODS_LIST")> _
	Public Class GoodsList
		Public Sub New()
			Goods = New List(Of Good)()
		End Sub

		Public Sub New(ByVal source As List(Of Good))
			Goods = source
		End Sub

		<System.Xml.Serialization.XmlElement(ElementName:="GOODS")> _
		Public Goods As List(Of Good)
	End Class
End Namespace
