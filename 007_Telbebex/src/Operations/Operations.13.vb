' Classes that map UBL invoice leaf elements for XmlSerializer, pairing an XML attribute with the
' element's text content, plus one aggregate that wraps an item identifier. Values are held as
' strings, so the serializer writes them exactly as given and applies no rounding, number format
' or currency check. The Description attributes are metadata for ComponentModel tooling and do not
' change the XML produced.
Imports System.ComponentModel
Imports System.Xml.Serialization

Namespace Operations

''' <summary>
''' XmlRoot names the element only when this class is the document root; as a property of another
''' class, that property's own XmlElement mapping decides the element name.
''' </summary>
<Description("Invoice total VAT amount, Invoice total VAT amount in accounting currency")>
<XmlRoot(ElementName:="TaxAmount", Namespace:="urn:oasis:names:specification:ubl:schema:xsd:CommonBasicComponents-2")>
Public Class TaxAmount
    <Description("Mandatory attribute. Use BT-5 or BT-6.")>
    <XmlAttribute(AttributeName:="currencyID")>
    Public Property CurrencyID As String

    <Description("The total VAT amount for the Invoice or the VAT total amount expressed in the accounting currency accepted or required in the country of the Seller. Must be rounded to maximum 2 decimals")>
    <XmlText()> Public Property Text As String
End Class

<Description("VAT category taxable amount")>
<XmlRoot(ElementName:="TaxableAmount", Namespace:="urn:oasis:names:specification:ubl:schema:xsd:CommonBasicComponents-2")>
Public Class TaxableAmount
    <Description("Mandatory attribute. Use BT-5")>
    <XmlAttribute(AttributeName:="currencyID")>
    Public Property CurrencyID As String

    <Description("Sum of all taxable amounts subject to a specific VAT category code and VAT category rate (if the VAT category rate is applicable). Must be rounded to maximum 2 decimals.")>
    <XmlText()> Public Property Text As String
End Class

''' <summary>
''' TaxExclusiveAmount, TaxInclusiveAmount and PayableAmount below have the same layout, a
''' currencyID attribute plus text, and differ only in element name.
''' </summary>
<Description()>
<XmlRoot(ElementName:="LineExtensionAmount", Namespace:="urn:oasis:names:specification:ubl:schema:xsd:CommonBasicComponents-2")>
Public Class LineExtensionAmount
    <Description("Mandatory attribute. Use BT-5")>
    <XmlAttribute(AttributeName:="currencyID")>
    Public Property CurrencyID As String

    ''' <summary>
    ''' Serialized as the element content, for example currencyID "EUR" with text "100.00" becomes a
    ''' LineExtensionAmount element with that attribute and 100.00 inside.
    ''' </summary>
    <XmlText()> Public Property Text As String
End Class

<Description()>
<XmlRoot(ElementName:="TaxExclusiveAmount", Namespace:="urn:oasis:names:specification:ubl:schema:xsd:CommonBasicComponents-2")>
Public Class TaxExclusiveAmount
    <Description("Mandatory attribute. Use BT-5")>
    <XmlAttribute(AttributeName:="currencyID")>
    Public Property CurrencyID As String

    <XmlText()> Public Property Text As String
End Class

<Description()>
<XmlRoot(ElementName:="TaxInclusiveAmount", Namespace:="urn:oasis:names:specification:ubl:schema:xsd:CommonBasicComponents-2")>
Public Class TaxInclusiveAmount
    <Description("Mandatory attribute. Use BT-5")>
    <XmlAttribute(AttributeName:="currencyID")>
    Public Property CurrencyID As String

    <XmlText()> Public Property Text As String
End Class

<Description()>
<XmlRoot(ElementName:="PayableAmount", Namespace:="urn:oasis:names:specification:ubl:schema:xsd:CommonBasicComponents-2")>
Public Class PayableAmount
    <Description("Mandatory attribute. Use BT-5")>
    <XmlAttribute(AttributeName:="currencyID")>
    Public Property CurrencyID As String

    <XmlText()> Public Property Text As String
End Class

<Description("Invoiced quantity")>
<XmlRoot(ElementName:="InvoicedQuantity", Namespace:="urn:oasis:names:specification:ubl:schema:xsd:CommonBasicComponents-2")>
Public Class InvoicedQuantity
    <Description("Invoiced quantity unit of measure. The unit of measure that applies to the invoiced quantity. Codes for unit of packaging from UNECE Recommendation No. 21 can be used in accordance with the descriptions in the 'Intro' section of UN/ECE Recommendation 20, Revision 11 (2015): The 2 character alphanumeric code values in UNECE Recommendation 21 shall be used. To avoid duplication with existing code values in UNECE Recommendation No. 20, each code value from UNECE Recommendation 21 shall be prefixed with an 'X', resulting in a 3 alphanumeric code when used as a unit of measure.")>
    <XmlAttribute(AttributeName:="unitCode")>
    Public Property UnitCode As String

    ''' <summary>
    ''' Quantity is a string, so a value like "2.5" is emitted verbatim with no unit or range check
    ''' against UnitCode.
    ''' </summary>
    <XmlText()> Public Property Quantity As String
End Class

<Description("BUYERS  ITEM IDENTIFICATION")>
<XmlRoot(ElementName:="BuyersItemIdentification", Namespace:="urn:oasis:names:specification:ubl:schema:xsd:CommonAggregateComponents-2")>
Public Class BuyersItemIdentification
    <Description("Item Buyer's identifier")>
    <XmlElement(ElementName:="ID", Namespace:="urn:oasis:names:specification:ubl:schema:xsd:CommonBasicComponents-2")>
    Public Property ID As String
End Class

<Description("Item classification identifier")>
<XmlRoot(ElementName:="ItemClassificationCode", Namespace:="urn:oasis:names:specification:ubl:schema:xsd:CommonBasicComponents-2")>
Public Class ItemClassificationCode
    <Description("Item classification identifier identification scheme identifier")>
    <XmlAttribute(AttributeName:="listID")>
    Public Property ListID As String

    <XmlText()> Public Property Text As String
End Class

End Namespace
