' Sets each DataGridView column's AutoSizeMode from the ColumnSizeAttribute on the property of T
' that the column binds to. ApplyCustomAttribute walks the columns and matches each
' DataPropertyName to a property of T. It then reads that property's attribute, falling back to
' AllCells if the attribute is absent.
Imports System.Reflection
Imports System.Windows.Forms
Imports Telbebex.Operations.ServiceRSGE.Infrastructure.CustomAttributes
Imports Telbebex.Operations.ServiceRSGE.Infrastructure.DTOAdapters.Interfaces

Namespace Operations.ServiceRSGE.Infrastructure.DTOAdapters
    Friend Class ColumnSizeDTOAdapter(Of T As Class)
        Implements IDTOAdapter
        ''' <summary>
        ''' Every column must bind to a property of T. A column whose DataPropertyName matches none,
        ''' such as an added unbound column, throws and leaves the earlier columns already resized.
        ''' </summary>
        Public Sub ApplyCustomAttribute(ByRef columns As DataGridViewColumnCollection) Implements IDTOAdapter.ApplyCustomAttribute
            For Each column As DataGridViewColumn In columns
                column.AutoSizeMode = GetColumnSizeModeByPropertyName(column.DataPropertyName)
            Next
        End Sub

        Private Function GetColumnSizeModeByPropertyName(bindingDataPropertyName As String) As DataGridViewAutoSizeColumnMode
            ' Matches names exactly and case-sensitively against public properties, so "date" does
            ' not find "Date".
            Dim propertyInfo As PropertyInfo = GetType(T).GetProperties().FirstOrDefault(Function(propertyItem) propertyItem.Name = bindingDataPropertyName)

            If propertyInfo Is Nothing Then
                Throw New CustomAttributeFormatException(String.Format("Property with the name: {0} doesn't exist in the type: {1}", bindingDataPropertyName, GetType(T)))
            End If

            Return ExtractColumnSizeModeFromProperty(propertyInfo)
        End Function

        Private Function ExtractColumnSizeModeFromProperty(propertyInfo As PropertyInfo) As DataGridViewAutoSizeColumnMode
            Dim customAttribute As Attribute = Attribute.GetCustomAttribute(propertyInfo, GetType(ColumnSizeAttribute))

            If customAttribute Is Nothing Then
                ' Untagged properties size to all cells.
                Return DataGridViewAutoSizeColumnMode.AllCells
            End If

            Return DirectCast(customAttribute, ColumnSizeAttribute).AutoSizeColumnMode
        End Function
    End Class
End Namespace
