' Holds the fields of one receipt record as plain read-write properties: operation type, account,
' receipt number, date, receipt type, device ID string, description and total. Every property only
' reads or writes its private field, with no checks or conversions, so callers must validate
' values before assigning them. The object shares no state and needs no order of calls, and unset
' fields keep their .NET defaults.
Option Strict Off
Option Explicit On

Imports Telbebex.Common

Namespace WarehousePro
Public Class ECRData
    Private _operType As CommonModule.TOperType
    Property OperType() As CommonModule.TOperType
        Get
            Return _operType
        End Get
        Set(ByVal value As CommonModule.TOperType)
            _operType = value
        End Set
    End Property

    ''' <summary>
    ''' Stays 0 until assigned, so a zero account cannot be told apart from an unset one.
    ''' </summary>
    Private _acct As Integer
    Property Acct() As Integer
        Get
            Return _acct
        End Get
        Set(ByVal value As Integer)
            _acct = value
        End Set
    End Property

    Private _receiptID As Integer
    Property ReceiptID() As Integer
        Get
            Return _receiptID
        End Get
        Set(ByVal value As Integer)
            _receiptID = value
        End Set
    End Property

    ''' <summary>
    ''' Unset, this holds Date.MinValue (January 1 of year 1), not the current date.
    ''' </summary>
    Private _receiptDate As Date
    Property ReceiptDate() As Date
        Get
            Return _receiptDate
        End Get
        Set(ByVal value As Date)
            _receiptDate = value
        End Set
    End Property

    ''' <summary>
    ''' Unset, this holds the enum's zero value, whether or not that value is a named member.
    ''' </summary>
    Private _receiptType As DeviceManagerSettings.CommonEnums.ReceiptTypes
    Property ReceiptType() As DeviceManagerSettings.CommonEnums.ReceiptTypes
        Get
            Return _receiptType
        End Get
        Set(ByVal value As DeviceManagerSettings.CommonEnums.ReceiptTypes)
            _receiptType = value
        End Set
    End Property

    ''' <summary>
    ''' The ECRID and Description strings stay Nothing until assigned, so callers should check
    ''' before using string methods on them.
    ''' </summary>
    Private _ECRID As String
    Property ECRID() As String
        Get
            Return _ECRID
        End Get
        Set(ByVal value As String)
            _ECRID = value
        End Set
    End Property

    Private _description As String
    Property Description() As String
        Get
            Return _description
        End Get
        Set(ByVal value As String)
            _description = value
        End Set
    End Property

    ''' <summary>
    ''' A Double stores binary fractions, so a sum like 0.1 + 0.2 gives 0.30000000000000004 and
    ''' needs rounding before display or comparison.
    ''' </summary>
    Private _total As Double
    Property Total() As Double
        Get
            Return _total
        End Get
        Set(ByVal value As Double)
            _total = value
        End Set
    End Property
End Class
End Namespace
