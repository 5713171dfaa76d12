' Separates fast bursts of keystrokes, such as a barcode reader types, from ordinary typing by
' timing the gaps between keys. Keys that arrive within 100 ms of each other build up in a
' character buffer held in Static locals. An Enter that arrives just as fast reports a finished
' barcode. MapBarcodeChar turns each key code into the character it types, using the Shift state
' seen just before the key. The Static state is shared by every caller, so keys from two sources
' would mix into one buffer.
Imports Telbebex.Common.CommonModule
Namespace Operations
Module OperationsModule


    Function IsBarcodeDetected(ByVal keyCode As Keys, ByRef barcode As String) As Boolean
        Static detectBarcode() As Char = Nothing
        Static lastKeyTime As Integer
        Dim timeNow As Integer
        Static shiftFlag As Boolean = False
        Dim isReady As Boolean = False
        ' On the first call lastKeyTime is 0, so the gap is large and the first key starts a new
        ' buffer.
        timeNow = Environment.TickCount - lastKeyTime
        Select Case keyCode
            Case Keys.Enter
                ' Enter within 100 ms of the previous key reports ready. The buffer is handed out
                ' and reset in either case; an empty buffer gives an empty string.
                If timeNow < 100 Then
                    lastKeyTime = 0
                    isReady = True
                End If
                barcode = New String(detectBarcode)
                detectBarcode = Nothing
            ' Shift only sets a flag for the next character. Ctrl and ']' add nothing here, so the
            ' ']' mapping in MapBarcodeChar is never reached from this function.
            Case Keys.ShiftKey
                shiftFlag = True
                Console.WriteLine("ShiftFlag:= " & shiftFlag)
            Case Keys.ControlKey, Keys.OemCloseBrackets
            Case Else
                ' A gap over 100 ms, or an empty buffer, starts a new one-character buffer;
                ' otherwise the buffer grows by one. For example, '1' and '2' typed 30 ms apart
                ' give "12", and a third key 150 ms later restarts the buffer with that key.
                If timeNow > 100 Or detectBarcode Is Nothing Then
                    ReDim detectBarcode(0)
                Else
                    ReDim Preserve detectBarcode(detectBarcode.Length)
                End If
                detectBarcode(detectBarcode.Length - 1) = MapBarcodeChar(keyCode, shiftFlag)
                Console.WriteLine(detectBarcode(detectBarcode.Length - 1).ToString & ": " & keyCode.ToString)
                shiftFlag = False
        End Select
        ' Every key, including Shift and Ctrl, resets the timer, so those keys count toward the
        ' 100 ms gaps.
        lastKeyTime = Environment.TickCount
        Return isReady
    End Function

    ''' <summary>
    ''' Keys.A to Keys.Z equal character codes 65 to 90 and Keys.D0 to Keys.D9 equal 48 to 57.
    ''' Letters therefore come out uppercase with or without Shift, and unshifted digits come out as
    ''' themselves through Case Else.
    ''' </summary>
    Private Function MapBarcodeChar(ByVal keyCode As Integer, ByVal shiftFlag As Boolean) As Char
        Dim mappedKeyCode As Integer
        If shiftFlag Then
            Select Case keyCode
                Case Keys.D0 : mappedKeyCode = 41 '")"
                Case Keys.D1 : mappedKeyCode = 33 '"!"
                Case Keys.D2 : mappedKeyCode = 64  '"@"
                Case Keys.D3 : mappedKeyCode = 35 ' "#"
                Case Keys.D4 : mappedKeyCode = 36  '"$"
                Case Keys.D5 : mappedKeyCode = 37  ' "%"
                Case Keys.D6 : mappedKeyCode = 94 ' "^"
                Case Keys.D7 : mappedKeyCode = 38  ' "&"
                Case Keys.D8 : mappedKeyCode = 42 ' "*"
                Case Keys.D9 : mappedKeyCode = 40 ' "("
                Case Keys.Oemtilde : mappedKeyCode = 126 ' "~"
                Case Keys.OemMinus : mappedKeyCode = 95 ' "_"
                Case Keys.Oemplus : mappedKeyCode = 43 ' "+"
                Case Keys.OemOpenBrackets : mappedKeyCode = 123 ' "{"
                Case Keys.OemCloseBrackets : mappedKeyCode = 125 ' "}"
                Case Keys.OemSemicolon : mappedKeyCode = 58 ' ":"
                Case Keys.OemQuotes : mappedKeyCode = 34 ' """
                Case Keys.OemPipe : mappedKeyCode = 124 ' "|"
                Case Keys.Oemcomma : mappedKeyCode = 60 ' "<"
                Case Keys.OemPeriod : mappedKeyCode = 62 ' ">"
                Case Keys.OemQuestion : mappedKeyCode = 63 ' "?"
                Case Else : mappedKeyCode = keyCode
            End Select
            ' shiftFlag is passed ByVal, so clearing it here does not reach the caller;
            ' IsBarcodeDetected clears its own flag after each character.
            shiftFlag = False
        Else
            Select Case keyCode
                Case Keys.A To Keys.Z : mappedKeyCode = keyCode
                Case Keys.Oemtilde : mappedKeyCode = 96 ' "`"
                Case Keys.OemMinus : mappedKeyCode = 45 ' "-"
                Case Keys.Oemplus : mappedKeyCode = 61 ' "="
                Case Keys.OemOpenBrackets : mappedKeyCode = 91 ' "["
                Case Keys.OemCloseBrackets : mappedKeyCode = 93 ' "]"
                Case Keys.OemSemicolon : mappedKeyCode = 59 ' ";"
                Case Keys.OemQuotes : mappedKeyCode = 39 ' "'"
                Case Keys.OemPipe : mappedKeyCode = 92 ' "\"
                Case Keys.Oemcomma : mappedKeyCode = 44 ' ","
                Case Keys.OemPeriod : mappedKeyCode = 46 ' "."
                Case Keys.OemQuestion : mappedKeyCode = 47 ' "/"
                Case Else : mappedKeyCode = keyCode
            End Select
        End If
        Return ChrW(mappedKeyCode)
    End Function
    ''' <summary>
    ''' This field is declared at module level, so every user of OperationsModule shares one
    ''' counter.
    ''' </summary>
    Public m_VirtualUSNCounter As Integer

End Module
End Namespace
