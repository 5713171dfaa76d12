' Decides which external documents, such as Crystal reports, Excel templates, external programs
' and user reports, belong to each entry point, and prints, previews or e-mails them. The
' configuration data set holds Document and Printer tables from a per-country XML file or an
' embedded default. CustomizeConfigDataSet adds the Entry table, display columns and a version
' row, and ClearConfigDataSet strips those before saving. Printing filters Document rows by entry
' and active user, may let the user choose, then passes each document with its printer rows to
' PrintDocument, which dispatches by type. Report data comes from the source data set, whose
' IsOriginal flag marks originals and copies.
Imports System.Data
Imports System.Data.Common
Imports Telbebex.Common.CommonModule
Imports Telbebex.Setup
Imports Telbebex.Data
Imports Telbebex.Controls
Imports Telbebex.Controls.ErrorReport
Imports Telbebex.Resources.Dictionary
Imports System.Drawing.Printing
Imports System.IO
Imports Telbebex.Common
Imports System.Xml

''' <summary>
''' Dispose releases the lookup tables and both data sets, so callers should dispose an instance
''' once printing or editing is done.
''' </summary>
Public Class PrintCenter
    Implements IDisposable

#Region "Constants"
    ''' <summary>
    ''' Base name of the saved configuration; ConfigFileName appends the active country abbreviation
    ''' and .xml to it.
    ''' </summary>
    Private Const _configFileName = "PrintCenterConfig"
#End Region

#Region "Declarations"
#Region "Enums"
    ''' <summary>
    ''' Stored as text in the Type column of Document rows. FullPath, the dispatch methods and
    ''' GetDocumentName handle only the first four values. UsersReport and DirectDBLGridReport reach
    ''' the Else branches, which throw, while FullPath returns the name unchanged for them.
    ''' </summary>
    Public Enum TExternalElementType
        CrystalDocument = 0
        ExcelDocument = 1
        ExternalApplication = 2
        UserReportsDocument = 3
        UsersReport = 4
        DirectDBLGridReport = 5
    End Enum
    ''' <summary>
    ''' Applies only to the first acting document of an entry; see Print and
    ''' GetDocumentStreamCollection.
    ''' </summary>
    Public Enum TDocumentCopies
        Original = 0
        Copy    'Reserved
        OriginalAndCopy
        OriginalAndTwoCopies
    End Enum
    ''' <summary>
    ''' These values are stored in the Action column. ActiveDocuments relies on Print and Preview
    ''' being 0 and 1. Choose (2) makes Print show ChooseDocumentForm first.
    ''' </summary>
    Public Enum TDocumentAction
        None = -1
        Print = 0
        Preview
        Choose
    End Enum
#End Region

#Region "Structures"
    ''' <summary>
    ''' Carries one document into AddDocument and EditDocument and out of GetCurrentDocumentDetails,
    ''' and serves as the cached record of DocumentDetailsCache. AddDocument reads only Path and
    ''' DocumentType, and EditDocument also reads ID.
    ''' </summary>
    Public Structure DocumentDetails
        Public ID As Integer
        Public Name As String
        Public Path As String
        Public Description As String
        Public Group As String
        Public DocumentType As TExternalElementType
        Public Country As String
        Public VisualStyle As TDocStyles
        Public UserLevel As Integer
        Public DatabaseType As CommonModule.TDBAccessType
        Public Author As String
    End Structure

#End Region

#Region "Modular variables"
    ''' <summary>
    ''' Starts as an empty data set and is replaced by Load or RestoreDefaultConfig. It must hold
    ''' Document and Printer tables before any document method runs.
    ''' </summary>
    Private dsConfig As New DataSet
    ''' <summary>
    ''' Report data handed to every document; it also carries the IsOriginal flag written by
    ''' SetSourceDataSetIsOriginalValue.
    ''' </summary>
    Private dsSource As DataSet
    Private m_config As Configuration
    Private m_dbApp As Database
    Private m_usersTable As DataTable
    Private m_printersTable As DataTable
    Private m_possibleActions As DataTable
    ''' <summary>
    ''' True only when the instance is built by the print constructor. In that case
    ''' CustomizeConfigDataSet skips the display columns and no lookup tables are filled.
    ''' </summary>
    Private m_printMode As Boolean = False
    Private m_documentCopies As TDocumentCopies
    ''' <summary>
    ''' Supplies cached names and styles to GetDocumentName. It is Nothing in print mode, where
    ''' CustomizeConfigDataSet does not call GetDocumentName.
    ''' </summary>
    Private m_cache As DocumentDetailsCache
#End Region

#End Region

#Region "Properties"
    ''' <summary>
    ''' Exposes the live configuration, including the added Entry table and display columns, so
    ''' callers see the same rows that Save later strips.
    ''' </summary>
    Public Property ConfigurationDataSet() As DataSet
        Get
            Return Me.dsConfig
        End Get
        Set(ByVal Value As DataSet)
            Me.dsConfig = Value
        End Set
    End Property
    ''' <summary>
    ''' Replaces the report data without disposing the previous set; Dispose disposes whichever set
    ''' is current at that time.
    ''' </summary>
    Public WriteOnly Property SourceDataSet() As DataSet
        Set(ByVal Value As DataSet)
            Me.dsSource = Value
        End Set
    End Property
    ''' <summary>
    ''' Nothing when there is no database or in print mode. Otherwise its first row has ID "0" for
    ''' all users.
    ''' </summary>
    Public ReadOnly Property ActiveUsersTable() As DataTable
        Get
            Return m_usersTable
        End Get
    End Property
    Public ReadOnly Property PossibleActions() As DataTable
        Get
            Return m_possibleActions
        End Get
    End Property
    Public ReadOnly Property InstalledPrintersTable() As DataTable
        Get
            Return m_printersTable
        End Get
    End Property
    ''' <summary>
    ''' For example, the abbreviation BG gives PrintCenterConfigBG.xml in the application data
    ''' folder.
    ''' </summary>
    Public ReadOnly Property ConfigFileName() As String
        Get
            Return IO.Path.Combine(GetApplicationDataPath(), _configFileName + m_config.ActiveCountryAbbreviation() + ".xml")
        End Get
    End Property
    ''' <summary>
    ''' Embedded default for the active country. It falls back to the BG resource when none exists
    ''' for that abbreviation.
    ''' </summary>
    Public ReadOnly Property DefaultConfigStream() As Stream
        Get
            Dim myStream As Stream = Nothing

            myStream = Me.GetType().Assembly.GetManifestResourceStream("Telbebex.Documents." + m_config.ActiveCountryAbbreviation() + ".xml")

            If myStream Is Nothing Then
                myStream = Me.GetType().Assembly.GetManifestResourceStream("Telbebex.Documents.BG.xml")
            End If

            Return myStream
        End Get
    End Property
    ''' <summary>
    ''' USA and USAEuro use the US dummy source, and every other country uses the general one.
    ''' </summary>
    Public ReadOnly Property DummySourceStream() As Stream
        Get
            Dim myStream As Stream = Nothing

            Select Case m_config.Country
                Case Common.CommonModule.TCountry.USA, TCountry.USAEuro
                    myStream = Me.GetType().Assembly.GetManifestResourceStream("Telbebex.Documents.DummySourceUS.xml")
                Case Else
                    myStream = Me.GetType().Assembly.GetManifestResourceStream("Telbebex.Documents.DummySource.xml")
            End Select

            Return myStream
        End Get
    End Property



    ''' <summary>
    ''' Read by Print and GetDocumentStreamCollection; both constructors reset it to Original.
    ''' </summary>
    Public Property DocumentCopies() As TDocumentCopies
        Get
            Return m_documentCopies
        End Get
        Set(ByVal value As TDocumentCopies)
            m_documentCopies = value
        End Set
    End Property

#End Region

#Region "Constructors/Destructors"
    ''' <summary>
    ''' Fills the lookup tables for configuration work over a dummy source. dsConfig stays an empty
    ''' data set until Load, LoadFrom or RestoreDefaultConfig is called.
    ''' </summary>
    Public Sub New(ByVal dbApp As Database, ByVal currentConfig As Configuration)
        'used when entry point is disabled. Used for moving print center settings.
        Me.dsSource = New DataSet
        Me.m_cache = New DocumentDetailsCache()
        m_config = currentConfig
        m_dbApp = dbApp
        ' Must follow the assignment of m_config, because DummySourceStream reads its country.
        Me.dsSource.ReadXml(Me.DummySourceStream)

        ' FillActiveUsersTable queries m_dbApp, so the database has to be assigned before this
        ' call.
        FillActiveUsersTable()
        FillPossibleActions()
        FillInstalledPrintersTable()
        'Default value for DocumentCopies is set to DocumentCopies.Original
        Me.m_documentCopies = TDocumentCopies.Original
    End Sub 'New

    ''' <summary>
    ''' Print mode keeps the caller's data set as report data and has no name cache and no lookup
    ''' tables. It loads the configuration immediately.
    ''' </summary>
    Public Sub New(ByVal sourceDataSet As DataSet, ByVal dbApp As Database, ByVal currentConfig As Configuration)
        'used for print operations
        Me.m_printMode = True
        Me.dsSource = sourceDataSet
        Me.m_cache = Nothing
        Me.m_dbApp = dbApp
        m_config = currentConfig
        ' Load uses m_config for the file name and m_printMode in CustomizeConfigDataSet, so it
        ' must stay after both assignments.
        Load()
        'Default value for DocumentCopies is set to DocumentCopies.Original
        Me.m_documentCopies = TDocumentCopies.Original
    End Sub 'New

#Region "IDisposable Support"
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Managed tables and data sets are disposed only when disposing is True. References are
        ' dropped in both cases, and disposedValue turns later calls into no-ops.
        If Not Me.disposedValue Then
            If disposing Then
                If Not m_usersTable Is Nothing Then
                    m_usersTable.Dispose()
                End If
                If Not m_printersTable Is Nothing Then
                    m_printersTable.Dispose()
                End If
                If Not m_possibleActions Is Nothing Then
                    m_possibleActions.Dispose()
                End If
                If Not dsConfig Is Nothing Then
                    dsConfig.Dispose()
                End If
                If Not dsSource Is Nothing Then
                    dsSource.Dispose()
                End If
            End If

            If Not dsConfig Is Nothing Then
                dsConfig = Nothing
            End If
            If Not dsSource Is Nothing Then
                dsSource = Nothing
            End If
            If Not m_dbApp Is Nothing Then
                m_dbApp = Nothing
            End If
            If Not m_config Is Nothing Then
                m_config = Nothing
            End If
        End If
        Me.disposedValue = True
    End Sub

    ''' <summary>
    ''' There is no finalizer, so resources are released only through this method.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
    End Sub
#End Region

#End Region

#Region "Public methods"
    ''' <summary>
    ''' Reads the saved configuration if it exists, then lets Conversion bring it up to date.
    ''' Whatever the converter returns in ConfigDataset replaces dsConfig, including when Nothing
    ''' was passed for a missing file.
    ''' </summary>
    Public Sub Load()
        If Not File.Exists(ConfigFileName) Then
            'IF FILE DON'T EXIST LOAD DEFAULT CONFIG 
            Me.dsConfig = Nothing 'back? here we don't have typed DS
        Else
            Me.LoadFrom(Me.ConfigFileName)
        End If

        Dim converter As New Conversion(dsConfig, m_config)
        converter.Convert()
        Me.dsConfig = converter.ConfigDataset

        ' Customizing runs after conversion, so the converter never sees the Entry table or
        ' display columns. Save runs only when the converter reports a change, so an unchanged
        ' file is not rewritten.
        Me.CustomizeConfigDataSet()
        If converter.Changed Then
            Me.Save()
        End If
        converter.Dispose()
    End Sub
    Public Sub Save()
        Me.SaveAs(Me.ConfigFileName)
    End Sub
    ''' <summary>
    ''' Reads the file into the current dsConfig. A missing file leaves the data set unchanged
    ''' instead of failing.
    ''' </summary>
    Public Sub LoadFrom(ByVal filePath As String)
        If File.Exists(filePath) Then
            Me.dsConfig.ReadXml(filePath)
        End If
    End Sub
    ''' <summary>
    ''' Writes a stripped copy, so the live data set keeps its display columns and Entry relation.
    ''' </summary>
    Public Sub SaveAs(ByVal filePath As String)
        ClearConfigDataSet().WriteXml(filePath)
    End Sub
    ''' <summary>
    ''' Replaces the current configuration with the embedded default for the active country and adds
    ''' the runtime parts again. Nothing is written until Save.
    ''' </summary>
    Public Sub RestoreDefaultConfig()
        Me.dsConfig = New DataSet
        Me.dsConfig.ReadXml(Me.DefaultConfigStream)
        CustomizeConfigDataSet()
    End Sub
    Public Sub Print(ByVal entryKey As String)
        ' An unknown key resolves to -1, which matches no Document row, so nothing is printed and
        ' no message appears.
        Me.Print(Me.GetEntryID(entryKey))
    End Sub
    ''' <summary>
    ''' None and Print print the entry's documents as their actions say, Send e-mails them to
    ''' EmailProperties.To instead, PrintAndSend does both.
    ''' </summary>
    Public Sub Print(ByVal entryKey As String, ByVal mode As PrintAndSendEmail)
        If mode <> PrintAndSendEmail.Send Then Me.Print(entryKey)
        If mode = PrintAndSendEmail.Send OrElse mode = PrintAndSendEmail.PrintAndSend Then Me.SendByEmail(entryKey)
    End Sub
    ''' <summary>
    ''' The entry's Crystal documents go as PDF attachments, through the SMTP server and sender of
    ''' the program's mail settings (system.net/mailSettings of its config file).
    ''' </summary>
    Private Sub SendByEmail(ByVal entryKey As String)
        ' Any failure while building or sending the message is shown through ShowError and is not
        ' passed on to the caller.
        Try
            Using message As New MailMessage()
                message.To.Add(EmailProperties.To)
                message.Subject = entryKey
                Dim index As Integer = 0
                ' Attachments are numbered from 1 in stream order; for example, key Invoice with
                ' two Crystal documents gives Invoice1.pdf and Invoice2.pdf.
                For Each document As Stream In GetDocumentStreamCollection(entryKey)
                    index += 1
                    message.Attachments.Add(New Attachment(document, entryKey & index & ".pdf", "application/pdf"))
                Next
                Dim client As New SmtpClient()
                client.Send(message)
            End Using
        Catch ex As Exception
            Telbebex.Controls.ErrorReport.ShowError(ex, "Telbebex Warehouse.Documents.PrintCenter.SendByEmail(" & entryKey & ")", GetResource("strSendEmail"))
        End Try
    End Sub
    Public Sub Print(ByVal entryID As Integer)
        Dim printCancel As Boolean = False
        Dim printFault As Boolean = False


        Try
            ' Stored for GetOperationAcct, which picks the document number for Excel templates by
            ' entry.
            m_EntryID = entryID
            ' Without report data, nothing is printed and no message appears.
            If Not Me.dsSource Is Nothing Then
                Dim dvDocuments As New DataView(Me.dsConfig.Tables("Document"))
                ' Rows with UserID 0 apply to every user; all other rows apply only to the active
                ' user.
                dvDocuments.RowFilter = "EntryID = " & entryID _
                 & " AND (UserID = 0 OR UserID = " & m_config.ActiveUserID & ")"

                Dim documentsTable As DataTable = dvDocuments.ToTable()
                dvDocuments.Dispose()

                Dim usersDocumentsView As New DataView(documentsTable)
                ' Action 2 is Choose. Any such row makes the user pick documents, and the form's
                ' table then replaces the filtered one.
                usersDocumentsView.RowFilter = "Action = 2"

                If usersDocumentsView.Count > 0 Then
                    Dim chooseDocument As New ChooseDocumentForm()
                    chooseDocument.DocumentsTable = documentsTable
                    chooseDocument.EntryID = entryID
                    chooseDocument.ShowDialog()
                    documentsTable = chooseDocument.DocumentsTable
                End If
                usersDocumentsView.Dispose()

                ' Nothing is printed unless at least one row is set to Print or Preview.
                If documentsTable.Rows.Count > 0 AndAlso ActiveDocuments(documentsTable) Then
                    Dim dvPrinters As New DataView(Me.dsConfig.Tables("Printer"))
                    Dim counter As Integer = 0
                    Dim doneOnce As Boolean = False

                    For i As Integer = 0 To documentsTable.Rows.Count - 1
                        Dim type As Integer = documentsTable.Rows(i).Item("Type")
                        Dim path As String = FullPath(documentsTable.Rows(i).Item("FilePath"), type)
                        Dim action As TDocumentAction = documentsTable.Rows(i).Item("Action")
                        ' Each document's own Printer rows are selected by its Document_Id, and
                        ' ToTable gives PrintDocument a separate copy of them.
                        dvPrinters.RowFilter = "Document_Id = " & documentsTable.Rows(i).Item("Document_Id")
                        ' Every document starts as an original; only the first acting document may
                        ' be switched to a copy below.
                        Me.SetSourceDataSetIsOriginalValue(True)
                        If TDocumentAction.None <> action Then
                            ' Copies apply only to the first document whose action is not None.
                            ' For example, with OriginalAndCopy and three such documents, the
                            ' first prints with IsOriginal 1 and then 0, and the other two print
                            ' once each with IsOriginal 1.
                            If Not doneOnce Then
                                Select Case m_documentCopies
                                    Case TDocumentCopies.Original
                                        printCancel = Me.PrintDocument(path, type, action, dvPrinters.ToTable)
                                        Me.SetSourceDataSetIsOriginalValue(False)
                                    Case TDocumentCopies.Copy
                                        Me.SetSourceDataSetIsOriginalValue(False)
                                        printCancel = Me.PrintDocument(path, type, action, dvPrinters.ToTable)
                                    Case TDocumentCopies.OriginalAndCopy
                                        printCancel = Me.PrintDocument(path, type, action, dvPrinters.ToTable)
                                        Me.SetSourceDataSetIsOriginalValue(False)
                                        printCancel = Me.PrintDocument(path, type, action, dvPrinters.ToTable)
                                    Case TDocumentCopies.OriginalAndTwoCopies
                                        printCancel = Me.PrintDocument(path, type, action, dvPrinters.ToTable)
                                        Me.SetSourceDataSetIsOriginalValue(False)
                                        printCancel = Me.PrintDocument(path, type, action, dvPrinters.ToTable)
                                        printCancel = Me.PrintDocument(path, type, action, dvPrinters.ToTable)
                                End Select
                                doneOnce = True
                            Else
                                printCancel = Me.PrintDocument(path, type, action, dvPrinters.ToTable)
                            End If
                        End If
                    Next
                    dvPrinters.Dispose()
                End If
            End If
        Catch ex As Exception
            ' Errors are shown here and also turned into the general printing message below.
            Telbebex.Controls.ErrorReport.ShowError(ex, "Telbebex Warehouse.Documents.PrintCenter.PrintCenter.Print(" & entryID & ")", "")
            printCancel = True
        End Try

        ' Showing the message is kept in its own Try, so a failure there is reported the same way
        ' and never reaches the caller.
        Try
            If printCancel Then
                MIMessageBox.Show(GetResource("strErrorPrintingDocument"), GetResource("strAttention"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Exclamation)
            End If
        Catch ex As Exception
            Telbebex.Controls.ErrorReport.ShowError(ex, "Telbebex Warehouse.Documents.PrintCenter.PrintCenter.Print(" & entryID & ")", "")
        End Try
    End Sub
    ''' <summary>
    ''' Builds the streams for e-mail from Crystal documents whose action is not None. It uses the
    ''' same first-document copy scheme as Print and fills a one-based Collection in document order.
    ''' It does not set m_EntryID and shows no chooser, and the caller owns the returned streams.
    ''' </summary>
    Public Function GetDocumentStreamCollection(ByVal entryKey As String) As Collection
        Dim documentStreams As New Collection
        Dim entryID As Integer = Me.GetEntryID(entryKey)

        Dim doneOnce As Boolean = False
        Dim dvDocuments As New DataView(Me.dsConfig.Tables("Document"))
        dvDocuments.RowFilter = "EntryID = " & entryID _
         & " AND (UserID = 0 OR UserID = " & m_config.ActiveUserID & ")"
        Dim documentsTable As DataTable = dvDocuments.ToTable()
        dvDocuments.Dispose()
        For i As Integer = 0 To documentsTable.Rows.Count - 1
            Dim type As Integer = documentsTable.Rows(i).Item("Type")
            Dim path As String = FullPath(documentsTable.Rows(i).Item("FilePath"), type)
            Dim action As TDocumentAction = documentsTable.Rows(i).Item("Action")

            ' Excel templates, external programs and user reports are skipped, so an entry that
            ' has only those yields an empty collection.
            If type = TExternalElementType.CrystalDocument AndAlso action <> TDocumentAction.None Then
                Me.SetSourceDataSetIsOriginalValue(True)
                If Not doneOnce Then
                    Select Case m_documentCopies
                        Case TDocumentCopies.Original
                            Dim reportDocument As New CrystalReportsDocument(path, Me.dsSource, m_config)
                            documentStreams.Add(reportDocument.ToStream)
                            If Not reportDocument Is Nothing Then
                                reportDocument.Dispose()
                            End If
                            Me.SetSourceDataSetIsOriginalValue(False)
                        Case TDocumentCopies.Copy
                            Me.SetSourceDataSetIsOriginalValue(False)
                            Dim reportDocumentCopy0 As New CrystalReportsDocument(path, Me.dsSource, m_config)
                            documentStreams.Add(reportDocumentCopy0.ToStream)
                            If Not reportDocumentCopy0 Is Nothing Then
                                reportDocumentCopy0.Dispose()
                            End If
                        Case TDocumentCopies.OriginalAndCopy
                            Dim reportDocument0 As New CrystalReportsDocument(path, Me.dsSource, m_config)
                            documentStreams.Add(reportDocument0.ToStream)
                            If Not reportDocument0 Is Nothing Then
                                reportDocument0.Dispose()
                            End If
                            Me.SetSourceDataSetIsOriginalValue(False)
                            Dim reportDocumentCopy1 As New CrystalReportsDocument(path, Me.dsSource, m_config)
                            documentStreams.Add(reportDocumentCopy1.ToStream)
                            If Not reportDocumentCopy1 Is Nothing Then
                                reportDocumentCopy1.Dispose()
                            End If
                        Case TDocumentCopies.OriginalAndTwoCopies
                            Dim reportDocumentOriginal As New CrystalReportsDocument(path, Me.dsSource, m_config)
                            documentStreams.Add(reportDocumentOriginal.ToStream)
                            If Not reportDocumentOriginal Is Nothing Then
                                reportDocumentOriginal.Dispose()
                            End If
                            Me.SetSourceDataSetIsOriginalValue(False)
                            Dim reportDocumentCopy As New CrystalReportsDocument(path, Me.dsSource, m_config)
                            documentStreams.Add(reportDocumentCopy.ToStream)
                            ' ToStream is called twice on the same copy document, so both copies
                            ' come from one rendered report.
                            documentStreams.Add(reportDocumentCopy.ToStream)
                            If Not reportDocumentCopy Is Nothing Then
                                reportDocumentCopy.Dispose()
                            End If
                    End Select
                    doneOnce = True
                Else
                    Dim reportDocument As New CrystalReportsDocument(path, Me.dsSource, m_config)
                    documentStreams.Add(reportDocument.ToStream)
                    If Not reportDocument Is Nothing Then
                        reportDocument.Dispose()
                    End If
                End If
            End If
        Next

        Return documentStreams
    End Function



    ''' <summary>
    ''' Resolves the path by type and opens the matching viewer. A missing file or unknown type is
    ''' reported through ShowError and a message box.
    ''' </summary>
    Public Sub Preview(ByVal documentFilePath As String, ByVal type As TExternalElementType)
        Try
            Dim filePath As String = FullPath(documentFilePath, type)
            If File.Exists(filePath) Then
                Select Case type
                    Case TExternalElementType.CrystalDocument
                        PreviewCrystalDocument(filePath)
                    Case TExternalElementType.ExcelDocument
                        PrintPreviewExcelDocument(filePath)
                    Case TExternalElementType.ExternalApplication
                        ' External programs have no viewer here, so a preview runs them once
                        ' against the default printer.
                        Dim externalApp As ExternalApplication = New ExternalApplication(filePath, dsSource)
                        externalApp.Print(Me.GetDefaultPrinter, 1)
                    Case TExternalElementType.UserReportsDocument
                        PreviewUserReportsDocument(filePath)
                    Case Else
                        Throw New Exception("Unhandled document type.")
                End Select

            Else
                Throw New Exception("Document " & documentFilePath & " can't be found.")
            End If
        Catch ex As Exception
            Telbebex.Controls.ErrorReport.ShowError(ex, "Telbebex Warehouse.Documents.PrintCenter.PrintCenter()", "")
            MIMessageBox.Show(GetResource("strNotAvalableDocument"), GetResource("strAttention"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Error)
        End Try
    End Sub

#Region "Handle document Grid polling"
    ''' <summary>
    ''' An unknown ID returns the default structure: ID 0, Path Nothing and DocumentType 0, which is
    ''' CrystalDocument.
    ''' </summary>
    Public Function GetCurrentDocumentDetails(ByVal documentID As Integer) As DocumentDetails
        Dim documentDetails As New DocumentDetails()

        Dim documentView As New DataView(Me.dsConfig.Tables("Document"))
        documentView.RowFilter = "Document_Id = " & documentID
        If documentView.Count > 0 Then
            documentDetails.ID = documentID
            documentDetails.Path = CType(documentView.Item(0).Row.Item("FilePath"), String)
            documentDetails.DocumentType = CType(documentView.Item(0).Row.Item("Type"), TExternalElementType)
        End If
        documentView.Dispose()

        Return documentDetails
    End Function

    ''' <summary>
    ''' Builds three lines (caption, type and description) from the file's own details. User reports
    ''' and the remaining types give an empty string.
    ''' </summary>
    Public Function GetDocumentToolTipDescription(ByVal filePath As String, ByVal type As TExternalElementType) As String
        Dim toolTipDescription As String = String.Empty

        Select Case type
            Case TExternalElementType.ExcelDocument
                Dim excelDocumentDetails As ExcelDocument.ExcelDocumentsDetails = ExcelDocument.GetExcelDocumentDetails(filePath, ExcelDocument.DocumentTypeStruct.All)
                toolTipDescription = excelDocumentDetails.Caption & vbCrLf & excelDocumentDetails.Type & vbCrLf & excelDocumentDetails.Description
            Case TExternalElementType.CrystalDocument
                Dim crystalReportDocument As New CrystalReportsDocument(filePath)
                Dim crystalDocumentDetails As CrystalReportsDocument.CrystalDocumentsDetails = crystalReportDocument.GetCrystalDocumentDetails()
                toolTipDescription = crystalDocumentDetails.Caption & vbCrLf & crystalDocumentDetails.Type & vbCrLf & crystalDocumentDetails.Description
                crystalReportDocument.Dispose()
            Case TExternalElementType.ExternalApplication
                Dim externalApp As New ExternalApplication(filePath)
                Dim exeDetails As ExternalApplication.ExternalExeDetails = externalApp.GetExternalExeDetails
                toolTipDescription = exeDetails.Caption & vbCrLf & exeDetails.Type & vbCrLf & exeDetails.Description
        End Select
        Return toolTipDescription
    End Function

    ''' <summary>
    ''' New documents apply to all users (UserID 0) and start with action 1, which is Preview. Each
    ''' gets one Printer row for the default printer "0" with one copy.
    ''' </summary>
    Public Sub AddDocument(ByVal details As DocumentDetails, ByVal entryID As Integer)
        Dim fullFilePath As String = FullPath(details.Path, details.DocumentType)

        Dim newRowDocument As DataRow = Me.dsConfig.Tables("Document").NewRow
        With newRowDocument
            .Item("FilePath") = details.Path
            .Item("DocumentName") = GetDocumentName(fullFilePath, details.DocumentType)
            .Item("Type") = CType(details.DocumentType, String)
            .Item("DocumentType") = GetDocumentType(details.DocumentType)
            .Item("EntryID") = entryID
            .Item("UserID") = 0 'Tag
            .Item("Action") = 1 'Permission AS Action
            .Item("Available") = True
        End With
        Me.dsConfig.Tables("Document").Rows.Add(newRowDocument)

        Dim newRowPrinter As DataRow = Me.dsConfig.Tables("Printer").NewRow
        With newRowPrinter
            ' The Document row just added is the last row of the table, so its Document_Id links
            ' the printer row to it. This line must run after the Rows.Add above.
            .Item("Document_Id") = Me.dsConfig.Tables("Document").Rows(Me.dsConfig.Tables("Document").Rows.Count - 1).Item("Document_Id")
            .Item("Path") = CType(0, String)
            .Item("Copies") = 1
        End With
        Me.dsConfig.Tables("Printer").Rows.Add(newRowPrinter)
    End Sub 'AddDocument

    ''' <summary>
    ''' Rows.Find needs a primary key on the Document table and an existing row with details.ID.
    ''' EntryID, UserID and the Printer rows stay as they were.
    ''' </summary>
    Public Sub EditDocument(ByVal details As DocumentDetails, ByVal previousAction As Integer)
        Dim fullFilePath As String = FullPath(details.Path, details.DocumentType)
        Dim existingRowDocument As DataRow = Me.dsConfig.Tables("Document").Rows.Find(details.ID)
        With existingRowDocument
            .Item("FilePath") = details.Path
            .Item("DocumentName") = GetDocumentName(fullFilePath, details.DocumentType)
            .Item("Type") = CType(details.DocumentType, String)
            .Item("DocumentType") = GetDocumentType(details.DocumentType)
            .Item("Action") = previousAction
            .Item("Available") = True
        End With
    End Sub

    ''' <summary>
    ''' Points every Printer row whose printer is no longer installed at the default printer "0";
    ''' rows already set to "0" count as active. One warning is shown if any row changed, and
    ''' nothing is saved here.
    ''' </summary>
    Public Sub CheckForMissingPrinters()
        Dim changeHappened As Boolean = False
        For Each row As DataRow In Me.dsConfig.Tables("Printer").Rows
            If Not IsPrinterActive(CType(row.Item("Path"), String)) Then
                row.Item("Path") = CType(0, String)
                changeHappened = True
            End If
        Next
        If changeHappened Then
            MIMessageBox.Show(GetResource("strMissingPrintersRedirection"), GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Exclamation)
        End If

    End Sub

    ''' <summary>
    ''' Reads the Available column set by CustomizeConfigDataSet, which exists only outside print
    ''' mode. It stops at the first missing document and warns once.
    ''' </summary>
    Public Sub CheckForMissingDocuments()
        Dim changeHappened As Boolean = False
        For Each row As DataRow In Me.dsConfig.Tables("Document").Rows
            If CType(row.Item("Available"), Boolean) = False Then
                changeHappened = True
                Exit For
            End If
        Next
        If changeHappened Then
            MIMessageBox.Show(GetResource("strMissingDocuments"), GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Exclamation)
        End If

    End Sub

#End Region


#End Region

#Region "Internal methods(for print)"
    ''' <summary>
    ''' Returns True when printing or previewing this document failed. Errors are shown per printer
    ''' and do not stop the other printers. A document with no Printer rows, or with action None or
    ''' Choose, produces nothing.
    ''' </summary>
    Private Function PrintDocument(ByVal documentFilePath As String, ByVal type As TExternalElementType, ByVal action As TDocumentAction, ByVal printersTable As DataTable) As Boolean
        Dim PrintCancel As Boolean = False
        If printersTable.Rows.Count > 0 Then
            Select Case action
                Case TDocumentAction.None
                    'do nothing
                Case TDocumentAction.Print
                    'Perform the direct print function
                    For i As Integer = 0 To printersTable.Rows.Count - 1
                        Dim printerPath As String = printersTable.Rows(i).Item("Path")
                        Dim copies As Integer = printersTable.Rows(i).Item("Copies")
                        ' "0" in the Path column stands for the system default printer, which is
                        ' resolved at print time.
                        If printerPath = "0" Then
                            printerPath = GetDefaultPrinter()
                        End If
                        ' A printer row with zero or negative copies is skipped.
                        If copies > 0 Then
                            Try
                                PrintDocumentAnyType(documentFilePath, type, printerPath, copies)
                            Catch ex As Exception
                                PrintCancel = True
                                Telbebex.Controls.ErrorReport.ShowError(ex, "Telbebex.Documents.PrintCenter.PrintDocument()", "")
                            End Try
                        End If
                    Next
                ' Preview gets the whole printer table at once. The "0" entries are replaced only
                ' in this copy from ToTable, so the configuration keeps "0".
                Case TDocumentAction.Preview
                    Try
                        For Each printerRow As DataRow In printersTable.Rows
                            If (CType(printerRow.Item("Path"), String) = "0") Then
                                printerRow.Item("Path") = Me.GetDefaultPrinter
                            End If
                        Next

                        PrintPreviewDocumentAnyType(documentFilePath, type, printersTable)

                    Catch ex As Exception
                        PrintCancel = True
                        Telbebex.Controls.ErrorReport.ShowError(ex, "Telbebex.Documents.PrintCenter.PrintDocument()", "")
                    End Try

            End Select
        End If
        Return PrintCancel
    End Function
    ''' <summary>
    ''' Sets IsOriginal in the first row of the source's Configuration table, creating the table,
    ''' column and row when they are absent. Math.Abs turns CType(True, Integer), which is -1 in
    ''' Visual Basic, into 1, so originals are 1 and copies are 0.
    ''' </summary>
    Private Sub SetSourceDataSetIsOriginalValue(ByVal value As Boolean)
        If Not dsSource.Tables.Contains("Configuration") Then
            dsSource.Tables.Add("Configuration")
        End If
        If dsSource.Tables("Configuration").Columns.Contains("IsOriginal") Then
            ' The column may arrive read-only with the source, so that is lifted before writing.
            dsSource.Tables("Configuration").Columns.Item("IsOriginal").ReadOnly = False
            dsSource.Tables("Configuration").Rows.Item(0).Item("IsOriginal") = Math.Abs(CType(value, Integer))
        Else
            dsSource.Tables("Configuration").Columns.Add(New System.Data.DataColumn("IsOriginal", GetType(Integer)))
            If dsSource.Tables("Configuration").Rows.Count < 1 Then
                dsSource.Tables("Configuration").Rows.Add(dsSource.Tables("Configuration").NewRow())
            End If
            dsSource.Tables("Configuration").Rows.Item(0).Item("IsOriginal") = Math.Abs(CType(value, Integer))
        End If
    End Sub

    ''' <summary>
    ''' Dispatches by stored type. UsersReport and DirectDBLGridReport fall to the Else branch and
    ''' throw, which PrintDocument reports per printer.
    ''' </summary>
    Private Sub PrintDocumentAnyType(ByVal filePath As String, ByVal type As TExternalElementType, ByVal printerPath As String, ByVal copiesNumber As Integer)
        Select Case type
            Case TExternalElementType.CrystalDocument
                PrintCrystalDocuments(filePath, printerPath, copiesNumber)
            Case TExternalElementType.ExcelDocument
                PrintExcelDocuments(filePath, printerPath, copiesNumber)
            Case TExternalElementType.ExternalApplication
                Dim externalApp As ExternalApplication = New ExternalApplication(filePath, Me.dsSource)
                externalApp.Print(printerPath, copiesNumber)
            Case TExternalElementType.UserReportsDocument
                PrintUserReportsDocument(filePath, printerPath, copiesNumber)
            Case Else
                Throw New Exception("Unknown document type.")
        End Select
    End Sub

    ''' <summary>
    ''' Same dispatch for previews; external programs again print once to the default printer
    ''' instead of showing a preview.
    ''' </summary>
    Private Sub PrintPreviewDocumentAnyType(ByVal documentFilePath As String, ByVal type As TExternalElementType, ByVal printTable As DataTable)
        Select Case type
            Case TExternalElementType.CrystalDocument
                PrintPreviewCrystalDocument(documentFilePath, printTable)
            Case TExternalElementType.ExcelDocument
                PrintPreviewExcelDocument(documentFilePath, printTable)
            Case TExternalElementType.ExternalApplication
                Dim externalApp As ExternalApplication = New ExternalApplication(documentFilePath, Me.dsSource)
                externalApp.Print(Me.GetDefaultPrinter, 1)
            Case TExternalElementType.UserReportsDocument
                PrintPreviewUserReportsDocument(documentFilePath, printTable)
            Case Else
                Throw New Exception("Unhandled document type.")
        End Select
    End Sub


#End Region

#Region "Internal methods(for configurate)"
    ''' <summary>
    ''' Builds ID and Name pairs as strings: first the "0" All row, which matches UserID 0 in the
    ''' Document filter, then every row of the users table. Without a database the table stays
    ''' Nothing. A query failure is shown and keeps the rows read so far.
    ''' </summary>
    Private Sub FillActiveUsersTable()
        Dim ActiveUsersReader As IDataReader = Nothing
        Try
            If m_dbApp Is Nothing Then Return
            m_usersTable = New DataTable("ActiveUsers")
            m_usersTable.Columns.Add(New DataColumn("ID", GetType(String)))
            m_usersTable.Columns.Add(New DataColumn("Name", GetType(String)))
            m_usersTable.Rows.Add(New Object() {"0", GetResource("strAll")})
            ActiveUsersReader = m_dbApp.ExecuteReader("SELECT ID,Name FROM users")
            Do While ActiveUsersReader.Read
                m_usersTable.Rows.Add(New Object() {CType(ActiveUsersReader.Item("ID"), String), CType(ActiveUsersReader.Item("Name"), String)})
            Loop
        Catch ex As Exception
            Telbebex.Controls.ErrorReport.ShowError(ex, "Telbebex Warehouse.Documents.PrintCenter.FillActiveUsersTable()", "")
        Finally
            If Not ActiveUsersReader Is Nothing Then
                ActiveUsersReader.Close()
                ActiveUsersReader.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' IDs are the TDocumentAction values as text, so a selected ID matches the numbers stored in
    ''' the Action column. The row order sets the display order.
    ''' </summary>
    Private Sub FillPossibleActions()
        m_possibleActions = New DataTable("PossibleActions")
        m_possibleActions.Columns.Add(New DataColumn("ID", GetType(String)))
        m_possibleActions.Columns.Add(New DataColumn("Name", GetType(String)))

        'Add Records: -1=None,0=Print,1=Preview,2=Choose
        m_possibleActions.Rows.Add(New Object() {CType(TDocumentAction.None, String), GetResource("strNoPrint")})
        m_possibleActions.Rows.Add(New Object() {CType(TDocumentAction.Preview, String), GetResource("btnPreview.Text")})
        m_possibleActions.Rows.Add(New Object() {CType(TDocumentAction.Print, String), GetResource("strAutoPrint")})
        m_possibleActions.Rows.Add(New Object() {CType(TDocumentAction.Choose, String), GetResource("strUsersChoise")})
    End Sub

    ''' <summary>
    ''' Row "0" stands for the default printer, matching the "0" that PrintDocument and
    ''' IsPrinterActive treat specially. Each installed printer uses its name as both ID and Name.
    ''' </summary>
    Private Sub FillInstalledPrintersTable()
        m_printersTable = New DataTable("InstalledPrinters")
        m_printersTable.Columns.Add(New DataColumn("ID", GetType(String)))
        m_printersTable.Columns.Add(New DataColumn("Name", GetType(String)))
        Dim data As String
        m_printersTable.Rows.Add(New Object() {"0", GetResource("mnuDefault.Text")})
        For Each data In PrinterSettings.InstalledPrinters
            m_printersTable.Rows.Add(New Object() {data, data})
        Next data
    End Sub
    ''' <summary>
    ''' Loads the embedded entry points, keeps only the Visible ones and translates Name through
    ''' resources. The result keeps its source name Entry, which CustomizeConfigDataSet and
    ''' ClearConfigDataSet look up.
    ''' </summary>
    Private Function ReadEntryPointTable() As DataTable
        Dim entryPointsTable As DataTable = Nothing
        Dim entryPointsStream As System.IO.Stream = Me.GetType().Assembly.GetManifestResourceStream("Telbebex.Documents.EntryPoints.xml")
        Dim entryPointsDataSet As New DataSet
        entryPointsDataSet.ReadXml(entryPointsStream)
        Dim entryPointsView As New DataView(entryPointsDataSet.Tables("Entry"))
        entryPointsView.RowFilter = "Visible = True"
        entryPointsTable = entryPointsView.ToTable()
        entryPointsView.Dispose()
        entryPointsDataSet.Clear()
        entryPointsDataSet.Dispose()
        entryPointsStream.Close()
        entryPointsStream.Dispose()

        For Each row As DataRow In entryPointsTable.Rows
            row.Item("Name") = GetResource(row.Item("Name").ToString)
        Next

        'AcceptChanges on entryPointsTable to avoid RowState.ADDED status
        entryPointsTable.AcceptChanges()
        Return entryPointsTable
    End Function
    ''' <summary>
    ''' Adds the runtime parts: the Entry table, and outside print mode the DocumentName,
    ''' DocumentType and Available columns filled per row. It then sets the Copies default, relates
    ''' Entry to Document and stamps the assembly version into Properties. It must run once per data
    ''' set; a second run fails at the table add and is only reported through ShowError.
    ''' </summary>
    Private Sub CustomizeConfigDataSet()
        Try
            Dim entryPointsTable As DataTable = ReadEntryPointTable()
            Me.dsConfig.Tables.Add(entryPointsTable)
            If Not Me.m_printMode Then

                Me.dsConfig.Tables("Document").Columns.Add(New DataColumn("DocumentName", GetType(String)))
                Me.dsConfig.Tables("Document").Columns.Add(New DataColumn("DocumentType", GetType(String)))
                Me.dsConfig.Tables("Document").Columns.Add(New DataColumn("Available", GetType(Boolean)))

                Dim path As String = String.Empty
                For Each row As DataRow In Me.dsConfig.Tables("Document").Rows
                    path = Me.FullPath(CType(row.Item("FilePath"), String), CType(row.Item("Type"), TExternalElementType))
                    If System.IO.File.Exists(path) Then
                        row.Item("Available") = True
                    Else
                        row.Item("Available") = False
                    End If
                    row.Item("DocumentName") = GetDocumentName(path, CType(row.Item("Type"), TExternalElementType))
                    row.Item("DocumentType") = GetDocumentType(CType(row.Item("Type"), TExternalElementType))
                    CommonModule.Busy(True)
                Next
            End If

            ' New Printer rows get one copy unless a value is set.
            dsConfig.Tables("Printer").Columns("Copies").DefaultValue = 1
            ' False creates no constraints, so Document rows whose EntryID has no visible entry
            ' point are still accepted.
            dsConfig.Relations.Add(New DataRelation("Entry_Document", dsConfig.Tables("Entry").Columns("ID"), dsConfig.Tables("Document").Columns("EntryID"), False))

            ' An existing Properties table is updated in place, so its first row must exist.
            If dsConfig.Tables.Contains("Properties") Then
                dsConfig.Tables("Properties").Rows(0).Item("Version") = Conversion.AssemblyVersion()
            Else
                Dim propertiesTable As New DataTable("Properties")
                propertiesTable.Columns.Add(New DataColumn("Version", GetType(String)))
                Dim row As DataRow = propertiesTable.NewRow()
                row.Item("Version") = Conversion.AssemblyVersion()
                propertiesTable.Rows.Add(row)
                dsConfig.Tables.Add(propertiesTable)
            End If
        Catch ex As Exception
            Telbebex.Controls.ErrorReport.ShowError(ex, "Telbebex Warehouse.Documents.PrintCenter.CustomizeConfigDataSet()", "")
        End Try
    End Sub
    ''' <summary>
    ''' Works on a copy so the live set keeps its runtime parts. The relation is removed before the
    ''' Entry table, because a table cannot be removed while a relation refers to it.
    ''' </summary>
    Private Function ClearConfigDataSet() As DataSet
        Dim resultDataSet As DataSet = dsConfig.Copy
        With resultDataSet
            If .Relations.Contains("Entry_Document") Then
                .Relations.Remove("Entry_Document")
            End If
            If .Tables.Contains("Entry") Then
                .Tables.Remove("Entry")
            End If
            If .Tables("Document").Columns.Contains("DocumentName") Then
                .Tables("Document").Columns.Remove("DocumentName")
            End If
            If .Tables("Document").Columns.Contains("DocumentType") Then
                .Tables("Document").Columns.Remove("DocumentType")
            End If
            If .Tables("Document").Columns.Contains("Available") Then
                .Tables("Document").Columns.Remove("Available")
            End If
        End With
        Return resultDataSet
    End Function
    ''' <summary>
    ''' Returns the path itself when the file is missing or no cached name exists. Otherwise it
    ''' returns the cached name for reports and templates, or the caption for external programs.
    ''' Names starting with str are resource keys and are translated. A known style adds a
    ''' translated suffix; for example, a NavyBlue report shows its name followed by the
    ''' strDocStyle01 text in brackets.
    ''' </summary>
    Private Function GetDocumentName(ByVal filePath As String, ByVal type As TExternalElementType) As String
        Dim name As String = filePath
        If File.Exists(name) Then
            Dim style As TDocStyles = TDocStyles.Unknown
            Select Case type
                Case TExternalElementType.CrystalDocument, TExternalElementType.ExcelDocument, TExternalElementType.UserReportsDocument
                    ' The cache is keyed by file name only, without the folder.
                    Dim reportCache As DocumentDetails = m_cache.DocumentDetails(Path.GetFileName(filePath))
                    If Not reportCache.Name Is Nothing AndAlso Not reportCache.Name = String.Empty Then
                        name = reportCache.Name
                        style = reportCache.VisualStyle
                    Else
                        name = filePath
                    End If
                Case TExternalElementType.ExternalApplication
                    Dim externalApp As New ExternalApplication(name)
                    Dim exeDetails As ExternalApplication.ExternalExeDetails = externalApp.GetExternalExeDetails
                    name = exeDetails.Caption
                Case Else
                    Throw New Exception("Unknown document type.")
            End Select

            If name.StartsWith("str") Then
                name = GetResource(name)
            End If
            Select Case style
                Case TDocStyles.NavyBlue
                    name = name + " (" + GetResource("strDocStyle01") + ")"
                Case TDocStyles.BlueLight
                    name = name + " (" + GetResource("strDocStyle02") + ")"
                Case TDocStyles.BlueDark
                    name = name + " (" + GetResource("strDocStyle03") + ")"
                Case TDocStyles.Cyan
                    name = name + " (" + GetResource("strDocStyle04") + ")"
                Case TDocStyles.BrightRed
                    name = name + " (" + GetResource("strDocStyle05") + ")"
                Case TDocStyles.Flesh
                    name = name + " (" + GetResource("strDocStyle06") + ")"
                Case TDocStyles.Green
                    name = name + " (" + GetResource("strDocStyle07") + ")"
                Case TDocStyles.Custom
                    name = name + " (" + GetResource("strSpecial") + ")"
            End Select

        End If
        Return name
    End Function
    ''' <summary>
    ''' Shared so it can be used without an instance; unknown types throw.
    ''' </summary>
    Public Shared Function GetDocumentType(ByVal type As TExternalElementType) As String
        Dim documentType As String = String.Empty
        Select Case type
            Case TExternalElementType.CrystalDocument
                documentType = GetResource("strStandartDocument")
            Case TExternalElementType.ExcelDocument
                documentType = GetResource("strExcelDocument")
            Case TExternalElementType.ExternalApplication
                documentType = GetResource("strExternalApplication")
            Case TExternalElementType.UserReportsDocument
                documentType = GetResource("tabUsersDocuments.Text")
            Case Else
                Throw New Exception("Unknown document type.")
        End Select
        Return documentType
    End Function


#End Region

#Region "Private methods"

#Region "Common"
    Friend Function GetDefaultPrinter() As String
        ' A new PrinterSettings starts on the system default printer, so its name is the default
        ' printer's name.
        Dim PrinterSettings As New PrinterSettings
        Return PrinterSettings.PrinterName
    End Function
    ''' <summary>
    ''' Set only by Print(entryID) and read by GetOperationAcct; it stays zero until the first
    ''' print.
    ''' </summary>
    Private m_EntryID As Integer
    ''' <summary>
    ''' Searches all embedded entry points, hidden ones included, and returns -1 for an unknown key.
    ''' Quotes are doubled for the filter, so key a'b becomes 'a''b', and Nothing is treated as an
    ''' empty key.
    ''' </summary>
    Private Function GetEntryID(ByVal key As String) As Integer
        Dim entryID As Integer = -1
        Dim entryPointsStream As System.IO.Stream = Me.GetType().Assembly.GetManifestResourceStream("Telbebex.Documents.EntryPoints.xml")
        Dim entryPointsDataSet As New DataSet
        entryPointsDataSet.ReadXml(entryPointsStream)
        Dim entryPointsView As New DataView(entryPointsDataSet.Tables("Entry"))
        entryPointsView.RowFilter = "Key = '" & If(key, String.Empty).Replace("'", "''") & "'"
        If entryPointsView.Count > 0 Then
            entryID = CType(entryPointsView.Item(0).Row.Item("ID"), Integer)
        End If
        entryPointsView.Dispose()
        entryPointsDataSet.Dispose()
        entryPointsStream.Close()
        entryPointsStream.Dispose()
        Return entryID
    End Function

    ''' <summary>
    ''' True when any row's action is Print (0) or Preview (1); None (-1) and Choose (2) do not
    ''' count.
    ''' </summary>
    Private Function ActiveDocuments(ByVal documentsTable As DataTable) As Boolean
        Dim active As Boolean = False

        For Each row As DataRow In documentsTable.Rows
            If CType(row.Item("Action"), Integer) >= TDocumentAction.Print AndAlso CType(row.Item("Action"), Integer) <= TDocumentAction.Preview Then
                active = True
                Exit For
            End If
        Next

        Return active
    End Function

    ''' <summary>
    ''' "0" always counts as active because it means the default printer. Any other name must equal
    ''' the name of an installed printer.
    ''' </summary>
    Public Shared Function IsPrinterActive(ByVal printerName As String) As Boolean
        Dim result As Boolean = False

        If printerName = "0" Then
            result = True
        Else
            For Each data As String In PrinterSettings.InstalledPrinters
                If data = printerName Then
                    result = True
                    Exit For
                End If
            Next
        End If

        Return result
    End Function
    ''' <summary>
    ''' Crystal documents live under Documents, Excel templates under Templates and user reports
    ''' under UsersReports in the application folder. For other types the name is returned as given.
    ''' For example, C:\App with Crystal file inv.rpt gives C:\App\Documents\inv.rpt, and a rooted
    ''' fileName is returned as is by Path.Combine.
    ''' </summary>
    Private Function FullPath(ByVal fileName As String, ByVal type As PrintCenter.TExternalElementType) As String
        Dim resultPath As String = String.Empty
        Dim applicationPath As String = m_config.ApplicationPath
        Select Case type
            Case PrintCenter.TExternalElementType.CrystalDocument
                resultPath = IO.Path.Combine(applicationPath, "Documents")
            Case PrintCenter.TExternalElementType.ExcelDocument
                resultPath = IO.Path.Combine(applicationPath, "Templates")
            Case PrintCenter.TExternalElementType.UserReportsDocument
                resultPath = IO.Path.Combine(applicationPath, "UsersReports")
        End Select
        Return IO.Path.Combine(resultPath, fileName)
    End Function
#End Region

#Region "ExcelDocument"
    Private Sub PrintExcelDocuments(ByVal filePath As String, ByVal printerPath As String, ByVal copiesNumber As Integer)
        ' The operation number is handed to the template together with the target printer and the
        ' copy count.
        Dim excelAcct As String = GetOperationAcct()
        Dim excelDocument As New ExcelDocument(filePath)
        excelDocument.PrintDocument(excelAcct, printerPath, copiesNumber)
        If Not excelDocument Is Nothing Then
            excelDocument.Dispose()
            excelDocument = Nothing
        End If
    End Sub
    ''' <summary>
    ''' printTable is Nothing when called from Preview and holds the entry's printers when called
    ''' from a Preview action.
    ''' </summary>
    Private Sub PrintPreviewExcelDocument(ByVal filePath As String, Optional ByVal printTable As DataTable = Nothing)
        Dim excelAcct As String = GetOperationAcct()
        Dim excelDocument As New ExcelDocument(filePath)
        excelDocument.PrintPreviewExcelDocument(excelAcct, printTable)
    End Sub
    ''' <summary>
    ''' Entries 19, 20, 21, 26 and 30 use the header's InvoiceNo, and all others use ReceiptNo. The
    ''' result is trimmed and is empty when the column is missing or blank. The OperationHeader
    ''' table and its first row must exist in the source.
    ''' </summary>
    Private Function GetOperationAcct() As String
        Dim operationAcct As String = String.Empty
        Select Case m_EntryID
            Case 19, 20, 21, 26, 30
                If dsSource.Tables("OperationHeader").Columns.Contains("InvoiceNo") AndAlso Not dsSource.Tables("OperationHeader").Rows(0).Item("InvoiceNo").ToString.Trim = String.Empty Then
                    operationAcct = dsSource.Tables("OperationHeader").Rows(0).Item("InvoiceNo").ToString.Trim
                End If
            Case Else
                If dsSource.Tables("OperationHeader").Columns.Contains("ReceiptNo") AndAlso Not dsSource.Tables("OperationHeader").Rows(0).Item("ReceiptNo").ToString.Trim = String.Empty Then
                    operationAcct = dsSource.Tables("OperationHeader").Rows(0).Item("ReceiptNo").ToString.Trim
                End If
        End Select

        Return operationAcct
    End Function

#End Region

#Region "CrystalDocument"
    Private Sub PrintCrystalDocuments(ByVal filePath As String, ByVal printerPath As String, ByVal copiesNumber As Integer)
        ' Each call renders from dsSource as it is now, so the IsOriginal flag set just before
        ' decides between original and copy.
        Dim reportDocument As New CrystalReportsDocument(filePath, Me.dsSource, m_config)
        reportDocument.PrintDocument(printerPath, copiesNumber)
        If Not reportDocument Is Nothing Then
            reportDocument.Dispose()
            reportDocument = Nothing
        End If
    End Sub
    Private Sub PreviewCrystalDocument(ByVal filePath As String)
        Dim reportDocument As New CrystalReportsDocument(filePath, Me.dsSource, m_config)
        ' A plain preview passes an empty printer argument, while PrintPreviewCrystalDocument
        ' passes the entry's printer table.
        Dim crystalPreview As New CrystalReportsForm(reportDocument, "")
        crystalPreview.ShowDialog()
        crystalPreview.Dispose()
        If Not reportDocument Is Nothing Then
            reportDocument.Dispose()
            reportDocument = Nothing
        End If
    End Sub
    Private Sub PrintPreviewCrystalDocument(ByVal filePath As String, ByVal printTable As DataTable)
        Dim reportDocument As New CrystalReportsDocument(filePath, Me.dsSource, m_config)
        Dim crystalPreview As New CrystalReportsForm(reportDocument, printTable)

        crystalPreview.ShowDialog()
        crystalPreview.Dispose()
        If Not reportDocument Is Nothing Then
            reportDocument.Dispose()
            reportDocument = Nothing
        End If
    End Sub

#End Region

#Region "UserReportsDocument"
    Private Sub PrintUserReportsDocument(ByVal filePath As String, ByVal printerPath As String, ByVal copiesNumber As Integer)
        ' User reports are built from the configuration and database rather than from dsSource.
        Dim userReportsDocument As New UserReportsDocument(filePath, m_config, m_dbApp)
        userReportsDocument.Print(printerPath, copiesNumber)
        If Not userReportsDocument Is Nothing Then
            userReportsDocument.Dispose()
            userReportsDocument = Nothing
        End If
    End Sub
    Private Sub PreviewUserReportsDocument(ByVal filePath As String)
        Dim userReportsDocument As New UserReportsDocument(filePath, m_config, m_dbApp)
        ' Preview(Nothing) shows the report without a printer table;
        ' PrintPreviewUserReportsDocument passes one.
        userReportsDocument.Preview(Nothing)
        If Not userReportsDocument Is Nothing Then
            userReportsDocument.Dispose()
            userReportsDocument = Nothing
        End If
    End Sub
    Private Sub PrintPreviewUserReportsDocument(ByVal filePath As String, ByVal printTable As DataTable)
        Dim userReportsDocument As New UserReportsDocument(filePath, m_config, m_dbApp)
        userReportsDocument.Preview(printTable)
        If Not userReportsDocument Is Nothing Then
            userReportsDocument.Dispose()
            userReportsDocument = Nothing
        End If
    End Sub

#End Region

#End Region



End Class 'PrintCenter
