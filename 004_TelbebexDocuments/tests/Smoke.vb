Imports System.IO
Imports Xunit

Public Class SmokeTests
    <Fact>
    Public Sub Smoke()
        Dim folder As String = NewFolder()
        Dim xl As Object = CreateObject("Excel.Application")
        Dim book As Object = xl.Workbooks.Add()
        For i As Integer = 1 To (book.Worksheets.Count - 1)
            If book.Sheets(i).name.substring(0, 5).ToLowerInvariant() = "sheet" Then
                xl.DisplayAlerts = False
                book.sheets(i).delete()
            End If
        Next
        Dim sheet As Object = book.ActiveSheet
        sheet.Range("A1").Font.Size = 14
        sheet.Range("A1").Font.Bold = True
        sheet.Range("A1").Value = "Title"
        With sheet.Range("B3")
            .HorizontalAlignment = 3
            .ColumnWidth = (100 / .Width) * .ColumnWidth + 2
            .font.bold = True
            .interior.color = RGB(192, 192, 192)
            .value = "Head"
            .borders.weight = 2
        End With
        sheet.Range("Z4").Value = "Caption"
        sheet.Range("Z5").Value = "Group"
        book.SaveAs(Path.Combine(folder, "t.xls"))
        xl.Quit()
        Dim engine As New xlsgen.CoXlsEngine
        Dim wb As xlsgen.IXlsWorkbook = engine.OpenInMemory(Path.Combine(folder, "t.xls"), engine.helpers.ILockBytes_New, xlsgen.enumExcelTargetVersion.xlExcelVersion2008)
        Console.WriteLine("sheets " & wb.WorksheetCount & " A1=" & wb.WorksheetByIndex(1).Label(1, 1) & " Z4=" & wb.WorksheetByIndex(1).Label(4, 26) & " B3=" & wb.WorksheetByIndex(1).Label(3, 2) & " name=" & wb.WorksheetByIndex(1).Name)
        wb.Close()
        Dim nb As xlsgen.IXlsWorkbook = engine.[New](Path.Combine(folder, "n.xls"))
        Dim ws = nb.AddWorksheet("Telbebex")
        Dim st = ws.NewStyle : st.Font.Size = 14 : st.Font.Bold = 1 : st.Apply()
        ws.Label(1, 1) = "X" : ws.Float(2, 2) = 1.5 : ws.Number(3, 2) = 7
        Dim r = ws.NewRange("B2:B3") : r.Style.Font.Bold = True : r.Style.Pattern.BackgroundColor = RGB(192, 192, 192) : r.Apply()
        ws.Columns("B2:C2").AutoFit = True
        nb.Close()
        Console.WriteLine("new exists " & File.Exists(Path.Combine(folder, "n.xls")) & " used=" & engine.OpenInMemory(Path.Combine(folder, "n.xls"), Nothing, 3).WorksheetByIndex(1).UsedRange.FullRange)
        Dim wd As Object = CreateObject("Word.Application")
        Dim doc As Object = wd.Documents.Add()
        Dim rng As Object = doc.Range
        Dim tbl As Object = doc.Tables.Add(rng, 2, 2)
        tbl.Cell(1, 1).Range = "H1"
        tbl.Cell(1, 1).Width = 40
        rng.Text = "a" & vbTab & "b" & vbCrLf & "c" & vbTab & "d" & vbCrLf
        rng.ConvertToTable(ControlChars.Tab)
        wd.DisplayAlerts = True
        doc.SaveAs(Path.Combine(folder, "t.doc"))
        Console.WriteLine("doc " & New FileInfo(Path.Combine(folder, "t.doc")).Length)
    End Sub
End Class
