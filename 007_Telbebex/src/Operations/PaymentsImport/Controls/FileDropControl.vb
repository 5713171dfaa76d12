' Keeps one file path in _fileName, taken from a file dropped on the control or picture box, or
' chosen in the dialog a picture-box click opens.
Namespace Operations.PaymentsImport.Controls
Public Class FileDropControl
    Private _fileName As String = String.Empty

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub FileDropControl_DragEnter(sender As Object, e As DragEventArgs) Handles Me.DragEnter, pictureBox.DragEnter
        ' Drops are refused once CanBeParsed accepts the stored path, or when no file list is
        ' dragged.
        If CanBeParsed(_fileName) OrElse Not e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.None
        Else
            e.Effect = DragDropEffects.Copy
        End If
    End Sub

    Private Sub FileDropControl_DragDrop(sender As Object, e As DragEventArgs) Handles Me.DragDrop, pictureBox.DragDrop
        ' With several files dropped, only the first path is kept.
        _fileName = CType(e.Data.GetData(DataFormats.FileDrop, False), String()).First()
    End Sub

    Private Sub ButtonOpen_Click(sender As Object, e As EventArgs) Handles pictureBox.Click
        If openFileDialog.ShowDialog() = DialogResult.OK Then
            _fileName = openFileDialog.FileName
        End If
    End Sub

End Class
End Namespace
