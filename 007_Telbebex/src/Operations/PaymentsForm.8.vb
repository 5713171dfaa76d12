' Fills an Excel workbook with a partner block, the active user's own company block and one row
' per payment, saves it back to the same path and then opens it with its associated program.
' GetExcelFileName asks for the path with a save dialog and returns an empty string on cancel.
' ExportToExcel drives Excel through COM interop and uses GetEXCELColumn to turn column numbers
' into cell letters. The isExporting flag is set while each Excel or process step runs and is
' cleared in every Finally.
Imports System.ComponentModel
Imports Telbebex.Common.CommonModule
Imports Telbebex.Controls
Imports Telbebex.Controls.MIMessageBox
Imports Telbebex.Resources
Imports System.Threading
Imports System.Globalization

Namespace Operations

    Partial Public Class PaymentsForm

        Inherits Telbebex.Controls.MIForm

#Region "Fields"
#End Region

#Region "Enums"

        Private Enum ObjectRestrict
            None
            Hide
            Forbidden
        End Enum
#End Region

#Region "Methods"

        ''' <summary>
        ''' Expects dsExcel to hold a "partners" table, of which only the first row is read, and a
        ''' "payments" table whose columns are written left to right from column C. It disposes
        ''' dsExcel before returning, so the caller must not use the DataSet afterwards.
        ''' </summary>
        Private Sub ExportToExcel(ByVal filePath As String, ByVal dsExcel As DataSet)
            Dim Sum As Double
            Dim oCulture As CultureInfo = Thread.CurrentThread.CurrentCulture
            ' This is the character code of "C", so payment column j lands in the column whose
            ' code is j + 67.
            Dim colLetter As Integer = 67
            ' The first payment row is written to sheet row 17 and each later payment goes one row
            ' further down.
            Dim row As Integer = 17
            Dim dtExcel As DataTable = Nothing
            Dim success As Boolean = True
            Dim data As Telbebex.Common.CommonModule.TObjectRegistration
            Dim objReg As Nomenclatures.ObjectsRegistrations
            Dim xlApp As Microsoft.Office.Interop.Excel.Application
            Dim xlBook As Microsoft.Office.Interop.Excel.Workbook
            Dim xlSheet As Microsoft.Office.Interop.Excel.Worksheet

            Try
                isExporting = True
                ' Switching to en-US makes Format(..., "0.00") use a dot as the decimal separator,
                ' while copying back the user's DateTimeFormat keeps dates unchanged.
                Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")
                Thread.CurrentThread.CurrentCulture.DateTimeFormat = oCulture.DateTimeFormat

                Try
                    ' Reuses a running Excel instance. An exception here means none can be attached
                    ' (COMException; NotImplementedException where there is no COM), so a new one is created.
                    xlApp = DirectCast(System.Runtime.InteropServices.Marshal.GetActiveObject("Excel.Application"), Microsoft.Office.Interop.Excel.Application)
                Catch excp As Exception
                    xlApp = CType(CreateObject("Excel.Application"), Microsoft.Office.Interop.Excel.Application)
                End Try

                xlApp.Visible = False
                xlBook = xlApp.Workbooks.Open(filePath)
                xlSheet = DirectCast(xlBook.ActiveSheet, Microsoft.Office.Interop.Excel.Worksheet)
            Catch excp As Exception
                MIMessageBox.Show(Dictionary.GetResource("strExcelError"), Dictionary.GetResource("strWarning"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
                Return
            Finally
                isExporting = False
            End Try

            Try
                isExporting = True
                dtExcel = dsExcel.Tables("partners")
                ' If the partners table is empty, Rows(0) throws and the general handler below
                ' reports the export error.
                xlSheet.Range("G5").Value = dtExcel.Rows(0)("Company").ToString
                xlSheet.Range("G6").Value = dtExcel.Rows(0)("Bulstat").ToString
                xlSheet.Range("G7").Value = dtExcel.Rows(0)("City").ToString
                xlSheet.Range("G8").Value = dtExcel.Rows(0)("Address").ToString
                xlSheet.Range("G9").Value = dtExcel.Rows(0)("MOL").ToString
                xlSheet.Range("G10").Value = dtExcel.Rows(0)("Phone").ToString

                ' The sender block in D24:D29 comes from the active user's default registration.
                objReg = New Nomenclatures.ObjectsRegistrations(dbApplication, dbReplication, config)
                objReg.Load()
                data = objReg.DefaultObject(config.ActiveUserID, False)
                xlSheet.Range("D24").Value = data.Company
                xlSheet.Range("D25").Value = data.Bulstat
                xlSheet.Range("D26").Value = data.City
                xlSheet.Range("D27").Value = data.Address
                xlSheet.Range("D28").Value = data.MOL
                xlSheet.Range("D29").Value = data.Phone


                If Not IsNothing(objReg) Then objReg.Dispose()

                dtExcel = dsExcel.Tables("payments")

                ' Inserts Count - 1 rows at row 18, making room for every payment below row 17.
                ' For example, 3 payments give 2 inserts and fill rows 17 to 19, and any content
                ' below moves down by 2.
                For i As Integer = 1 To dtExcel.Rows.Count - 1
                    xlSheet.Range("C18", "C18").EntireRow.Insert()
                Next

                For i As Integer = 0 To dtExcel.Rows.Count - 1
                    For j As Integer = 0 To dtExcel.Columns.Count - 1
                        Dim value As String = dtExcel.Rows(i)(j).ToString
                        ' Example: j = 0 gives "C17" for the first row, and j = 24 gives code 91,
                        ' which GetEXCELColumn maps to "AA".
                        Dim cell As String = GetEXCELColumn(j + colLetter) & (row + i)

                        Select Case dtExcel.Columns(j).ColumnName
                            Case "Acct", "Invoice"
                                If value.Length > 0 Then
                                    ' Pads a value to 10 characters with leading zeros, so "123"
                                    ' becomes "0000000123". Empty values are left empty.
                                    value = StrDup(10 - value.Length, "0") & value
                                End If
                                xlSheet.Range(cell).HorizontalAlignment = 1

                            Case "DUEDOC", "Remaining"
                                ' CDbl throws on an empty or non-numeric value, which ends the
                                ' export through the general handler.
                                value = Format(CDbl(value), "0.00")
                                xlSheet.Range(cell).HorizontalAlignment = 4

                            Case "Date", "Enddate"
                                value = value.Trim
                                xlSheet.Range(cell).HorizontalAlignment = 3

                            Case Else
                                xlSheet.Range(cell).HorizontalAlignment = 1
                        End Select
                        xlSheet.Range(cell).Value = value


                        ' Sums the raw Remaining values rather than the formatted text.
                        If dtExcel.Columns(j).ColumnName = "Remaining" Then
                            Sum = Sum + CDbl(dtExcel.Rows(i)(j))
                        End If
                    Next j
                Next i

                ' With 3 payments the total goes to I21, which is 17 + 3 + 1, one row below the
                ' last data row.
                xlSheet.Range("I" & (row + dtExcel.Rows.Count + 1)).Value = Format(Sum, "0.00")

                ' Turning alerts off lets SaveAs overwrite the existing file without a prompt in
                ' the hidden Excel window.
                xlApp.DisplayAlerts = False

                xlBook.SaveAs(filePath)

            Catch comEx As System.ComponentModel.Win32Exception
                MIMessageBox.Show(Dictionary.GetResource("strExcelError"), Dictionary.GetResource("strWarning"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
                success = False
            Catch excp As Exception
                ErrorReport.ShowError(excp, "PaymentsForm.ExportToExcel", Dictionary.GetResource("strExportError"))
                MsgBox(excp.ToString)
                success = False
            Finally
                ' Cleanup and culture restore run on both success and failure. The workbook closes
                ' without saving: on success SaveAs has saved it, and on failure no save prompt may
                ' wait in the hidden Excel window.
                If Not xlBook Is Nothing Then xlBook.Close(False)

                If Not IsNothing(xlApp) Then
                    xlApp.Quit()
                    ' Releasing the COM reference and calling GC.Collect drop the interop
                    ' references so the Excel process can exit after Quit.
                    If System.Runtime.InteropServices.Marshal.IsComObject(xlApp) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(xlApp)
                    xlSheet = Nothing
                    xlBook = Nothing
                    xlApp = Nothing
                End If
                GC.Collect()

                Thread.CurrentThread.CurrentCulture = oCulture

                If Not IsNothing(dtExcel) Then dtExcel.Dispose()
                If Not IsNothing(dsExcel) Then dsExcel.Dispose()

                isExporting = False
            End Try
            ' The file is opened through the shell, which starts whatever program is associated
            ' with its extension.
            If success Then
                Try
                    isExporting = True
                    Dim proc As New Process
                    proc.StartInfo.FileName = filePath
                    proc.Start()
                Catch comEx As System.ComponentModel.Win32Exception
                    MIMessageBox.Show(Dictionary.GetResource("strExcelError"), Dictionary.GetResource("strWarning"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
                Catch excp As Exception
                    ErrorReport.ShowError(excp, "PaymentsForm.ExportToExcel", Dictionary.GetResource("strExportError"))
                Finally
                    isExporting = False
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Converts a character code to a column name. Codes 65 to 90 give A to Z, and higher codes
        ''' give two letters: 91 gives "AA" and 117 gives "BA". The first letter is (n \ 26) and the
        ''' second is n mod 26, where n = code - 91.
        ''' </summary>
        Private Function GetEXCELColumn(ByVal ASCII_ltr As Integer) As String
            Dim ASCII_ltrs As String = Chr(ASCII_ltr)
            If ASCII_ltr > 90 Then
                ASCII_ltrs = Chr(65 + ((ASCII_ltr - 90 - 1) \ 26)) & Chr(65 + (ASCII_ltr - 90 - 1) - (26 * ((ASCII_ltr - 90 - 1) \ 26)))
            End If
            Return ASCII_ltrs
        End Function

        ''' <summary>
        ''' The dialog starts in the application data folder with "Due_Notice.xls" proposed, and
        ''' returns the chosen path or String.Empty when the dialog is not confirmed with OK.
        ''' </summary>
        Private Function GetExcelFileName() As String
            Dim dlg As MIFileDialog
            Dim fileName As String
            fileName = "Due_Notice.xls"

            dlg = New MIFileDialog(MIFileDialog.WindowType.SaveFileDialog, btnNotice.Text, GetApplicationDataPath)
            dlg.FileTypes = New String() {"*.xls"}
            dlg.DefaultFileName = fileName
            dlg.ShowDialog()

            If dlg.DialogResult = Windows.Forms.DialogResult.OK Then
                fileName = dlg.FileName
            Else
                fileName = String.Empty
            End If
            dlg.Dispose()
            Return fileName
        End Function

#End Region

    End Class


End Namespace
