' Sends sales receipts to a fiscal printer as pipe-separated command lines, and supplies typed
' data rows for two production tables. PrintToFP stores the document numbers, operation type and
' case number. A CreateBON overload then hands off to CreateBONDirect, which emits an optional POS
' payment line, an Init line, one Print line per item and a Done line. Items come either from an
' SQL query over operations joined with goods or from a caller-supplied list of BONElement
' objects. Each line is built by TextLine and delivered by PrintCashReg to a window titled
' FPDetector, which is started from the FPServer entry in win.ini when absent; CreateBONFile
' writes a similar sequence to a .BON file instead.
Imports Telbebex.Common
Imports Telbebex.Common.CommonModule
Imports Telbebex.Setup
Imports Telbebex.DictionaryModule
Imports Telbebex.DocumentsModule
Imports Telbebex.NomenclaturesModule
Imports Telbebex.Data
Imports Telbebex.Reports.ReportsModule
Imports Telbebex.ControlsModule
Imports System.Data.OleDb
Imports System.Management
Imports System.IO
Imports System.Text
Imports System.Windows.Forms

Namespace Operations
''' <summary>
''' Holds one receipt's state in fields between a CreateBON call and the private builders, so an
''' instance handles one receipt at a time; m_DocNum is replaced by every CreateBON call.
''' </summary>
Public Class PrintToFP

#Region " Class PrivateDeclarations "
    ''' <summary>
    ''' Document numbers matched against operations.Acct. The first element also names the .BON
    ''' file, so the array must hold at least one number before any builder runs.
    ''' </summary>
    Private m_DocNum() As Long
    ''' <summary>
    ''' Selects which operation types the direct query reads. Only the ParamArray CreateBON overload
    ''' assigns it, so the other overloads reuse whatever value it already holds.
    ''' </summary>
    Private m_DocOpertype As TOperType
    ''' <summary>
    ''' Case number written into every command line; it stays 0 unless the second constructor
    ''' receives a value from 1 to 6.
    ''' </summary>
    Private m_CaseNumber As Integer = 0
    ''' <summary>
    ''' Copied from Configuration.VATPrice. When False, the queries add operations.VatOut to
    ''' operations.PriceOut to get the printed price.
    ''' </summary>
    Private isVATIncluded As Boolean
    ''' <summary>
    ''' Folder where CreateBONFile writes its .BON files.
    ''' </summary>
    Private applicationPath As String
    ''' <summary>
    ''' Source of the operations and goods rows read by the query-based builders.
    ''' </summary>
    Private dbApplication As Database
    Private config As Configuration
#End Region

#Region " Class Constructors "
    ''' <summary>
    ''' Leaves m_CaseNumber at its initializer value of 0, so every command line carries case 0.
    ''' </summary>
    Public Sub New(ByVal db As Database, ByVal currentConfig As Configuration)
        dbApplication = db
        config = currentConfig
        LoadConfiguration()
    End Sub
    Public Sub New(ByVal CaseNumber As Integer, _
                   ByVal db As Database, _
                   ByVal currentConfig As Configuration)
        ' Values outside 1 to 6 are replaced with 0 rather than rejected; for example 4 is kept,
        ' while 7 or -1 both become 0.
        If (CaseNumber <= 6) And (CaseNumber >= 1) Then
            m_CaseNumber = CaseNumber
        Else
            m_CaseNumber = 0
        End If
        dbApplication = db
        config = currentConfig
        LoadConfiguration()
    End Sub
#End Region

#Region " Class DllImport "
    'Ползва се Win API при комуникация с FP-2000

    '''API call to FindWindow function used to determine handle of given window.
    '''The handle of window if found, else throws exception with error code.
    '''ClassName of the window
    '''Title of the window 
    <System.Runtime.InteropServices.DllImportAttribute("user32.dll", SetLastError:=True, CharSet:=System.Runtime.InteropServices.CharSet.Auto)> _
    Private Shared Function FindWindow(ByVal lpClassName As String, ByVal lpWindowName As String) As System.IntPtr
    End Function

    '''API call to function to change the text of given window
    '''It returns zero in case of failure with error stored in LastError
    '''Handle of the window
    '''New title of the window
    <System.Runtime.InteropServices.DllImportAttribute("user32.dll", SetLastError:=True, CharSet:=System.Runtime.InteropServices.CharSet.Auto)> _
    Private Shared Function SetWindowText(ByVal hwnd As System.IntPtr, ByVal lpString As System.Text.StringBuilder) As Integer
    End Function

    '''API call to SendMessage function to send a specific message to window
    '''It returns zero in case of failure with error stored in LastError. 
    '''For different cases, returns different values. See Windows API documentation for details
    '''Handle of the window
    '''Message to be sent to window
    '''WParam message. Depends on type of message sent
    '''LParam message. Depends on type of message sent
    <System.Runtime.InteropServices.DllImportAttribute("user32.dll", SetLastError:=True, CharSet:=System.Runtime.InteropServices.CharSet.Auto)> _
    Private Shared Function SendMessage(ByVal hWnd As System.Runtime.InteropServices.HandleRef, ByVal Msg As UInt32, ByVal wParam As System.IntPtr, _
    ByVal lParam As System.IntPtr) As System.IntPtr
    End Function
    ''' <summary>
    ''' Reads one key from an INI file into the buffer, copying the default argument when the key or
    ''' file is missing; PrintCashReg uses it to read the FPServer path from win.ini.
    ''' </summary>
    <Runtime.InteropServices.DllImport("kernel32.dll", SetLastError:=True)> _
    Private Shared Function GetPrivateProfileString(ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As System.Text.StringBuilder, ByVal nSize As Integer, ByVal lpFileName As String) As Integer

    End Function
    ''' <summary>
    ''' Standard Win32 WM_KEYDOWN message number (0x0100), sent to FPDetector after its window text
    ''' has been set to the next command line.
    ''' </summary>
    Private Const WM_KEYDOWN As UInt32 = 256
#End Region

#Region " Class Methods "
    ''' <summary>
    ''' Stores the document numbers and operation type, then prints through the query-based
    ''' CreateBONDirect. It returns False when that builder catches an error, while an empty
    ''' docNumbers array throws before the builder's Try block and reaches the caller.
    ''' </summary>
    Public Function CreateBON(ByVal paymentType As TPaymentType, ByVal opType As TOperType, ByVal ParamArray docNumbers() As Long) As Boolean
        m_DocNum = docNumbers
        m_DocOpertype = opType
        If CreateBONDirect(paymentType) Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Single-document variant that leaves m_DocOpertype untouched. The operation-type filter
    ''' therefore comes from an earlier ParamArray call on this instance, or from the enum's default
    ''' value on a new one.
    ''' </summary>
    Public Function CreateBON(ByVal DocumentNumber As Integer, ByVal PaymentType As TPaymentType) As Boolean
        ReDim m_DocNum(0)
        m_DocNum(0) = DocumentNumber
        If CreateBONDirect(PaymentType) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Prints caller-supplied items instead of querying. A missing or empty list returns False at
    ''' once with nothing sent to the printer, and the stored document number is not read by the
    ''' list-based CreateBONDirect.
    ''' </summary>
    Public Function CreateBON(ByVal DocumentNumber As Integer, ByVal PaymentType As TPaymentType, ByVal DataArray As ArrayList) As Boolean
        If DataArray Is Nothing Then
            Return False
        ElseIf DataArray.Count <= 0 Then
            Return False
        End If
        ReDim m_DocNum(0)
        m_DocNum(0) = DocumentNumber
        If CreateBONDirect(PaymentType, DataArray) Then
            Return True
        Else
            Return False
        End If
    End Function

    '''<summary>
    ''' Loads configuration parameters
    '''</summary>
    Private Sub LoadConfiguration()
        ' Runs from both constructors, so config must be non-Nothing at construction; both values
        ' are read once, and later changes to the Configuration object are not picked up.
        isVATIncluded = config.VATPrice
        applicationPath = config.ApplicationPath
    End Sub
    ''' <summary>
    ''' Writes the receipt to a file under applicationPath in the same line format PrintCashReg
    ''' sends. Unlike CreateBONDirect, its query always filters on Sale and ConsignationAccounting
    ''' operations, whatever m_DocOpertype holds.
    ''' </summary>
    Private Function CreateBONFile(ByVal PaymentType As TPaymentType) As Boolean
        Dim sbTemp As New System.Text.StringBuilder
        Dim imdIndex As Integer
        Dim drBON As IDataReader = Nothing
        Dim strSQL As String

        ' Builds the IN list from m_DocNum: {12, 15} gives "12, 15, ", and the Remove below trims
        ' the trailing ", " to leave "12, 15".
        For Each imdIndex In Me.m_DocNum
            sbTemp.Append(imdIndex.ToString + ", ")
        Next
        ' With an empty m_DocNum the builder is empty and Remove gets a start index of -2, which
        ' throws ArgumentOutOfRangeException outside the Try block.
        sbTemp.Remove(sbTemp.Length - 2, 2)
        strSQL = " SELECT goods.Code, goods.Name2 AS Name, operations.Qtty, "
        If isVATIncluded Then
            strSQL += "operations.PriceOut AS Price "
        Else
            ' Price printed per item when VAT is not included: PriceOut 10 and VatOut 2 give 12.
            strSQL += "(operations.PriceOut + operations.VatOut) AS Price "
        End If
        ' The LEFT JOIN keeps operation rows whose GoodID has no goods row. Code and Name then
        ' come back as DBNull, the CStr calls in the read loop throw, and the method ends with
        ' False.
        strSQL += " FROM operations LEFT JOIN goods ON operations.GoodID = goods.ID "
        strSQL += " WHERE operations.OperType IN ("
        strSQL += CStr(TOperType.Sale) + "," + CStr(TOperType.ConsignationAccounting) + ") "
        strSQL += " AND operations.Acct IN (" + sbTemp.ToString + ")"

        Dim CommandStructure As TCommandLine
        Dim swTextOut As StreamWriter = Nothing
        Try
            ' The name is F plus the first document number, padded to eight digits: 42 becomes
            ' F00000042.BON, while a nine-digit number keeps only its last eight digits. The False
            ' argument overwrites an existing file.
            swTextOut = New StreamWriter(System.IO.Path.Combine(Me.applicationPath, "F" + Right("0000000" & m_DocNum(0).ToString, 8) + ".BON"), False, System.Text.Encoding.Default)
            ' Any non-cash payment type puts the POS payment command (201) ahead of Init, so when
            ' present it is always the first line.
            If PaymentType <> TPaymentType.Cash Then
                CommandStructure.Command = FPCommands.POSPayment
                CommandStructure.CaseNumber = m_CaseNumber
                CommandStructure.GoodCode = "0"
                CommandStructure.GoodName = String.Empty
                CommandStructure.Qtty = 0
                CommandStructure.Price = 0
                swTextOut.WriteLine(TextLine(CommandStructure))
            End If

            CommandStructure.Command = FPCommands.Init
            CommandStructure.CaseNumber = m_CaseNumber
            CommandStructure.GoodCode = "0"
            CommandStructure.GoodName = String.Empty
            CommandStructure.Qtty = 0
            CommandStructure.Price = 0
            swTextOut.WriteLine(TextLine(CommandStructure))
            ' The query runs only after the header lines are written, so a query failure still
            ' leaves a file holding just those lines.
            drBON = Me.dbApplication.ExecuteReader(strSQL)
            
            While drBON.Read
                CommandStructure.Command = FPCommands.Print
                CommandStructure.CaseNumber = m_CaseNumber
                CommandStructure.GoodCode = CStr(drBON.Item("Code"))
                CommandStructure.GoodName = CStr(drBON.Item("Name"))
                CommandStructure.Qtty = CDbl(drBON.Item("Qtty"))
                CommandStructure.Price = CDbl(drBON.Item("Price"))
                swTextOut.WriteLine(TextLine(CommandStructure))
            End While
            ' Done is written even when the query returned no rows, giving a file of only Init and
            ' Done.
            CommandStructure.Command = FPCommands.Done
            CommandStructure.CaseNumber = m_CaseNumber
            CommandStructure.GoodCode = "0"
            CommandStructure.GoodName = String.Empty
            CommandStructure.Qtty = 0
            CommandStructure.Price = 0
            swTextOut.WriteLine(TextLine(CommandStructure))
            swTextOut.Close()

        Catch ex As Exception
            WriteError(ex, "PrintToFP.CreateBONFile")
            Return False
        Finally
            ' Runs on both success and failure. Closing the writer a second time after the Close
            ' in the Try is harmless, and closing it here flushes lines already written before an
            ' exception.
            If Not swTextOut Is Nothing Then
                swTextOut.Close()
            End If
            If Not drBON Is Nothing Then
                drBON.Close()
                drBON.Dispose()
            End If
        End Try

        Return True
    End Function
    ''' <summary>
    ''' Same file layout as the query version, with items taken from the list. The list is not
    ''' checked here, so the caller must supply a non-empty list of BONElement objects.
    ''' </summary>
    Private Function CreateBONFile(ByVal PaymentType As TPaymentType, _
                                   ByVal DataArray As ArrayList) As Boolean
        Dim swTextOut As StreamWriter = Nothing
        Try
            Dim CommandStructure As TCommandLine
            swTextOut = New StreamWriter(System.IO.Path.Combine(Me.applicationPath, "F" + Right("0000000" & m_DocNum(0).ToString, 8) + ".BON"), False, System.Text.Encoding.Default)
            If PaymentType <> TPaymentType.Cash Then
                CommandStructure.Command = FPCommands.POSPayment
                CommandStructure.CaseNumber = m_CaseNumber
                CommandStructure.GoodCode = "0"
                CommandStructure.GoodName = String.Empty
                CommandStructure.Qtty = 0
                CommandStructure.Price = 0
                swTextOut.WriteLine(TextLine(CommandStructure))
            End If
            CommandStructure.Command = FPCommands.Init
            CommandStructure.CaseNumber = m_CaseNumber
            CommandStructure.GoodCode = "0"
            CommandStructure.GoodName = String.Empty
            CommandStructure.Qtty = 0
            CommandStructure.Price = 0
            swTextOut.WriteLine(TextLine(CommandStructure))
            ' Each element is cast to BONElement; any other object type throws
            ' InvalidCastException, which is caught and returns False after the earlier lines are
            ' already in the file.
            For Each current As BONElement In DataArray
                CommandStructure.Command = FPCommands.Print
                CommandStructure.CaseNumber = m_CaseNumber
                CommandStructure.GoodCode = current.GoodCode
                CommandStructure.GoodName = current.GoodName
                CommandStructure.Qtty = current.Quantity
                CommandStructure.Price = current.Price
                swTextOut.WriteLine(TextLine(CommandStructure))
            Next
            CommandStructure.Command = FPCommands.Done
            CommandStructure.CaseNumber = m_CaseNumber
            CommandStructure.GoodCode = "0"
            CommandStructure.GoodName = String.Empty
            CommandStructure.Qtty = 0
            CommandStructure.Price = 0
            swTextOut.WriteLine(TextLine(CommandStructure))
            swTextOut.Close()
        Catch ex As Exception
            WriteError(ex, "PrintToFP.CreateBONFile(DataArray)")
            Return False
        Finally
            If Not swTextOut Is Nothing Then
                swTextOut.Close()
            End If
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Sends the receipt line by line through PrintCashReg. The query matches CreateBONFile's,
    ''' except that m_DocOpertype chooses the operation types.
    ''' </summary>
    Private Function CreateBONDirect(ByVal PaymentType As TPaymentType) As Boolean
        Dim sbTemp As New System.Text.StringBuilder
        Dim imdIndex As Integer
        Dim drBON As IDataReader = Nothing
        Dim strSQL As String

        For Each imdIndex In Me.m_DocNum
            sbTemp.Append(imdIndex.ToString + ", ")
        Next
        ' Runs before the Try, so an empty m_DocNum raises ArgumentOutOfRangeException to the
        ' caller instead of returning False.
        sbTemp.Remove(sbTemp.Length - 2, 2)
        strSQL = "SELECT goods.Code, goods.Name2 AS Name, operations.Qtty, "
        If isVATIncluded Then
            strSQL += "operations.PriceOut AS Price "
        Else
            strSQL += "(operations.PriceOut + operations.VatOut) AS Price "
        End If
        strSQL += " FROM operations LEFT JOIN goods ON operations.GoodID = goods.ID "
        strSQL += " WHERE operations.OperType IN ("
        ' RetCust and RetSup each select only their own type; any other stored value reads Sale
        ' and ConsignationAccounting rows.
        Select Case m_DocOpertype
            Case TOperType.RetCust
                strSQL += CStr(TOperType.RetCust) + ") "
            Case TOperType.RetSup
                strSQL += CStr(TOperType.RetSup) + ") "
            Case Else
                strSQL += CStr(TOperType.Sale) + "," + CStr(TOperType.ConsignationAccounting) + ") "
        End Select
        strSQL += " AND operations.Acct IN (" + sbTemp.ToString + ")"

        Dim CommandStructure As TCommandLine
        Try
            ' The command order is the same in all four builders: optional POS payment, Init, one
            ' Print per item, then Done.
            If PaymentType <> TPaymentType.Cash Then
                CommandStructure.Command = FPCommands.POSPayment
                CommandStructure.CaseNumber = m_CaseNumber
                CommandStructure.GoodCode = "0"
                CommandStructure.GoodName = String.Empty
                CommandStructure.Qtty = 0
                CommandStructure.Price = 0
                PrintCashReg(CommandStructure)
            End If


            CommandStructure.Command = FPCommands.Init
            CommandStructure.CaseNumber = m_CaseNumber
            CommandStructure.GoodCode = "0"
            CommandStructure.GoodName = String.Empty
            CommandStructure.Qtty = 0
            CommandStructure.Price = 0
            ' PrintCashReg can start the FPServer program only while handling an Init command, so
            ' a missing FPDetector is launched here. A POS payment line sent just before is not
            ' delivered if FPDetector was not yet running.
            PrintCashReg(CommandStructure)

            ' The reader is opened after Init has already been sent, so a failed query or a DBNull
            ' field leaves Init sent without a matching Done, and the method returns False.
            drBON = Me.dbApplication.ExecuteReader(strSQL)

            While drBON.Read
                CommandStructure.Command = FPCommands.Print
                CommandStructure.CaseNumber = m_CaseNumber
                CommandStructure.GoodCode = CStr(drBON.Item("Code"))
                CommandStructure.GoodName = CStr(drBON.Item("Name"))
                CommandStructure.Qtty = CDbl(drBON.Item("Qtty"))
                CommandStructure.Price = CDbl(drBON.Item("Price"))
                PrintCashReg(CommandStructure)
            End While
            CommandStructure.Command = FPCommands.Done
            CommandStructure.CaseNumber = m_CaseNumber
            CommandStructure.GoodCode = "0"
            CommandStructure.GoodName = String.Empty
            CommandStructure.Qtty = 0
            CommandStructure.Price = 0
            PrintCashReg(CommandStructure)

        Catch ex As Exception
            WriteError(ex, "PrintToFP.CreateBONDirect(PaymentType)")
            Return False
        Finally
            ' Closes the reader whether or not printing succeeded; drBON stays Nothing when the
            ' failure happens before ExecuteReader.
            If Not drBON Is Nothing Then
                drBON.Close()
                drBON.Dispose()
            End If
        End Try

        Return True
    End Function
    ''' <summary>
    ''' List-based variant of CreateBONDirect. Its only shown caller, the third CreateBON overload,
    ''' has already rejected a missing or empty list.
    ''' </summary>
    Private Function CreateBONDirect(ByVal PaymentType As TPaymentType, _
                                     ByVal DataArray As ArrayList) As Boolean
        Try
            Dim CommandStructure As TCommandLine
            If PaymentType <> TPaymentType.Cash Then
                CommandStructure.Command = FPCommands.POSPayment
                CommandStructure.CaseNumber = m_CaseNumber
                CommandStructure.GoodCode = "0"
                CommandStructure.GoodName = String.Empty
                CommandStructure.Qtty = 0
                CommandStructure.Price = 0
                PrintCashReg(CommandStructure)
            End If
            CommandStructure.Command = FPCommands.Init
            CommandStructure.CaseNumber = m_CaseNumber
            CommandStructure.GoodCode = "0"
            CommandStructure.GoodName = String.Empty
            CommandStructure.Qtty = 0
            CommandStructure.Price = 0
            PrintCashReg(CommandStructure)
            For Each current As BONElement In DataArray
                CommandStructure.Command = FPCommands.Print
                ' CaseNumber is not assigned in this loop or for Done. The structure still holds
                ' m_CaseNumber from the Init step, so every line carries the same case.
                CommandStructure.GoodCode = current.GoodCode
                CommandStructure.GoodName = current.GoodName
                CommandStructure.Qtty = current.Quantity
                CommandStructure.Price = current.Price
                PrintCashReg(CommandStructure)
            Next
            CommandStructure.Command = FPCommands.Done
            CommandStructure.GoodCode = "0"
            CommandStructure.GoodName = String.Empty
            CommandStructure.Qtty = 0
            CommandStructure.Price = 0
            PrintCashReg(CommandStructure)
        Catch ex As Exception
            WriteError(ex, "PrintToFP.CreateBONDirect(DataArray)")
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Prints data using win api calls directly to cash register or 
    ''' calls FPDetector to print data
    ''' </summary>
    ''' <param name="CommandStructure">Cash Register command structure</param>
    Private Sub PrintCashReg(ByVal CommandStructure As TCommandLine)
        ' WinAPI window handle
        Dim retHandle As IntPtr
        ' Text to be printed (structure into a string)
        Dim myMessage As System.Text.StringBuilder = New System.Text.StringBuilder(TextLine(CommandStructure))
        ' ivar is reused as several counters in turn: Busy-wait passes, FPDetector search
        ' attempts, the Shell result, a TickCount start time and the final message-pump loop.
        Dim ivar As Integer
        Dim winINIPath As String = String.Empty
        Dim auxStringBuilder As New StringBuilder(500)
        ' Check for the "Busy" window... don't allow the program to pass this point
        While ivar < 10000 And FindWindow(Nothing, "Busy") <> 0
            ' Waits for any window titled Busy to disappear, pumping messages on each pass; after
            ' 10000 passes it continues anyway.
            DoEvents()
            ivar += 1
        End While

        ' Check for the FPDetector program... if this is already running
        ivar = 0
        ' Tries up to 100 times to find the FPDetector window, processing pending messages between
        ' attempts; retHandle stays 0 if the window never appears.
        Do While ivar < 100 And retHandle = 0
            retHandle = FindWindow(Nothing, "FPDetector")
            ivar = ivar + 1
            DoEvents() 
        Loop
        ' The command is passed by setting it as the FPDetector window's title, followed by a
        ' key-down message with wParam 255.
        If retHandle <> 0 Then
            ' Program FPDetector is running
            SetWindowText(retHandle, myMessage) 
            retHandle = SendMessage(New System.Runtime.InteropServices.HandleRef(Me, retHandle), WM_KEYDOWN, New IntPtr(255), _
                        New IntPtr(0)) 
        Else
            ' FPDetector is not running
            winINIPath = GetWinIniPath()
            ' Only an Init command can start the server. A POS payment, Print or Done line sent
            ' while FPDetector is absent is dropped with no error, and later lines are delivered
            ' once an Init launch has succeeded.
            If (CommandStructure.Command = FPCommands.Init) AndAlso (winINIPath <> String.Empty) Then

                'Зареждаме win.ini, секция FPServer от win.ini и изпълняваме
                auxStringBuilder = New StringBuilder(500)
                ' Reads the FPServer key from the FPServer section into a 500-character buffer. An
                ' absent key yields an empty string, which File.Exists rejects, so nothing is
                ' launched.
                GetPrivateProfileString("FPServer", "FPServer", "", auxStringBuilder, auxStringBuilder.Capacity, winINIPath)

                If File.Exists(auxStringBuilder.ToString) Then
                    Try
                        ' Launches the program minimized without taking focus. Launch errors are
                        ' swallowed, and the five-second wait still runs.
                        ivar = Shell(auxStringBuilder.ToString, AppWinStyle.MinimizedNoFocus)
                    Catch Ex As Exception
                    End Try
                    
                    ' Do not accept user's input during finish time
                    Busy(True)
                    ' Waits 5000 ms, measured with Environment.TickCount, while pumping messages,
                    ' before the FPDetector window is searched for once.
                    ivar = System.Environment.TickCount
                    Do While ivar + 5000 > System.Environment.TickCount
                        DoEvents()
                    Loop

                    Busy(False)
                    ' Single lookup with no retry. If the window is still absent the handle is 0,
                    ' and the text and message calls reach no FPDetector window.
                    retHandle = FindWindow(Nothing, "FPDetector")
                    SetWindowText(retHandle, myMessage)
                    retHandle = SendMessage(New System.Runtime.InteropServices.HandleRef(Me, retHandle), WM_KEYDOWN, New IntPtr(255), _
                                            New IntPtr(0))
                End If
            End If
        End If
        ' Pumps messages 100 more times after each command before returning to the builder that
        ' sends the next line.
        For ivar = 1 To 100
            DoEvents()
        Next ivar
    End Sub
    ''' <summary>
    ''' Returns %SystemRoot%\win.ini when the variable is set and the file exists. Otherwise it
    ''' returns an empty string, which makes PrintCashReg skip launching the server.
    ''' </summary>
    Private Function GetWinIniPath() As String
        Dim WindowsPath As String = System.Environment.GetEnvironmentVariable("SystemRoot")
        If WindowsPath <> "" Then
            WindowsPath += "\win.ini"
            If System.IO.File.Exists(WindowsPath) Then
                Return WindowsPath
            End If
        End If

        Return String.Empty
    End Function
    ''' <summary>
    ''' Serialises one command as six pipe-separated fields: command number, case number, code,
    ''' name, quantity and price.
    ''' </summary>
    Private Function TextLine(ByVal CommandStructure As TCommandLine) As String
        Dim Result As String = String.Empty

        ' For example, Print with case 3, code 101, name Bread, quantity 2 and price 1.5 gives
        ' "2|3|101|Bread|2|1.5". The doubles use the current culture, so the decimal separator may
        ' be a comma, and a '|' inside a code or name is not escaped.
        Return CInt(CommandStructure.Command).ToString + "|" + CommandStructure.CaseNumber.ToString + "|" + CommandStructure.GoodCode + "|" + CommandStructure.GoodName + "|" + CommandStructure.Qtty.ToString + "|" + CommandStructure.Price.ToString
    End Function

#End Region

#Region " Class Local Types "
    ''' <summary>
    ''' Numeric codes written as the first field of each line; Print and Done take 2 and 3 from the
    ''' implicit numbering after Init = 1.
    ''' </summary>
    Private Enum FPCommands
        Init = 1
        Print
        Done
        POSPayment = 201
    End Enum
    ''' <summary>
    ''' Value type used as one local per builder; any field not reassigned keeps its value from the
    ''' previous line.
    ''' </summary>
    Private Structure TCommandLine
        Public Command As FPCommands
        Public CaseNumber As Integer
        Public GoodCode As String
        Public GoodName As String
        Public Qtty As Double
        Public Price As Double
    End Structure
#End Region

End Class

''' <summary>
''' Typed row for a CustomProductionTable; each property reads or writes one column through the
''' column objects of the cached table.
''' </summary>
Public Class CustomProductionRow
    Inherits DataRow

#Region " CustomProductionRow Private declarations "
    ''' <summary>
    ''' Set once in the constructor; the CType there fails if the row is created for a table of
    ''' another type.
    ''' </summary>
    Private tableCustomProduction As CustomProductionTable

#End Region

#Region " CustomProductionRow Properties "
    Public Sub New(ByVal rb As DataRowBuilder)
        MyBase.New(rb)
        Me.tableCustomProduction = CType(Me.Table, CustomProductionTable)
    End Sub

    Public ReadOnly Property RowNumber() As Integer
        Get
            Try
                ' Casting DBNull to Integer throws InvalidCastException, which is rethrown as a
                ' StrongTypingException naming the column. The other value properties follow the
                ' same pattern.
                Return CType(Me(Me.tableCustomProduction.RowNumberColumn), Integer)
            Catch e As InvalidCastException
                Throw New StrongTypingException("The value for column 'RowNumber' in table 'CustomProduction' is DBNull.", e)
            End Try
        End Get
    End Property
    Public Property ItemID() As Integer
        Get
            Try
                Return CType(Me(Me.tableCustomProduction.ItemIDColumn), Integer)
            Catch e As InvalidCastException
                Throw New StrongTypingException("The value for column 'ItemID' in table 'CustomProduction' is DBNull.", e)
            End Try
        End Get
        Set(ByVal value As Integer)
            Me(Me.tableCustomProduction.ItemIDColumn) = value
        End Set
    End Property
    Public ReadOnly Property OriginalItemName() As String
        Get
            ' TryCast turns DBNull into Nothing, so an empty column reads as an empty string
            ' instead of throwing.
            Dim auxName As String = TryCast(Me(Me.tableCustomProduction.OriginalItemNameColumn), String)
            If auxName Is Nothing Then
                Return String.Empty
            Else
                Return auxName
            End If
        End Get
    End Property
    Public Property ItemName() As String
        Get
            Dim auxName As String = TryCast(Me(Me.tableCustomProduction.ItemNameColumn), String)
            If auxName Is Nothing Then
                Return String.Empty
            Else
                Return auxName
            End If
        End Get
        Set(ByVal value As String)
            ' Setting the name also overwrites OriginalItemName, so after any set through this
            ' property both columns hold the same text.
            Me(Me.tableCustomProduction.ItemNameColumn) = value
            Me(Me.tableCustomProduction.OriginalItemNameColumn) = value
        End Set
    End Property
    Public Property Quantity() As Double
        Get
            Try
                Return CType(Me(Me.tableCustomProduction.QuantityColumn), Double)
            Catch e As InvalidCastException
                Throw New StrongTypingException("The value for column 'Quantity' in table 'CustomProduction' is DBNull.", e)
            End Try
        End Get
        Set(ByVal value As Double)
            Me(Me.tableCustomProduction.QuantityColumn) = value
        End Set
    End Property
    Public Property Price() As Double
        Get
            Try
                Return CType(Me(Me.tableCustomProduction.PriceColumn), Double)
            Catch e As InvalidCastException
                Throw New StrongTypingException("The value for column 'Price' in table 'CustomProduction' is DBNull.", e)
            End Try
        End Get
        Set(ByVal value As Double)
            Me(Me.tableCustomProduction.PriceColumn) = value
        End Set
    End Property
    Public Property PriceOut() As Double
        Get
            Try
                Return CType(Me(Me.tableCustomProduction.PriceOutColumn), Double)
            Catch e As InvalidCastException
                Throw New StrongTypingException("The value for column 'PriceOut' in table 'CustomProduction' is DBNull.", e)
            End Try
        End Get
        Set(ByVal value As Double)
            Me(Me.tableCustomProduction.PriceOutColumn) = value
        End Set
    End Property
    Public Property VATValue() As Double
        Get
            Try
                Return CType(Me(Me.tableCustomProduction.VATValueColumn), Double)
            Catch e As InvalidCastException
                Throw New StrongTypingException("The value for column 'VATValue' in table 'CustomProduction' is DBNull.", e)
            End Try
        End Get
        Set(ByVal value As Double)
            Me(Me.tableCustomProduction.VATValueColumn) = value
        End Set
    End Property
    Public Property LotID() As Integer
        Get
            Try
                Return CType(Me(Me.tableCustomProduction.LotIDColumn), Integer)
            Catch e As InvalidCastException
                Throw New StrongTypingException("The value for column 'LotID' in table 'CustomProduction' is DBNull.", e)
            End Try
        End Get
        Set(ByVal value As Integer)
            Me(Me.tableCustomProduction.LotIDColumn) = value
        End Set
    End Property
    Public Property LotName() As String
        Get
            Try
                Return CType(Me(Me.tableCustomProduction.LotNameColumn), String)
            Catch e As InvalidCastException
                Throw New StrongTypingException("The value for column 'LotName' in table 'CustomProduction' is DBNull.", e)
            End Try
        End Get
        Set(ByVal value As String)
            Me(Me.tableCustomProduction.LotNameColumn) = value
        End Set
    End Property
    ''' <summary>
    ''' Read-only here; no member of this class writes the Amount column.
    ''' </summary>
    Public ReadOnly Property Amount() As Double
        Get
            Try
                Return CType(Me(Me.tableCustomProduction.AmountColumn), Double)
            Catch e As InvalidCastException
                Throw New StrongTypingException("The value for column 'Amount' in table 'CustomProduction' is DBNull.", e)
            End Try
        End Get
    End Property
    Public Property Note() As String
        Get
            Try
                Return CType(Me(Me.tableCustomProduction.NoteColumn), String)
            Catch e As InvalidCastException
                Throw New StrongTypingException("The value for column 'Note' in table 'CustomProduction' is DBNull.", e)
            End Try
        End Get
        Set(ByVal value As String)
            Me(Me.tableCustomProduction.NoteColumn) = value
        End Set
    End Property
    Public Property ItemType() As GoodType
        Get
            Try
                ' Reads through the table's ItemType member and casts the stored value to
                ' GoodType; DBNull throws as it does for the other columns.
                Return CType(Me(Me.tableCustomProduction.ItemType), GoodType)
            Catch e As InvalidCastException
                Throw New StrongTypingException("The value for column 'ItemType' in table 'CustomProduction' is DBNull.", e)
            End Try

        End Get
        Set(ByVal value As GoodType)
            Me(Me.tableCustomProduction.ItemType) = value
        End Set
    End Property
#End Region

End Class

''' <summary>
''' Typed row for a ProductionLotsTable, with the same DBNull-to-StrongTypingException pattern as
''' CustomProductionRow, but every property here has a setter.
''' </summary>
Public Class ProductionLotsRow
    Inherits DataRow

#Region " ProductionLotsRow Private declarations "
    Private tableProductionLots As ProductionLotsTable

#End Region

#Region " ProductionLotsRow Properties "
    Public Sub New(ByVal rb As DataRowBuilder)
        MyBase.New(rb)
        ' Caches the owning table for column lookups; the cast throws if the row belongs to a
        ' table of another type.
        Me.tableProductionLots = CType(Me.Table, ProductionLotsTable)
    End Sub
    Public Property RowNumber() As Integer
        Get
            Try
                Return CType(Me(Me.tableProductionLots.RowNumberColumn), Integer)
            Catch e As InvalidCastException
                Throw New StrongTypingException("The value for column 'RowNumber' in table 'CustomProduction' is DBNull.", e)
            End Try
        End Get
        Set(ByVal value As Integer)
            Me(Me.tableProductionLots.RowNumberColumn) = value
        End Set
    End Property
    Public Property ItemID() As Integer
        Get
            Try
                Return CType(Me(Me.tableProductionLots.ItemIDColumn), Integer)
            Catch e As InvalidCastException
                Throw New StrongTypingException("The value for column 'ItemID' in table 'CustomProduction' is DBNull.", e)
            End Try
        End Get
        Set(ByVal value As Integer)
            Me(Me.tableProductionLots.ItemIDColumn) = value
        End Set
    End Property
    Public Property SerialNo() As String
        Get
            Try
                Return CType(Me(Me.tableProductionLots.SerialNoColumn), String)
            Catch e As InvalidCastException
                Throw New StrongTypingException("The value for column 'SerialNo' in table 'CustomProduction' is DBNull.", e)
            End Try
        End Get
        Set(ByVal value As String)
            Me(Me.tableProductionLots.SerialNoColumn) = value
        End Set
    End Property
    Public Property EndDate() As Date
        Get
            Try
                ' DBNull in a date column throws, so a row without an end date cannot be read
                ' through this property without an exception.
                Return CType(Me(Me.tableProductionLots.EndDateColumn), Date)
            Catch e As InvalidCastException
                Throw New StrongTypingException("The value for column 'EndDate' in table 'CustomProduction' is DBNull.", e)
            End Try
        End Get
        Set(ByVal value As Date)
            Me(Me.tableProductionLots.EndDateColumn) = value
        End Set
    End Property
    Public Property ProductionDate() As Date
        Get
            Try
                Return CType(Me(Me.tableProductionLots.ProductionDateColumn), Date)
            Catch e As InvalidCastException
                Throw New StrongTypingException("The value for column 'ProductionDate' in table 'CustomProduction' is DBNull.", e)
            End Try
        End Get
        Set(ByVal value As Date)
            Me(Me.tableProductionLots.ProductionDateColumn) = value
        End Set
    End Property
    Public Property Location() As String
        Get
            Try
                Return CType(Me(Me.tableProductionLots.LocationColumn), String)
            Catch e As InvalidCastException
                Throw New StrongTypingException("The value for column 'Location' in table 'CustomProduction' is DBNull.", e)
            End Try
        End Get
        Set(ByVal value As String)
            Me(Me.tableProductionLots.LocationColumn) = value
        End Set
    End Property
#End Region

End Class

End Namespace
