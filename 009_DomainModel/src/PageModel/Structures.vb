' Declares plain data carriers spread over several namespaces: a banner record, a set of
' SMTP-named mail settings, a table column name and definition pair, an order snapshot, and enums
' for password retrieval outcomes and a menu or tree view choice. None of them has behaviour;
' callers fill and read the public fields directly.
Namespace PageModel

Public Structure Banner
    Public BannerID As Integer
    Public NavigateUrl As String
    Public ImageUrl As String
    Public Url As String
    Public Description As String
    Public Impressions As Integer
    Public Company As String
    Public ContactPerson As String
    Public Telephone As String
    Public Address As String
    Public Email As String
    Public ExpiredDate As DateTime
    Public Position As Integer
    Public Keyword As String

End Structure

End Namespace

Namespace Tools

Public Structure EmailConfiguration
    Public SmtpHost As String
    Public SmtpUser As String
    Public SmtpPort As Integer
    Public SmtpPassword As String
    Public SmtpSubject As String
    Public SmtpSender As String
    Public Recipients As String
    Public Message As String

End Structure

End Namespace

Namespace DataContext

    ''' <summary>
    ''' Members declared with Dim inside a Structure are public, so these fields are as open as the
    ''' Public ones above.
    ''' </summary>
    Public Structure TableColumn
        Dim ColumnName As String
        Dim ColumnDefinition As String
    End Structure

End Namespace

Namespace DomainModel

''' <summary>
''' Only Success is numbered explicitly; NonExistingEmail and EmailError follow as 2 and 3.
''' </summary>
Public Enum PasswordRetrievalStatus
    Success = 1
    NonExistingEmail
    EmailError
End Enum

''' <summary>
''' Fields declared with Dim are public here as well.
''' </summary>
Public Structure EcommerceOrderData
    Dim CustomerID As Integer
    Dim OrderRealTime As Date
    Dim DeliveryAddress As String
    Dim OrderComment As String
    Dim OrderCode As String
End Structure

End Namespace

Namespace eCommerceControls
Public Enum ViewModeOptions
    Menu = 1
    Tree = 2
End Enum
End Namespace
