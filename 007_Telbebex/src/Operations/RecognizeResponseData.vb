' Holds the result of a recognition operation as plain data. A RecognizeResponseData carries
' client and supplier identity values, each wrapped in its own ValueData, plus a list of
' RecognizedDataItem rows. No member does any work: every property reads or writes its backing
' field directly, with no validation, copying or defaults, so whoever fills these objects decides
' what is valid.
Namespace Operations
''' <summary>
''' Each of the six party properties is a separate ValueData reference that starts as Nothing, so
''' callers must check the wrapper for Nothing before reading its Value.
''' </summary>
Public Class RecognizeResponseData

    Private _ClientEIK As ValueData
    Private _ClientVatNumber As ValueData
    Private _ClientName As ValueData
    Private _SupplierEIK As ValueData
    Private _SupplierVatNumber As ValueData
    Private _SupplierName As ValueData
    ''' <summary>
    ''' Starts as Nothing, not an empty list, until a list is assigned, so check for Nothing before
    ''' iterating or adding rows. The setter stores the caller's list reference, so later changes to
    ''' that list are visible here.
    ''' </summary>
    Private _StandardizedTable As List(Of RecognizedDataItem)

    Public Property ClientEIK As ValueData
        Get
            Return _ClientEIK
        End Get
        Set(ByVal value As ValueData)
            _ClientEIK = value
        End Set
    End Property

    Public Property ClientVatNumber As ValueData
        Get
            Return _ClientVatNumber
        End Get
        Set(ByVal value As ValueData)
            _ClientVatNumber = value
        End Set
    End Property

    Public Property ClientName As ValueData
        Get
            Return _ClientName
        End Get
        Set(ByVal value As ValueData)
            _ClientName = value
        End Set
    End Property

    Public Property SupplierEIK As ValueData
        Get
            Return _SupplierEIK
        End Get
        Set(ByVal value As ValueData)
            _SupplierEIK = value
        End Set
    End Property

    Public Property SupplierVatNumber As ValueData
        Get
            Return _SupplierVatNumber
        End Get
        Set(ByVal value As ValueData)
            _SupplierVatNumber = value
        End Set
    End Property

    Public Property SupplierName As ValueData
        Get
            Return _SupplierName
        End Get
        Set(ByVal value As ValueData)
            _SupplierName = value
        End Set
    End Property

    Public Property StandardizedTable As List(Of RecognizedDataItem)
        Get
            Return _StandardizedTable
        End Get
        Set(ByVal value As List(Of RecognizedDataItem))
            _StandardizedTable = value
        End Set
    End Property

End Class

''' <summary>
''' Wraps one string so that each recognized party field is an object, not a bare string. Value is
''' stored exactly as assigned, with no trimming or null replacement.
''' </summary>
Public Class ValueData
    Private _Value As String

    Public Property Value As String
        Get
            Return _Value
        End Get
        Set(ByVal value As String)
            _Value = value
        End Set
    End Property
End Class
''' <summary>
''' One recognized row of the standardized table. Properties of value types (Integer, Decimal)
''' default to 0 when unset, so an unset field looks the same as a real zero.
''' </summary>
Public Class RecognizedDataItem

    Private _BatchID As Integer
    ''' <summary>
    ''' Code, PaperItemID, Subject and VATPrice are typed Object, so they may hold any type or
    ''' Nothing; convert them and check their type before use.
    ''' </summary>
    Private _Code As Object
    Private _Confidence As Integer
    Private _CurrencyID As Integer
    Private _CurrencyRate As Integer
    ''' <summary>
    ''' Stays Nothing until a value is assigned.
    ''' </summary>
    Private _Description As String
    Private _Discount As Decimal
    Private _ID As Integer
    Private _PaperItemID As Object
    ''' <summary>
    ''' Quantity, RowTotal and Discount are Decimal, but Total and UnitPrice are String, so
    ''' arithmetic that mixes them must first parse the strings and handle text that does not parse.
    ''' </summary>
    Private _Quantity As Decimal
    Private _RowTotal As Decimal
    Private _Subject As Object
    ''' <summary>
    ''' Kept as text exactly as assigned, so it need not match RowTotal.
    ''' </summary>
    Private _Total As String
    Private _UnitPrice As String
    Private _VATPrice As Object

    Public Property BatchID As Integer
        Get
            Return _BatchID
        End Get
        Set(value As Integer)
            _BatchID = value
        End Set
    End Property

    Public Property Code As Object
        Get
            Return _Code
        End Get
        Set(value As Object)
            _Code = value
        End Set
    End Property

    Public Property Confidence As Integer
        Get
            Return _Confidence
        End Get
        Set(value As Integer)
            _Confidence = value
        End Set
    End Property

    Public Property CurrencyID As Integer
        Get
            Return _CurrencyID
        End Get
        Set(value As Integer)
            _CurrencyID = value
        End Set
    End Property

    Public Property CurrencyRate As Integer
        Get
            Return _CurrencyRate
        End Get
        Set(value As Integer)
            _CurrencyRate = value
        End Set
    End Property

    Public Property Description As String
        Get
            Return _Description
        End Get
        Set(value As String)
            _Description = value
        End Set
    End Property

    Public Property Discount As Decimal
        Get
            Return _Discount
        End Get
        Set(value As Decimal)
            _Discount = value
        End Set
    End Property

    Public Property ID As Integer
        Get
            Return _ID
        End Get
        Set(value As Integer)
            _ID = value
        End Set
    End Property

    Public Property PaperItemID As Object
        Get
            Return _PaperItemID
        End Get
        Set(value As Object)
            _PaperItemID = value
        End Set
    End Property

    Public Property Quantity As Decimal
        Get
            Return _Quantity
        End Get
        Set(value As Decimal)
            _Quantity = value
        End Set
    End Property

    Public Property RowTotal As Decimal
        Get
            Return _RowTotal
        End Get
        Set(value As Decimal)
            _RowTotal = value
        End Set
    End Property

    Public Property Subject As Object
        Get
            Return _Subject
        End Get
        Set(value As Object)
            _Subject = value
        End Set
    End Property

    Public Property Total As String
        Get
            Return _Total
        End Get
        Set(value As String)
            _Total = value
        End Set
    End Property

    Public Property UnitPrice As String
        Get
            Return _UnitPrice
        End Get
        Set(value As String)
            _UnitPrice = value
        End Set
    End Property

    Public Property VATPrice As Object
        Get
            Return _VATPrice
        End Get
        Set(value As Object)
            _VATPrice = value
        End Set
    End Property

End Class
End Namespace
