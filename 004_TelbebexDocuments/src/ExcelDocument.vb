' Opens an existing workbook in Excel through COM interop and prints or previews it, first handing
' a text parameter to the workbook's PassParameter macro. The constructor either reuses a running
' Excel instance or starts one. It saves the thread's culture and switches it to en-US; the print
' calls and Dispose put the saved culture back. Dispose quits Excel only if it started it, and
' otherwise closes just the workbook. Shared helpers read catalogue metadata from .xls files
' through the xlsgen engine without Excel. ExternalApplication starts a separate program with
' arguments taken from the first row of an OperationHeader table, and looks up its display name in
' the registry.
Imports System.ComponentModel
Imports System.IO
Imports System.Globalization
Imports System.Runtime.InteropServices
Imports System.Threading
Imports System.Windows.Forms
Imports Telbebex.Controls
Imports Excel = Microsoft.Office.Interop.Excel

Public Class ExcelDocument
    Implements IDisposable

    Private disposedValue As Boolean = False        ' To detect redundant calls
    ''' <summary>
    ''' Caller's culture, saved just before the switch to en-US; it stays Nothing when the file does
    ''' not exist, so every later restore is skipped.
    ''' </summary>
    Private currentCulture As CultureInfo
    ''' <summary>
    ''' Excel instance used by the print calls: either the one found through GetActiveObject or one
    ''' created by the constructor.
    ''' </summary>
    Private m_xlsApp As Excel.Application
    Private m_xlsWbk As Excel.Workbook
    ''' <summary>
    ''' True only when the constructor created the Excel instance itself; Dispose uses it to choose
    ''' between Quit and closing just the workbook.
    ''' </summary>
    Private m_ownsApp As Boolean = False

    ''' <summary>
    ''' Filter used by GetExcelDocumentDetails, which decides by whether the file name starts with
    ''' "templateowner".
    ''' </summary>
    Friend Enum DocumentTypeStruct
        All
        Templates
        OwnersOnly
    End Enum

    ''' <summary>
    ''' Metadata returned by GetExcelDocumentDetails and GetWorkSheetInfo; GetExcelDocumentDetails
    ''' fills FilePath with the bare file name, not the full path.
    ''' </summary>
    Public Structure ExcelDocumentsDetails
        Public Caption As String
        Public Description As String
        Public Type As String
        Public FilePath As String
        Public Country As String
        Public VisualStyle As Common.CommonModule.TDocStyles
        Public Author As String
    End Structure

    ''' <summary>
    ''' Construction never throws, because every step is inside the outer Try. On a missing file or
    ''' a COM failure the error is only shown, and m_xlsApp or m_xlsWbk can be left Nothing for
    ''' later calls.
    ''' </summary>
    Public Sub New(ByVal filePath As String)
        Try
            If File.Exists(filePath) Then
                ' Set culture info to en-US
                currentCulture = Thread.CurrentThread.CurrentCulture
                ' From here on this thread runs under en-US until PrintDocument,
                ' PrintPreviewExcelDocument or Dispose restores the saved culture.
                Thread.CurrentThread.CurrentCulture = CultureInfo.CreateSpecificCulture("en-US")
                Try
                    ' Check if excel.application object is created
                    m_xlsApp = CType(System.Runtime.InteropServices.Marshal.GetActiveObject("Excel.Application"), Excel.Application)
                Catch eX As Exception When TypeOf eX Is COMException OrElse TypeOf eX Is NotImplementedException
                    ' Create excel.application object if not created already (Mono has no running
                    ' object table: GetActiveObject is not implemented there)
                    m_xlsApp = New Excel.Application()
                    m_ownsApp = True
                End Try
                ' Set application visible
                m_xlsApp.Visible = True
                ' Set application object to active workbook
                m_xlsWbk = m_xlsApp.Workbooks.Open(filePath)
            Else
                ' A missing file is reported, then the object is disposed at once; currentCulture
                ' is still Nothing, so Dispose changes no culture and has no Excel objects to
                ' close.
                ErrorReport.ShowError(New FileNotFoundException("File not found.", filePath), String.Format("Telbebex.Documents.Outputs.ExcelDocuments.New({0})", filePath), "")
                Dispose()
            End If
        Catch ex As Win32Exception
            ' Show error message
            ErrorReport.ShowError(ex, String.Format("Telbebex.Documents.Outputs.ExcelDocuments.New({0})", filePath), "")
        Catch ex As Exception
            ' Show error message
            ErrorReport.ShowError(ex, String.Format("Telbebex.Documents.Outputs.ExcelDocuments.New({0})", filePath), "")
        End Try
    End Sub

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Runs once. It quits the Excel application held in m_xlsApp only when this object
        ' started it; in an instance picked up through GetActiveObject only the opened workbook
        ' is closed, unsaved.
        If Not Me.disposedValue Then
            If disposing Then
            End If

            ' Set currnet culture
            If currentCulture IsNot Nothing AndAlso Thread.CurrentThread.CurrentCulture IsNot currentCulture Then
                Thread.CurrentThread.CurrentCulture = currentCulture
            End If
            ' Close application objects
            If m_xlsApp IsNot Nothing AndAlso m_ownsApp Then
                m_xlsApp.Quit()
            ElseIf m_xlsWbk IsNot Nothing Then
                m_xlsWbk.Close(False)
            End If
        End If
        Me.disposedValue = True
    End Sub


#Region " IDisposable Support "

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

    ''' <summary>
    ''' Print the Excel document
    ''' </summary>
    ''' <param name="param"></param>
    ''' <param name="printerName"></param>
    ''' <param name="copies"></param>
    ''' <remarks></remarks>
    Public Sub PrintDocument(ByVal param As String, ByVal printerName As String, ByVal copies As Integer)
        ' An empty param skips the macro, and the inner Trim test also skips whitespace-only
        ' values. Any failure of the macro run is ignored, so printing goes ahead, for example
        ' when the workbook has no PassParameter macro.
        If Not param = String.Empty Then
            Try
                If Not String.IsNullOrEmpty(param.Trim()) Then
                    m_xlsApp.ActiveWorkbook.Application.Run("PassParameter", param)
                End If
            Catch ex As Exception
            End Try
        End If
        ' Print the document
        m_xlsWbk.PrintOut(, , copies, , printerName)
        ' Restoring here brings back the caller's culture even though the object is still alive; a
        ' second print call would then run under that culture, not en-US.
        If Not currentCulture Is Nothing Then
            Thread.CurrentThread.CurrentCulture = currentCulture
        End If
    End Sub

    ''' <summary>
    ''' Print Preview for Excel document
    ''' </summary>
    ''' <param name="param"></param>
    ''' <param name="printTable"></param>
    ''' <remarks></remarks>
    Public Sub PrintPreviewExcelDocument(ByVal param As String, Optional ByVal printTable As DataTable = Nothing)
        ' Unlike PrintDocument, param is trimmed without a guard: a Nothing param throws inside
        ' this Try, the error is ignored, and the macro is skipped.
        Try
            If Not String.IsNullOrEmpty(param.Trim()) Then
                m_xlsApp.ActiveWorkbook.Application.Run("PassParameter", param)
            End If
        Catch ex As Exception

        End Try
        Try
            ' The PrintSettings sheet is added at most once per workbook. If it already exists, a
            ' later table is not written, and the earlier contents stay.
            If printTable IsNot Nothing AndAlso Not ContainsSheet("PrintSettings") Then
                ' Sheets.Add on the application adds the new sheet to the active workbook, the one
                ' opened by the constructor.
                Dim sheet As Excel.Worksheet = CType(m_xlsApp.Sheets.Add(), Excel.Worksheet)
                sheet.Name = "PrintSettings"

                With sheet.Cells
                    For i As Integer = 1 To printTable.Rows.Count
                        ' Excel cells are 1-based and DataTable rows 0-based. Row i of the sheet
                        ' takes Path in column A and Copies in column B, so a two-row table fills
                        ' A1:B2.
                        .Item(i, 1) = CStr(printTable.Rows(i - 1).Item("Path"))
                        .Item(i, 2) = CStr(printTable.Rows(i - 1).Item("Copies"))
                    Next i
                End With
                ' The sheet is hidden but stays in the workbook, so the settings remain readable
                ' from inside it.
                sheet.Visible = Excel.XlSheetVisibility.xlSheetHidden
            End If
        Catch ex As Exception
            ' The error is rethrown to the caller; the Finally still restores the culture first.
            Throw
        Finally
            If Not currentCulture Is Nothing Then
                Thread.CurrentThread.CurrentCulture = currentCulture
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Get Excel document information
    ''' </summary>
    ''' <param name="filePath">Document file path</param>
    ''' <param name="documentType">Document type. Templates or Documents</param>
    ''' <returns>ExcelDocumentsDetails</returns>
    ''' <remarks></remarks>
    Friend Shared Function GetExcelDocumentDetails(ByVal filePath As String, Optional ByVal documentType As DocumentTypeStruct = DocumentTypeStruct.All) As ExcelDocumentsDetails
        Dim documentName As String = String.Empty
        ' docType is the required file-name prefix; the Select below sets it to "template",
        ' "templateowner" or empty for All.
        Dim docType As String = "template"
        Dim fileName As String = Path.GetFileName(filePath)
        ' Defaults returned on every early exit: empty strings, the OfficeXP style, and Author
        ' left Nothing.
        Dim info As New ExcelDocumentsDetails With { _
            .Caption = String.Empty, _
            .Country = String.Empty, _
            .Description = String.Empty, _
            .FilePath = String.Empty, _
            .Type = String.Empty, _
            .VisualStyle = Common.CommonModule.TDocStyles.OfficeXP _
        }

        ' Templates rejects names starting with "templateowner", and OwnersOnly accepts only
        ' those. All uses an empty prefix, which every name starts with. Each StartsWith here is
        ' case-sensitive.
        Select Case documentType
            Case DocumentTypeStruct.Templates
                docType = "template"
                If fileName.StartsWith("templateowner") Then Return info
            Case DocumentTypeStruct.OwnersOnly
                docType = "templateowner"
                If Not fileName.StartsWith("templateowner") Then Return info
            Case DocumentTypeStruct.All
                docType = ""
        End Select

        ' Check if the file has wrong .xls extension
        If Not fileName.ToLower().EndsWith("xls") Then Return info


        ' Metadata is read only when the name is longer than the prefix plus three characters;
        ' shorter names keep the defaults. With prefix "template" (8 characters), characters 11 to
        ' 13 are compared with "loc", so "templateabcloc.xls" reads its caption from the sheet
        ' name while "template_abc_x.xls" reads it from the label cell. With the All prefix "",
        ' characters 3 to 5 are tested the same way. The AndAlso length test keeps Substring in
        ' range even though Or evaluates both sides.
        If fileName.Length > docType.Length + 3 Then
            ' Check if the file is for the selected language or if there is no file name for the selected language
            If Not Path.GetFileName(fileName).StartsWith(docType) Or (fileName.Length >= docType.Length + 6 AndAlso fileName.Substring(docType.Length + 3, 3) = "loc") Then
                info = GetWorkSheetInfo(filePath, False)
            Else
                info = GetWorkSheetInfo(filePath, True)
            End If
        End If
        ' FilePath is set even when the length test skipped GetWorkSheetInfo.
        info.FilePath = fileName

        Return info
    End Function

    ''' <summary>
    ''' Get information about caption, description...of Excel document
    ''' </summary>
    ''' <param name="filename">File to be checked</param>
    ''' <param name="isTemplate">Is the specified file a template or document</param>
    ''' <returns>ExcelDocumentsDetails</returns>
    ''' <remarks></remarks>
    Friend Shared Function GetWorkSheetInfo(ByVal filename As String, ByVal isTemplate As Boolean) As ExcelDocumentsDetails
        ' Reads the first worksheet through the xlsgen engine, without Excel. The labels in rows 4
        ' to 8 of column 26 give caption, type, description, country and author. Errors are only
        ' reported, so the caller still gets a struct, with Caption empty if nothing was read.
        Dim info As New ExcelDocumentsDetails
        Dim engine As New xlsgen.CoXlsEngine
        Dim workbook As xlsgen.IXlsWorkbook = Nothing
        Dim obj As New Object

        info.Caption = String.Empty

        Try
            If File.Exists(filename) Then
                workbook = engine.OpenInMemory(filename, obj, xlsgen.enumExcelTargetVersion.xlExcelVersion2008)
                If workbook.WorksheetCount > 0 Then
                    If isTemplate Then
                        ' A template takes its caption from the label at row 4; any other file
                        ' uses the first worksheet's name.
                        info.Caption = workbook.WorksheetByIndex(1).Label(4, 26)
                    Else
                        info.Caption = workbook.WorksheetByIndex(1).Name
                    End If
                    info.Type = workbook.WorksheetByIndex(1).Label(5, 26)
                    info.Description = workbook.WorksheetByIndex(1).Label(6, 26)
                    info.Country = workbook.WorksheetByIndex(1).Label(7, 26)
                    info.Author = workbook.WorksheetByIndex(1).Label(8, 26)
                    info.VisualStyle = Common.CommonModule.TDocStyles.OfficeXP
                End If
            End If
        Catch ex As FileNotFoundException
            ErrorReport.ShowError(ex, "Telbebex.Documents.Outputs.ExcelDocuments.GetWorkSheetInfo()", "")
        Catch ex As Exception
            ErrorReport.ShowError(ex, "Telbebex.Documents.Outputs.ExcelDocuments.GetWorkSheetInfo()", "")
        Finally
            ' The in-memory workbook is closed whether reading succeeded or failed.
            If workbook IsNot Nothing Then workbook.Close()
            workbook = Nothing
            engine = Nothing
        End Try

        Return info
    End Function

    ''' <summary>
    ''' Exact, case-sensitive match on sheet names in the opened workbook; it returns False when no
    ''' workbook was opened.
    ''' </summary>
    Private Function ContainsSheet(ByVal name As String) As Boolean
        If Not m_xlsWbk Is Nothing Then
            For Each sheet As Excel.Worksheet In m_xlsWbk.Sheets
                If sheet.Name = name Then Return True
            Next
        End If
        Return False
    End Function

End Class


''' <summary>
''' Starts an external program for the current operation, and gives it a caption from a registry
''' lookup.
''' </summary>
Public Class ExternalApplication

    Private m_filePath As String
    ''' <summary>
    ''' Stays Nothing with the one-argument constructor. Print then fails inside its Try, and the
    ''' error is only reported.
    ''' </summary>
    Private m_dsSource As DataSet

    Public Structure ExternalExeDetails
        Public Caption As String
        Public Description As String
        Public Type As String
        Public FileName As String
    End Structure

    Public Sub New(ByVal filePath As String)
        m_filePath = filePath
        m_dsSource = Nothing
    End Sub

    Public Sub New(ByVal filePath As String, ByVal sourceDataSet As DataSet)
        m_filePath = filePath
        m_dsSource = sourceDataSet
    End Sub

    ''' <summary>
    ''' Print current operation
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Print(ByVal printerPath As String, ByVal copies As Integer)
        Try
            ' Nothing is started unless the DataSet has an OperationHeader table; only its first
            ' row is read.
            If m_dsSource.Tables.Contains("OperationHeader") Then
                Dim info As New ProcessStartInfo()
                Dim documentNo As String = String.Empty

                ' InvoiceNo wins when the column exists and its trimmed value is not blank;
                ' otherwise ReceiptNo is used. For example, a blank InvoiceNo with ReceiptNo "R7"
                ' gives "R7".
                If m_dsSource.Tables("OperationHeader").Columns.Contains("InvoiceNo") _
                AndAlso Not m_dsSource.Tables("OperationHeader").Rows(0)("InvoiceNo").ToString.Trim() = String.Empty _
                Then
                    documentNo = m_dsSource.Tables("OperationHeader").Rows(0)("InvoiceNo").ToString().Trim()
                Else
                    documentNo = m_dsSource.Tables("OperationHeader").Rows(0)("ReceiptNo").ToString().Trim()
                End If

                ' Document number "123", OperType "S", printer "Printer A" and copies 2 give the
                ' arguments 123 S "Printer A" 2. Only the printer is quoted, so a printer name
                ' with spaces stays one argument.
                With info
                    .FileName = m_filePath
                    .Arguments = documentNo & " "
                    .Arguments &= m_dsSource.Tables("OperationHeader").Rows(0)("OperType").ToString().Trim() & " "
                    .Arguments &= """" & printerPath & """ "
                    .Arguments &= copies
                End With

                ' The program is started without waiting for it to finish.
                Process.Start(info)
            End If
        Catch ex As Exception
            ErrorReport.ShowError(ex, "PrintCenter.ExternalApplication.Print(" & printerPath & ", " & copies & ")", "")
        End Try
    End Sub

    ''' <summary>
    ''' Type and Description are always empty here; only the caption comes from the registry.
    ''' </summary>
    Public Function GetExternalExeDetails() As ExternalExeDetails
        Dim info As New ExternalExeDetails

        info.Caption = GetExternalApplicationNameByPath()
        info.Type = String.Empty
        info.Description = String.Empty
        info.FileName = m_filePath

        Return info
    End Function

    Private Function GetExternalApplicationNameByPath() As String
        Dim appName As String = m_filePath
        Dim regKey As Microsoft.Win32.RegistryKey

        ' Opens the key read-only and looks for a value whose data equals m_filePath; that value's
        ' name becomes the caption. When the key or a matching value is missing, the path itself
        ' is returned.
        regKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\Telbebex\Warehouse Pro\Print Center", False)
        If Not regKey Is Nothing Then
            Dim subKeys As String() = regKey.GetValueNames()
            Dim name As String

            For i As Integer = 0 To subKeys.Length - 1
                name = subKeys(i)
                If regKey.GetValue(name) = m_filePath Then
                    appName = name
                    Exit For
                End If
            Next
            regKey.Close()
        End If

        Return appName
    End Function
End Class
