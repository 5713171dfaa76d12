' Declares two nested value types for the form: one holds an operation's header (date, partner,
' object, user, total, operation type), the other one goods line. Both are plain auto-property
' holders with no logic.
Imports System.ComponentModel

Namespace Operations
Partial Public Class DocumentsManagerForm
    Inherits Telbebex.Controls.MIForm
#Region "Structures"
    Partial Friend Structure OperationResultInfo
        ''' <summary>
        ''' As a structure, each assignment copies every field, so editing a copy leaves the
        ''' original unchanged.
        ''' </summary>
        Public Property OperationDate As Date
        Public Property PartnerID As Integer
        Public Property PartnerName As String
        Public Property ObjectID As Integer
        Public Property ObjectName As String
        Public Property UserID As Integer
        Public Property UserName As String
        Public Property TotalAmount As Double
        Public Property OperType As Common.CommonModule.TOperType
    End Structure

    Friend Structure OperationItemInfo
        Public Property GoodID As Integer
        Public Property GoodName As String
        Public Property Measure As String
        Public Property Price As Double
        Public Property Quantity As Double
        ''' <summary>
        ''' Amount is stored on its own; nothing here derives it from Price and Quantity.
        ''' </summary>
        Public Property Amount As Double
    End Structure
#End Region
#Region "Methodes"
#Region "Run"
#End Region
#End Region
#Region "Events"
#Region "Private"

#Region "Service"
#End Region
#End Region
#End Region
End Class
End Namespace
