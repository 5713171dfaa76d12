' Writes the first table of the inherited dsExport data set to ExportFileName in the application
' data folder as tab-separated text, one line per row, in Windows-1251, overwriting any earlier
' file. The constructor passes the database and VAT flag to GenericXMLExport and fixes the file
' name.
Imports System.IO
Namespace WarehousePro
Public Class AjurLExport
    Inherits GenericXMLExport

    Public Sub New(ByVal dbApp As Telbebex.Data.Database, ByVal inclVAT As Boolean)
        MyBase.New(dbApp, inclVAT)
        ExportFileName = "Ajur-L.txt"
    End Sub


    Protected Overrides Sub GenerateExportFile()

        Dim windows1251 As Text.Encoding = System.Text.Encoding.GetEncoding(1251)
        Dim fileWriter As New IO.StreamWriter(System.IO.Path.Combine(Telbebex.Common.CommonModule.GetApplicationDataPath, _
                                ExportFileName), False, windows1251)
        Try

        Dim exportTable As DataTable = dsExport.Tables(0)

        For Each rowData As DataRow In dsExport.Tables(0).Rows
            For i As Integer = 0 To exportTable.Columns.Count - 1
                If i = exportTable.Columns.Count - 1 Then
                    ' Null cells become empty fields, and the last column gets no trailing tab.
                    fileWriter.Write(CStr(If(rowData.IsNull(i), "", rowData(i))))
                Else
                    fileWriter.Write(CStr(If(rowData.IsNull(i), "", rowData(i))) & vbTab)
                End If
            Next
            fileWriter.WriteLine()
        Next

        Finally
        fileWriter.Close()
        End Try

    End Sub

End Class
End Namespace
