Imports System.IO

Namespace Operations.PaymentsImport.Controls
Partial Class FileDropControl

    ''' <summary>
    ''' Whether the path names an existing file of a kind the bank import reads (the open dialog's
    ''' filter: txt, xlsx, xls, csv).
    ''' </summary>
    Private Function CanBeParsed(ByVal fileName As String) As Boolean
        If String.IsNullOrEmpty(fileName) OrElse Not File.Exists(fileName) Then Return False
        Return New String() {".txt", ".xlsx", ".xls", ".csv"}.Contains(Path.GetExtension(fileName).ToLowerInvariant())
    End Function

End Class
End Namespace
