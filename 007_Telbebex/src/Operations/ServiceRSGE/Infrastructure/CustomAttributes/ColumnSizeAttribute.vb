' Marks a property with the DataGridView auto-size mode for the column bound to it.
' ColumnSizeDTOAdapter reads this attribute and uses AllCells for properties without it.
Imports System.Windows.Forms

Namespace Operations.ServiceRSGE.Infrastructure.CustomAttributes
    ''' <summary>
    ''' AllowMultiple False keeps one mode per property, which the adapter's single-attribute lookup
    ''' relies on.
    ''' </summary>
    <AttributeUsage(AttributeTargets.Property, Inherited:=False, AllowMultiple:=False)>
    Public Class ColumnSizeAttribute
        Inherits Attribute


        Private _AutoSizeColumnMode As DataGridViewAutoSizeColumnMode

        Public Sub New(dataGridViewAutoSizeColumnMode As DataGridViewAutoSizeColumnMode)
            _AutoSizeColumnMode = dataGridViewAutoSizeColumnMode
        End Sub

        Public ReadOnly Property AutoSizeColumnMode As DataGridViewAutoSizeColumnMode
            Get
                Return _AutoSizeColumnMode
            End Get
        End Property
    End Class
End Namespace
