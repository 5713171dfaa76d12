Imports System.Web
Imports System.Web.SessionState

Namespace DomainModel
Public Class PaymentData
    Implements IRequiresSessionState

#Region "properties"
    Public Property OrderCode() As String
        Get
            Return _orderCode
        End Get
        Set(ByVal value As String)
            If (value.Trim() = "") Then
                Throw New ECommerceProExceptions.PaymentDataOrderCodeInitializationMissingException()
            Else
                _orderCode = value
            End If
        End Set
    End Property
    Public Property Total() As Double
        Get
            Return _total
        End Get
        Set(ByVal value As Double)
            If (value <= 0) Then
                Throw New ECommerceProExceptions.PaymentDataTotalIsNegativeException()
            End If
            _total = value
        End Set
    End Property


    Public Property Currency() As String
        Get
            Return _Currency
        End Get
        Set(ByVal value As String)
            _Currency = value
        End Set
    End Property

    Public Property KIN() As String

        Get
            Return _KIN
        End Get
        Set(ByVal value As String)
            If (value.Trim() = "") Then

                Throw New ECommerceProExceptions.PaymentDataKINInitializationMissingException()
            Else
                _KIN = value
            End If
        End Set
    End Property
#End Region

#Region "constructors"
    ''' <summary>
    ''' Creates an instance of type PaymentData
    ''' </summary>
    ''' <param name="bFromSession">
    ''' Optional parameter; True means Initialize props from sesssion object,
    ''' False - will do nothing.
    ''' </param>
    ''' <remarks>
    ''' call always like that: new PaymentData() or new PaymentData(true) because
    ''' default behavior is to create empty object.
    ''' </remarks>
    Public Sub New(Optional ByVal bFromSession As Boolean = False)
        If (bFromSession = True) Then
            If (System.Web.HttpContext.Current.Session("PaymentData") IsNot Nothing) Then
                With CType(System.Web.HttpContext.Current.Session("PaymentData"), PaymentData)
                    OrderCode = .OrderCode
                    Total = .Total
                    KIN = .KIN
                    Currency = .Currency
                End With
            End If
        End If
    End Sub
#End Region

#Region "methods"
    ''' <summary>
    ''' Save state in the user session
    ''' </summary>
    Public Sub SaveState()
        HttpContext.Current.Session.Contents("PaymentData") = Me
    End Sub


#End Region

#Region "private variables"
    Private _orderCode As String
    Private _total As Double
    Private _KIN As String
    Private _Currency As String
#End Region

End Class
End Namespace
