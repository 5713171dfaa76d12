' Describes, for XmlSerializer, an audit report that has a root "audit" element. The root holds
' company and shop identifiers, the reporting month and year, a list of orders and a list of
' refund orders, and each order nests its own article list. Amounts and dates are held as strings,
' so the code that fills the model decides their formatting. The payment type and the refund
' counter are numeric. The parameterless constructors, which XmlSerializer needs, create empty
' lists so that callers can add items without checking for Nothing.
Imports System.Xml.Serialization

Namespace Operations.ImportExportAuditor
    <Serializable()>
    <XmlRoot("audit")>
    Public Class ExportAuditorModel
        <XmlElement("eik")>
        Public Property EIK As String

        <XmlElement("e_shop_n")>
        Public Property ShopCode As String

        <XmlElement("domain_name")>
        Public Property DomainName As String

        <XmlElement("creation_date")>
        Public Property CreationDate As String

        <XmlElement("mon")>
        Public Property ReportMonth As String

        <XmlElement("god")>
        Public Property ReportYear As String

        <XmlElement("e_shop_type")>
        Public Property ShopType As String

        ''' <summary>
        ''' These attributes serialize to an "order" wrapper element with one "orderenum" child per
        ''' order. An empty list still writes the wrapper.
        ''' </summary>
        <XmlArray("order")>
        <XmlArrayItem("orderenum")>
        Public Property Order As List(Of OrderFields)

        Public Sub New()
            Me.Order = New List(Of OrderFields)()
            ' Both lists start empty, so a report without refunds still serializes an empty
            ' "rorder" element rather than leaving it out.
            RefundOrders = New List(Of RorderFields)()
        End Sub

        ''' <summary>
        ''' Being a Long, the refund count is written as a plain integer, unlike the string-typed
        ''' total next to it.
        ''' </summary>
        <XmlElement("r_ord")>
        Public Property RefundOrderCounter As Long

        <XmlElement("r_total")>
        Public Property RefundTotal As String

        <XmlArray("rorder")>
        <XmlArrayItem("rorderenum")>
        Public Property RefundOrders As List(Of RorderFields)
    End Class

    <Serializable()>
    Public Class OrderFields
        <XmlElement("ord_n")>
        Public Property OrderNumber As String

        <XmlElement("ord_d")>
        Public Property OrderDate As String

        <XmlElement("doc_n")>
        Public Property DocumentNumber As String

        <XmlElement("doc_date")>
        Public Property DocumentDate As String

        <XmlArray("art")>
        <XmlArrayItem("artenum")>
        Public Property Articles As List(Of ArtFields)

        Public Sub New()
            ' XmlSerializer leaves out string elements that are Nothing, so "trans_n" appears only
            ' once a transaction number is assigned.
            TransactionNumber = Nothing
            Articles = New List(Of ArtFields)()
        End Sub

        <XmlElement("ord_total1")>
        Public Property OrderTotalNoVat As String

        <XmlElement("ord_disc")>
        Public Property OrderDiscount As String

        <XmlElement("ord_vat")>
        Public Property OrderVat As String

        <XmlElement("ord_total2")>
        Public Property OrderTotalVat As String

        <XmlElement("paym")>
        Public Property PaymentType As Integer

        <XmlElement("trans_n")>
        Public Property TransactionNumber As String
    End Class
End Namespace
