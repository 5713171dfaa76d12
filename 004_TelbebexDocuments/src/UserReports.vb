' Reads the metadata of user report definitions and prints or previews them through Crystal
' Reports. UserReport loads a definition, either plain XML or a .mur file decrypted in memory by
' Common.Crypto, and takes its fields from the first row of the Report table. UserReportsDocument
' pairs such a definition with the .rpt file of the same base name, and both constructors throw if
' the files are missing. Print and Preview build a MetaDocument, show UsersReportsFilterForm, run
' the SQL it returns, and pass the resulting DataSet to a CrystalReportsDocument.
' GetUserDocumentsDetails merges the details of both files.
Imports Telbebex.Reports.UsersReports
Imports Telbebex.Reports.BaseClasses
Imports Telbebex.Reports.CrystalReports
Imports Telbebex.Common.CommonModule
Imports Telbebex.Data
Imports Telbebex.Setup
Imports Microsoft.Win32
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Windows.Forms


Public Class UserReport
    Implements IDisposable

    Private m_filePath As String
    Private disposedValue As Boolean = False        ' To detect redundant calls

    Public Structure UserReportDetails
        Public Caption As String
        Public Description As String
        Public Type As String
        Public FilePath As String
        Public Country As String
        Public DatabaseType As TDBAccessType
        Public UserLevel As Integer
        Public ViewType As ReportResultViewType
        Public Author As String
    End Structure


    ''' <summary>
    ''' Throws a plain Exception when the file is missing, so an instance only exists for a path
    ''' that was present at construction.
    ''' </summary>
    Public Sub New(ByVal filePath As String)
        m_filePath = filePath

        ' Check if report file is present
        If Not File.Exists(filePath) Then
            Throw New Exception(String.Format("File {0} not found.", filePath))
        End If
    End Sub


#Region " IDisposable Support "

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' No resources are held; disposing only sets the flag.
        If Not Me.disposedValue Then
            If disposing Then
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region


    ''' <summary>
    ''' Get user report file information
    ''' </summary>
    ''' <returns>UserReportsDetails</returns>
    ''' <remarks></remarks>
    Public Function GetUserReportDetails() As UserReportDetails
        ' Caption is read from row 0 without a column check, so a definition without a Caption
        ' column throws. Each other field falls back to an empty value, dbUnknown or 0 when its
        ' column is absent.
        Dim info As New UserReportDetails()
        Dim repDoc As New DataSet

        ' Load the report file
        If m_filePath.Substring(m_filePath.Length - 3).ToLower() = "mur" Then
            repDoc.ReadXml(DecryptMURFile(m_filePath))
        Else
            repDoc.ReadXml(m_filePath)
        End If

        info.FilePath = Path.GetFileName(m_filePath)
        ' Plain definitions always report Txt; UserReportsDocument reports Rep for the same file
        ' when paired with an .rpt.
        info.ViewType = ReportResultViewType.Txt
        info.Country = String.Empty

        ' Only the first row of the Report table is used; further rows are ignored.
        With repDoc.Tables("Report").Rows(0)
            info.Caption = GetResource(.Item("Caption").ToString())

            If .Table.Columns.Contains("Type") Then
                info.Type = GetResource(.Item("Type").ToString())
            Else
                info.Type = String.Empty
            End If

            If .Table.Columns.Contains("Description") Then
                info.Description = GetResource(.Item("Description").ToString())
            Else
                info.Description = String.Empty
            End If

            If .Table.Columns.Contains("DatabaseType") Then
                info.DatabaseType = CType(.Item("DatabaseType"), TDBAccessType)
            Else
                info.DatabaseType = TDBAccessType.dbUnknown
            End If

            If .Table.Columns.Contains("UserLevel") Then
                info.UserLevel = CType(repDoc.Tables("Report").Rows(0).Item("UserLevel"), Integer)
            Else
                info.UserLevel = 0
            End If

            If .Table.Columns.Contains("Author") Then
                info.Author = .Item("Author").ToString()
            Else
                info.Author = String.Empty
            End If
        End With

        Return info
    End Function

    ' Get resource if any
    Private Function GetResource(ByVal value As String) As String
        ' Counts the carets in value and removes all of them only when there are exactly two.
        ' "^Sales^" finds carets at 0 and 6 and becomes "Sales"; "^A^B^" (three) and "Plain"
        ' (none) come back unchanged. Each pass moves lastIndex past the caret just found, and
        ' IndexOf from the string's end returns -1, which stops the loop.
        Dim count As Integer
        Dim lastIndex As Integer
        Dim result As String = value

        count = 0
        lastIndex = 0
        Do While value.IndexOf("^", lastIndex) > -1 Or lastIndex > value.Length
            ' Move the currnet index in the string
            lastIndex = value.IndexOf("^", lastIndex) + 1
            ' Add count to true
            count += 1
        Loop

        If count = 2 Then result = value.Replace("^", "")

        Return result
    End Function

    ''' <summary>
    ''' Decrypts Telbebex User Report file
    ''' </summary>
    ''' <param name="sFileName">Name of the file to be decrypted</param>
    ''' <returns>Memory stream, containing decrypted data</returns>
    ''' <remarks></remarks>
    Private Function DecryptMURFile(ByVal sFileName As String) As MemoryStream
        ' Reads the whole file into a byte array, decrypts it with Common.Crypto.DecryptArray, and
        ' wraps the result in a MemoryStream for DataSet.ReadXml.
        Dim CrPassword As Byte()
        Dim CryptoStream As New FileStream(sFileName, FileMode.Open)

        ReDim CrPassword(0 To CInt(CryptoStream.Length) - 1)

        ' Ger file contents
        CryptoStream.Read(CrPassword, 0, CrPassword.Length)
        CryptoStream.Close()

        ' Decrypt file contents
        CrPassword = Common.Crypto.DecryptArray(CrPassword)

        Dim memStream As MemoryStream = New MemoryStream(CrPassword)
        memStream.Read(CrPassword, 0, CrPassword.Length)
        ' The Read above leaves the stream at its end; without this reset ReadXml would find no
        ' data.
        memStream.Position = 0

        Return memStream
    End Function
End Class

''' <summary>
''' Report definition paired with its Crystal Reports layout, printed or previewed against the
''' database after the user filters it.
''' </summary>
Public Class UserReportsDocument
    Implements IDisposable

    Private reportFilePath As String
    Private documentFilePath As String
    Private m_database As Database
    ''' <summary>
    ''' The Configuration is passed to every MetaDocument, filter form and CrystalReportsDocument
    ''' that this class builds.
    ''' </summary>
    Private m_config As Configuration

    Private disposedValue As Boolean = False        ' To detect redundant calls

    Public Structure UserDocumentDetails
        Public Caption As String
        Public Description As String
        Public Type As String
        Public FilePath As String
        Public Country As String
        Public VisualStyle As TDocStyles
        Public DatabaseType As TDBAccessType
        Public UserLevel As Integer
        Public ViewType As ReportResultViewType
    End Structure

    Public Sub New(ByVal filePath As String, ByVal config As Configuration, Optional ByVal dbApp As Database = Nothing)
        m_config = config
        m_database = dbApp
        reportFilePath = filePath

        ' Get report and report document paths
        If reportFilePath.ToLower().EndsWith("xml") Or reportFilePath.ToLower.EndsWith("mur") Then
            ' "Sales.mur" and "Sales.xml" both map to "Sales.rpt". Any other ending leaves
            ' documentFilePath Nothing, and File.Exists then returns False, so the constructor
            ' throws.
            documentFilePath = reportFilePath.Substring(0, reportFilePath.Length - 3) & "rpt"
        End If

        ' Check if report file is present
        If Not File.Exists(reportFilePath) Then
            Throw New Exception(String.Format("File {0} not found.", reportFilePath))
        End If
        ' Check if report document file is present
        If Not File.Exists(documentFilePath) Then
            Throw New Exception(String.Format("File {0} not found.", documentFilePath))
        End If
    End Sub


#Region " IDisposable Support "

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region


    Public Sub Print(ByVal printerName As String, ByVal copies As Integer)
        Try
            Busy(True)
            Dim repDoc As New MetaDocument(reportFilePath, m_config)
            Dim dsReportResults As DataSet
            Dim users As CrystalReportsDocument

            ' A definition whose MetaDocument has an empty caption counts as unreadable; the
            ' IOException goes to the Catch below and is reported.
            If repDoc Is Nothing Or String.IsNullOrEmpty(repDoc.Caption) Then
                Throw New IOException(String.Format("I/O error occurred while attempting to read {0}.", reportFilePath))
            Else
                Dim result As DialogResult = DialogResult.Cancel
                ' Show filter form
                Dim filterForm As New UsersReportsFilterForm(m_database, m_database, m_config)

                With filterForm
                    .ReportID = reportFilePath

                    ' Assign report info and additional columns
                    .MetaDocument = repDoc
                    .TaskPaneResultCommands = repDoc.DynamicCommands
                    .DynamicColumns = repDoc.Columns

                    result = .ShowDialog()
                End With

                Busy(True)

                ' As in Preview, the query runs only when the filter dialog returns OK with SQL.
                If result = DialogResult.OK AndAlso Not filterForm.ExecutedSQL = String.Empty Then
                    dsReportResults = New DataSet("ReportsResult")
                    ' The DataSet built on the line above is replaced by the query result. Its
                    ' first table is renamed SourceTable before it goes to the report document,
                    ' while any further tables keep their names.
                    dsReportResults = m_database.ExecuteDataset(filterForm.ExecutedSQL)
                    dsReportResults.Tables(0).TableName = "SourceTable"

                    users = New CrystalReportsDocument(documentFilePath, dsReportResults, m_config)
                    users.PrintDocument(printerName, copies)

                    If users IsNot Nothing Then users.Dispose()
                End If
            End If
        Catch ex As Exception
            ErrorReport.ShowError(ex, "Documents.UserReportsDocument.Print()")
        End Try
    End Sub

    ''' <summary>
    ''' Runs the same filter-and-query flow as Print, then shows the result in a modal
    ''' CrystalReportsForm instead of sending it to a printer.
    ''' </summary>
    Public Sub Preview(Optional ByVal printTable As DataTable = Nothing)
        Try
            Busy(True)
            Dim repDoc As New MetaDocument(reportFilePath, m_config)
            Dim dsReportResults As DataSet
            Dim users As CrystalReportsDocument
            Dim previewForm As CrystalReportsForm

            If repDoc Is Nothing Or String.IsNullOrEmpty(repDoc.Caption) Then
                Throw New IOException(String.Format("I/O error occurred while attempting to read {0}.", reportFilePath))
            Else
                Dim result As DialogResult = DialogResult.Cancel
                ' Show filter form
                Dim filterForm As New UsersReportsFilterForm(m_database, m_database, m_config)

                With filterForm
                    .ReportID = reportFilePath

                    ' Assign report info and additional columns
                    .MetaDocument = repDoc
                    .TaskPaneResultCommands = repDoc.DynamicCommands
                    .DynamicColumns = repDoc.Columns

                    result = .ShowDialog()
                End With

                Busy(True)

                If result = DialogResult.OK AndAlso Not filterForm.ExecutedSQL = String.Empty Then
                    dsReportResults = New DataSet("ReportsResult")
                    dsReportResults = m_database.ExecuteDataset(filterForm.ExecutedSQL)
                    dsReportResults.Tables(0).TableName = "SourceTable"

                    users = New CrystalReportsDocument(documentFilePath, dsReportResults, m_config)
                    ' Check if current print is for preview or a predeclared one
                    If printTable Is Nothing Then
                        ' Without printTable the form is titled with the report caption; with one,
                        ' the form gets the table in place of the caption.
                        previewForm = New CrystalReportsForm(users, repDoc.Caption)
                    Else
                        previewForm = New CrystalReportsForm(users, printTable)
                    End If

                    previewForm.ShowDialog()
                    previewForm.Dispose()

                    If Not users Is Nothing Then users.Dispose()
                End If

                ' The filter form is disposed whatever the dialog returned, as long as nothing
                ' threw before this line.
                If Not filterForm Is Nothing Then filterForm.Dispose()
            End If
        Catch ex As Exception
            ErrorReport.ShowError(ex, "Documents.UserReportsDocument.Preview(printTable)")
        End Try
    End Sub

    ''' <summary>
    ''' Get user document file information
    ''' </summary>
    ''' <returns>User Documents information</returns>
    ''' <remarks></remarks>
    Public Function GetUserDocumentsDetails() As UserDocumentDetails
        ' No Try here: the UserReport and CrystalReportsDocument constructors, or reading the
        ' definition, can throw to the caller. Text fields and user level come from the
        ' definition; country and visual style come from the .rpt file. ViewType is always Rep.
        Dim info As New UserDocumentDetails()
        Dim doc As CrystalReportsDocument
        Dim docDetails As CrystalReportsDocument.CrystalDocumentsDetails
        Dim docRep As UserReport
        Dim repDetails As UserReport.UserReportDetails

        docRep = New UserReport(reportFilePath)
        repDetails = docRep.GetUserReportDetails()

        doc = New CrystalReportsDocument(documentFilePath)
        docDetails = doc.GetCrystalDocumentDetails()

        info.FilePath = Path.GetFileName(reportFilePath)
        info.ViewType = ReportResultViewType.Rep
        info.Caption = repDetails.Caption
        info.Type = repDetails.Type
        info.Description = repDetails.Description
        info.UserLevel = repDetails.UserLevel
        info.DatabaseType = repDetails.DatabaseType
        info.Country = docDetails.Country
        info.VisualStyle = docDetails.VisualStyle

        doc.Dispose()

        Return info
    End Function

End Class
