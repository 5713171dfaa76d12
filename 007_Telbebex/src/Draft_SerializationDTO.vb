' Defines the shape of an XML document that holds one operation's header values and its table of
' item rows, read and written through XmlSerializer from System.Xml.Serialization. DraftModel
' becomes the root element Operation, which carries four identifier elements and a DataTable
' element whose Row children are SerializationDTRow instances. Every property is a plain get/set
' over a private backing field, with no validation or computation, so values pass through
' unchanged in both directions. The XML format is fixed by the XmlElement, XmlArray and
' XmlArrayItem names, not the property names, so renaming a property is harmless while editing an
' attribute string changes which existing documents can be read.
Imports System.Xml.Serialization

''' <summary>
''' XmlSerializer ignores the Serializable attribute; it relies instead on the implicit public
''' parameterless constructor and on the public read/write properties that both classes have.
''' </summary>
<Serializable()>
<XmlRoot("Operation")>
Public Class DraftModel

    ''' <summary>
    ''' Stored as a Double while the other identifiers are Integer. XmlSerializer writes it with
    ''' invariant formatting, so 12 becomes the text 12 and 12.5 becomes 12.5 whatever the machine's
    ''' culture.
    ''' </summary>
    Private _FormID As Double
    <XmlElement("FormID")>
    Public Property FormID() As Double
        Get
            Return _FormID
        End Get
        Set
            _FormID = Value
        End Set
    End Property

    Private _SerializationPartnerID As Integer
    ''' <summary>
    ''' The element name PartnerID differs from the property name, and the same holds for ObjectID
    ''' and OperatorID below. If the element is absent on read, the property keeps its default of 0.
    ''' </summary>
    <XmlElement("PartnerID")>
    Public Property SerializationPartnerID() As Integer
        Get
            Return _SerializationPartnerID
        End Get
        Set
            _SerializationPartnerID = Value
        End Set
    End Property


    Private _SerializationObjectID As Integer
    <XmlElement("ObjectID")>
    Public Property SerializationObjectID() As Integer
        Get
            Return _SerializationObjectID
        End Get
        Set
            _SerializationObjectID = Value
        End Set
    End Property


    Private _SerializationOperatorID As Integer
    <XmlElement("OperatorID")>
    Public Property SerializationOperatorID() As Integer
        Get
            Return _SerializationOperatorID
        End Get
        Set
            _SerializationOperatorID = Value
        End Set
    End Property


    ''' <summary>
    ''' Created eagerly so a newly constructed model already has an empty row list and rows can be
    ''' added without a Nothing check. Only assigning Nothing through the setter removes that
    ''' guarantee.
    ''' </summary>
    Private _SerializationDataTable As New List(Of SerializationDTRow)
    ''' <summary>
    ''' All rows are wrapped in one DataTable element with one Row child per list entry, so two rows
    ''' give a DataTable holding two Row elements. An empty list still writes an empty DataTable
    ''' element.
    ''' </summary>
    <XmlArray("DataTable")>
    <XmlArrayItem("Row")>
    Public Property SerializationDataTable() As List(Of SerializationDTRow)
        Get
            Return _SerializationDataTable
        End Get
        Set
            _SerializationDataTable = Value
        End Set
    End Property
End Class


''' <summary>
''' One item line of the operation, serialized as a Row element. No member here derives one field
''' from another, so totals such as RowSum hold whatever the code that fills the row put there.
''' </summary>
Public Class SerializationDTRow
    ''' <summary>
    ''' RowNumber and SortIndex are independent integers. Nothing here keeps them in step or unique,
    ''' so two rows may share either value.
    ''' </summary>
    Private _RowNumber As Integer
    <XmlElement("RowNumber")>
    Public Property RowNumber() As Integer
        Get
            Return _RowNumber
        End Get
        Set
            _RowNumber = Value
        End Set
    End Property


    Private _SortIndex As Integer
    <XmlElement("SortIndex")>
    Public Property SortIndex() As Integer
        Get
            Return _SortIndex
        End Get
        Set
            _SortIndex = Value
        End Set
    End Property


    Private _GoodID As Integer
    <XmlElement("GoodID")>
    Public Property GoodID() As Integer
        Get
            Return _GoodID
        End Get
        Set
            _GoodID = Value
        End Set
    End Property


    ''' <summary>
    ''' A string left as Nothing is omitted from the XML and reads back as Nothing. An empty string
    ''' is written as an empty element and reads back as an empty string.
    ''' </summary>
    Private _Code As String
    <XmlElement("Code")>
    Public Property Code() As String
        Get
            Return _Code
        End Get
        Set
            _Code = Value
        End Set
    End Property

    Private _Barcode As String
    <XmlElement("Barcode")>
    Public Property Barcode() As String
        Get
            Return _Barcode
        End Get
        Set
            _Barcode = Value
        End Set
    End Property

    Private _Catalog1 As String
    <XmlElement("Catalog1")>
    Public Property Catalog1() As String
        Get
            Return _Catalog1
        End Get
        Set
            _Catalog1 = Value
        End Set
    End Property

    Private _OriginalName As String
    <XmlElement("OriginalName")>
    Public Property OriginalName() As String
        Get
            Return _OriginalName
        End Get
        Set
            _OriginalName = Value
        End Set
    End Property


    Private _Name As String
    <XmlElement("Name")>
    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set
            _Name = Value
        End Set
    End Property

    Private _Measure As String
    <XmlElement("Measure")>
    Public Property Measure() As String
        Get
            Return _Measure
        End Get
        Set
            _Measure = Value
        End Set
    End Property


    Private _ItemRatio As Integer
    <XmlElement("ItemRatio")>
    Public Property ItemRatio() As Integer
        Get
            Return _ItemRatio
        End Get
        Set
            _ItemRatio = Value
        End Set
    End Property

    ''' <summary>
    ''' Quantity and StoreQuantity are Doubles, so fractional amounts such as 0.25 round-trip as
    ''' text. Nothing rejects negative values.
    ''' </summary>
    Private _Quantity As Double
    <XmlElement("Quantity")>
    Public Property Quantity() As Double
        Get
            Return _Quantity
        End Get
        Set
            _Quantity = Value
        End Set
    End Property

    Private _StoreQuantity As Double
    <XmlElement("StoreQuantity")>
    Public Property StoreQuantity() As Double
        Get
            Return _StoreQuantity
        End Get
        Set
            _StoreQuantity = Value
        End Set
    End Property

    ''' <summary>
    ''' Each price has an original and a current field, stored independently. Setting PriceIn does
    ''' not touch OriginalPriceIn, so keeping the original value is up to the code that fills the
    ''' row.
    ''' </summary>
    Private _OriginalPriceIn As Double
    <XmlElement("OriginalPriceIn")>
    Public Property OriginalPriceIn() As Double
        Get
            Return _OriginalPriceIn
        End Get
        Set
            _OriginalPriceIn = Value
        End Set
    End Property


    Private _PriceIn As Double
    <XmlElement("PriceIn")>
    Public Property PriceIn() As Double
        Get
            Return _PriceIn
        End Get
        Set
            _PriceIn = Value
        End Set
    End Property

    Private _OriginalPriceOut As Double
    <XmlElement("OriginalPriceOut")>
    Public Property OriginalPriceOut() As Double
        Get
            Return _OriginalPriceOut
        End Get
        Set
            _OriginalPriceOut = Value
        End Set
    End Property

    Private _PriceOut As Double
    <XmlElement("PriceOut")>
    Public Property PriceOut() As Double
        Get
            Return _PriceOut
        End Get
        Set
            _PriceOut = Value
        End Set
    End Property

    Private _Discount As Double
    <XmlElement("Discount")>
    Public Property Discount() As Double
        Get
            Return _Discount
        End Get
        Set
            _Discount = Value
        End Set
    End Property

    ''' <summary>
    ''' IsFixedPrice does not clear or override FixedPrice here, so a row can carry a FixedPrice
    ''' while IsFixedPrice is False. Booleans are written as the text true or false.
    ''' </summary>
    Private _IsFixedPrice As Boolean
    <XmlElement("IsFixedPrice")>
    Public Property IsFixedPrice() As Boolean
        Get
            Return _IsFixedPrice
        End Get
        Set
            _IsFixedPrice = Value
        End Set
    End Property

    Private _FixedPrice As Double
    <XmlElement("FixedPrice")>
    Public Property FixedPrice() As Double
        Get
            Return _FixedPrice
        End Get
        Set
            _FixedPrice = Value
        End Set
    End Property


    Private _GoodType As Integer
    <XmlElement("GoodType")>
    Public Property GoodType() As Integer
        Get
            Return _GoodType
        End Get
        Set
            _GoodType = Value
        End Set
    End Property

    Private _CurrencyRate As Double
    <XmlElement("CurrencyRate")>
    Public Property CurrencyRate() As Double
        Get
            Return _CurrencyRate
        End Get
        Set
            _CurrencyRate = Value
        End Set
    End Property

    ''' <summary>
    ''' VATValue, VATFlag, VATIn, VATOut and VATSum sit side by side, and no rule in this class
    ''' links them or recomputes one from another.
    ''' </summary>
    Private _VATValue As Double
    <XmlElement("VATValue")>
    Public Property VATValue() As Double
        Get
            Return _VATValue
        End Get
        Set
            _VATValue = Value
        End Set
    End Property


    Private _VATFlag As Integer
    <XmlElement("VATFlag")>
    Public Property VATFlag() As Integer
        Get
            Return _VATFlag
        End Get
        Set
            _VATFlag = Value
        End Set
    End Property

    Private _VATIn As Double
    <XmlElement("VATIn")>
    Public Property VATIn() As Double
        Get
            Return _VATIn
        End Get
        Set
            _VATIn = Value
        End Set
    End Property

    Private _VATOut As Double
    <XmlElement("VATOut")>
    Public Property VATOut() As Double
        Get
            Return _VATOut
        End Get
        Set
            _VATOut = Value
        End Set
    End Property

    ''' <summary>
    ''' CurrencyID is a Long, wider than the other identifiers, while Currency holds text. Both are
    ''' kept separately, and neither is looked up from the other.
    ''' </summary>
    Private _CurrencyID As Long
    <XmlElement("CurrencyID")>
    Public Property CurrencyID() As Long
        Get
            Return _CurrencyID
        End Get
        Set
            _CurrencyID = Value
        End Set
    End Property

    Private _Currency As String
    <XmlElement("Currency")>
    Public Property Currency() As String
        Get
            Return _Currency
        End Get
        Set
            _Currency = Value
        End Set
    End Property

    Private _RowSum As Double
    <XmlElement("RowSum")>
    Public Property RowSum() As Double
        Get
            Return _RowSum
        End Get
        Set
            _RowSum = Value
        End Set
    End Property

    Private _VATSum As Double
    <XmlElement("VATSum")>
    Public Property VATSum() As Double
        Get
            Return _VATSum
        End Get
        Set
            _VATSum = Value
        End Set
    End Property

    Private _DisplayVAT As Double
    <XmlElement("DisplayVAT")>
    Public Property DisplayVAT() As Double
        Get
            Return _DisplayVAT
        End Get
        Set
            _DisplayVAT = Value
        End Set
    End Property

    Private _DisplaySum As Double
    <XmlElement("DisplaySum")>
    Public Property DisplaySum() As Double
        Get
            Return _DisplaySum
        End Get
        Set
            _DisplaySum = Value
        End Set
    End Property

    ''' <summary>
    ''' DocumentSum and DocumentVATSum live on each row rather than on DraftModel, so every Row
    ''' element has its own copy. Nothing here keeps those copies equal across rows.
    ''' </summary>
    Private _DocumentSum As Double
    <XmlElement("DocumentSum")>
    Public Property DocumentSum() As Double
        Get
            Return _DocumentSum
        End Get
        Set
            _DocumentSum = Value
        End Set
    End Property

    Private _DocumentVATSum As Double
    <XmlElement("DocumentVATSum")>
    Public Property DocumentVATSum() As Double
        Get
            Return _DocumentVATSum
        End Get
        Set
            _DocumentVATSum = Value
        End Set
    End Property

    ''' <summary>
    ''' IsRecipe and the three Paint flags default to False and are written out even when False,
    ''' because value-type properties are always emitted.
    ''' </summary>
    Private _IsRecipe As Boolean
    <XmlElement("IsRecipe")>
    Public Property IsRecipe() As Boolean
        Get
            Return _IsRecipe
        End Get
        Set
            _IsRecipe = Value
        End Set
    End Property

    Private _PaintQtty As Boolean
    <XmlElement("PaintQtty")>
    Public Property PaintQtty() As Boolean
        Get
            Return _PaintQtty
        End Get
        Set
            _PaintQtty = Value
        End Set
    End Property

    Private _PaintPrice As Boolean
    <XmlElement("PaintPrice")>
    Public Property PaintPrice() As Boolean
        Get
            Return _PaintPrice
        End Get
        Set
            _PaintPrice = Value
        End Set
    End Property

    Private _PaintDuplicate As Boolean
    <XmlElement("PaintDuplicate")>
    Public Property PaintDuplicate() As Boolean
        Get
            Return _PaintDuplicate
        End Get
        Set
            _PaintDuplicate = Value
        End Set
    End Property

    ''' <summary>
    ''' Date values are written as xs:dateTime text. An unset Date is Date.MinValue, written as
    ''' 0001-01-01T00:00:00, and a Date element missing on read also leaves Date.MinValue.
    ''' </summary>
    Private _UserRealTime As Date
    <XmlElement("UserRealTime")>
    Public Property UserRealTime() As Date
        Get
            Return _UserRealTime
        End Get
        Set
            _UserRealTime = Value
        End Set
    End Property

    Private _Note As String
    <XmlElement("Note")>
    Public Property Note() As String
        Get
            Return _Note
        End Get
        Set
            _Note = Value
        End Set
    End Property

    Private _Acct As Integer
    <XmlElement("Acct")>
    Public Property Acct() As Integer
        Get
            Return _Acct
        End Get
        Set
            _Acct = Value
        End Set
    End Property

    ''' <summary>
    ''' The content of this nested LabeledItem element follows the serialization mapping of
    ''' SerializationDetailsLabeledItemType itself; this class only names the element.
    ''' </summary>
    Private _LabeledItem As SerializationDetailsLabeledItemType
    <XmlElement("LabeledItem")>
    Public Property LabeledItem() As SerializationDetailsLabeledItemType
        Get
            Return _LabeledItem
        End Get
        Set
            _LabeledItem = Value
        End Set
    End Property

    Private _OperationID As Integer
    <XmlElement("OperationID")>
    Public Property OperationID() As Integer
        Get
            Return _OperationID
        End Get
        Set
            _OperationID = Value
        End Set
    End Property


    ''' <summary>
    ''' The lot and serial fields are independent of GoodID here. On a row without them, integers
    ''' stay 0 and strings stay Nothing, and nothing checks that EndDate comes after ProductionDate.
    ''' </summary>
    Private _LotGoodID As Integer
    <XmlElement("LotGoodID")>
    Public Property LotGoodID() As Integer
        Get
            Return _LotGoodID
        End Get
        Set
            _LotGoodID = Value
        End Set
    End Property

    Private _LotName As String
    <XmlElement("LotName")>
    Public Property LotName() As String
        Get
            Return _LotName
        End Get
        Set
            _LotName = Value
        End Set
    End Property

    Private _LotID As Integer
    <XmlElement("LotID")>
    Public Property LotID() As Integer
        Get
            Return _LotID
        End Get
        Set
            _LotID = Value
        End Set
    End Property

    Private _SerialNo As String
    <XmlElement("SerialNo")>
    Public Property SerialNo() As String
        Get
            Return _SerialNo
        End Get
        Set
            _SerialNo = Value
        End Set
    End Property

    Private _EndDate As Date
    <XmlElement("EndDate")>
    Public Property EndDate() As Date
        Get
            Return _EndDate
        End Get
        Set
            _EndDate = Value
        End Set
    End Property


    Private _ProductionDate As Date
    <XmlElement("ProductionDate")>
    Public Property ProductionDate() As Date
        Get
            Return _ProductionDate
        End Get
        Set
            _ProductionDate = Value
        End Set
    End Property

    ''' <summary>
    ''' This is the last element of each Row. Properties added after it become new elements, and
    ''' older XML that lacks them leaves those properties at their defaults on read.
    ''' </summary>
    Private _Location As String
    <XmlElement("Location")>
    Public Property Location() As String
        Get
            Return _Location
        End Get
        Set
            _Location = Value
        End Set
    End Property
End Class
