' Types that are XML-serialised to hold a receipt. ReceiptResult is the root: it holds type,
' total, IDs, date and a ScriptInfo block of text fields. ReceiptItem holds one line,
' ReceiptPayment holds an amount per payment kind, and ReceiptScripts holds four arrays of text
' rows. ItemIdentifier and Serial are left out of the XML as plain strings; Base64 CDATA wrappers
' stand in for them.
Imports System.Xml
Imports Telbebex.Common.CommonModule
Imports System.Xml.Serialization

Namespace WarehousePro
<Serializable()>
<XmlType(AnonymousType:=True)> _
Public Class ReceiptItem
  Public Property FreeText As String
  Public Property IsFreeItem As Boolean
  Public Property Code As String
  Public Property Name As String
  Public Property Price As Decimal
  Public Property Quantity As Decimal
  Public Property TaxGroup As String
  Public Property TaxPercent As Decimal
  Public Property Description As String
  Public Property Measure As String
  Public Property Discount As Decimal
  Public Property GTIN As String
  Public Property SubjectSign As Integer
  Public Property PaymentSign As Integer

  ''' <summary>
  ''' XmlIgnore leaves this out of the XML, so only ItemIdentifierCDATA appears, under the element
  ''' name ItemIdentifier.
  ''' </summary>
  <XmlIgnore>
  Public Property ItemIdentifier As String

  <XmlElement("ItemIdentifier")>
  Public Property ItemIdentifierCDATA As XmlCDataSection
    Get
      ' A new XmlDocument is used only to create the CDATA node. Nothing is turned into an empty
      ' string first, so the getter always has a section to return.
      Dim doc As New XmlDocument()
      Return doc.CreateCDataSection(Base64Encode(CStr(IIf(ItemIdentifier Is Nothing, String.Empty, ItemIdentifier))))
    End Get
    Set(value As XmlCDataSection)
      ' The value read is Base64 decoded before it is stored.
      ItemIdentifier = System.Text.Encoding.UTF8.GetString(Convert.FromBase64String(value.Value))
    End Set
  End Property

  Public Property LabelType As Integer
  Public Property Prefix As String

  <XmlIgnore>
  Public Property Serial As String

  <XmlElement("Serial")>
  Public Property SerialCDATA As XmlCDataSection
    Get
      Dim doc As New XmlDocument()
      Return doc.CreateCDataSection(Base64Encode(CStr(IIf(Serial Is Nothing, String.Empty, Serial))))
    End Get
    Set(value As XmlCDataSection)
      ' Convert.FromBase64String throws FormatException on text that is not valid Base64, so a
      ' malformed Serial element fails the whole read.
      Serial = System.Text.Encoding.UTF8.GetString(Convert.FromBase64String(value.Value))
    End Set
  End Property
End Class

<Serializable()>
<XmlType(AnonymousType:=True)> _
Public Class ReceiptOperator
  Public Property Code As String
  Public Property Name As String
  Public Property Group As String

End Class

<Serializable()>
<XmlType(AnonymousType:=True)> _
Public Class ReceiptLocation
  Public Property Code As String
  Public Property Name As String
  Public Property Group As String
End Class

''' <summary>
''' The client and the owner of a receipt as elements of their own; the back ends send them in the
''' ScriptInfo text instead, so they stay empty.
''' </summary>
<Serializable()>
<XmlType(AnonymousType:=True)> _
Public Class ReceiptPartner
End Class

<Serializable()>
<XmlType(AnonymousType:=True)> _
Public Class ReceiptOwner
End Class

''' <summary>
''' One amount per payment kind.
''' </summary>
<Serializable()>
<XmlType(AnonymousType:=True)> _
Public Class ReceiptPayment
  Public Property Cash As Decimal
  Public Property Card As Decimal
  Public Property Bank As Decimal
  Public Property Voucher As Decimal
  Public Property ElectronicPoints As Decimal
  Public Property Other1 As Decimal
  Public Property Other2 As Decimal
  Public Property Other3 As Decimal
  Public Property Other4 As Decimal
  Public Property Advanced As Decimal
End Class

<Serializable()>
<XmlType(AnonymousType:=True)>  _
<XmlRoot(Namespace:="", IsNullable:=False)> _
Public Class ReceiptResult
  Public Property Sender As String
  Public Property Country As Integer
  Public Property ReceiptType As Integer
  Public Property Acct As Integer
  Public Property Opertype As Integer
  ''' <summary>
  ''' Refund and AdvancePayment pass through. Any other Opertype integer, including one that matches
  ''' no member, becomes Sale.
  ''' </summary>
  Public ReadOnly Property OperationType As TOperType
    Get
      Select Case Opertype
        Case TOperType.Refund
          Return TOperType.Refund
        Case TOperType.AdvancePayment
          Return TOperType.AdvancePayment
        Case Else
          Return TOperType.Sale
      End Select
    End Get
  End Property

  Public Property Total As Double
  Public Property ECRID As String
  Public Property ReceiptID As String

  ''' <summary>
  ''' Setting the date also sets ReceiptOADate, for example 1 January 1900 at 12:00 gives 2.5.
  ''' Assigning ReceiptOADate directly does not change this date, so the two can differ.
  ''' </summary>
  Public Property ReceiptDate As Date
    Set(value As Date)
      m_receiptDate = value
      ReceiptOADate = value.ToOADate
    End Set

    Get
      Return m_receiptDate
    End Get
  End Property

  Public Property ReceiptOADate As Double
  Public Property [Error] As String

  Public Property ExtendedReportType As Integer

  Public Property FMID As String

  ''' <summary>
  ''' Backing field for ReceiptDate, needed because its setter also writes ReceiptOADate.
  ''' </summary>
  Private m_receiptDate As Date

  Public Property ScriptInfo As ReceiptScriptInfoData

End Class

<Serializable()>
<XmlType(AnonymousType:=True)> _
Public Class ReceiptScriptInfoData
  Public Property Caption As String
  Public Property Partner As String
  Public Property [Object] As String
  Public Property Table As String
  Public Property [Operator] As String
  Public Property User As String
  Public Property Owner As String
  Public Property Item As String
  Public Property Total As String
  Public Property VAT As String
  Public Property Discount As String
  Public Property Invoice As String
  Public Property SDC As String
  Public Property UTM As String
  Public Property Common As String
  Public Property UniqueSaleNumber As String

  ''' <summary>
  ''' Фискален номер на рефундиран касов бон
  ''' </summary>
  Public Property RefundFMID As String
  Public Property RefundReason As String

  Public Property ReceiptID As String

  ''' <summary>
  ''' A plain Date with no matching OLE Automation value, unlike ReceiptResult.ReceiptDate.
  ''' </summary>
  Public Property ReceiptDate As Date
End Class

<Serializable()>
<XmlType(AnonymousType:=True)> _
Public Class ReceiptScripts
  ''' <summary>
  ''' Each string is written as a Row element inside an element named after the property.
  ''' </summary>
  <XmlArrayItem("Row", IsNullable:=False)>
  Public Property Headers As String()
  <XmlArrayItem("Row", IsNullable:=False)>
  Public Property Details As String()
  <XmlArrayItem("Row", IsNullable:=False)>
  Public Property Totals As String()
  <XmlArrayItem("Row", IsNullable:=False)>
  Public Property Footers As String()
End Class
End Namespace
