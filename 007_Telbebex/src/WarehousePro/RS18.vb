' Describes a receipt request and its parts as XML-serializable classes, whose public read/write
' properties are what System.Xml.Serialization writes and reads. Receipt holds integer header
' codes, a decimal total and discount, nested objects for location, operator, partner, owner,
' payment, scripts and an extended report, and a list of items. Property(Of T) pairs any value
' with error text. Both carry XmlRoot with an empty namespace, so either can be a document root,
' while ReceiptExtendedReport appears only nested.
Imports System.Xml.Serialization

Namespace WarehousePro

''' <summary>
''' Помощен информационен обект.
''' </summary>
''' <typeparam name="T">Базов тип</typeparam>
''' <remarks></remarks>
<Serializable()>
<XmlType(AnonymousType:=True)>
<XmlRoot([Namespace]:="", IsNullable:=False)>
Public Class [Property](Of T)

    ''' <summary>
    ''' The wrapped value, serialized through Field.
    ''' </summary>
    Private m_Field As T

    ''' <summary>
    ''' Съдържа информацията за грешка при обмен на данните.
    ''' </summary>
    ''' <remarks></remarks>
    Private m_Error As String

    ''' <summary>
    ''' Plain pass-through with no check on the value.
    ''' </summary>
    Public Property Field() As T
        Set
            Me.m_Field = Value
        End Set
        Get
            Return (Me.m_Field)
        End Get
    End Property

    ''' <summary>
    ''' Bracketed because Error is a VB keyword; the element is still named Error.
    ''' </summary>
    Public Property [Error]() As String
        Set
            Me.m_Error = Value
        End Set
        Get
            Return (Me.m_Error)
        End Get
    End Property
End Class

''' <summary>
''' Root request object whose members are plain get/set, so whoever fills it must keep Total
''' consistent with Items and Payment.
''' </summary>
<Serializable()>
<XmlType(AnonymousType:=True), _
     XmlRoot([Namespace]:="", IsNullable:=False)>
Public Class Receipt
    ''' <summary>
    ''' От коя система се идва. За нашия случай "ФП".
    ''' </summary>
    ''' <remarks></remarks>
    Private m_SenderField As String

    ''' <summary>
    ''' Country is kept as a plain integer; nothing here maps it to a country enum.
    ''' </summary>
    Private m_CountryField As Integer

    ''' <summary>
    ''' Тип на касова бележка.
    ''' </summary>
    ''' <remarks></remarks>
    Private m_ReceiptTypeField As Integer

    ''' <summary>
    ''' Идентификатор
    ''' </summary>
    ''' <remarks></remarks>
    Private m_AcctField As Integer

    ''' <summary>
    ''' Тип на операцията.
    ''' </summary>
    ''' <remarks></remarks>
    Private m_OpertypeField As Integer

    ''' <summary>
    ''' Обща сума на касовата бележка.
    ''' </summary>
    ''' <remarks></remarks>
    Private m_TotalField As Decimal

    ''' <summary>
    ''' Търговско място.
    ''' </summary>
    ''' <remarks></remarks>
    Private m_LocationField As ReceiptLocation

    ''' <summary>
    ''' Оператор.
    ''' </summary>
    ''' <remarks></remarks>
    Private m_OperatorField As ReceiptOperator

    ''' <summary>
    ''' Клиент.
    ''' </summary>
    ''' <remarks></remarks>
    Private m_PartnerField As ReceiptPartner

    Private m_OwnerField As ReceiptOwner

    ''' <summary>
    ''' Артикули.
    ''' </summary>
    ''' <remarks></remarks>
    Private m_ItemsField As List(Of ReceiptItem)

    ''' <summary>
    ''' Плащания.
    ''' </summary>
    ''' <remarks></remarks>
    Private m_PaymentField As ReceiptPayment

    Private m_ReceiptExtendedReportField As ReceiptExtendedReport

    ''' <summary>
    ''' Принтиране на скриптови данни.
    ''' </summary>
    ''' <remarks></remarks>
    Private m_ScriptsField As ReceiptScripts

    ''' <summary>
    ''' Скриптова информация, за дадена бележка.
    ''' </summary>
    ''' <remarks></remarks>
    Private m_ScriptInfoField As ReceiptScriptInfoData

    ''' <summary>
    ''' Указва дали изходът на ФП ще ползва portmon.ocx.
    ''' </summary>
    ''' <remarks></remarks>
    Private m_NeedPortmon As Boolean = False

    ''' <summary>
    ''' Starts at 0, so a receipt without a discount serializes Discount as 0.
    ''' </summary>
    Private m_Discount As Decimal = 0

    Public Property Sender() As String
        Get
            Return Me.m_SenderField
        End Get
        Set
            Me.m_SenderField = Value
        End Set
    End Property

    Public Property Country() As Integer
        Get
            Return Me.m_CountryField
        End Get
        Set
            Me.m_CountryField = Value
        End Set
    End Property

    Public Property ReceiptType() As Integer
        Get
            Return Me.m_ReceiptTypeField
        End Get
        Set
            Me.m_ReceiptTypeField = Value
        End Set
    End Property

    Public Property Acct() As Integer
        Get
            Return Me.m_AcctField
        End Get
        Set
            Me.m_AcctField = Value
        End Set
    End Property

    Public Property Opertype() As Integer
        Get
            Return Me.m_OpertypeField
        End Get
        Set
            Me.m_OpertypeField = Value
        End Set
    End Property

    Public Property Total() As Decimal
        Get
            Return Me.m_TotalField
        End Get
        Set
            Me.m_TotalField = Value
        End Set
    End Property

    Public Property Location() As ReceiptLocation
        Get
            Return Me.m_LocationField
        End Get
        Set
            Me.m_LocationField = Value
        End Set
    End Property

    ''' <summary>
    ''' Bracketed because Operator is a VB keyword; the element is named Operator.
    ''' </summary>
    Public Property [Operator]() As ReceiptOperator
        Get
            Return Me.m_OperatorField
        End Get
        Set
            Me.m_OperatorField = Value
        End Set
    End Property

    Public Property Partner() As ReceiptPartner
        Get
            Return Me.m_PartnerField
        End Get
        Set
            Me.m_PartnerField = Value
        End Set
    End Property

    Public Property Owner() As ReceiptOwner
        Get
            Return Me.m_OwnerField
        End Get
        Set
            Me.m_OwnerField = Value
        End Set
    End Property

    ''' <summary>
    ''' Each list entry is written as an Item element inside Items; with IsNullable False, a Nothing
    ''' entry is left out rather than written as nil.
    ''' </summary>
    <XmlArrayItem("Item", IsNullable:=False)>
    Public Property Items() As List(Of ReceiptItem)
        Get
            Return Me.m_ItemsField
        End Get
        Set
            Me.m_ItemsField = Value
        End Set
    End Property

    Public Property Payment() As ReceiptPayment
        Get
            Return Me.m_PaymentField
        End Get
        Set
            Me.m_PaymentField = Value
        End Set
    End Property

    Public Property Scripts() As ReceiptScripts
        Get
            Return Me.m_ScriptsField
        End Get
        Set
            Me.m_ScriptsField = Value
        End Set
    End Property

    Public Property ScriptInfo() As ReceiptScriptInfoData
        Get
            Return Me.m_ScriptInfoField
        End Get
        Set
            Me.m_ScriptInfoField = Value
        End Set
    End Property

    Public Property ExtendedReport() As ReceiptExtendedReport
        Get
            Return Me.m_ReceiptExtendedReportField
        End Get
        Set
            Me.m_ReceiptExtendedReportField = Value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to False through m_NeedPortmon.
    ''' </summary>
    Public Property PortMonitor() As Boolean
        Get
            Return Me.m_NeedPortmon
        End Get
        Set
            Me.m_NeedPortmon = Value
        End Set
    End Property

    Public Property Discount() As Decimal
        Get
            Return Me.m_Discount
        End Get
        Set
            Me.m_Discount = Value
        End Set
    End Property
End Class

''' <summary>
''' Has no XmlRoot, so it appears only as the ExtendedReport element nested in Receipt.
''' </summary>
<Serializable(), _
     XmlType(AnonymousType:=True)>
Public Class ReceiptExtendedReport
    ''' <summary>
    ''' Report kind as a plain integer; no enum is applied here.
    ''' </summary>
    Private reportField As Integer

    Private fromField As Decimal

    Private toField As Decimal

    Public Property Report() As Integer
        Get
            Return Me.reportField
        End Get
        Set
            Me.reportField = Value
        End Set
    End Property

    ''' <summary>
    ''' Range bounds are decimals, and nothing here checks that From is not above To.
    ''' </summary>
    Public Property From() As Decimal
        Get
            Return Me.fromField
        End Get
        Set
            Me.fromField = Value
        End Set
    End Property

    ''' <summary>
    ''' Bracketed because To is a VB keyword; the element is named To.
    ''' </summary>
    Public Property [To]() As Decimal
        Get
            Return Me.toField
        End Get
        Set
            Me.toField = Value
        End Set
    End Property
End Class
End Namespace
