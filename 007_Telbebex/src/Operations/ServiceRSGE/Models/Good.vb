' Holds one goods line for XmlSerializer, with every value kept as an unparsed string, including
' quantity, price and amount. It is built either empty by the serializer or fully by the
' ten-argument constructor. GoodsList holds these as repeated GOODS elements.
Imports System.Xml.Serialization

Namespace Operations.ServiceRSGE.Models
	<System.Xml.Serialization.XmlRoot(ElementName:="GOODS")> _
	Public Class Good
		''' <summary>
		''' XmlSerializer needs this parameterless constructor to create instances while reading.
		''' </summary>
		Public Sub New()
		End Sub

		''' <summary>
		''' Arguments are positional and all strings, so swapping two of them compiles without
		''' warning; Error and Status are not set here and stay Nothing.
		''' </summary>
		Public Sub New(ByVal id As String, ByVal name As String, ByVal unitId As String, ByVal unitTEXT As String, ByVal quantity As String, ByVal price As String, ByVal amount As String, ByVal barcode As String, ByVal aId As String, ByVal vatType As String)
			Me.Id = id
			Me.Name = name
			Me.UnitId = unitId
			Me.UnitTEXT = unitTEXT
			Me.Quantity = quantity
			Me.Price = price
			Me.Amount = amount
			Me.Barcode = barcode
			Me.AId = aId
			Me.VatType = vatType
		End Sub

		''' <summary>
		''' Public fields serialize like properties, and a field left Nothing is omitted from the
		''' written XML.
		''' </summary>
		<System.Xml.Serialization.XmlElement(ElementName:="ERROR")> _
		Public [Error] As String

		<System.Xml.Serialization.XmlElement(ElementName:="ID")> _
		Public Id As String

		<System.Xml.Serialization.XmlElement(ElementName:="W_NAME")> _
		Public Name As String

		<System.Xml.Serialization.XmlElement(ElementName:="UNIT_ID")> _
		Public UnitId As String

		<System.Xml.Serialization.XmlElement(ElementName:="UNIT_TXT")> _
		Public UnitTEXT As String

		<System.Xml.Serialization.XmlElement(ElementName:="QUANTITY")> _
		Public Quantity As String

		<System.Xml.Serialization.XmlElement(ElementName:="PRICE")> _
		Public Price As String

		<System.Xml.Serialization.XmlElement(ElementName:="AMOUNT")> _
		Public Amount As String

		<System.Xml.Serialization.XmlElement(ElementName:="BAR_CODE")> _
		Public Barcode As String

		<System.Xml.Serialization.XmlElement(ElementName:="A_ID")> _
		Public AId As String

		<System.Xml.Serialization.XmlElement(ElementName:="VAT_TYPE")> _
		Public VatType As String

		<System.Xml.Serialization.XmlElement(ElementName:="STATUS")> _
		Public Property Status() As [String]
			Get
				Return _Status
			End Get
			Set(ByVal value As [String])
				_Status = value
			End Set
		End Property
		Private _Status As [String]
	End Class
End Namespace
