Imports System.Globalization
Imports System.IO
Imports System.Net
Imports System.Reflection
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Xml
Imports System.Xml.Serialization

Namespace Common

    ''' <summary>
    ''' Shared helpers, structures and enums of the warehouse program (Telbebex.Common.CommonModule).
    ''' The enums stand in CommonModule.Enums.vb.
    ''' </summary>
    Partial Public Module CommonModule

#Region "State shared by the forms"

        ''' <summary>The working date of the program, shown in the status bar of the main window.</summary>
        Public Property statusBarTag As Date = Date.Today

        ''' <summary>The caption of the main window, restored by the forms that change it.</summary>
        Public Property MDIShellText As String = "Telbebex"

        ''' <summary>The recipient chosen for the next e-mail of a document.</summary>
        Public EmailProperties As New TEmailProperties

        ''' <summary>The address the last document was sent to.</summary>
        Public Property EmailTo As String = String.Empty

        ''' <summary>The controls and grid cells that had the focus, so that a dialog can give it back.</summary>
        Public ReadOnly ControlOnFocus As New FocusStack

        ''' <summary>Sets the current cell of a grid by column name (called through Invoke).</summary>
        Public Delegate Sub SetDataGridViewColumn(ByVal name As String)

#End Region

#Region "Cursor, errors, help"

        ''' <summary>Shows the wait cursor while the program works (True) and the normal cursor again (False).</summary>
        Public Sub Busy(Optional ByVal isBusy As Boolean = True)
            Application.UseWaitCursor = isBusy
            Cursor.Current = If(isBusy, Cursors.WaitCursor, Cursors.Default)
        End Sub

        ''' <summary>Lets the windows handle their waiting messages (a long job keeps the screen alive).</summary>
        Public Sub DoEvents()
            Application.DoEvents()
        End Sub

        ''' <summary>Appends an error with its source to Errors.log in the application data folder.</summary>
        Public Sub WriteError(ByVal ex As Exception, ByVal source As String)
            Try
                Dim text As New StringBuilder
                text.AppendLine(String.Format(CultureInfo.InvariantCulture, "{0:yyyy-MM-dd HH:mm:ss} {1}", Date.Now, source))
                If ex IsNot Nothing Then text.AppendLine(ex.ToString())
                File.AppendAllText(Path.Combine(GetApplicationDataPath(), "Errors.log"), text.ToString(), Encoding.UTF8)
            Catch logError As IOException
                ' The log is a help for support only; a log that cannot be written must not stop the program.
            Catch logError As UnauthorizedAccessException
            End Try
        End Sub

        Private s_helpProvider As HelpProvider

        ''' <summary>F1 on the control opens the help file (Help.chm beside the program) at the keyword.</summary>
        Public Sub SetHelpKeyword(ByVal control As Control, ByVal keyword As String)
            If control Is Nothing Then Return
            If s_helpProvider Is Nothing Then
                s_helpProvider = New HelpProvider With {.HelpNamespace = Path.Combine(Application.StartupPath, "Help.chm")}
            End If
            s_helpProvider.SetHelpKeyword(control, keyword)
            s_helpProvider.SetHelpNavigator(control, HelpNavigator.KeywordIndex)
            s_helpProvider.SetShowHelp(control, True)
        End Sub

        ''' <summary>The folder of the program's own files (logs, exports), made on first use.</summary>
        Public Function GetApplicationDataPath() As String
            Dim folder As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Telbebex")
            Directory.CreateDirectory(folder)
            Return folder
        End Function

#End Region

#Region "Numbers and texts"

        ''' <summary>Rounds half away from zero, so 2.675 gives 2.68 although the Double is a little below it.</summary>
        Public Function MIRound(ByVal value As Double, ByVal digits As Integer) As Double
            If Double.IsNaN(value) OrElse Double.IsInfinity(value) OrElse Math.Abs(value) > 7.9E+27 Then Return value
            Return CDbl(Math.Round(CDec(value), Math.Max(0, Math.Min(digits, 28)), MidpointRounding.AwayFromZero))
        End Function

        ''' <summary>Rounds up to the given decimals: 1.231 with 2 gives 1.24, 1.23 stays 1.23.</summary>
        Public Function MIRoundUp(ByVal value As Double, ByVal digits As Integer) As Double
            If Double.IsNaN(value) OrElse Double.IsInfinity(value) OrElse Math.Abs(value) > 7.9E+20 Then Return value
            Dim factor As Decimal = CDec(Math.Pow(10, Math.Max(0, Math.Min(digits, 7))))
            Return CDbl(Math.Ceiling(CDec(value) * factor) / factor)
        End Function

        ''' <summary>Cuts a text to the length of its database column; Nothing and DBNull give an empty text.</summary>
        Public Function Truncate(ByVal text As Object, ByVal maxLength As Integer) As String
            If text Is Nothing OrElse IsDBNull(text) Then Return String.Empty
            Dim value As String = CStr(text)
            If maxLength < 0 Then maxLength = 0
            Return If(value.Length > maxLength, value.Substring(0, maxLength), value)
        End Function

        Public Function IsNullOrWhiteSpace(ByVal text As String) As Boolean
            Return String.IsNullOrWhiteSpace(text)
        End Function

        ''' <summary>A digit key or a text that reads as a number (with "." or "," as decimal separator).</summary>
        Public Function MI_IsNumber(ByVal value As Object) As Boolean
            If value Is Nothing OrElse IsDBNull(value) Then Return False
            If TypeOf value Is Char Then Return Char.IsDigit(CChar(value))
            Dim number As Double
            Return MINumericParse(CStr(value), number)
        End Function

        ''' <summary>Reads a number written with "." or "," as decimal separator; False leaves result 0.</summary>
        Public Function MINumericParse(ByVal text As String, ByRef result As Double) As Boolean
            result = 0
            If String.IsNullOrWhiteSpace(text) Then Return False
            Dim normalized As String = text.Trim().Replace(" ", String.Empty)
            If normalized.Contains(",") AndAlso normalized.Contains(".") Then
                ' The last separator is the decimal one: 1.234,5 and 1,234.5 both read 1234.5.
                If normalized.LastIndexOf(","c) > normalized.LastIndexOf("."c) Then
                    normalized = normalized.Replace(".", String.Empty)
                Else
                    normalized = normalized.Replace(",", String.Empty)
                End If
            End If
            normalized = normalized.Replace(","c, "."c)
            Return Double.TryParse(normalized, NumberStyles.Float, CultureInfo.InvariantCulture, result)
        End Function

        ''' <summary>The digits of a text only: "No 0012-34" gives "001234".</summary>
        Public Function GetDigitsOnly(ByVal text As String) As String
            If text Is Nothing Then Return String.Empty
            Return New String(text.Where(Function(c) Char.IsDigit(c)).ToArray())
        End Function

        ''' <summary>True when the text has letters only (an Excel column name such as "AB"); so does an empty text (a column not set).</summary>
        Public Function IsOnlyText(ByVal text As String) As Boolean
            Return text IsNot Nothing AndAlso text.All(Function(c) Char.IsLetter(c))
        End Function

        Public Function ConvertLongToString(ByVal value As Long) As String
            Return value.ToString(CultureInfo.InvariantCulture)
        End Function

        ''' <summary>Fills {0}, {1}... of a resource text with the values.</summary>
        Public Function GetResStringWithParams(ByVal text As String, ByVal ParamArray values() As Object) As String
            If text Is Nothing Then Return String.Empty
            If values Is Nothing OrElse values.Length = 0 Then Return text
            Try
                Return String.Format(CultureInfo.CurrentCulture, text, values)
            Catch ex As FormatException
                Return text
            End Try
        End Function

        ''' <summary>A text ready to stand inside '...' in SQL: each quote doubled.</summary>
        Public Function QualifySQL(ByVal text As String) As String
            If text Is Nothing Then Return String.Empty
            Return text.Replace("'", "''")
        End Function

        ''' <summary>A text ready for a DataView.RowFilter LIKE '...': quotes doubled, wildcards and brackets escaped.</summary>
        Public Function QualifyRowFilter(ByVal text As String) As String
            If text Is Nothing Then Return String.Empty
            Dim result As New StringBuilder
            For Each c As Char In text
                Select Case c
                    Case "'"c : result.Append("''")
                    Case "["c, "]"c, "*"c, "%"c : result.Append("["c).Append(c).Append("]"c)
                    Case Else : result.Append(c)
                End Select
            Next
            Return result.ToString()
        End Function

        Public Function IsValidEmail(ByVal email As String) As Boolean
            If String.IsNullOrWhiteSpace(email) Then Return False
            Return Regex.IsMatch(email.Trim(), "^[^@\s;,]+@[^@\s;,]+\.[^@\s;,]+$")
        End Function

        Public Function Base64Encode(ByVal text As String) As String
            Return Convert.ToBase64String(Encoding.UTF8.GetBytes(If(text, String.Empty)))
        End Function

        ''' <summary>Measures counted in whole pieces, whose quantities take no decimals.</summary>
        Public Function HasWholeNumberMeasure(ByVal measure As String) As Boolean
            If String.IsNullOrWhiteSpace(measure) Then Return False
            Dim pieces() As String = {"бр", "брой", "pcs", "pc", "piece", "pieces", "шт", "штук", "buc", "ks", "kom", "τεμ", "db", "szt"}
            Return pieces.Contains(measure.Trim().TrimEnd("."c).ToLowerInvariant())
        End Function

        ''' <summary>Items that keep no stock (work items and services).</summary>
        Public Function IsNonInventoriableItem(ByVal itemType As GoodType) As Boolean
            Return itemType = GoodType.WorkItem
        End Function

#End Region

#Region "Culture and formats"

        ''' <summary>The date format of the current culture, for captions such as "No 0000000042 / 01.02.2024".</summary>
        Public Function SystemDTFI() As DateTimeFormatInfo
            Return CultureInfo.CurrentCulture.DateTimeFormat
        End Function

        ''' <summary>The culture of a program language, e.g. bg-BG; neutralOnly gives the language alone (bg).</summary>
        Public Function GetCultureName(ByVal language As TLanguage, ByVal neutralOnly As Boolean) As String
            Dim name As String
            Select Case language
                Case TLanguage.Bulgarian : name = "bg-BG"
                Case TLanguage.Russian : name = "ru-RU"
                Case TLanguage.Romanian : name = "ro-RO"
                Case TLanguage.Greek : name = "el-GR"
                Case TLanguage.German : name = "de-DE"
                Case TLanguage.Czech : name = "cs-CZ"
                Case TLanguage.French : name = "fr-FR"
                Case TLanguage.Turkish : name = "tr-TR"
                Case TLanguage.Serbian : name = "sr-Latn-RS"
                Case TLanguage.Macedonian : name = "mk-MK"
                Case TLanguage.Ukrainian : name = "uk-UA"
                Case TLanguage.Polish : name = "pl-PL"
                Case TLanguage.Hungarian : name = "hu-HU"
                Case TLanguage.Spanish : name = "es-ES"
                Case TLanguage.Italian : name = "it-IT"
                Case TLanguage.Portuguese : name = "pt-PT"
                Case TLanguage.Slovak : name = "sk-SK"
                Case TLanguage.Croatian : name = "hr-HR"
                Case TLanguage.Latvian : name = "lv-LV"
                Case TLanguage.Swedish : name = "sv-SE"
                Case TLanguage.Georgian : name = "ka-GE"
                Case TLanguage.Albanian : name = "sq-AL"
                Case TLanguage.Kazakh : name = "kk-KZ"
                Case TLanguage.Vietnamese : name = "vi-VN"
                Case Else : name = "en-US"
            End Select
            If neutralOnly Then Return name.Substring(0, name.IndexOf("-"c))
            Return name
        End Function

        ''' <summary>The culture the texts of the program are shown in.</summary>
        Public Function SetUICulture(ByVal cultureName As String) As CultureInfo
            Try
                Return New CultureInfo(cultureName)
            Catch ex As CultureNotFoundException
                Return CultureInfo.InvariantCulture
            End Try
        End Function

        ''' <summary>The Bulgarian formats with "." as decimal separator, for files read by other programs.</summary>
        Public Function SetCultureBG() As CultureInfo
            Dim culture As CultureInfo = CType(New CultureInfo("bg-BG").Clone(), CultureInfo)
            culture.NumberFormat.NumberDecimalSeparator = "."
            culture.NumberFormat.CurrencyDecimalSeparator = "."
            culture.DateTimeFormat.DateSeparator = "."
            culture.DateTimeFormat.ShortDatePattern = "dd.MM.yyyy"
            Return culture
        End Function

        ''' <summary>The format of sums in the grids of a country.</summary>
        Public Function GetSumFormatByCountry(ByVal country As TCountry) As String
            Select Case country
                Case TCountry.Kazakhstan, TCountry.Uzbekistan, TCountry.Kyrgyzstan, TCountry.Tajikistan,
                     TCountry.Mongolia, TCountry.Vietnam, TCountry.Indonesia, TCountry.SouthKorea
                    Return "#,##0"
                Case Else
                    Return "#,##0.00"
            End Select
        End Function

#End Region

#Region "Screen"

        Private s_dpi As SizeF = SizeF.Empty

        Private Function ScreenDpi() As SizeF
            If s_dpi.IsEmpty Then
                Try
                    Using g As Graphics = Graphics.FromHwnd(IntPtr.Zero)
                        s_dpi = New SizeF(g.DpiX, g.DpiY)
                    End Using
                Catch ex As Exception When TypeOf ex Is ArgumentException OrElse TypeOf ex Is System.Runtime.InteropServices.ExternalException OrElse TypeOf ex Is OutOfMemoryException
                    s_dpi = New SizeF(96.0F, 96.0F)
                End Try
            End If
            Return s_dpi
        End Function

        ''' <summary>The horizontal resolution against the 96 DPI the forms are laid out for.</summary>
        Public ReadOnly Property DpiXRatio As Single
            Get
                Return ScreenDpi().Width / 96.0F
            End Get
        End Property

        Public ReadOnly Property DpiYRatio As Single
            Get
                Return ScreenDpi().Height / 96.0F
            End Get
        End Property

        ''' <summary>Pixels of the screen for a length in millimetres (touch-screen buttons).</summary>
        Public Function MillimetresToPixels(ByVal millimetres As Double) As Integer
            Return CInt(Math.Round(millimetres * ScreenDpi().Width / 25.4))
        End Function

        ''' <summary>Font points for a height in millimetres.</summary>
        Public Function MillimetresToPoints(ByVal millimetres As Double) As Single
            Return CSng(millimetres * 72.0 / 25.4)
        End Function

        ''' <summary>Widens the columns of a grid so that their header texts are not cut; shrink also narrows wider columns.</summary>
        Public Sub DataGridViewSetColumnHeadersWidth(ByVal grid As DataGridView, ByVal shrink As Boolean)
            If grid Is Nothing Then Return
            For Each column As DataGridViewColumn In grid.Columns
                If Not column.Visible OrElse column.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill Then Continue For
                Dim font As Font = If(grid.ColumnHeadersDefaultCellStyle.Font, grid.Font)
                Dim needed As Integer = TextRenderer.MeasureText(If(column.HeaderText, String.Empty), font).Width + 20
                If needed > column.Width OrElse shrink Then column.Width = Math.Max(needed, column.MinimumWidth)
            Next
        End Sub

        ''' <summary>Keeps the current cell of a grid, to give the focus back to it after a dialog.</summary>
        Public Sub DataGridViewControlOnFocusPush(ByVal cell As DataGridViewCell)
            ControlOnFocus.Push(cell)
        End Sub

        ''' <summary>The controls (or grid cells) that had the focus, last first.</summary>
        Public Class FocusStack
            Private ReadOnly m_items As New Stack(Of Object)

            Public Sub Push(ByVal item As Object)
                m_items.Push(item)
            End Sub

            ''' <summary>Takes the last pushed control off and focuses it; Nothing when none is left.</summary>
            Public Function Pop() As Object
                If m_items.Count = 0 Then Return Nothing
                Dim item As Object = m_items.Pop()
                If TypeOf item Is Control Then
                    DirectCast(item, Control).Focus()
                ElseIf TypeOf item Is DataGridViewCell Then
                    Dim cell As DataGridViewCell = DirectCast(item, DataGridViewCell)
                    If cell.DataGridView IsNot Nothing AndAlso cell.RowIndex >= 0 AndAlso cell.Visible Then
                        cell.DataGridView.CurrentCell = cell
                        cell.DataGridView.Focus()
                    End If
                End If
                Return item
            End Function

            ''' <summary>The last pushed control (or cell), left on the stack.</summary>
            Public Function Peek() As Object
                Return m_items.Peek()
            End Function

            Public ReadOnly Property Count As Integer
                Get
                    Return m_items.Count
                End Get
            End Property
        End Class

#End Region

#Region "Barcode scanner"

        Private s_barcodeBuffer As New StringBuilder
        Private s_lastBarcodeKey As Date = Date.MinValue

        ''' <summary>
        ''' Collects the keys of a barcode scanner: characters typed within 100 ms of each other are one
        ''' barcode, and Enter (13) ends it. Returns True on that Enter with the code in barcode.
        ''' </summary>
        Public Function BarCodeDetect(ByVal keyCode As Integer, ByRef barcode As String) As Boolean
            Dim now As Date = Date.Now
            If (now - s_lastBarcodeKey).TotalMilliseconds > 100 Then s_barcodeBuffer.Clear()
            s_lastBarcodeKey = now
            If keyCode = 13 Then
                Dim code As String = s_barcodeBuffer.ToString()
                s_barcodeBuffer.Clear()
                If code.Length >= 4 Then
                    barcode = code
                    Return True
                End If
                Return False
            End If
            If keyCode >= 32 AndAlso keyCode < 127 Then s_barcodeBuffer.Append(ChrW(keyCode))
            Return False
        End Function

#End Region

#Region "Data"

        ''' <summary>Frees a DataSet, DataTable or other disposable data.</summary>
        Public Sub DataDispose(ByVal data As Object)
            If TypeOf data Is DataSet Then DirectCast(data, DataSet).Clear()
            If TypeOf data Is DataTable Then DirectCast(data, DataTable).Clear()
            If TypeOf data Is IDisposable Then DirectCast(data, IDisposable).Dispose()
        End Sub

        ''' <summary>A column of a reader, Nothing when it is null or the reader has no such column.</summary>
        Public Function SafeGet(ByVal reader As IDataRecord, ByVal column As String) As Object
            For i As Integer = 0 To reader.FieldCount - 1
                If String.Equals(reader.GetName(i), column, StringComparison.OrdinalIgnoreCase) Then
                    Return If(reader.IsDBNull(i), Nothing, reader.GetValue(i))
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>Reads an XML file embedded in an assembly (matched by the end of its resource name) into a DataSet.</summary>
        Public Function ReadEmbeddedResourceAsDataSet(ByVal resourceName As String, ByVal source As Assembly) As DataSet
            Dim fullName As String = source.GetManifestResourceNames().FirstOrDefault(
                Function(n) n.EndsWith(resourceName, StringComparison.OrdinalIgnoreCase))
            If fullName Is Nothing Then Throw New FileNotFoundException("Embedded resource not found.", resourceName)
            Dim result As New DataSet
            Using stream As Stream = source.GetManifestResourceStream(fullName)
                result.ReadXml(stream)
            End Using
            Return result
        End Function

        Public Function XMLSerialize(Of T)(ByVal value As T) As String
            Dim serializer As New XmlSerializer(GetType(T))
            Using writer As New StringWriter(CultureInfo.InvariantCulture)
                serializer.Serialize(writer, value)
                Return writer.ToString()
            End Using
        End Function

        ''' <summary>The XML of an object with an UTF-8 declaration, for posting to web services.</summary>
        Public Function XMLSerializeUTF8(Of T)(ByVal value As T) As String
            Dim serializer As New XmlSerializer(GetType(T))
            Using stream As New MemoryStream
                Using writer As XmlWriter = XmlWriter.Create(stream, New XmlWriterSettings With {.Encoding = New UTF8Encoding(False)})
                    serializer.Serialize(writer, value)
                End Using
                Return Encoding.UTF8.GetString(stream.ToArray())
            End Using
        End Function

        Public Function XMLDeserialize(Of T)(ByVal xml As String) As T
            Dim serializer As New XmlSerializer(GetType(T))
            Using reader As New StringReader(xml)
                Return CType(serializer.Deserialize(reader), T)
            End Using
        End Function

        ''' <summary>The kind of a file told by its first bytes, whatever its extension says.</summary>
        Public Function GetRealFileType(ByVal fileName As String) As FileTypes
            If String.IsNullOrEmpty(fileName) OrElse Not File.Exists(fileName) Then Return FileTypes.NaN
            Dim head(511) As Byte
            Dim count As Integer
            Using stream As New FileStream(fileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                count = stream.Read(head, 0, head.Length)
            End Using
            If count >= 8 AndAlso head(0) = &HD0 AndAlso head(1) = &HCF AndAlso head(2) = &H11 AndAlso head(3) = &HE0 Then Return FileTypes.XLS
            If count >= 4 AndAlso head(0) = &H50 AndAlso head(1) = &H4B AndAlso head(2) = 3 AndAlso head(3) = 4 Then Return FileTypes.XLSX
            If count = 0 Then Return FileTypes.NaN
            If head.Take(count).Any(Function(b) b = 0) Then Return FileTypes.NaN
            Dim text As String = Encoding.UTF8.GetString(head, 0, count).TrimStart(ChrW(&HFEFF), " "c, ControlChars.Cr, ControlChars.Lf, ControlChars.Tab).ToLowerInvariant()
            If text.StartsWith("<!doctype html") OrElse text.StartsWith("<html") OrElse text.Contains("<table") Then Return FileTypes.HTML
            Return FileTypes.CSV
        End Function

#End Region

#Region "Operation types"

        ''' <summary>
        ''' The OperType list of an IN (...) for the types, with the rows that Regulation 18 keeps annulled
        ''' (type + 2000) and archived (type + 3000): 1 gives "1, 2001, 3001". InvoiceDeliveryForm takes
        ''' " 2001," out of it, so the list keeps this form.
        ''' </summary>
        Public Function GetOperTypesInRegulation18(ByVal ParamArray operTypes() As TOperType) As String
            Dim parts As New List(Of String)
            For Each operType As TOperType In operTypes
                Dim value As Integer = CInt(operType)
                parts.Add(value.ToString(CultureInfo.InvariantCulture))
                parts.Add((value + 2000).ToString(CultureInfo.InvariantCulture))
                parts.Add((value + 3000).ToString(CultureInfo.InvariantCulture))
            Next
            Return String.Join(", ", parts)
        End Function

        ''' <summary>The SQL expression of the operation type with the Regulation 18 offsets (2000, 3000) taken off.</summary>
        Public Function GetOperTypeColumnRegulation18(ByVal databaseType As TDBAccessType, ByVal column As String) As String
            If databaseType = TDBAccessType.Access Then Return String.Format("({0} MOD 1000)", column)
            Return String.Format("({0} % 1000)", column)
        End Function

        ''' <summary>The English name of an operation type ("ReceivedDebitNote" gives "Received debit note", "otPurchase" "Purchase").</summary>
        Public Function GetOperationName(ByVal operType As TOperType) As String
            Dim name As String = [Enum].GetName(GetType(TOperType), operType)
            If name Is Nothing Then Return CInt(operType).ToString(CultureInfo.InvariantCulture)
            Dim words As String = Regex.Replace(Regex.Replace(name, "^ot(?=[A-Z])", "").Replace("_", " "), "(?<=[a-z])(?=[A-Z])", " ")
            Return words.Substring(0, 1).ToUpperInvariant() & words.Substring(1).ToLowerInvariant()
        End Function

#End Region

#Region "Countries"

        ''' <summary>Whether a country belongs to a group that shares a rule.</summary>
        Public Function CountryGroup(ByVal country As TCountry, ByVal group As TCountryGroups) As Boolean
            Select Case group
                Case TCountryGroups.Bulgaria
                    ' The fiscal rules of Bulgaria (Regulation 18) keep sales out of the transformation targets.
                    Return country = TCountry.Bulgaria
                Case TCountryGroups.PL
                    ' Poland: the document transformation offers it the shorter target list.
                    Return country = TCountry.Poland
                Case TCountryGroups.CIS
                    Return {TCountry.Russia, TCountry.Belarus, TCountry.Ukraine, TCountry.Moldova, TCountry.Kazakhstan, TCountry.Kyrgyzstan,
                            TCountry.Uzbekistan, TCountry.Tajikistan, TCountry.Armenia, TCountry.Azerbaijan}.Contains(country)
                Case TCountryGroups.eCountryGroupLabeledItemsExport
                    ' Countries whose goods carry GS1 DataMatrix labels that the sale must record.
                    Return {TCountry.Russia, TCountry.Belarus, TCountry.Kazakhstan, TCountry.Uzbekistan, TCountry.Armenia,
                            TCountry.Kyrgyzstan}.Contains(country)
                Case TCountryGroups.tcgFiscalECRs
                    ' Countries whose sales are registered on fiscal cash registers.
                    Return {TCountry.Bulgaria, TCountry.Romania, TCountry.Serbia, TCountry.Macedonia, TCountry.NorthMacedonia,
                            TCountry.Montenegro, TCountry.Kosovo, TCountry.Albania, TCountry.Bosnia, TCountry.Croatia, TCountry.Greece,
                            TCountry.Cyprus, TCountry.Hungary, TCountry.Poland, TCountry.Slovakia, TCountry.Italy, TCountry.Russia,
                            TCountry.Ukraine, TCountry.Belarus, TCountry.Moldova, TCountry.Kazakhstan, TCountry.Kyrgyzstan,
                            TCountry.Uzbekistan, TCountry.Tajikistan, TCountry.Armenia, TCountry.Azerbaijan, TCountry.Georgia,
                            TCountry.Mongolia}.Contains(country)
                Case Else
                    Return False
            End Select
        End Function

        Public Function CountryIsInEU(ByVal country As TCountry) As Boolean
            Return {TCountry.Bulgaria, TCountry.Romania, TCountry.Greece, TCountry.Croatia, TCountry.Cyprus, TCountry.Hungary,
                    TCountry.Czech, TCountry.Slovakia, TCountry.Poland, TCountry.Latvia, TCountry.Latvia_LVL, TCountry.Lithuania,
                    TCountry.Estonia, TCountry.Germany, TCountry.CountryGermany_noVAT, TCountry.Austria, TCountry.CountryAustriaLinz,
                    TCountry.CountryAustriaVienna, TCountry.France, TCountry.Italy, TCountry.Spain, TCountry.Ireland}.Contains(country)
        End Function

        ''' <summary>
        ''' The number of the country in the device manager (DeviceManagerSettings.CommonEnums.TCountry, which
        ''' names its countries as TCountry does); a country it does not know is sent as Bulgaria (0).
        ''' </summary>
        Public Function GetDeviceManagerCountryID(ByVal country As TCountry) As Integer
            Dim name As String = [Enum].GetName(GetType(TCountry), country)
            Dim deviceType As Type = GetType(DeviceManagerSettings.CommonEnums.TCountry)
            If name IsNot Nothing AndAlso [Enum].IsDefined(deviceType, name) Then Return CInt([Enum].Parse(deviceType, name))
            Return 0
        End Function

#End Region

#Region "System"

        ''' <summary>The Windows version the program runs on; other systems (Mono on Linux) give Unknown.</summary>
        Public Function GetOSVersion() As OSVersion
            Dim os As OperatingSystem = Environment.OSVersion
            Select Case os.Platform
                Case PlatformID.Win32Windows
                    Return If(os.Version.Minor >= 10, OSVersion.Win98, OSVersion.Win95)
                Case PlatformID.WinCE
                    Return OSVersion.OSWinCE
                Case PlatformID.Win32NT
                    Select Case os.Version.Major
                        Case 5
                            Select Case os.Version.Minor
                                Case 0 : Return OSVersion.Windows2000
                                Case 1 : Return OSVersion.WindowsXP
                                Case Else : Return OSVersion.Win2003
                            End Select
                        Case 6
                            Return If(os.Version.Minor = 0, OSVersion.Vista, OSVersion.Windows7)
                        Case Else
                            Return If(os.Version.Major > 6, OSVersion.Windows7, OSVersion.Unknown)
                    End Select
                Case Else
                    Return OSVersion.Unknown
            End Select
        End Function

        ''' <summary>The first IPv4 address of this computer, for the logs.</summary>
        Public Function GetComputerIP() As String
            Try
                Dim address As IPAddress = Dns.GetHostAddresses(Dns.GetHostName()).FirstOrDefault(
                    Function(a) a.AddressFamily = System.Net.Sockets.AddressFamily.InterNetwork AndAlso Not IPAddress.IsLoopback(a))
                If address IsNot Nothing Then Return address.ToString()
            Catch ex As System.Net.Sockets.SocketException
            End Try
            Return IPAddress.Loopback.ToString()
        End Function

        ''' <summary>Whether a network connection is up.</summary>
        Public Function TestInternetConnection() As Boolean
            Return System.Net.NetworkInformation.NetworkInterface.GetIsNetworkAvailable()
        End Function

        ''' <summary>The folder of Barcode Printer Pro from its registry entry; empty when it is not installed.</summary>
        Public Function GetBarcodePrinterProInstallPath() As String
            Try
                Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\Barcode Printer Pro")
                    If key IsNot Nothing Then
                        Dim folder As String = TryCast(key.GetValue("InstallPath"), String)
                        If Not String.IsNullOrEmpty(folder) AndAlso Directory.Exists(folder) Then Return folder
                    End If
                End Using
            Catch ex As Exception When TypeOf ex Is System.Security.SecurityException OrElse TypeOf ex Is UnauthorizedAccessException OrElse TypeOf ex Is IOException
            End Try
            Return String.Empty
        End Function

        Public Function IsBarcodePrinterProInstalled() As Boolean
            Return GetBarcodePrinterProInstallPath() <> String.Empty
        End Function

#End Region

    End Module

End Namespace
