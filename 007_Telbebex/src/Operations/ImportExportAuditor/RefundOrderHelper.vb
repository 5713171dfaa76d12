Namespace Operations.ImportExportAuditor
    ''' <summary>
    ''' XmlElement names define the audit export layout. Values are strings, so whoever fills them
    ''' decides number formatting.
    ''' </summary>
    Public Class ArtFields
        ''' <summary>
        ''' Each property is written as a child element named by its XmlElement attribute, and a
        ''' property left as Nothing is left out of the XML instead of being written as an empty
        ''' element.
        ''' </summary>
        <Xml.Serialization.XmlElement("art_name")> _
        Public Property Name As String

        <Xml.Serialization.XmlElement("art_quant")> _
        Public Property Quantity As String

        <Xml.Serialization.XmlElement("art_price")> _
        Public Property PriceNoDiscountNoVat As String

        <Xml.Serialization.XmlElement("art_vat_rate")> _
        Public Property VatRate As String

        <Xml.Serialization.XmlElement("art_vat")> _
        Public Property TotalVat As String

        <Xml.Serialization.XmlElement("art_sum")> _
        Public Property Total As String

    End Class

    ''' <summary>
    ''' Serializable matters only to runtime serialization formatters, and XmlSerializer ignores it.
    ''' </summary>
    <Serializable()> _
   Public Class RorderFields
        <Xml.Serialization.XmlElement("r_ord_n")> _
        Public Property RefundOrderNumber As String

        <Xml.Serialization.XmlElement("r_amount")> _
        Public Property RefundAmount As String

        <Xml.Serialization.XmlElement("r_date")> _
         Public Property RefundDate As String
        ''' <summary>
        ''' As an Integer this element is always written, with 0 when unset, unlike the optional
        ''' string elements above.
        ''' </summary>
        <Xml.Serialization.XmlElement("r_paym")> _
        Public Property PaymentType As Integer
    End Class
End Namespace
