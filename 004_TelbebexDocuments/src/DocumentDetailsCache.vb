' Keeps an XML-backed cache describing the .rpt files in Documents, the .xls files in Templates
' and the .xml/.mur files in UsersReports under the application folder, so they need not all be
' re-read on every start. The constructor either loads the saved file or rebuilds it from an
' embedded default, then scans the folders, re-reading a file only when it is new to the cache or
' its write time is later than the stored timestamp, and writes the file back when anything
' changed or a cached file was not found. Every method works on the shared m_cacheTable, keyed by
' the Path column, and on m_saveFlag. Callers read the result through CacheTable, CacheTableCopy
' or DocumentDetails, and errors are reported through ErrorReport rather than thrown.
Option Strict On
Option Explicit On

Imports System.Data
Imports System.IO
Imports System.Xml
Imports System.Xml.Schema
Imports System.Windows.Forms
Imports Telbebex.Common
Imports Telbebex.Common.CommonModule
Imports Telbebex.Common.Serialization
Imports Telbebex.Controls

''' <summary>
''' Implements IDisposable so the in-memory cache table can be cleared and released when its owner
''' is done with it.
''' </summary>
Public Class DocumentDetailsCache
    Implements IDisposable

#Region "DocumentDetailsCacheFileSchema"

    '************************************************
    'ПРАВИЛА ЗА ДОКУМЕНТИРОВАНЕ НА DocumentDetailsCache
    '     - винаги увеличаваме версията с 1
    '       и от версия 3.00 нагоре с цели числа
    '     - при промяна в схемата на xml файла
    '       документираме текущата версия така:
    ' ****ВЕРСИЯ***** 
    '       описваме промените
    '       описваме датата на промяна
    '       описваме с кои версии от коя ОС е съвместена
    '       подреждаме версиите от по - новите към - по - старите
    ' *****КРАЙ НА ВЕРСИЯТА*****

    '************************************************
    'Версия 3
    'Файлът на кеша се казва DocumentDescriptionCache.xml;
    'Следи за съвпадение на дата и час на модификиране на
    'Crystal и Excel документите
    'Във връзка с модела Print Center адаптира кеша за него
    '*******************************************
    'Версия 2
    'добавя следните атрибути към документите
    'Visual style
    'Database type
    'User level
    '********************************************
    'Версия 1
    '********************************************

    'Версията на Xml файла 
    Private Const DocumentDetailsCacheVersion As Double = 3.0

    'Името на Xml файла 
    Private Const DocumentDetailsCacheFileName As String = "DocumentDescriptionCache.xml"


    'Формата на дата и час използвани при запис
    Private Const TimeStampDateTimeFormat As String = "dd.MM.yyyy HH:mm:ss"


#End Region

#Region "Properties"

    ''' <summary>
    ''' Full path of the saved cache file: the file name inside a subfolder of SerializationFolder
    ''' that is named by the SerializationIndex value.
    ''' </summary>
    Public ReadOnly Property DocumentDetailsCacheFilePath() As String
        Get
            Return System.IO.Path.Combine(System.IO.Path.Combine(SerializationFolder, CStr(SerializationIndex)), DocumentDetailsCacheFileName)
        End Get
    End Property

    Public ReadOnly Property CacheTableCopy() As DataTable
        Get
            ' Copy gives the caller an independent snapshot, so edits to it never reach the live
            ' cache. While the table still has it, the snapshot includes the Available column.
            Return m_cacheTable.Copy
        End Get
    End Property

#End Region

#Region "Constructor"

    ''' <summary>
    ''' The order of the steps matters: the Available column and the Path primary key must both
    ''' exist before LoadDocuments runs, because the scanners call Rows.Find and set Available. Any
    ''' failure is reported here and is not rethrown, so the object can exist with m_cacheTable left
    ''' as Nothing.
    ''' </summary>
    Public Sub New()
        m_cacheTable = Nothing
        Try
            m_cacheTable = Nothing

            ' Or does not short-circuit, so all three checks run even when the file is missing. In
            ' that case the validation returns False and the date check returns False, so the
            ' first test alone decides. A missing file, a schema or version mismatch, or a changed
            ' first template file all cause a rebuild from the embedded default.
            If Not System.IO.File.Exists(DocumentDetailsCacheFilePath) _
            Or Not ValidateTemplateXMLSchema() _
            Or FirstDocumentOutOfDate() Then
                ' В противен случай създава файл по подразбиране
                CreateCacheFile()
                ' A rebuilt table always has to be written back, even if the scan finds nothing
                ' new.
                m_saveFlag = True
            Else
                ' The saved file is trusted here, so the scan later re-reads only the files whose
                ' timestamps have moved on.
                LoadCacheFile()
                m_saveFlag = False
            End If

            ' Въвежда проверка на достъпността на документите
            Dim colAvailable As New DataColumn( _
                    "Available", GetType(Boolean))
            ' Every row starts as False. The scanners and DocumentDetails set it to True for files
            ' they find, so rows still False after the scan belong to files that no longer exist.
            colAvailable.DefaultValue = False
            m_cacheTable.Columns.Add(colAvailable)

            ' Поставя ключ на таблицата, за да може да се търси в нея
            Dim keys(0) As DataColumn
            ' The key is the stored file name (for example "Invoice.rpt"), which is the value the
            ' scanners pass to Rows.Find.
            keys(0) = m_cacheTable.Columns("Path")
            m_cacheTable.PrimaryKey = keys

            ' Scans the document folders, updates the rows, and saves the file when needed.
            LoadDocuments()
        Catch ex As Exception
            ' Any exception from the load sequence ends up here.
            ErrorReport.ShowError( _
                    ex, _
                    "Telbebex.Documents.DocumentDetailsCache.New()", "")
        End Try
    End Sub

#End Region

#Region "Destructor"

    ''' <summary>
    ''' Set once the first Dispose call has run, so later calls do nothing.
    ''' </summary>
    Private disposedValue As Boolean = False

    ' Класа подържа IDisposable за да може да се освободят ресурсите 
    ' използвани от кеша при затваряне на приложението

    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' The table is only released when disposing is True, which is the path taken by the public
        ' Dispose.
        If Me.disposedValue = False Then
            ' Активиране на код за освобождаване на ресурси
            If disposing Then
                'Вика се от потребителя
                If Not m_cacheTable Is Nothing Then
                    m_cacheTable.Clear()
                    m_cacheTable.Dispose()
                End If
            End If
        End If
        ' The flag is set even when disposing is False, so the table can no longer be released
        ' through a later call.
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Не променяйте този код.
        ' Кодът за почистване е в Dispose(ByVal disposing As Boolean) по-горе.
        Dispose(True)
        ' Nothing is left for a finalizer to do once the table has been released.
        GC.SuppressFinalize(Me)
    End Sub

#End Region

#End Region

#Region "Methods"

    ' Връща информацията, върху която ще се работи
    Public Function CacheTable( _
                    ByVal ParamArray types() As PrintCenter.TExternalElementType) _
                        As DataTable
        ' This stays Nothing when types are given but the table is missing or empty, so callers
        ' must allow for a Nothing result.
        Dim dt As DataTable = Nothing
        Try
            ' With no arguments, the live table itself is returned, not a copy, so changes made by
            ' the caller reach the cache.
            If types.Length > 0 Then
                If Not m_cacheTable Is Nothing AndAlso m_cacheTable.Rows.Count <> 0 Then
                    Dim filter As String = String.Empty

                    Dim dv As DataView = New DataView(m_cacheTable)

                    For Each documentType As PrintCenter.TExternalElementType In types
                        ' Builds one OR clause per requested type from its integer value. For two
                        ' types with values 1 and 3 this gives "DocumentType = 1 OR DocumentType =
                        ' 3 OR ".
                        filter &= "DocumentType = " & CStr(CInt(documentType)) & " OR "
                    Next

                    ' Cuts off the last four characters, which are the trailing " OR ", leaving a
                    ' valid RowFilter expression.
                    dv.RowFilter = filter.Substring(0, filter.Length - 4)
                    ' ToTable returns a new table holding only the matching rows, separate from
                    ' the cache.
                    dt = dv.ToTable
                End If
            Else
                dt = m_cacheTable
            End If
        Catch ex As Exception
            ErrorReport.ShowError( _
                    ex, "Telbebex.Documents.DocumentDetailsCache.CacheTable()", "")
        End Try
        Return dt
    End Function

    ' Зарежда информацията за документите във вътрешната таблица
    Private Sub LoadDocuments()
        'Вика се при стартиране на кеша

        LoadCrystalDocuments()
        ' Each scanner marks the rows for files it finds and adds or refreshes rows for new or
        ' changed files, setting m_saveFlag in that case.
        LoadExcelDocuments()
        LoadUsersReportsAndDocuments()

        'Записва кеша, ако има промени или изтрити документи
        If m_saveFlag Or IsThereUnavailableDocs() Then
            ' SaveCacheFile gets m_cacheTable ByRef and removes the unavailable rows and the
            ' Available column from it, so after this call the live table no longer has that
            ' column.
            SaveCacheFile(m_cacheTable)
        End If
    End Sub

    ' Зареждане на Crystal документи
    Private Sub LoadCrystalDocuments()
        ' Compiled report documents are looked for in the Documents folder under the startup path.
        ' If the folder is missing, nothing is scanned.
        Dim folderPath As String = System.IO.Path.Combine(Application.StartupPath, "Documents")
        If Directory.Exists(folderPath) Then
            Dim docDetails As PrintCenter.DocumentDetails = Nothing
            Dim docDir As New DirectoryInfo(folderPath)
            Dim row As DataRow
            Dim filesDetails As FileInfo() = docDir.GetFiles("*.rpt")
            For Each documentFile As FileInfo In filesDetails
                ' Signals that work is in progress while each file is examined.
                Telbebex.Common.CommonModule.Busy(True)
                ' The Try is inside the loop, so one file that cannot be read is reported and
                ' skipped while the others are still processed.
                Try
                    ' Looks the file up by name only, matching the Path key.
                    row = m_cacheTable.Rows.Find(documentFile.Name)
                    ' An unknown file, or a stored timestamp older than the file's write time,
                    ' causes a full re-read. A LastChange that cannot be parsed throws, and the
                    ' error is reported for this file only.
                    If row Is Nothing OrElse FileWasModified(documentFile, row.Item("LastChange").ToString()) Then
                        Dim crystalDoc As New CrystalReportsDocument(documentFile.FullName)
                        Try
                            ' The document object is opened only to read its details and is
                            ' disposed in the Finally block even when reading fails.
                            docDetails = CrystalDocumentDetailsToDocumentDetails(crystalDoc.GetCrystalDocumentDetails)
                        Finally
                            crystalDoc.Dispose()
                        End Try

                        ' The file's current write time is stored so the next start can compare
                        ' against it. WriteDocumentDetails also marks the row as available.
                        WriteDocumentDetails(docDetails, documentFile.LastWriteTime)
                        m_saveFlag = True
                    Else
                        ' An unchanged file keeps its cached details and is only marked as present
                        ' on disk.
                        row.Item("Available") = True
                    End If
                Catch ex As Exception
                    ErrorReport.ShowError( _
                            ex, _
                            "Telbebex.Documents.DocumentDetailsCache.LoadCrystalDocuments(" & documentFile.Name & ")", "")
                End Try
            Next
        End If
    End Sub

    ' Зареждане на Екселски документи
    Private Sub LoadExcelDocuments()
        ' Templates are scanned with the same rules as the report documents, but their details
        ' come from the static ExcelDocument reader, and no object has to be disposed.
        Dim folderPath As String = System.IO.Path.Combine(Application.StartupPath, "Templates")
        If Directory.Exists(folderPath) Then
            Dim templatesDir As New DirectoryInfo(folderPath)
            Dim docDetails As PrintCenter.DocumentDetails
            docDetails = Nothing
            Dim row As DataRow = Nothing

            ' Зарежда всички екселски  шаблони
            For Each documentFile As FileInfo In templatesDir.GetFiles("*.xls")

                Telbebex.Common.CommonModule.Busy(True)
                Try
                    row = m_cacheTable.Rows.Find(documentFile.Name)
                    If row Is Nothing OrElse FileWasModified(documentFile, row.Item("LastChange").ToString()) Then
                        ' DocumentTypeStruct.All is passed so that all the template's details are
                        ' read before they are converted.
                        docDetails = ExcelDocumentDetailsToDocumentDetails(ExcelDocument.GetExcelDocumentDetails(documentFile.FullName, ExcelDocument.DocumentTypeStruct.All))

                        WriteDocumentDetails(docDetails, documentFile.LastWriteTime)
                        m_saveFlag = True
                    Else
                        row.Item("Available") = True
                    End If
                Catch ex As Exception
                    ErrorReport.ShowError( _
                            ex, _
                            "Telbebex.Documents.DocumentDetailsCache.LoadExcelDocuments(" & documentFile.Name & ")", "")
                End Try
            Next
        End If
    End Sub

    'Зареждане на потребителски отчети и потребителски документи
    Private Sub LoadUsersReportsAndDocuments()
        ' The UsersReports folder can hold two kinds of entries, and both are stored with the same
        ' key and timestamp rules.
        Dim folderPath As String = System.IO.Path.Combine(Application.StartupPath, "UsersReports")
        If Directory.Exists(folderPath) Then
            Dim docDetails As PrintCenter.DocumentDetails = Nothing
            Dim dir As New DirectoryInfo(folderPath)
            Dim row As DataRow
            row = Nothing

            ' Зарежда всички кеш файлове
            For Each documentFile As FileInfo In dir.GetFiles
                ' The comparison ignores case, so a file ending in ".XML" or ".MUR" is
                ' loaded as well.
                If String.Equals(documentFile.Extension, ".xml", StringComparison.OrdinalIgnoreCase) Or String.Equals(documentFile.Extension, ".mur", StringComparison.OrdinalIgnoreCase) Then
                    ' Only files with the .xml or .mur extension get here. Any other file in the
                    ' folder is skipped without a message.
                    Telbebex.Common.CommonModule.Busy(True)
                    Try
                        ' Lookup by file name, for example "Sales.mur".
                        row = m_cacheTable.Rows.Find(documentFile.Name)
                        If row Is Nothing OrElse FileWasModified(documentFile, row.Item("LastChange").ToString()) Then
                            ' Replaces the last three characters, the extension without its dot,
                            ' with "rpt". "Sales.mur" becomes "Sales.rpt". A matching .rpt next to
                            ' the file selects the UserReportsDocument path, and otherwise the
                            ' file is treated as a plain UserReport.
                            If System.IO.File.Exists(documentFile.FullName.Substring(0, documentFile.FullName.Length - 3) & "rpt") Then
                                'Ако е Users Report Document, насочва документа към имплементацията му
                                Dim document As New UserReportsDocument(documentFile.FullName, Nothing, Nothing)
                                Try
                                    docDetails = UserDocumentDetailsToDocumentDetails(document.GetUserDocumentsDetails)
                                    ' Sets the type again after conversion so the stored
                                    ' DocumentType is tied to the branch taken.
                                    docDetails.DocumentType = PrintCenter.TExternalElementType.UserReportsDocument
                                Finally
                                    document.Dispose()
                                End Try
                            Else
                                'В противен случай е обикновен потребителски отчет
                                Dim report As New UserReport(documentFile.FullName)
                                Try
                                    ' Plain user reports have no companion .rpt file and are read
                                    ' through UserReport.
                                    docDetails = UserReportDetailsToDocumentDetails(report.GetUserReportDetails)
                                    docDetails.DocumentType = PrintCenter.TExternalElementType.UsersReport
                                Finally
                                    report.Dispose()
                                End Try
                            End If

                            ' The stored timestamp is the write time of the .xml/.mur file itself,
                            ' not of the companion .rpt.
                            WriteDocumentDetails(docDetails, documentFile.LastWriteTime)
                            m_saveFlag = True
                        Else
                            row.Item("Available") = True
                        End If
                    Catch ex As Exception
                        ErrorReport.ShowError( _
                                ex, _
                                "Telbebex.Documents.DocumentDetailsCache.LoadUsersReportsAndDocuments(" & documentFile.Name & ")", "")
                    End Try
                End If
            Next
        End If
    End Sub


#Region "Реализация  на други класове "
    ''' <summary>
    ''' Връща информацията за документа във вида на PrintCenter.DocumentDetails
    ''' </summary>
    Public Function DocumentDetails(ByVal key As String) As PrintCenter.DocumentDetails
        ' When the table is missing or empty, or no row matches the key, this freshly built object
        ' is returned unchanged, so callers get default values rather than Nothing.
        Dim details As New PrintCenter.DocumentDetails()

        If Not m_cacheTable Is Nothing AndAlso m_cacheTable.Rows.Count > 0 Then

            ' Търси документа в кеша


            Dim row As DataRow = m_cacheTable.Rows.Find(key)
            ' Ако е намерен го зарежда в резултата
            If Not row Is Nothing Then
                ' ID is not stored in the cache and is always reported as 0.
                details.ID = 0
                details.Path = key
                details.Name = CType(row("Name"), String)
                ' Group and Description may be missing or DBNull in rows read from XML, and both
                ' cases are turned into an empty string.
                If row.IsNull("Group") OrElse String.IsNullOrEmpty(CType(row("Group"), String)) Then
                    details.Group = String.Empty
                Else
                    details.Group = CType(row("Group"), String)
                End If
                If row.IsNull("Description") OrElse String.IsNullOrEmpty(CType(row("Description"), String)) Then
                    details.Description = String.Empty
                Else
                    details.Description = CType(row("Description"), String)
                End If

                ' Any stored value not listed below leaves DocumentType at its default.
                Select Case CInt(row("DocumentType"))
                    ' The stored integer is matched against each known enum value. A value with no
                    ' matching Case leaves DocumentType at the default of a new DocumentDetails.
                    Case CInt(PrintCenter.TExternalElementType.CrystalDocument)
                        details.DocumentType = PrintCenter.TExternalElementType.CrystalDocument
                    Case CInt(PrintCenter.TExternalElementType.ExcelDocument)
                        details.DocumentType = PrintCenter.TExternalElementType.ExcelDocument
                    Case CInt(PrintCenter.TExternalElementType.ExternalApplication)
                        details.DocumentType = PrintCenter.TExternalElementType.ExternalApplication
                    Case CInt(PrintCenter.TExternalElementType.UserReportsDocument)
                        details.DocumentType = PrintCenter.TExternalElementType.UserReportsDocument
                    Case CInt(PrintCenter.TExternalElementType.UsersReport)
                        details.DocumentType = PrintCenter.TExternalElementType.UsersReport
                End Select


                ' Each optional column is checked with Contains before use, so a table without
                ' Country, VisualStyle, DatabaseType or UserLevel still gives neutral defaults
                ' instead of failing.
                If m_cacheTable.Columns.Contains("Country") Then
                    details.Country = CType(row("Country"), String)
                Else
                    details.Country = String.Empty
                End If

                If m_cacheTable.Columns.Contains("VisualStyle") Then
                    ' The numeric fields are written as strings by WriteDocumentDetails, so CInt
                    ' converts them back before they are cast to the enum.
                    details.VisualStyle = CType(CInt(row("VisualStyle")), TDocStyles)
                Else
                    details.VisualStyle = CType(0, TDocStyles)
                End If

                If m_cacheTable.Columns.Contains("DatabaseType") Then
                    details.DatabaseType = CType(CInt(row("DatabaseType")), _
                                                          CommonModule.TDBAccessType)
                Else
                    details.DatabaseType = CommonModule.TDBAccessType.dbUnknown

                End If

                If m_cacheTable.Columns.Contains("UserLevel") Then
                    details.UserLevel = CType(row("UserLevel"), Integer)
                Else
                    details.UserLevel = 0
                End If

                If m_cacheTable.Columns.Contains("Available") Then
                    ' A lookup also counts as proof that the document is present, but only while
                    ' the Available column still exists, which is before the first save.
                    row.Item("Available") = True
                End If
            End If
        End If
        Return details
    End Function
#End Region

#Region "Работа с файл"

    ' Запис на нова информация в cache
    Private Sub WriteDocumentDetails( _
                    ByVal details As PrintCenter.DocumentDetails, _
                    ByVal lastChange As Date)
        ' Nothing is written when the table is missing or the details have no Path, because Path
        ' is the primary key.
        If Not m_cacheTable Is Nothing AndAlso _
        Not details.Path = String.Empty Then
            Dim row As DataRow = m_cacheTable.Rows.Find(details.Path)

            ' This is an upsert: an existing row with the same Path is overwritten in place, and
            ' otherwise a new row is filled and added.
            Dim isNew As Boolean = row Is Nothing
            If isNew Then row = m_cacheTable.NewRow

            row("Path") = details.Path
            row("Name") = details.Name
            row("Group") = details.Group
            row("Description") = details.Description
            row("DocumentType") = CInt(details.DocumentType)
            row("Country") = details.Country
            row("Available") = True
            ' The enum and level values are stored as their integer text; DocumentDetails parses
            ' them back with CInt.
            row("VisualStyle") = CStr(CInt(details.VisualStyle))
            row("DatabaseType") = CStr(CInt(details.DatabaseType))
            row("UserLevel") = CStr(details.UserLevel)
            ' The invariant culture and the fixed format make the stored text match exactly what
            ' FileWasModified parses with ParseExact.
            row("LastChange") = lastChange.ToString(TimeStampDateTimeFormat, Globalization.CultureInfo.InvariantCulture)
            row("Author") = details.Author

            ' A new row is added only after every field is set, so the primary key is present when
            ' the row enters the table.
            If isNew Then m_cacheTable.Rows.Add(row)
        End If
    End Sub

    ' Проверява дали файла е променян
    Private Function FileWasModified(ByVal documentFile As FileInfo, ByVal lastChange As String) _
                    As Boolean
        ' Starts as True, so an empty stored timestamp always counts as modified and forces a
        ' re-read.
        Dim modified As Boolean = True

        If lastChange <> String.Empty Then
            ' Дата в cache

            Dim format As Globalization.CultureInfo = _
                    Globalization.CultureInfo.InvariantCulture
            Dim fileDate As DateTime = documentFile.LastWriteTime
            ' If the stored text does not match the format, ParseExact throws a FormatException,
            ' and the caller reports it.
            Dim cachedDate As DateTime = Date.ParseExact(lastChange, _
                                                    TimeStampDateTimeFormat, _
                                                    format)

            ' Премахва частите от секундата,
            ' за да могат датите да бъдат сравнени
            ' 1 секунда има 10 000 000 тика
            fileDate = fileDate.AddTicks(-(fileDate.Ticks Mod TimeSpan.TicksPerSecond))

            ' Ако дата е по-късна, файла е променян и трябва да се обнови cache
            modified = fileDate.CompareTo(cachedDate) > 0
        End If

        ' With the file time truncated to whole seconds, a file written at 10:15:30.750 against a
        ' stored "…10:15:30" compares equal and counts as unchanged, while 10:15:31.200 becomes
        ' 10:15:31 and counts as modified. A file time earlier than the stored one also counts as
        ' unchanged.
        Return modified
    End Function

    ' Създава файл с информацията за документите по подразбиране
    ' XML файла се чете и зарежда в cache таблицата
    Private Sub CreateCacheFile()
        ' Builds the cache from the default XML embedded in the assembly, which is used whenever
        ' the saved file cannot be reused.
        Dim dataSet As New DataSet
        dataSet.ReadXml(Me.GetType.Assembly.GetManifestResourceStream("Telbebex.Documents.DefaultDocumentDetailsCache.xml"))

        ' Copy detaches the table from the DataSet, so it survives the Dispose below and can be
        ' added to another DataSet later.
        m_cacheTable = dataSet.Tables("Documents").Copy
        ' Fills in real write times for the default rows whose files exist, so unchanged files are
        ' not all re-read in this scan.
        SetFirstTimeDate()
        dataSet.Dispose()
    End Sub

    ''' <summary>
    ''' Записва за всеки документ от кеша датата на последна промяна
    ''' на файла му, ако файлът съществува
    ''' </summary>
    Private Sub SetFirstTimeDate()

        ' templateDir is declared outside the loop, so a row whose type matches none of the
        ' branches keeps the folder chosen for the previous row, or an empty folder for the first
        ' row.
        Dim templateDir As String = String.Empty
        Dim path As String = String.Empty

        If m_cacheTable.Rows.Count > 0 Then
            For Each row As DataRow In m_cacheTable.Rows
                ' DocumentType is compared as text. "0" maps to Documents, "1" to Templates, and
                ' "3" or "4" to UsersReports.
                Dim documentType As String = CType(row("DocumentType"), String)
                If documentType = "0" Then
                    templateDir = System.IO.Path.Combine(Application.StartupPath, _
                                                         "Documents")
                ElseIf documentType = "1" Then
                    templateDir = System.IO.Path.Combine(Application.StartupPath, _
                                                             "Templates")
                ElseIf documentType = "3" OrElse documentType = "4" Then
                    templateDir = System.IO.Path.Combine(Application.StartupPath, _
                                       "UsersReports")
                End If

                path = System.IO.Path.Combine(templateDir, _
                                             CType(row("Path"), String))
                ' Rows whose file does not exist keep the LastChange from the embedded default,
                ' and the scan then decides from that value whether to re-read them.
                If System.IO.File.Exists(path) Then
                    Dim file As New IO.FileInfo(path)
                    row("LastChange") = file.LastWriteTime.ToString(TimeStampDateTimeFormat, Globalization.CultureInfo.InvariantCulture)
                End If
            Next
        End If

    End Sub

    ' Проверява дали първият Excel документ е модифициран,
    ' за да не се налага проверка на всички файлове на диска
    Private Function FirstDocumentOutOfDate() As Boolean
        ' Checks only one template file as a quick test of whether the whole saved cache is stale,
        ' instead of checking every file on disk.
        Dim modified As Boolean = False
        Dim templatesDir As String = String.Empty
        Dim path As String
        path = String.Empty

        Try
            If File.Exists(DocumentDetailsCacheFilePath) Then
                Dim cacheDataSet As New DataSet
                ' The saved file is read separately here because this runs before the decision to
                ' load or rebuild the cache.
                cacheDataSet.ReadXml(DocumentDetailsCacheFilePath)

                ' A cache written with no documents has no Documents table: no Excel row either.
                Dim documentsTable As DataTable = If(cacheDataSet.Tables("Documents"), New DataTable())
                Dim lastChange As String = String.Empty

                templatesDir = System.IO.Path.Combine( _
                        Application.StartupPath, "Templates")

                ' Stops at the first row whose DocumentType text is "1", which is the first
                ' template entry in file order.
                For Each row As DataRow In documentsTable.Rows
                    If CType(row("DocumentType"), String) = "1" Then
                        path = System.IO.Path.Combine(templatesDir, _
                                                      CType(row("Path"), String))
                        lastChange = CType(row("LastChange"), String)
                        Exit For
                    End If
                Next

                ' When no template row was found, path is still empty and File.Exists returns
                ' False, so a cache without template entries counts as out of date.
                If File.Exists(path) Then
                    Dim file As New FileInfo(path)
                    If FileWasModified(file, lastChange) Then
                        modified = True
                    End If

                Else
                    ' A missing template file also forces a rebuild.
                    modified = True
                End If

                cacheDataSet.Dispose()
            End If
        Catch ex As Exception
            ErrorReport.ShowError( _
                    ex, _
                    "Telbebex.Documents.DocumentDetailsCache.FirstDocumentOutOfDate()", "")
            ' Any failure while reading the saved file counts as out of date, so the constructor
            ' rebuilds the cache.
            modified = True
        End Try

        ' False is returned when the cache file does not exist, leaving that case to the
        ' constructor's File.Exists check.
        Return modified
    End Function

    ' Зарежда файла DocumentDescriptionCache.xml 
    ' в cache таблицата
    Private Sub LoadCacheFile()
        Try
            Dim cacheDataSet As New DataSet
            cacheDataSet.ReadXml(DocumentDetailsCacheFilePath)
            ' The Documents table is copied out so it survives when the DataSet is disposed. If
            ' reading fails, the error is reported and m_cacheTable is left as it was.
            m_cacheTable = cacheDataSet.Tables("Documents").Copy
            cacheDataSet.Dispose()
        Catch ex As Exception
            ErrorReport.ShowError( _
                    ex, _
                    "Telbebex.Documents.DocumentDetailsCache.LoadCacheFile()", "")

        End Try
    End Sub

    ' Запис на файл с цялата информация за документите
    Private Sub SaveCacheFile(ByRef documentsTable As DataTable)
        Try
            ' The same folder that DocumentDetailsCacheFilePath points into is created if needed,
            ' so WriteXml has somewhere to write.
            Dim folderPath As String = System.IO.Path.Combine(SerializationFolder, CStr(SerializationIndex))
            If Not Directory.Exists(folderPath) Then Directory.CreateDirectory(folderPath)
            If Not Directory.Exists(folderPath) Then Directory.CreateDirectory(folderPath)

            ' The cleanup changes the caller's table through ByRef, which here is m_cacheTable.
            ' Rows for files not found in this scan are removed, and then the Available column is
            ' dropped, so neither reaches the disk.
            If documentsTable.Columns.Contains("Available") Then
                RemoveUnavailableRows(documentsTable)

                documentsTable.Columns.Remove(documentsTable.Columns("Available"))
            End If

            ' The DataSet name becomes the root element of the written XML.
            Dim cacheDataSet As New DataSet("DocumentDetailsCache")

            ' ValidateTemplateXMLSchema reads the Version written here on the next start.
            Dim table As New DataTable("CacheProperties")
            table.Columns.Add(New DataColumn("Version"))
            table.Columns.Add(New DataColumn("LastUpdate"))

            Dim row As DataRow = table.NewRow
            ' CStr(3.0) gives "3", and ValidateTemplateXMLSchema compares this value with
            ' DocumentDetailsCacheVersion on the next start.
            row("Version") = CStr(DocumentDetailsCacheVersion)
            row("LastUpdate") = Now.ToString(TimeStampDateTimeFormat)

            table.Rows.Add(row)
            cacheDataSet.Tables.Add(table)
            ' A copy is added, so the live cache table is not attached to this short-lived
            ' DataSet.
            cacheDataSet.Tables.Add(documentsTable.Copy)

            ' Writes the properties table and the documents table together into one XML file. The
            ' default table names, CacheProperties and Documents, are the names that LoadCacheFile
            ' and FirstDocumentOutOfDate look up.
            cacheDataSet.WriteXml(DocumentDetailsCacheFilePath)

            cacheDataSet.Dispose()

        Catch ex As Exception
            ErrorReport.ShowError( _
                    ex, _
                    "Telbebex.Documents.DocumentDetailsCache.SaveCacheFile()", "")
        End Try
    End Sub
#End Region

#Region "Валидиране на файл"
    ''' <summary>
    ''' This is a field, not a local, so that ValidationCallBack, which runs during the reader loop,
    ''' can clear it.
    ''' </summary>
    Private m_cacheSchemaMatch As Boolean
    ''' <summary>
    ''' Returns True only when the saved file exists, validates against the schema of the embedded
    ''' default cache with no errors or warnings, and has a Version of at least
    ''' DocumentDetailsCacheVersion.
    ''' </summary>
    Private Function ValidateTemplateXMLSchema() As Boolean
        Dim DocumentDetailsCacheFileXMLVersion As Double = -1.0
        ' Starts as False, so a missing cache file returns False without any reading.
        m_cacheSchemaMatch = False

        'Проверява се дали файлът на кеша е наличен
        If File.Exists(DocumentDetailsCacheFilePath) Then
            ' Assumed to match until the validation callback, an exception or the version check
            ' says otherwise.
            m_cacheSchemaMatch = True
            Try
                ' Създава нов DataSet за зареждане на Template-а
                Dim tempDataSet As New DataSet
                'зарежда  Template-а
                tempDataSet.ReadXml(Me.GetType.Assembly.GetManifestResourceStream("Telbebex.Documents.DefaultDocumentDetailsCache.xml"))
                'Записва Schema-та на Template-а
                Dim templateSchemaXML As String = tempDataSet.GetXmlSchema
                tempDataSet.Dispose()

                'Създава поток в паметта
                Dim templateSchemaStream As New MemoryStream
                'Превръща редовете на schema-та в масив от byte-ове
                Dim byteArray() As Byte

                ' The schema text is turned into UTF-16 bytes in a memory stream, because
                ' XmlSchema.Read takes a stream, not a string.
                byteArray = System.Text.Encoding.Unicode.GetBytes(tempDataSet.GetXmlSchema)

                'Записва byte-ове в потока
                templateSchemaStream.Write(byteArray, 0, byteArray.Length)
                'Flush-ва потока и го връща в началото
                templateSchemaStream.Flush()
                ' The stream is rewound so that XmlSchema.Read starts reading from the first byte.
                templateSchemaStream.Position = 0

                'Зарежда Schema-та от потока
                Dim templateXMLSchema As XmlSchema = _
                        XmlSchema.Read(templateSchemaStream, Nothing)
                templateSchemaStream.Close()
                templateSchemaStream.Dispose()

                'Създава Validating Reader

                'Настройва Schema-та за нашите цели
                Dim templateXMLValidatingSchemaSettings As New XmlReaderSettings
                ' The validating reader checks the saved file against the schema taken from the
                ' embedded default.
                templateXMLValidatingSchemaSettings.Schemas.Add(templateXMLSchema)

                'Добавя Schema Validation
                templateXMLValidatingSchemaSettings.ValidationType = _
                                                ValidationType.Schema
                'Добавя докладване и на предупрежденията
                templateXMLValidatingSchemaSettings.ValidationFlags = _
                    templateXMLValidatingSchemaSettings.ValidationFlags Or _
                        XmlSchemaValidationFlags.ReportValidationWarnings

                ' Every validation error or warning raised during Read goes to ValidationCallBack,
                ' which marks the file as not matching, but the reading continues.
                AddHandler templateXMLValidatingSchemaSettings.ValidationEventHandler, AddressOf ValidationCallBack
                'Създава четеца с настройките за валидиране
                Dim templateXMLValidatingSchema As XmlReader = _
                        XmlReader.Create(DocumentDetailsCacheFilePath, _
                        templateXMLValidatingSchemaSettings)

                Dim templateXMLLastNode As String = String.Empty
                Try
                    ' The whole file is read, both to drive validation and to find the value of
                    ' the Version element.
                    While templateXMLValidatingSchema.Read
                        Select Case templateXMLValidatingSchema.NodeType
                            Case XmlNodeType.Element
                                templateXMLLastNode = templateXMLValidatingSchema.Name
                            Case XmlNodeType.Text
                                If templateXMLLastNode = "Version" Then
                                    ' The text node is taken as the version only when the last
                                    ' element opened was Version. If there is no such element, the
                                    ' value stays -1, which always fails the check below.
                                    DocumentDetailsCacheFileXMLVersion = _
                                            CType(templateXMLValidatingSchema.Value, Double)
                                End If
                        End Select
                    End While
                Finally
                    templateXMLValidatingSchema.Close()
                End Try
                templateXMLValidatingSchema = Nothing

                ' An older file is rejected and a newer one is accepted. For example, a file with
                ' Version "2" gives 3.0 > 2, so the cache is rebuilt.
                If DocumentDetailsCacheVersion > DocumentDetailsCacheFileXMLVersion Then
                    m_cacheSchemaMatch = False
                End If
            Catch xmle As XmlException
                ' A malformed file or a schema that cannot be read counts as a mismatch, so the
                ' constructor rebuilds the cache instead of failing.
                m_cacheSchemaMatch = False
                Debug.Assert(False, xmle.Message)
            Catch xmlse As XmlSchemaException
                m_cacheSchemaMatch = False
                Debug.Assert(False, xmlse.Message)
            Catch ex As Exception
                m_cacheSchemaMatch = False
                ErrorReport.ShowError( _
                        ex, _
                        "Telbebex.Documents.DocumentDetailsCache.ValidationCallBack()", "")
            End Try
        End If
        Return m_cacheSchemaMatch
    End Function


    ''' <summary>
    ''' Called for each validation error or warning. A single event is enough to reject the saved
    ''' file.
    ''' </summary>
    Private Sub ValidationCallBack(ByVal sender As Object, _
                ByVal args As ValidationEventArgs)
        m_cacheSchemaMatch = False
    End Sub
#End Region

#Region "Съвместимост за стара реализация  на PrintCenter и Excel"

    ''' <summary>
    ''' Converts template details into the common shape. Type becomes Group, and DatabaseType,
    ''' UserLevel and ID get fixed neutral values because the template details do not supply them
    ''' here.
    ''' </summary>
    Private Function ExcelDocumentDetailsToDocumentDetails( _
                    ByVal value As ExcelDocument.ExcelDocumentsDetails) _
                As PrintCenter.DocumentDetails
        Dim details As New PrintCenter.DocumentDetails()
        details.Name = value.Caption
        details.Path = value.FilePath
        details.Group = value.Type
        details.Description = value.Description
        details.DocumentType = PrintCenter.TExternalElementType.ExcelDocument
        details.Country = value.Country
        details.VisualStyle = value.VisualStyle
        details.DatabaseType = CommonModule.TDBAccessType.dbUnknown
        details.UserLevel = 0
        details.ID = 0
        details.Author = value.Author
        Return details
    End Function

    ''' <summary>
    ''' Does the same conversion for report documents, with DocumentType fixed to CrystalDocument.
    ''' </summary>
    Private Function CrystalDocumentDetailsToDocumentDetails( _
                        ByVal value As CrystalReportsDocument.CrystalDocumentsDetails) _
                    As PrintCenter.DocumentDetails
        Dim details As New PrintCenter.DocumentDetails()
        details.Name = value.Caption
        details.Path = value.FilePath
        details.Group = value.Type
        details.Description = value.Description
        details.DocumentType = PrintCenter.TExternalElementType.CrystalDocument
        details.Country = value.Country
        details.VisualStyle = value.VisualStyle
        details.DatabaseType = CommonModule.TDBAccessType.dbUnknown
        details.UserLevel = 0
        details.ID = 0
        details.Author = value.Author

        Return details
    End Function

    ''' <summary>
    ''' For user report documents, DatabaseType and UserLevel are taken from the source. Author is
    ''' not set, so it keeps its default.
    ''' </summary>
    Private Function UserDocumentDetailsToDocumentDetails( _
                        ByVal value As UserReportsDocument.UserDocumentDetails) _
                    As PrintCenter.DocumentDetails


        Dim details As New PrintCenter.DocumentDetails()
        details.Name = value.Caption
        details.Path = value.FilePath
        details.Group = value.Type
        details.Description = value.Description
        details.DocumentType = PrintCenter.TExternalElementType.UserReportsDocument
        details.Country = value.Country
        details.VisualStyle = value.VisualStyle
        details.DatabaseType = value.DatabaseType
        details.UserLevel = value.UserLevel
        details.ID = 0
        Return details
    End Function
    ''' <summary>
    ''' Plain user reports carry no visual style, so VisualStyle is stored as 0.
    ''' </summary>
    Private Function UserReportDetailsToDocumentDetails( _
                        ByVal value As UserReport.UserReportDetails) _
                    As PrintCenter.DocumentDetails

        Dim details As New PrintCenter.DocumentDetails()
        details.Name = value.Caption
        details.Path = value.FilePath
        details.Group = value.Type
        details.Description = value.Description
        details.DocumentType = PrintCenter.TExternalElementType.UsersReport
        details.Country = value.Country
        details.VisualStyle = CType(0, CommonModule.TDocStyles)
        details.DatabaseType = value.DatabaseType
        details.UserLevel = value.UserLevel
        details.ID = 0
        details.Author = value.Author
        Return details
    End Function
#End Region


    ''' <summary>
    ''' Removes rows whose Available is False while walking the rows by index.
    ''' </summary>
    Private Sub RemoveUnavailableRows(ByRef documentsTable As DataTable)
        If documentsTable.Rows.Count > 0 Then
            Dim i As Integer = 0
            ' Do…Loop While runs the body once before its first check, which is why the Count > 0
            ' guard is needed.
            Do
                If Not CBool(documentsTable.Rows(i).Item("Available")) Then
                    ' After RemoveAt the next row moves into index i, so i is advanced only when a
                    ' row is kept. With rows [False, True, False], the first row is removed at
                    ' i=0, the True row is kept and i becomes 1, and the last row is removed at
                    ' i=1, leaving one row.
                    documentsTable.Rows.RemoveAt(i)
                Else
                    i += 1
                End If
            Loop While i < documentsTable.Rows.Count
        End If
    End Sub

    ''' <summary>
    ''' Reports whether the scan left any row unmarked, meaning its file was not found on disk, so
    ''' LoadDocuments saves to remove it.
    ''' </summary>
    Private Function IsThereUnavailableDocs() As Boolean
        Dim thereIs As Boolean = False
        ' Once the Available column has been removed by a save, this always returns False.
        If m_cacheTable.Columns.Contains("Available") Then
            For Each row As DataRow In m_cacheTable.Rows
                If Not CBool(row.Item("Available")) Then
                    'Има документ, чийто файл вече не съществува
                    thereIs = True
                    Exit For
                End If
            Next
        End If
        Return thereIs
    End Function

#End Region

#Region "Members"

    ''' <summary>
    ''' The live cache, keyed by Path (the file name). It is Nothing until the constructor loads or
    ''' builds it.
    ''' </summary>
    Private m_cacheTable As DataTable
    ''' <summary>
    ''' Set when the cache was rebuilt or any document was re-read, and tells LoadDocuments to write
    ''' the file.
    ''' </summary>
    Private m_saveFlag As Boolean

#End Region

End Class
