Imports System.ComponentModel

Namespace Operations
Partial Public Class DocumentsManagerForm
    Inherits Telbebex.Controls.MIForm
#Region "Structures"
    Partial Friend Structure OperationResultInfo
        ''' <summary>
        ''' One row of the operations list. OperationDate, PartnerName, ObjectName, UserName and
        ''' TotalAmount are looked up by name in the header-click sort, so renaming one means
        ''' changing that Select Case too.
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

    ''' <summary>
    ''' One goods line under an operation. Of these fields, only GoodName is used as a sort key.
    ''' </summary>
    Friend Structure OperationItemInfo
        Public Property GoodID As Integer
        Public Property GoodName As String
        Public Property Measure As String
        Public Property Price As Double
        Public Property Quantity As Double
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
    ''' <summary>
    ''' Rebuilds the operations list in a new order when a header is clicked. Nothing happens until
    ''' dtsOperations exists, or for any column whose Name is not listed below.
    ''' </summary>
    Private Sub dgvOperations_ColumnHeaderMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs)
        If dtsOperations Is Nothing Then Return
        Dim indx As Integer = e.ColumnIndex = 0
        Dim objs As List(Of OperationResultInfo) = dgvOperations_DataSource
        ' Columns are matched by Name rather than position, so reordering them is harmless.
        ' Renaming one in the designer silently turns off its sorting.
        Select Case dgvOperations.Columns(e.ColumnIndex).Name
            Case "Text"
                If indx = ListSortDirection.Ascending Then
                    ' OrderBy is stable, so rows with equal keys keep their current relative
                    ' order. ToList hands over a new list rather than the one being read.
                    ChangeOperationsSortDirection(objs.OrderBy(Function(obj) obj.Acct).ToList, e.ColumnIndex, SortOrder.Ascending)
                Else
                    ChangeOperationsSortDirection(objs.OrderByDescending(Function(obj) obj.Acct).ToList, e.ColumnIndex, SortOrder.Descending)
                End If
            Case "InvoiceNumber"
                If indx = ListSortDirection.Ascending Then
                    ChangeOperationsSortDirection(objs.OrderBy(Function(obj) obj.InvoiceNumber).ToList, e.ColumnIndex, SortOrder.Ascending)
                Else
                    ChangeOperationsSortDirection(objs.OrderByDescending(Function(obj) obj.InvoiceNumber).ToList, e.ColumnIndex, SortOrder.Descending)
                End If
            Case "OperationDate"
                If indx = ListSortDirection.Ascending Then
                    ChangeOperationsSortDirection(objs.OrderBy(Function(obj) obj.OperationDate).ToList, e.ColumnIndex, SortOrder.Ascending)
                Else
                    ChangeOperationsSortDirection(objs.OrderByDescending(Function(obj) obj.OperationDate).ToList, e.ColumnIndex, SortOrder.Descending)
                End If
            Case "PartnerName"
                If indx = ListSortDirection.Ascending Then
                    ' With the default string comparer, a Nothing PartnerName sorts before every
                    ' other name when ascending.
                    ChangeOperationsSortDirection(objs.OrderBy(Function(obj) obj.PartnerName).ToList, e.ColumnIndex, SortOrder.Ascending)
                Else
                    ChangeOperationsSortDirection(objs.OrderByDescending(Function(obj) obj.PartnerName).ToList, e.ColumnIndex, SortOrder.Descending)
                End If
            Case "ObjectName"
                If indx = ListSortDirection.Ascending Then
                    ChangeOperationsSortDirection(objs.OrderBy(Function(obj) obj.ObjectName).ToList, e.ColumnIndex, SortOrder.Ascending)
                Else
                    ChangeOperationsSortDirection(objs.OrderByDescending(Function(obj) obj.ObjectName).ToList, e.ColumnIndex, SortOrder.Descending)
                End If
            Case "UserName"
                If indx = ListSortDirection.Ascending Then
                    ChangeOperationsSortDirection(objs.OrderBy(Function(obj) obj.UserName).ToList, e.ColumnIndex, SortOrder.Ascending)
                Else
                    ChangeOperationsSortDirection(objs.OrderByDescending(Function(obj) obj.UserName).ToList, e.ColumnIndex, SortOrder.Descending)
                End If
            Case "TotalAmount"
                If indx = ListSortDirection.Ascending Then
                    ChangeOperationsSortDirection(objs.OrderBy(Function(obj) obj.TotalAmount).ToList, e.ColumnIndex, SortOrder.Ascending)
                Else
                    ChangeOperationsSortDirection(objs.OrderByDescending(Function(obj) obj.TotalAmount).ToList, e.ColumnIndex, SortOrder.Descending)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' In the goods list, only the "Text" column can be sorted, and it sorts by GoodName.
    ''' </summary>
    Private Sub dsItems_ColumnHeaderMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs)
        If dtsItems Is Nothing Then Return
        Dim indx As Integer = e.ColumnIndex = 0
        Dim objs As List(Of OperationItemInfo) = dgvItems_DataSource
        Select Case dgvItems.Columns(e.ColumnIndex).Name
            Case "Text"
                If indx = ListSortDirection.Ascending Then
                    ChangeItemsSortDirection(objs.OrderBy(Function(obj) obj.GoodName).ToList, e.ColumnIndex, SortOrder.Ascending)
                Else
                    ChangeItemsSortDirection(objs.OrderByDescending(Function(obj) obj.GoodName).ToList, e.ColumnIndex, SortOrder.Descending)
                End If
        End Select
    End Sub
#End Region
#End Region
#End Region
End Class
End Namespace
