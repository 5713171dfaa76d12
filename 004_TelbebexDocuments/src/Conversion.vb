' Brings a stored print-setup DataSet, with its Document and Printer tables, up to the running
' assembly's version, or builds one from scratch when there is none. Convert is the entry point.
' With no DataSet it calls InitialConversion, which loads the country's embedded default setup,
' restyles report names and rebuilds printer rows from the configuration's PrintController string.
' Otherwise it walks a chain of version steps, and each step calls country-specific ConvertTo_
' methods that add or rename Document rows through AddDocument and ChangeDocument. Results are
' read through Changed, ConversionLog and ConfigDataset; Dispose disposes that DataSet, so read it
' first.
Imports System.IO
Imports System.Drawing.Printing

Imports Telbebex.Common
Imports Telbebex.Common.CommonModule
Imports Telbebex.Setup

Public Class Conversion
    Implements IDisposable
    ''' <summary>
    ''' Appended to and never reset: one CrLf-terminated line for each report file that is not found
    ''' and for each entry that fails in InitialConversion.
    ''' </summary>
    Private m_log As String
    ''' <summary>
    ''' Reset at the start of each Convert and set by any step that alters the set; it decides
    ''' whether the version stamp is rewritten.
    ''' </summary>
    Private m_changeFlag As Boolean

    ''' <summary>
    ''' Supplies the country, application path, preview flag, document style and PrintController
    ''' string that the conversion steps read.
    ''' </summary>
    Private m_config As Configuration

    ''' <summary>
    ''' Holds either the set passed to New or, when that was Nothing, the set InitialConversion
    ''' creates; every step edits this object in place.
    ''' </summary>
    Private m_dsConfig As DataSet

    Public ReadOnly Property ConversionLog() As String
        Get
            Return m_log
        End Get
    End Property

    Public ReadOnly Property Changed() As Boolean
        Get
            Return m_changeFlag
        End Get
    End Property

    Public ReadOnly Property ConfigDataset() As DataSet
        Get
            Return m_dsConfig
        End Get
    End Property

    ''' <summary>
    ''' dsConfig may be Nothing, and Convert then builds a fresh set. The reference is stored as
    ''' given, so a conversion changes the caller's own DataSet.
    ''' </summary>
    Public Sub New(ByVal dsConfig As DataSet, ByVal config As Configuration)
        m_config = config
        m_dsConfig = dsConfig
    End Sub

    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Guarded by disposedValue, so a second Dispose call does nothing.
        If Not Me.disposedValue Then
            If disposing Then
                If m_dsConfig IsNot Nothing Then m_dsConfig.Dispose()
            End If
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

    ''' <summary>
    ''' Exceptions are shown through ErrorReport and not rethrown, so after a failure the set may be
    ''' partly converted while Changed reflects only the steps that finished.
    ''' </summary>
    Public Sub Convert()
        m_changeFlag = False
        Try
            If (m_dsConfig Is Nothing) Then
                InitialConversion() ' first
                m_changeFlag = True ' - in InitialConversion call it sets dataset with set of SETUP documents (from embedded into assembly config)
                SetConfigVersion(AssemblyVersion())
            Else
                ' A set without a Properties table is older than the version stamp and is treated
                ' as 3.07.028.
                Dim currentVersion As String = "3.07.028"
                If (m_dsConfig.Tables.Contains("Properties")) Then ' > 3.07.028
                    ' Only the first Properties row is read; SetConfigVersion writes that same
                    ' row.
                    currentVersion = CType(m_dsConfig.Tables("Properties").Rows(0)("Version"), String)
                End If

                ' These are separate Ifs, not ElseIf, so a set falls through every later step: one
                ' stamped 3.07.030 runs ConvertTo_3_07_031 and then ConvertTo_3_07_033. A stamp
                ' outside the chain, such as the current build, matches none of them and gets only
                ' the printer pass below. A new step goes in as another If after the last one.
                If (currentVersion = "3.07.028") Then ' 3.07.029
                    ConvertTo_3_07_029()
                    currentVersion = "3.07.029"
                    m_changeFlag = True
                End If

                If (currentVersion = "3.07.029") Then ' 3.07.030
                    ConvertTo_3_07_030()
                    currentVersion = "3.07.030"
                    m_changeFlag = True
                End If

                If (currentVersion = "3.07.030") Then ' 3.07.031
                    ConvertTo_3_07_031()
                    currentVersion = "3.07.031"
                    m_changeFlag = True
                End If

                ' This step changes no rows and sets no flag, so a set at 3.07.031 that needs
                ' nothing else keeps its old stamp.
                If (currentVersion = "3.07.031") Then ' 3.07.032
                    ' Documents were changed
                    currentVersion = "3.07.032"
                End If

                If (currentVersion = "3.07.032") Then ' 3.07.033
                    ConvertTo_3_07_033()
                    currentVersion = "3.07.033"
                    m_changeFlag = True
                End If

                ' A setup written while the dictionary above ended at entry 31 has the documents
                ' of entries 32-35 without a printer row: they get the default printer.
                For Each rowDocument As DataRow In m_dsConfig.Tables("Document").Rows
                    ' GetChildRows depends on a relation named Document_Printer in the loaded set.
                    ' The added row uses the same "0" path and one copy as the other defaults in
                    ' this class.
                    If (CInt(rowDocument("EntryID")) >= 32) AndAlso (rowDocument.GetChildRows("Document_Printer").Length = 0) Then
                        Dim rowPrinter As DataRow = m_dsConfig.Tables("Printer").NewRow
                        rowPrinter("Document_Id") = rowDocument("Document_Id")
                        rowPrinter("Path") = "0"
                        rowPrinter("Copies") = 1
                        m_dsConfig.Tables("Printer").Rows.Add(rowPrinter)
                        m_changeFlag = True
                    End If
                Next

                ' The stamp is the running assembly's version, not the last chain step, and it is
                ' written only when something changed.
                If m_changeFlag Then _
                    SetConfigVersion(AssemblyVersion())
            End If
        Catch e As Exception
            Controls.ErrorReport.ShowError(e, "Telbebex.Documents.PrintCenter.Conversion.Convert(ByRef dsX As DataSet)", "")
        End Try
    End Sub

    ''' <summary>
    ''' Builds Major, two-digit Minor and three-digit Build, and drops Revision: assembly version
    ''' 3.7.28.x gives "3.07.028", the form Convert compares against.
    ''' </summary>
    Public Shared Function AssemblyVersion() As String
        Dim ver As Version = System.Reflection.Assembly.GetExecutingAssembly.GetName.Version
        Return ver.Major & "." & _
            Format(ver.Minor, "00") & "." & _
            Format(ver.Build, "000")
    End Function

    ''' <summary>
    ''' If Properties is missing, it creates that table with a single String column Version and one
    ''' row; otherwise it overwrites row 0.
    ''' </summary>
    Private Sub SetConfigVersion(ByVal version As String)
        If (m_dsConfig.Tables.Contains("Properties")) Then
            m_dsConfig.Tables("Properties").Rows(0)("Version") = version
        Else
            Dim dt As DataTable = New DataTable("Properties")
            dt.Columns.Add(New DataColumn("Version", GetType(String)))

            Dim row As DataRow = dt.NewRow
            row("Version") = version
            dt.Rows.Add(row)

            m_dsConfig.Tables.Add(dt)
        End If
    End Sub

#Region " Convert to old ver "
    ''' <summary>
    ''' Only the two listed countries get a row; every other country is left unchanged by this step.
    ''' </summary>
    Private Sub ConvertTo_3_07_029()
        Select Case m_config.Country
            Case CommonModule.TCountry.Belarus, CommonModule.TCountry.Algeria
                AddDocument("PurchasePriceChange", "PurchasePriceChange.rpt", PrintCenter.TExternalElementType.CrystalDocument)
        End Select
    End Sub

    Private Sub ConvertTo_3_07_030()
        Select Case m_config.Country
            Case CommonModule.TCountry.Kazakhstan
                ' Each of the nine styled Offer files in the Offer entry is mapped to the single
                ' country file. Rows of other entries with the same names are not touched.
                ChangeDocument("Offer", _
                New String(8) {"OfferClassic.rpt", "OfferDesertYellow.rpt", "OfferForestGreen.rpt", "OfferLogo.rpt", "OfferMatrix.rpt", "OfferNeutralGray.rpt", "OfferSpecial.rpt", "OfferTurquoiseBlue.rpt", "OfferVolcanoRed.rpt"}, _
                               "OfferKazakhstan.rpt", PrintCenter.TExternalElementType.CrystalDocument)
            Case CommonModule.TCountry.Belarus
                ChangeDocument("Delivery", _
                New String(8) {"PurchaseReceiptClassic.rpt", "PurchaseReceiptDesertYellow.rpt", "PurchaseReceiptForestGreen.rpt", "PurchaseReceiptLogo.rpt", "PurchaseReceiptMatrix.rpt", "PurchaseReceiptNeutralGray.rpt", "PurchaseReceiptSpecial.rpt", "PurchaseReceiptTurquoiseBlue.rpt", "PurchaseReceiptVolcanoRed.rpt"}, _
                               "PurchaseReceiptBelarus.rpt", PrintCenter.TExternalElementType.CrystalDocument)
        End Select
    End Sub

    Private Sub ConvertTo_3_07_031()
        Select Case m_config.Country
            Case CommonModule.TCountry.Armenia
                ' Only an exact FilePath match within the entry is renamed, so a row already
                ' restyled or renamed by hand stays as it is.
                ChangeDocument("CashBookCreditOrder", _
                New String(0) {"CreditOrder.rpt"}, _
                               "CreditOrderArmenia.rpt", PrintCenter.TExternalElementType.CrystalDocument)
                ChangeDocument("CashBookExpenseOrder", _
                New String(0) {"ExpenseOrder.rpt"}, _
                               "ExpenseOrderArmenia.rpt", PrintCenter.TExternalElementType.CrystalDocument)
        End Select
    End Sub

    ''' <summary>
    ''' Every country gets both entries. Latvia_LVL gets its own two files, and all others share a
    ''' single file for both entries.
    ''' </summary>
    Private Sub ConvertTo_3_07_033()
        Select Case m_config.Country
            Case CommonModule.TCountry.Latvia_LVL
                AddDocument("ReceivedCreditNote", "InvoiceNIR3ReturnToSupplier.rpt", PrintCenter.TExternalElementType.CrystalDocument)
                AddDocument("ReceivedDebitNote", "InvoiceNIR3ver2.rpt", PrintCenter.TExternalElementType.CrystalDocument)
            Case Else
                AddDocument("ReceivedCreditNote", "ReceivedDebitCreditNoteClassic.rpt", PrintCenter.TExternalElementType.CrystalDocument)
                AddDocument("ReceivedDebitNote", "ReceivedDebitCreditNoteClassic.rpt", PrintCenter.TExternalElementType.CrystalDocument)
        End Select
    End Sub
#End Region

    ''' <summary>
    ''' The key is resolved through GetEntryID, which gives -1 for an unknown key. Unlike the
    ''' Integer overload, this one adds the row without checking that the file exists. Action is
    ''' Preview and UserID is 0.
    ''' </summary>
    Private Sub AddDocument(ByVal entryKey As String, ByVal documentName As String, ByVal documentType As PrintCenter.TExternalElementType)
        Dim entry As Integer = GetEntryID(entryKey)
        Dim fullPathName As String = FullPath(documentName, documentType)

        ' Добавить отчет
        Dim row As DataRow = m_dsConfig.Tables("Document").NewRow
        With row
            .Item("FilePath") = documentName
            .Item("Type") = CType(documentType, String)
            .Item("EntryID") = entry
            .Item("UserID") = 0
            .Item("Action") = CInt(PrintCenter.TDocumentAction.Preview)
        End With
        m_dsConfig.Tables("Document").Rows.Add(row)

        ' Добавить принтер
        Dim rowPrinter As DataRow = m_dsConfig.Tables("Printer").NewRow
        With rowPrinter
            ' Takes Document_Id from the table's last row, which is the row just appended above,
            ' so the printer row links to the new document.
            .Item("Document_Id") = m_dsConfig.Tables("Document").Rows(m_dsConfig.Tables("Document").Rows.Count - 1)("Document_Id")
            .Item("Path") = "0"
            .Item("Copies") = 1
        End With
        m_dsConfig.Tables("Printer").Rows.Add(rowPrinter)
    End Sub

    ''' <summary>
    ''' Rewrites FilePath and Type, stored as an Integer, on every row of the entry whose FilePath
    ''' equals documentNameOld; rows of other entries are skipped even if the name matches.
    ''' </summary>
    Private Sub ChangeDocument(ByVal entryKey As String, ByVal documentNameOld As String, _
    ByVal documentNameNew As String, ByVal documentTypeNew As PrintCenter.TExternalElementType)
        Dim entry As Integer = GetEntryID(entryKey)
        For Each row As DataRow In m_dsConfig.Tables("Document").Rows
            If ((CType(row("EntryID"), Integer) = entry) AndAlso (CType(row("FilePath"), String) = documentNameOld)) Then
                row("FilePath") = documentNameNew
                row("Type") = CInt(documentTypeNew)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Applies the single-name test once for each old name. Once a row is renamed it matches no
    ''' later old name, unless the new name is itself in the list.
    ''' </summary>
    Private Sub ChangeDocument(ByVal entryKey As String, ByVal documentsOld As String(), _
    ByVal documentNameNew As String, ByVal documentTypeNew As PrintCenter.TExternalElementType)
        Dim entry As Integer = GetEntryID(entryKey)
        For Each row As DataRow In m_dsConfig.Tables("Document").Rows
            For Each documentNameOld As String In documentsOld
                If ((CType(row("EntryID"), Integer) = entry) AndAlso (CType(row("FilePath"), String) = documentNameOld)) Then
                    row("FilePath") = documentNameNew
                    row("Type") = CInt(documentTypeNew)
                End If
            Next
        Next
    End Sub

    Private Sub DeleteDocument(ByVal entryKey As String, ByVal documentName As String)
        For i As Integer = 0 To m_dsConfig.Tables("Documents").Rows.Count - 1
            If (CType(m_dsConfig.Tables("Documents").Rows(i)("FilePath"), Boolean)) Then
                m_dsConfig.Tables("Documents").Rows(i).Delete()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Reloads the embedded entry-point XML on every call, filters its Entry table by Key and
    ''' returns the ID of the first match. It returns -1 when no row matches.
    ''' </summary>
    Private Function GetEntryID(ByVal key As String) As Integer
        Dim entryID As Integer = -1

        Dim entryStream As Stream = _
        Me.GetType().Assembly.GetManifestResourceStream _
        ("Telbebex.Documents.EntryPoints.xml")
        Dim dsEntry As DataSet = New DataSet
        dsEntry.ReadXml(entryStream)
        entryStream.Close()
        Dim dvEntry As DataView = _
        New DataView(dsEntry.Tables("Entry"))
        ' The key is placed inside single quotes in the filter expression without any escaping.
        dvEntry.RowFilter = "Key = '" & key & "'"

        If (dvEntry.Count > 0) Then _
        entryID = CType(dvEntry(0).Row("ID"), Integer)

        dvEntry.Dispose()
        dsEntry.Dispose()
        Return entryID
    End Function

    ''' <summary>
    ''' It acts only when the style is not Classic and the name contains "classic" anywhere. It
    ''' drops the last four characters (the extension) and, if the rest ends with "classic", swaps
    ''' that suffix for the style name, then appends ".rpt". The new name is kept only if the file
    ''' exists in the Documents folder; otherwise the original is returned. Example:
    ''' "OfferClassic.rpt" with ForestGreen becomes "OfferForestGreen.rpt" if that file is present.
    ''' </summary>
    Private Function GetStyledDocumentName(ByVal documentName As String, ByVal documentStyle As TDocStyles) As String
        Dim documentNewName As String = documentName
        If ((documentStyle <> TDocStyles.Classic) AndAlso documentName.ToLower.Contains("classic")) Then
            Dim documentStyleName As String = String.Empty
            ' A style not listed leaves documentStyleName empty, so the candidate becomes
            ' "Offer.rpt" for "OfferClassic.rpt".
            Select Case documentStyle
                Case TDocStyles.DesertYellow
                    documentStyleName = "DesertYellow"
                Case TDocStyles.ForestGreen
                    documentStyleName = "ForestGreen"
                Case TDocStyles.VolcanoRed
                    documentStyleName = "VolcanoRed"
                Case TDocStyles.TurquoiseBlue
                    documentStyleName = "TurquoiseBlue"
                Case TDocStyles.NeutralGray
                    documentStyleName = "NeutralGray"
                Case TDocStyles.Logo
                    documentStyleName = "Logo"
                Case TDocStyles.Matrix
                    documentStyleName = "Matrix"
                Case TDocStyles.Special
                    documentStyleName = "Special"
            End Select

            documentName = documentName.Substring(0, documentName.Length - 4)
            If documentName.ToLower.EndsWith("classic") Then
                documentName = documentName.Substring(0, documentName.Length - 7)
                documentName = documentName + documentStyleName
            End If
            documentName = documentName + ".rpt"
            If (File.Exists(FullPath(documentName, PrintCenter.TExternalElementType.CrystalDocument))) Then _
                documentNewName = documentName
        End If

        Return documentNewName
    End Function

    ''' <summary>
    ''' Copies every default Document row with the given OperType into the current set, with its
    ''' default printer rows. The printer rows are re-linked to the new row's Document_Id.
    ''' </summary>
    Private Sub CopyEntrySettingsFromDefault(ByVal operType As Integer)
        Dim dsDefault As DataSet = New DataSet
        dsDefault.ReadXml(DefaultConfigStream)

        Dim dvDocument As DataView = New DataView(dsDefault.Tables("Document"))
        Dim dvPrinter As DataView = New DataView(dsDefault.Tables("Printer"))
        dvDocument.RowFilter = "OperType = " & operType

        If (dvDocument.Count > 0) Then
            Dim rowDocument As DataRow = Nothing
            Dim rowPrinter As DataRow = Nothing

            For i As Integer = 0 To dvDocument.Count - 1
                rowDocument = m_dsConfig.Tables("Document").NewRow
                rowDocument.Item("EntryID") = dvDocument(i).Item("EntryID")
                rowDocument.Item("FilePath") = dvDocument(i).Item("FilePath")
                rowDocument.Item("Type") = dvDocument(i).Item("Type")
                rowDocument.Item("Action") = dvDocument(i).Item("Action")
                rowDocument.Item("UserID") = dvDocument(i).Item("UserID")
                m_dsConfig.Tables("Document").Rows.Add(rowDocument)

                dvPrinter.RowFilter = "Document_Id = " & _
                CStr(dvDocument(i).Item("Document_Id"))

                For j As Integer = 0 To dvPrinter.Count - 1
                    rowPrinter = m_dsConfig.Tables("Printer").NewRow
                    rowPrinter.Item("Path") = dvPrinter(j).Item("Path")
                    rowPrinter.Item("Copies") = dvPrinter(j).Item("Copies")
                    ' Uses the new row's Document_Id, not the default row's, so the copied
                    ' printers attach to the copy.
                    rowPrinter.Item("Document_Id") = rowDocument.Item("Document_Id")
                    m_dsConfig.Tables("Printer").Rows.Add(rowPrinter)
                Next
            Next
        End If

        dvDocument.Dispose()
        dvPrinter.Dispose()

        dsDefault.Clear()
        dsDefault.Dispose()
    End Sub

    ''' <summary>
    ''' A plain text search, not an XML parse. It returns the text between the first "&lt;name&gt;"
    ''' and the first "&lt;/name&gt;". Example: source
    ''' "&lt;3&gt;&lt;Value&gt;a&lt;/Value&gt;&lt;/3&gt;" with name "3" gives
    ''' "&lt;Value&gt;a&lt;/Value&gt;". With no closing tag, nodeEnd is -1 and the result is empty.
    ''' </summary>
    Private Function GetNodeValue(ByVal source As String, ByVal nodeName As String) As String
        Dim nodeValue As String = String.Empty
        Dim nodeStart, nodeEnd As Integer

        nodeStart = 0
        nodeEnd = 0

        If (source.Contains(nodeName)) Then
            nodeStart = source.IndexOf("<" & nodeName & ">") + ("<" & nodeName & ">").Length
            nodeEnd = source.IndexOf("</" & nodeName & ">")
            If (nodeStart <= nodeEnd) Then _
            nodeValue = source.Substring(nodeStart, nodeEnd - nodeStart)
        End If

        Return nodeValue
    End Function

    ''' <summary>
    ''' Adds a document only if the file exists in the folder FullPath picks for its type. Otherwise
    ''' it logs the name and adds nothing, so that entry gets no row for it. The new row gets one
    ''' printer row with path "0" and one copy.
    ''' </summary>
    Private Sub AddDocument(ByVal entryID As Integer, ByVal documentPath As String, ByVal type As PrintCenter.TExternalElementType)
        Dim fullFilePath As String = FullPath(documentPath, type)

        If (File.Exists(fullFilePath)) Then
            Dim row As DataRow = Nothing
            Dim action As Integer
            Dim rowItemType As DataRow = Nothing
            action = CInt(PrintCenter.TDocumentAction.Preview)

            row = m_dsConfig.Tables("Document").NewRow
            row("EntryID") = CStr(entryID)
            row("FilePath") = documentPath
            row("Type") = CInt(type)
            row("Action") = CStr(action)
            row("UserID") = "0"
            m_dsConfig.Tables("Document").Rows.Add(row)

            rowItemType = m_dsConfig.Tables("Printer").NewRow
            rowItemType("Path") = "0"
            rowItemType("Copies") = 1
            rowItemType("Document_Id") = row("Document_Id")
            m_dsConfig.Tables("Printer").Rows.Add(rowItemType)
        Else
            m_log &= "Can't find document : " & documentPath & vbCrLf
        End If
    End Sub

    ''' <summary>
    ''' Adds one printer row to each Document row of the entry. Only the first row in view order
    ''' gets the given printer and copies; the rest get "0" and one copy. For example, an entry with
    ''' three documents and AddPrinter(5, "P", 2) gives P/2, 0/1 and 0/1. An entry with no documents
    ''' gets nothing.
    ''' </summary>
    Private Sub AddPrinter(ByVal entryID As Integer, ByVal printerName As String, ByVal copies As Integer)
        Dim dv As DataView = New DataView(m_dsConfig.Tables("Document"))
        dv.RowFilter = "EntryID = " & entryID
        Dim rowPrinter As DataRow
        If (dv.Count > 0) Then
            For i As Integer = 0 To dv.Count - 1
                rowPrinter = m_dsConfig.Tables("Printer").NewRow
                rowPrinter("Document_Id") = dv(i)("Document_Id")
                If (i = 0) Then
                    rowPrinter("Path") = printerName
                    rowPrinter("Copies") = copies
                Else
                    rowPrinter("Path") = "0"
                    rowPrinter("Copies") = 1
                End If
                m_dsConfig.Tables("Printer").Rows.Add(rowPrinter)
            Next
        End If
        dv.Dispose()
    End Sub

    ''' <summary>
    ''' "0", the default-printer path used throughout this class, is accepted without a lookup. Any
    ''' other name must exactly match an installed printer name.
    ''' </summary>
    Private Function ContainsPrinter(ByVal printerName As String) As Boolean
        Dim containsFlag As Boolean = False

        If (printerName = "0") Then
            containsFlag = True
        Else
            Dim printer As String
            For Each printer In PrinterSettings.InstalledPrinters
                If (printer = printerName) Then
                    containsFlag = True
                    Exit For
                End If
            Next
        End If

        Return containsFlag
    End Function

    ''' <summary>
    ''' Maps entry IDs 1 to 35 to the OperType numbers that name nodes in the PrintController
    ''' string. A value of 0 means the entry has no such node and gets only default printer rows.
    ''' Entries 5 and 6 share OperType 5, and entries 2 and 14 share 2, so each pair receives the
    ''' same settings.
    ''' </summary>
    Private Function GetEntryIDToOperTypeDictionary() As Dictionary(Of Integer, Integer)
        Dim entryIDToOperType As Dictionary(Of Integer, Integer) = _
            New Dictionary(Of Integer, Integer)
        entryIDToOperType.Add(1, 1)
        entryIDToOperType.Add(2, 2)
        entryIDToOperType.Add(3, 3)
        entryIDToOperType.Add(4, 4)
        entryIDToOperType.Add(5, 5)
        entryIDToOperType.Add(6, 5)
        entryIDToOperType.Add(7, 0)
        entryIDToOperType.Add(8, 7)
        entryIDToOperType.Add(9, 11)
        entryIDToOperType.Add(10, 12)
        entryIDToOperType.Add(11, 13)
        entryIDToOperType.Add(12, 14)
        entryIDToOperType.Add(13, 15)
        entryIDToOperType.Add(14, 2)
        entryIDToOperType.Add(15, 17)
        entryIDToOperType.Add(16, 19)
        entryIDToOperType.Add(17, 28)
        entryIDToOperType.Add(18, 34)
        entryIDToOperType.Add(19, 101)
        entryIDToOperType.Add(20, 0)
        entryIDToOperType.Add(21, 0)
        entryIDToOperType.Add(22, 0)
        entryIDToOperType.Add(23, 0)
        entryIDToOperType.Add(24, 0)
        entryIDToOperType.Add(25, 0)
        entryIDToOperType.Add(26, 0)
        entryIDToOperType.Add(27, 0)
        entryIDToOperType.Add(28, 0)
        entryIDToOperType.Add(29, 0)
        entryIDToOperType.Add(30, 0)
        entryIDToOperType.Add(31, 0)
        entryIDToOperType.Add(32, 0)
        entryIDToOperType.Add(33, 0)
        entryIDToOperType.Add(34, 0)
        entryIDToOperType.Add(35, 0)
        Return entryIDToOperType
    End Function

#Region " Temp conversion "
    Private Structure PrinterCopiesPair
        Private printerName As String
        Private copies As Integer
    End Structure

    ''' <summary>
    ''' Picks the Documents, Templates or UsersReports folder under ApplicationPath by type. Any
    ''' other type leaves the folder empty, and Path.Combine then returns fileName alone.
    ''' </summary>
    Private Function FullPath(ByVal fileName As String, ByVal type As PrintCenter.TExternalElementType) As String
        Dim typeString As String = String.Empty
        Dim appPath As String
        appPath = m_config.ApplicationPath

        Select Case type
            Case PrintCenter.TExternalElementType.CrystalDocument
                typeString = Path.Combine(appPath, "Documents")
            Case PrintCenter.TExternalElementType.ExcelDocument
                typeString = Path.Combine(appPath, "Templates")
            Case PrintCenter.TExternalElementType.UserReportsDocument
                typeString = Path.Combine(appPath, "UsersReports")
        End Select
        typeString = Path.Combine(typeString, fileName)

        Return typeString
    End Function
#End Region

#Region " DefaultConfigStream "
    ''' <summary>
    ''' Loads the embedded setup named after the active country's abbreviation and falls back to the
    ''' BG resource when that one is missing. After an exception it shows the error and returns
    ''' Nothing. The caller owns the stream.
    ''' </summary>
    Public Function DefaultConfigStream() As Stream
        Dim config As Stream = Nothing
        Try
            config = Me.GetType().Assembly.GetManifestResourceStream _
           ("Telbebex.Documents." & m_config.ActiveCountryAbbreviation() & ".xml")

            If (config Is Nothing) Then
                config = Me.GetType().Assembly.GetManifestResourceStream("Telbebex.Documents.BG.xml")
            End If
        Catch ex As Exception
            Controls.ErrorReport.ShowError(ex, "Telbebex.Documents.PrintCenter.Conversion.DefaultConfigStream()", "")
        End Try
        Return config
    End Function
#End Region

#Region " InitialConversion "
    ''' <summary>
    ''' Builds a set from the country default: Document rows are kept and restyled, and Printer rows
    ''' are rebuilt from PrintController. Entries are handled one by one.
    ''' </summary>
    Private Sub InitialConversion()
        Dim entryIDToOperType As Dictionary(Of Integer, Integer) = GetEntryIDToOperTypeDictionary()

        Dim ds As DataSet
        Dim preview As Integer
        Dim previewKey As String
        Dim entryNode As String
        Dim copies As Integer
        Dim extElemKey As String
        Dim printer, tagName As String
        Dim position As Integer ' shows position in string with <> <>

        ds = New DataSet
        Using defaultStream As Stream = DefaultConfigStream()
            ds.ReadXml(defaultStream)
        End Using
        ' The copy becomes the owned set. Its printer rows are cleared because every entry gets
        ' new ones below.
        m_dsConfig = ds.Copy
        ds.Dispose()
        m_dsConfig.Tables("Printer").Clear()

        ' Only rows whose default Action is Preview are switched, to Print unless PrintPreview is
        ' on; rows with any other action keep it.
        preview = CInt(PrintCenter.TDocumentAction.Print)

        If (m_config.PrintPreview) Then _
            preview = CInt(PrintCenter.TDocumentAction.Preview)

        Dim currentDocStyle As CommonModule.TDocStyles = m_config.DocStyle
        Dim rowDocument As DataRow
        For Each rowDocument In m_dsConfig.Tables("Document").Rows
            If (CInt(rowDocument("Action")) = CInt(PrintCenter.TDocumentAction.Preview)) Then _
                rowDocument("Action") = preview

            rowDocument("FilePath") = GetStyledDocumentName(CStr(rowDocument("FilePath")), currentDocStyle)
        Next

        copies = 1
        ' For each OperType n, the string holds a node "<n>" whose children are Sum, Value (a file
        ' of ExcelDocument type), CustomRpt (a report) or a printer-name tag holding a copy count.
        ' Example: "<2><Value>T</Value><P1>2</P1></2>" adds document T to entries 2 and 14 if it
        ' exists. It then gives the first document of each of those entries printer P1 with two
        ' copies.
        previewKey = m_config.PrintController
        printer = String.Empty
        extElemKey = String.Empty

        position = 0
        For Each pair As KeyValuePair(Of Integer, Integer) In entryIDToOperType
            Try
                If (pair.Value <> 0) Then
                    entryNode = GetNodeValue(previewKey, CStr(pair.Value))
                    If (entryNode <> String.Empty) Then
                        position = 0
                        ' The loop stops at the end of the node or at any text between children
                        ' that does not start with "<".
                        Do While (entryNode.Substring(position).Trim <> String.Empty) And entryNode.Substring(position).StartsWith("<")
                            ' The tag name is the text from just after "<" up to the first ">" of
                            ' the remaining text.
                            tagName = entryNode.Substring(position + 1, _
                                entryNode.Substring(position).IndexOf(">") - 1)

                            Select Case tagName
                                Case "Sum"
                                    ' A Sum child adds neither a document nor a printer row.
                                    printer = String.Empty
                                Case "Value"
                                    extElemKey = GetNodeValue(entryNode, tagName).Trim
                                    If (extElemKey <> String.Empty) Then
                                        AddDocument(pair.Key, extElemKey, PrintCenter.TExternalElementType.ExcelDocument)
                                    End If
                                Case "CustomRpt"
                                    extElemKey = GetNodeValue(entryNode, tagName).Trim
                                    If (extElemKey <> String.Empty) Then
                                        AddDocument(pair.Key, extElemKey, PrintCenter.TExternalElementType.CrystalDocument)
                                    End If
                                Case Else
                                    printer = tagName
                                    ' A copy count that is not numeric throws. The catch below
                                    ' logs it and skips the rest of that entry. A count of zero or
                                    ' less adds no printer row.
                                    copies = CInt(GetNodeValue(entryNode, tagName).Trim)
                                    If (copies > 0) Then _
                                    AddPrinter(pair.Key, printer, copies)
                            End Select

                            ' This jumps past the closing tag of the current child. Values are
                            ' read from the first tag of this name in the whole node, so two
                            ' children with the same name both read the first one's value.
                            position = entryNode.IndexOf("</" & tagName & ">", position) + ("</" & tagName & ">").Length
                        Loop
                    Else
                        ' An entry with no node in PrintController gets default printer rows for
                        ' all its documents.
                        AddPrinter(pair.Key, "0", 1)
                    End If
                Else
                    AddPrinter(pair.Key, "0", 1)
                End If
            Catch ex As Exception
                ' The catch is per entry, so one malformed node does not stop the other entries.
                m_log &= ex.Message & vbCrLf
            End Try
        Next
    End Sub
#End Region

End Class
