' Holds a document exchanged between two companies as plain data. DocumentDto carries the header
' fields, a recipient and a sender company that each have a list of Address entries, and lists of
' line details and accountings. None of the classes has logic, a constructor or an initializer, so
' every list and reference property stays Nothing until a caller or a deserializer sets it.
Imports Newtonsoft.Json

Public Class DocumentDto

    ''' <summary>
    ''' Companyrecipient and Companysender declare the same property names but are separate types.
    ''' Email and VatNumber are String here and Object on the sender, so a value of one type cannot
    ''' be assigned to a property of the other.
    ''' </summary>
    Public Property CompanyRecipient As Companyrecipient

    Public Property CompanySender As Companysender

    Public Property DocumentDetails As List(Of Documentdetail)

    Public Property Accountings As List(Of Accounting)

    ''' <summary>
    ''' Without a JsonProperty attribute, Newtonsoft.Json reads and writes this under the key
    ''' "_Date". Like DueDate, it is a non-nullable Date, so it holds Date.MinValue when never set.
    ''' </summary>
    Public Property _Date As Date

    Public Property Term As String

    Public Property DueDate As Date

    Public Property DocumentType As String

    ''' <summary>
    ''' An Object-typed property accepts any JSON value. Newtonsoft.Json fills it with a primitive,
    ''' a JToken for objects and arrays, or Nothing for null, so a caller must check the runtime
    ''' type before use.
    ''' </summary>
    Public Property AccountingDate As Object

    Public Property SourceDocumentNumber As Object

    Public Property SourceDocumentDate As Object

    Public Property SourceProtocolNumber As Object

    Public Property SourceProtocolDate As Object

    Public Property DealDestination As String

    Public Property Description As Object

    Public Property DealTerms As String

    Public Property PaymentType As String

    Public Property DocumentFormat As String

    Public Property ReasonForNonCharging As Object

    ''' <summary>
    ''' Amounts and the IsPaid flag are strings. A caller must parse them before any arithmetic or
    ''' comparison; for example, "12.50" needs converting before it can be summed.
    ''' </summary>
    Public Property TotalAmount As String

    Public Property TotalVatAmount As String

    Public Property IsPaid As String

    Public Property PaidAmount As String

    Public Property PaymentDate As Object

    Public Property UniqueSaleNumber As Object

    Public Property ReceiptNumber As Object

    Public Property FiscalMemoryNumber As Object

    Public Property MainDocumentId As String

    Public Property ReversalReason As Object

    Public Property ReversalAcompaningDocumentDate As Object

    Public Property ReversalAcompaningDocumentNumber As Object

    Public Property ReversalAcompaningDocumentUSN As Object

    Public Property ReversalAcompaningDocumentFiscalMemoryNumber As Object

    Public Property UploadedBy As String

    Public Property DownloadedBy As List(Of Object)

    Public Property Name As Object

    Public Property ContactName As Object

    Public Property PersonInCharge As Object

    Public Property EIK As Object

    Public Property VatNumber As Object

    Public Property Identifier As String

End Class

Public Class Companyrecipient

    Public Property Address As List(Of Address)

    Public Property BankAccounts As List(Of Object)

    Public Property Name As String

    Public Property NameEnglish As Object

    Public Property ContactNameEnglish As Object

    Public Property UploadedBy As String

    Public Property DownloadedBy As List(Of Object)

    Public Property ContactName As Object

    Public Property Email As String

    Public Property Phone As String

    Public Property DueDays As String

    Public Property Code As Object

    Public Property PersonInCharge As String

    Public Property EIK As String

    Public Property Bulstat As Object

    Public Property VatNumber As String

    Public Property Account As Object

    Public Property CompanyAccounts As Object

End Class

Public Class Address

    Public Property Location As String

    Public Property Country As String

    Public Property ContactName As Object

    Public Property City As String

    Public Property PhoneNumber As String

    ''' <summary>
    ''' PostalCode is Object, so a JSON number arrives as a numeric value and a quoted code arrives
    ''' as a String.
    ''' </summary>
    Public Property PostalCode As Object

End Class

Public Class Companysender

    Public Property Address As List(Of Address)

    Public Property BankAccounts As List(Of Object)

    Public Property Name As String

    Public Property NameEnglish As Object

    Public Property ContactNameEnglish As Object

    Public Property UploadedBy As String

    Public Property DownloadedBy As List(Of Object)

    Public Property ContactName As Object

    Public Property Email As Object

    Public Property Phone As String

    Public Property DueDays As String

    Public Property Code As Object

    Public Property PersonInCharge As String

    Public Property EIK As String

    Public Property Bulstat As Object

    Public Property VatNumber As Object

    Public Property Account As Object

    Public Property CompanyAccounts As Object

End Class
