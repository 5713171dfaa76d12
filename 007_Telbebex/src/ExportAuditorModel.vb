''' <summary>
''' Describes the shape of an XML document with root element audit, for XmlSerializer; the classes
''' only hold values and contain no logic. A caller fills the header fields on ExportAuditorModel,
''' adds OrderFields entries to order (each with its own ArtFields lines in art) and RorderFields
''' entries to rorder, then serializes the root. Nesting of the objects becomes nesting of the XML
''' elements. Constructors create the empty lists, so entries can be added straight after New.
''' </summary>
<Serializable()> _
<System.Xml.Serialization.XmlRoot("audit")> _
Public Class ExportAuditorModel

    Private _eik As String

    ''' <summary>
    ''' The XmlElement name is what the reader of the XML sees. Renaming the property leaves the
    ''' output unchanged, while changing this string changes it. A string left as Nothing is omitted
    ''' from the output instead of being written as an empty element.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("eik")> _
    Public Property eik() As String
        Get
            Return _eik
        End Get
        Set(ByVal value As String)
            _eik = Value
        End Set
    End Property

    Private _e_shop_n As String

    <System.Xml.Serialization.XmlElement("e_shop_n")> _
    Public Property e_shop_n() As String
        Get
            Return _e_shop_n
        End Get
        Set(ByVal value As String)
            _e_shop_n = Value
        End Set
    End Property

    Private _domain_name As String

    <System.Xml.Serialization.XmlElement("domain_name")> _
    Public Property domain_name() As String
        Get
            Return _domain_name
        End Get
        Set(ByVal value As String)
            _domain_name = Value
        End Set
    End Property

    Private _creation_date As String

    ''' <summary>
    ''' Held as text, so the serializer writes exactly the string the caller put here; no date
    ''' parsing or formatting happens in this class.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("creation_date")> _
    Public Property creation_date() As String
        Get
            Return _creation_date
        End Get
        Set(ByVal value As String)
            _creation_date = Value
        End Set
    End Property

    Private _mon As String

    <System.Xml.Serialization.XmlElement("mon")> _
    Public Property mon() As String
        Get
            Return _mon
        End Get
        Set(ByVal value As String)
            _mon = Value
        End Set
    End Property

    Private _year As String

    ''' <summary>
    ''' The element name differs from the property name, so the XML carries god while code using the
    ''' object works with year.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("god")> _
    Public Property year() As String
        Get
            Return _year
        End Get
        Set(ByVal value As String)
            _year = Value
        End Set
    End Property

    Private _e_shop_type As String

    <System.Xml.Serialization.XmlElement("e_shop_type")> _
    Public Property e_shop_type() As String
        Get
            Return _e_shop_type
        End Get
        Set(ByVal value As String)
            _e_shop_type = Value
        End Set
    End Property

    Private _order As List(Of OrderFields)

    ''' <summary>
    ''' XmlArray writes one order wrapper element and XmlArrayItem names each OrderFields inside it
    ''' orderenum. An empty list still writes an empty wrapper, while Nothing drops it.
    ''' </summary>
    <System.Xml.Serialization.XmlArray("order")> _
    <System.Xml.Serialization.XmlArrayItem("orderenum")> _
    Public Property order() As List(Of OrderFields)
        Get
            Return _order
        End Get
        Set(ByVal value As List(Of OrderFields))
            _order = Value
        End Set
    End Property

    Private _r_ord As Long

    ''' <summary>
    ''' As a Long this is always written, as 0 when never set. Nothing here derives it from
    ''' rorder.Count, so any relation between the two is up to the caller.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("r_ord")> _
    Public Property r_ord() As Long
        Get
            Return _r_ord
        End Get
        Set(ByVal value As Long)
            _r_ord = Value
        End Set
    End Property

    Private _r_total As String

    ''' <summary>
    ''' Amounts are text, so the decimal separator and precision in the XML are whatever the caller
    ''' formatted.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("r_total")> _
    Public Property r_total() As String
        Get
            Return _r_total
        End Get
        Set(ByVal value As String)
            _r_total = Value
        End Set
    End Property

    Private _rorder As List(Of RorderFields)

    ''' <summary>
    ''' Same wrapper pattern as order: one rorder element holding one rorderenum per entry.
    ''' </summary>
    <System.Xml.Serialization.XmlArray("rorder")> _
    <System.Xml.Serialization.XmlArrayItem("rorderenum")> _
    Public Property rorder() As List(Of RorderFields)
        Get
            Return _rorder
        End Get
        Set(ByVal value As List(Of RorderFields))
            _rorder = Value
        End Set
    End Property

    ''' <summary>
    ''' Creating both lists here lets callers Add without a null check, and makes an unfilled model
    ''' write empty order and rorder wrappers instead of omitting them.
    ''' </summary>
    Public Sub New()
        Me.order = New List(Of OrderFields)
        Me.rorder = New List(Of RorderFields)
    End Sub

End Class

''' <summary>
''' One order. It is written as orderenum because of the owner's XmlArrayItem, not because of
''' anything on this class.
''' </summary>
<Serializable()> _
Public Class OrderFields

    Private _ord_n As String

    <System.Xml.Serialization.XmlElement("ord_n")> _
    Public Property ord_n() As String
        Get
            Return _ord_n
        End Get
        Set(ByVal value As String)
            _ord_n = Value
        End Set
    End Property

    Private _ord_d As String

    <System.Xml.Serialization.XmlElement("ord_d")> _
    Public Property ord_d() As String
        Get
            Return _ord_d
        End Get
        Set(ByVal value As String)
            _ord_d = Value
        End Set
    End Property

    Private _doc_n As String

    <System.Xml.Serialization.XmlElement("doc_n")> _
    Public Property doc_n() As String
        Get
            Return _doc_n
        End Get
        Set(ByVal value As String)
            _doc_n = Value
        End Set
    End Property

    Private _doc_date As String

    <System.Xml.Serialization.XmlElement("doc_date")> _
    Public Property doc_date() As String
        Get
            Return _doc_date
        End Get
        Set(ByVal value As String)
            _doc_date = Value
        End Set
    End Property

    Private _art As List(Of ArtFields)

    ''' <summary>
    ''' Article lines of this order, written as an art wrapper with one artenum per ArtFields.
    ''' </summary>
    <System.Xml.Serialization.XmlArray("art")> _
    <System.Xml.Serialization.XmlArrayItem("artenum")> _
    Public Property art() As List(Of ArtFields)
        Get
            Return _art
        End Get
        Set(ByVal value As List(Of ArtFields))
            _art = Value
        End Set
    End Property

    Private _ord_total1 As String

    ''' <summary>
    ''' ord_total1, ord_disc, ord_vat and ord_total2 are stored as given. Nothing here checks them
    ''' against the art lines or against each other.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("ord_total1")> _
    Public Property ord_total1() As String
        Get
            Return _ord_total1
        End Get
        Set(ByVal value As String)
            _ord_total1 = Value
        End Set
    End Property

    Private _ord_disc As String

    <System.Xml.Serialization.XmlElement("ord_disc")> _
    Public Property ord_disc() As String
        Get
            Return _ord_disc
        End Get
        Set(ByVal value As String)
            _ord_disc = Value
        End Set
    End Property

    Private _ord_vat As String

    <System.Xml.Serialization.XmlElement("ord_vat")> _
    Public Property ord_vat() As String
        Get
            Return _ord_vat
        End Get
        Set(ByVal value As String)
            _ord_vat = Value
        End Set
    End Property

    Private _ord_total2 As String

    <System.Xml.Serialization.XmlElement("ord_total2")> _
    Public Property ord_total2() As String
        Get
            Return _ord_total2
        End Get
        Set(ByVal value As String)
            _ord_total2 = Value
        End Set
    End Property

    Private _paym As Integer

    ''' <summary>
    ''' An Integer, so it is always written, as 0 when never assigned.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("paym")> _
    Public Property paym() As Integer
        Get
            Return _paym
        End Get
        Set(ByVal value As Integer)
            _paym = Value
        End Set
    End Property

    ''' <summary>
    ''' Only the article list is created here; the other reference fields start as Nothing and stay
    ''' out of the XML until set.
    ''' </summary>
    Public Sub New()
        Me.art = New List(Of ArtFields)
    End Sub

End Class

''' <summary>
''' One article line. As elsewhere, values are free text and art_sum is not computed from quantity,
''' price or VAT here.
''' </summary>
Public Class ArtFields

    Private _art_name As String

    <System.Xml.Serialization.XmlElement("art_name")> _
    Public Property art_name() As String
        Get
            Return _art_name
        End Get
        Set(ByVal value As String)
            _art_name = Value
        End Set
    End Property

    Private _art_quant As String

    <System.Xml.Serialization.XmlElement("art_quant")> _
    Public Property art_quant() As String
        Get
            Return _art_quant
        End Get
        Set(ByVal value As String)
            _art_quant = Value
        End Set
    End Property

    Private _art_price As String

    <System.Xml.Serialization.XmlElement("art_price")> _
    Public Property art_price() As String
        Get
            Return _art_price
        End Get
        Set(ByVal value As String)
            _art_price = Value
        End Set
    End Property

    Private _art_vat_rate As String

    <System.Xml.Serialization.XmlElement("art_vat_rate")> _
    Public Property art_vat_rate() As String
        Get
            Return _art_vat_rate
        End Get
        Set(ByVal value As String)
            _art_vat_rate = Value
        End Set
    End Property

    Private _art_vat As String

    <System.Xml.Serialization.XmlElement("art_vat")> _
    Public Property art_vat() As String
        Get
            Return _art_vat
        End Get
        Set(ByVal value As String)
            _art_vat = Value
        End Set
    End Property

    Private _art_sum As String

    <System.Xml.Serialization.XmlElement("art_sum")> _
    Public Property art_sum() As String
        Get
            Return _art_sum
        End Get
        Set(ByVal value As String)
            _art_sum = Value
        End Set
    End Property

End Class

''' <summary>
''' One entry of the rorder list, written as rorderenum.
''' </summary>
<Serializable()> _
Public Class RorderFields

    Private _r_ord_n As String

    <System.Xml.Serialization.XmlElement("r_ord_n")> _
    Public Property r_ord_n() As String
        Get
            Return _r_ord_n
        End Get
        Set(ByVal value As String)
            _r_ord_n = Value
        End Set
    End Property

    Private _r_amount As String

    <System.Xml.Serialization.XmlElement("r_amount")> _
    Public Property r_amount() As String
        Get
            Return _r_amount
        End Get
        Set(ByVal value As String)
            _r_amount = Value
        End Set
    End Property

    Private _r_date As String

    <System.Xml.Serialization.XmlElement("r_date")> _
    Public Property r_date() As String
        Get
            Return _r_date
        End Get
        Set(ByVal value As String)
            _r_date = Value
        End Set
    End Property

    Private _r_paym As Integer

    ''' <summary>
    ''' Like paym, this is always written, as 0 by default.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("r_paym")> _
    Public Property r_paym() As Integer
        Get
            Return _r_paym
        End Get
        Set(ByVal value As Integer)
            _r_paym = Value
        End Set
    End Property
End Class
