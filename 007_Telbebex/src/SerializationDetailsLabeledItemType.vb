' Holds one labeled item's fields for XML serialization. Excise and Serial are ignored by the
' serializer and emitted instead through CDATA shadow properties, with their values passed through
' Base64Encode, while the other properties serialize directly.
Imports Telbebex.Common.CommonModule

Public Class SerializationDetailsLabeledItemType
    <System.Xml.Serialization.XmlIgnore>
    Public Property Excise As String

    ''' <summary>
    ''' The element name reuses the ignored Excise property's name.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("Excise")>
    Public Property ExciseCDATA As System.Xml.XmlCDataSection
        Get
            ' A Nothing Excise becomes an empty string before encoding, so an Excise element is
            ' still written.
            Return New System.Xml.XmlDocument().CreateCDataSection(Base64Encode(IIf(Excise Is Nothing, String.Empty, Excise)))
        End Get

        Set(value As System.Xml.XmlCDataSection)
            Me.Excise = value.Value
        End Set
    End Property

    Public Property Prefix As String

    Public Property GTIN As String

    <System.Xml.Serialization.XmlIgnore>
    Public Property Serial As String

    <System.Xml.Serialization.XmlElement("Serial")>
    Public Property SerialCDATA As System.Xml.XmlCDataSection
        Get
            Return New System.Xml.XmlDocument().CreateCDataSection(Base64Encode(IIf(Serial Is Nothing, String.Empty, Serial)))
        End Get

        Set(value As System.Xml.XmlCDataSection)
            Me.Serial = value.Value
        End Set
    End Property

    Public Property MRP As Double

    Public Property LabelType As eLabeledItemsType

    Public Property BarcodeType As Telbebex.Common.CommonModule.eGS1ValidationResult
End Class
