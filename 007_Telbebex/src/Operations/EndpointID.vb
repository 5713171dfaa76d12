' Maps the UBL EndpointID element for XmlSerializer, carrying the schemeID attribute and the
' element's text as two string properties.
Imports System.ComponentModel

Namespace Operations
<Description("Electronic address. Identifies the electronic address to which the application level response to the invoice may be delivered.")>
<Xml.Serialization.XmlRoot(ElementName:="EndpointID", [Namespace]:="urn:oasis:names:specification:ubl:schema:xsd:CommonBasicComponents-2")>
Public Class EndpointID

    <Description("Electronic address identification scheme identifier.")>
    <Xml.Serialization.XmlAttribute(AttributeName:="schemeID")>
    Public Property SchemeID As String

    ''' <summary>
    ''' Serialized as the element's inner text, so this holds the address itself.
    ''' </summary>
    <Xml.Serialization.XmlText>
    Public Property Text As String

End Class
End Namespace
