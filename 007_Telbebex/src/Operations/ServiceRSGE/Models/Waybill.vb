' Describes one waybill for XmlSerializer, with its sub-waybills and goods nested as child
' elements and every other value as a scalar element. All scalars except Id are strings, so dates,
' amounts, flags and taxpayer numbers pass through with the exact text of the XML and are never
' parsed or validated here. Each property only stores and returns its backing field, and any
' member left unset stays Nothing, while Id stays 0. Members that are Nothing are left out when
' writing, while Id is always written.
Imports System.Xml.Serialization

Namespace Operations.ServiceRSGE.Models
	<System.Xml.Serialization.XmlRoot(ElementName:="WAYBILL")> _
	Public Class Waybill
		''' <summary>
		''' Nested under SUB_WAYBILLS; the element name given here wins over the SubWaybills class's
		''' own root name, which applies only when that class is the document root.
		''' </summary>
		<System.Xml.Serialization.XmlElement(ElementName:="SUB_WAYBILLS")> _
		Public Property SubWaybills() As SubWaybills
			Get
				Return _SubWaybills
			End Get
			Set(ByVal value As SubWaybills)
				_SubWaybills = value
			End Set
		End Property
		Private _SubWaybills As SubWaybills
		''' <summary>
		''' Same rule as SUB_WAYBILLS: written as GOODS_LIST holding repeated GOODS elements, and
		''' Nothing when the XML has no such element.
		''' </summary>
		<System.Xml.Serialization.XmlElement(ElementName:="GOODS_LIST")> _
		Public Property GoodsList() As GoodsList
			Get
				Return _GoodsList
			End Get
			Set(ByVal value As GoodsList)
				_GoodsList = value
			End Set
		End Property
		Private _GoodsList As GoodsList
		''' <summary>
		''' The only numeric field: an empty or non-numeric ID element makes deserialization throw,
		''' and a missing one leaves 0.
		''' </summary>
		<System.Xml.Serialization.XmlElement(ElementName:="ID")> _
		Public Property Id() As Integer
			Get
				Return _Id
			End Get
			Set(ByVal value As Integer)
				_Id = value
			End Set
		End Property
		Private _Id As Integer
		''' <summary>
		''' CreateDate keeps whatever date format the XML uses, so two different formats are both
		''' accepted without complaint.
		''' </summary>
		<System.Xml.Serialization.XmlElement(ElementName:="CREATE_DATE")> _
		Public Property CreateDate() As String
			Get
				Return _CreateDate
			End Get
			Set(ByVal value As String)
				_CreateDate = value
			End Set
		End Property
		Private _CreateDate As String
		<System.Xml.Serialization.XmlElement(ElementName:="WAYBILL_NUMBER")> _
		Public Property WaybillNumber() As String
			Get
				Return _WaybillNumber
			End Get
			Set(ByVal value As String)
				_WaybillNumber = value
			End Set
		End Property
		Private _WaybillNumber As String
		<System.Xml.Serialization.XmlElement(ElementName:="TYPE")> _
		Public Property Type() As String
			Get
				Return _Type
			End Get
			Set(ByVal value As String)
				_Type = value
			End Set
		End Property
		Private _Type As String
		''' <summary>
		''' Buyer, driver and seller TINs are strings, which keeps any leading zeros that a numeric
		''' type would drop.
		''' </summary>
		<System.Xml.Serialization.XmlElement(ElementName:="BUYER_TIN")> _
		Public Property BuyerTIN() As String
			Get
				Return _BuyerTIN
			End Get
			Set(ByVal value As String)
				_BuyerTIN = value
			End Set
		End Property
		Private _BuyerTIN As String
		''' <summary>
		''' The element name CHEK_BUYER_TIN must stay spelled exactly this way for the value to be
		''' read; as a string, the check result is not converted to Boolean.
		''' </summary>
		<System.Xml.Serialization.XmlElement(ElementName:="CHEK_BUYER_TIN")> _
		Public Property CheckBuyerTIN() As String
			Get
				Return _CheckBuyerTIN
			End Get
			Set(ByVal value As String)
				_CheckBuyerTIN = value
			End Set
		End Property
		Private _CheckBuyerTIN As String
		<System.Xml.Serialization.XmlElement(ElementName:="BUYER_NAME")> _
		Public Property BuyerName() As String
			Get
				Return _BuyerName
			End Get
			Set(ByVal value As String)
				_BuyerName = value
			End Set
		End Property
		Private _BuyerName As String
		<System.Xml.Serialization.XmlElement(ElementName:="START_ADDRESS")> _
		Public Property StartAddress() As String
			Get
				Return _StartAddress
			End Get
			Set(ByVal value As String)
				_StartAddress = value
			End Set
		End Property
		Private _StartAddress As String
		<System.Xml.Serialization.XmlElement(ElementName:="END_ADDRESS")> _
		Public Property EndAddress() As String
			Get
				Return _EndAddress
			End Get
			Set(ByVal value As String)
				_EndAddress = value
			End Set
		End Property
		Private _EndAddress As String
		<System.Xml.Serialization.XmlElement(ElementName:="DRIVER_TIN")> _
		Public Property DriverTIN() As String
			Get
				Return _DriverTIN
			End Get
			Set(ByVal value As String)
				_DriverTIN = value
			End Set
		End Property
		Private _DriverTIN As String
		''' <summary>
		''' As with the buyer check, CHEK_DRIVER_TIN must keep its exact spelling, and its value
		''' stays as text.
		''' </summary>
		<System.Xml.Serialization.XmlElement(ElementName:="CHEK_DRIVER_TIN")> _
		Public Property CheckDriverTIN() As String
			Get
				Return _CheckDriverTIN
			End Get
			Set(ByVal value As String)
				_CheckDriverTIN = value
			End Set
		End Property
		Private _CheckDriverTIN As String
		<System.Xml.Serialization.XmlElement(ElementName:="DRIVER_NAME")> _
		Public Property DriverName() As String
			Get
				Return _DriverName
			End Get
			Set(ByVal value As String)
				_DriverName = value
			End Set
		End Property
		Private _DriverName As String
		''' <summary>
		''' Bound to the element TRANSPORT_COAST, so renaming the element breaks reading existing
		''' XML; the cost remains unparsed text, and arithmetic needs an explicit conversion by the
		''' caller.
		''' </summary>
		<System.Xml.Serialization.XmlElement(ElementName:="TRANSPORT_COAST")> _
		Public Property TransportCost() As String
			Get
				Return _TransportCost
			End Get
			Set(ByVal value As String)
				_TransportCost = value
			End Set
		End Property
		Private _TransportCost As String
		''' <summary>
		''' ReceptionInfo and ReceiverInfo are separate free-text elements, read and written
		''' independently.
		''' </summary>
		<System.Xml.Serialization.XmlElement(ElementName:="RECEPTION_INFO")> _
		Public Property ReceptionInfo() As String
			Get
				Return _ReceptionInfo
			End Get
			Set(ByVal value As String)
				_ReceptionInfo = value
			End Set
		End Property
		Private _ReceptionInfo As String
		<System.Xml.Serialization.XmlElement(ElementName:="RECEIVER_INFO")> _
		Public Property ReceiverInfo() As String
			Get
				Return _ReceiverInfo
			End Get
			Set(ByVal value As String)
				_ReceiverInfo = value
			End Set
		End Property
		Private _ReceiverInfo As String
		''' <summary>
		''' Like the other dates, kept as raw text; an empty element gives an empty string rather
		''' than Nothing.
		''' </summary>
		<System.Xml.Serialization.XmlElement(ElementName:="DELIVERY_DATE")> _
		Public Property DeliveryDate() As String
			Get
				Return _DeliveryDate
			End Get
			Set(ByVal value As String)
				_DeliveryDate = value
			End Set
		End Property
		Private _DeliveryDate As String
		''' <summary>
		''' Status is a string here too, so no set of allowed values is enforced.
		''' </summary>
		<System.Xml.Serialization.XmlElement(ElementName:="STATUS")> _
		Public Property Status() As String
			Get
				Return _Status
			End Get
			Set(ByVal value As String)
				_Status = value
			End Set
		End Property
		Private _Status As String
		''' <summary>
		''' Mapped from SELER_UN_ID, whose spelling must be kept for the value to bind.
		''' </summary>
		<System.Xml.Serialization.XmlElement(ElementName:="SELER_UN_ID")> _
		Public Property SellerUnId() As String
			Get
				Return _SellerUnId
			End Get
			Set(ByVal value As String)
				_SellerUnId = value
			End Set
		End Property
		Private _SellerUnId As String
		''' <summary>
		''' Held as text, so an empty element and a missing one give different values: an empty
		''' string versus Nothing.
		''' </summary>
		<System.Xml.Serialization.XmlElement(ElementName:="PAR_ID")> _
		Public Property ParId() As String
			Get
				Return _ParId
			End Get
			Set(ByVal value As String)
				_ParId = value
			End Set
		End Property
		Private _ParId As String
		<System.Xml.Serialization.XmlElement(ElementName:="CAR_NUMBER")> _
		Public Property CarNumber() As String
			Get
				Return _CarNumber
			End Get
			Set(ByVal value As String)
				_CarNumber = value
			End Set
		End Property
		Private _CarNumber As String
		''' <summary>
		''' BeginDate, like CreateDate, DeliveryDate and CloseDate, is a string, so ordering these
		''' dates needs parsing by the caller.
		''' </summary>
		<System.Xml.Serialization.XmlElement(ElementName:="BEGIN_DATE")> _
		Public Property BeginDate() As String
			Get
				Return _BeginDate
			End Get
			Set(ByVal value As String)
				_BeginDate = value
			End Set
		End Property
		Private _BeginDate As String
		<System.Xml.Serialization.XmlElement(ElementName:="TRAN_COST_PAYER")> _
		Public Property TranCostPayer() As String
			Get
				Return _TranCostPayer
			End Get
			Set(ByVal value As String)
				_TranCostPayer = value
			End Set
		End Property
		Private _TranCostPayer As String
		''' <summary>
		''' An identifier and its text counterpart are held as two independent strings, and nothing
		''' keeps TransId and TransTXT consistent.
		''' </summary>
		<System.Xml.Serialization.XmlElement(ElementName:="TRANS_ID")> _
		Public Property TransId() As String
			Get
				Return _TransId
			End Get
			Set(ByVal value As String)
				_TransId = value
			End Set
		End Property
		Private _TransId As String
		<System.Xml.Serialization.XmlElement(ElementName:="TRANS_TXT")> _
		Public Property TransTXT() As String
			Get
				Return _TransTXT
			End Get
			Set(ByVal value As String)
				_TransTXT = value
			End Set
		End Property
		Private _TransTXT As String
		<System.Xml.Serialization.XmlElement(ElementName:="COMMENT")> _
		Public Property Comment() As String
			Get
				Return _Comment
			End Get
			Set(ByVal value As String)
				_Comment = value
			End Set
		End Property
		Private _Comment As String
		''' <summary>
		''' FullAmount and FullAmountTXT are stored separately, so neither is derived from the other
		''' or from the goods amounts.
		''' </summary>
		<System.Xml.Serialization.XmlElement(ElementName:="FULL_AMOUNT")> _
		Public Property FullAmount() As String
			Get
				Return _FullAmount
			End Get
			Set(ByVal value As String)
				_FullAmount = value
			End Set
		End Property
		Private _FullAmount As String
		<System.Xml.Serialization.XmlElement(ElementName:="FULL_AMOUNT_TXT")> _
		Public Property FullAmountTXT() As String
			Get
				Return _FullAmountTXT
			End Get
			Set(ByVal value As String)
				_FullAmountTXT = value
			End Set
		End Property
		Private _FullAmountTXT As String
		<System.Xml.Serialization.XmlElement(ElementName:="CLOSE_DATE")> _
		Public Property CloseDate() As String
			Get
				Return _CloseDate
			End Get
			Set(ByVal value As String)
				_CloseDate = value
			End Set
		End Property
		Private _CloseDate As String
		<System.Xml.Serialization.XmlElement(ElementName:="S_USER_ID")> _
		Public Property SUserId() As String
			Get
				Return _SUserId
			End Get
			Set(ByVal value As String)
				_SUserId = value
			End Set
		End Property
		Private _SUserId As String
		''' <summary>
		''' A string rather than Boolean, so values such as 1, 0, true or false are all accepted
		''' without a conversion error.
		''' </summary>
		<System.Xml.Serialization.XmlElement(ElementName:="IS_CONFIRMED")> _
		Public Property IsConfirmed() As String
			Get
				Return _IsConfirmed
			End Get
			Set(ByVal value As String)
				_IsConfirmed = value
			End Set
		End Property
		Private _IsConfirmed As String
		''' <summary>
		''' Kept as text like the other dates, with no relation enforced between the confirmation
		''' date and IsConfirmed.
		''' </summary>
		<System.Xml.Serialization.XmlElement(ElementName:="CONFIRMATION_DATE")> _
		Public Property ConfirmationDate() As String
			Get
				Return _ConfirmationDate
			End Get
			Set(ByVal value As String)
				_ConfirmationDate = value
			End Set
		End Property
		Private _ConfirmationDate As String
		<System.Xml.Serialization.XmlElement(ElementName:="SELLER_TIN")> _
		Public Property SellerTIN() As String
			Get
				Return _SellerTIN
			End Get
			Set(ByVal value As String)
				_SellerTIN = value
			End Set
		End Property
		Private _SellerTIN As String
		<System.Xml.Serialization.XmlElement(ElementName:="SELLER_NAME")> _
		Public Property SellerName() As String
			Get
				Return _SellerName
			End Get
			Set(ByVal value As String)
				_SellerName = value
			End Set
		End Property
		Private _SellerName As String
	End Class
End Namespace
