' Builds, looks up and stores the unique sale number attached to fiscal receipts: the fiscal
' device serial, an operator code and a receipt sequence, joined by hyphens into a 21-character
' string. The constructor reads the device serial once. The two property getters then call
' PrepareUniqueSerialNumber, which picks a strategy from the operation type of the first source
' document. A strategy either reuses a number already recorded in ecrreceipts for this or the
' source operation, rebuilds one from the source sale's row, or generates the next sequence for
' the device. With auto-save on, a number not yet recorded is inserted as a final-receipt row, so
' later calls for the same operation find it instead of creating another.
Imports Telbebex.Common.CommonModule
Imports Telbebex.Common.CommonReports
Imports Telbebex.Data
Imports Telbebex.WarehousePro


Namespace Operations

    ''' <summary>
    ''' Functionality to support the Regulation №18
    ''' </summary>
    ''' <remarks></remarks>
    Public Class Regulation18

        Private m_dbApplication As Telbebex.Data.Database
        Private m_Config As Telbebex.Setup.Configuration
        Private m_FPPrint As PrintToFiscalPrinterBase
        Private m_ECRData As ECRReceipt

        ''' <summary>
        ''' Stays empty outside Bulgaria. Once a final sale, service report or payment yields a
        ''' number, it is replaced by that number's first segment, and that value is kept for later
        ''' calls on this instance.
        ''' </summary>
        Private m_FPSerialNumber As String = String.Empty
        ''' <summary>
        ''' Cached current number; each getter and each lookup overwrites it, so it reflects the
        ''' most recent call.
        ''' </summary>
        Private m_UniqueSaleNumber As String = String.Empty
        ''' <summary>
        ''' Filled on first generation and reused, so the users table is queried for the code at
        ''' most once per instance unless the rebuild branch sets it first.
        ''' </summary>
        Private m_OperatorCode As String = String.Empty
        Private m_OperatorID As Int64 = 0
        ''' <summary>
        ''' Added to every generated sequence; with 2 and a stored maximum of 41, the sequence
        ''' becomes 0000044.
        ''' </summary>
        Private m_AutoIncrement As Integer
        Private m_AutoSave As Boolean
        ''' <summary>
        ''' True when the number came from an existing ecrreceipts row, which suppresses saving a
        ''' duplicate.
        ''' </summary>
        Dim m_USNExists As Boolean

        ''' <summary>
        ''' OperatorID, when positive, overrides the active user for the operator code lookup.
        ''' AutoSave controls whether a prepared number is inserted.
        ''' </summary>
        Public Sub New(db As Database, currentConfig As Setup.Configuration, FPPrint As PrintToFiscalPrinterBase, ECRReceipt As ECRReceipt, Optional OperatorID As Int64 = 0, Optional AutoIncrement As Integer = 0, Optional AutoSave As Boolean = True)
            m_dbApplication = db
            m_Config = currentConfig
            m_FPPrint = FPPrint
            m_ECRData = ECRReceipt
            m_OperatorID = OperatorID
            m_AutoSave = AutoSave
            m_AutoIncrement = AutoIncrement

            Initialize()
        End Sub

        Public Property GetNextUniqueSaleNumber() As String
            Get
                ' Outside Bulgaria nothing is prepared and the stored value is returned as is. A
                ' cached 21-character number is reused except for a final sale, which is always
                ' re-prepared.
                If m_Config.Country = TCountry.Bulgaria AndAlso
                    (m_UniqueSaleNumber.Length <> 21 Or m_ECRData.SourceDocs(0).OperType = TOperType.ecrFinalSale) Then
                    PrepareUniqueSerialNumber()
                End If
                Return m_UniqueSaleNumber
            End Get
            Set(value As String)
                m_UniqueSaleNumber = value
            End Set
        End Property

        Public Property GetExistingUniqueSaleNumber() As String
            Get
                ' A final sale yields an empty string here rather than a lookup; all other types
                ' go through preparation.
                If m_ECRData.SourceDocs(0).OperType = TOperType.ecrFinalSale Then
                    m_UniqueSaleNumber = ""
                Else
                    PrepareUniqueSerialNumber()
                End If

                Return m_UniqueSaleNumber
            End Get
            Set(value As String)
                m_UniqueSaleNumber = value
            End Set
        End Property

        Public Shared ReadOnly Property IsValidUniqueSerialNumber(USN As String) As Boolean
            Get
                ' Only the part before the first hyphen is compared, so a string with no hyphen is
                ' tested as a whole against the default register number.
                Return USN.Split(USNDelimiter)(0).Equals(DefaultFiscalRegisterNumber) = False
            End Get
        End Property

#Region " CONSTRUCT UNIQUE SALE NUMBER (USN) "

        Protected Const DefaultFiscalRegisterNumber As String = "OO000000"
        Protected Const DefaultOperatorCode As String = "0001"
        Protected Const DefaultSaleNumber As String = "0000001"
        ''' <summary>
        ''' Delimiter, serial, operator code, sequence: 8 + 1 + 4 + 1 + 7 = 21 characters, which is
        ''' the length the getters and the rebuild branch test for.
        ''' </summary>
        Protected Const USNPattern As String = "{1}{0}{2}{0}{3}"
        Protected Const USNDelimiter As String = "-"

#End Region

        Private Sub Initialize()
            m_UniqueSaleNumber = ""
            m_USNExists = False
            Try
                ' If the printer is missing or reading its serial throws, the default register
                ' number is used, and every number built from it is then skipped by the save step.
                If m_FPSerialNumber = String.Empty And m_Config.Country = TCountry.Bulgaria Then
                    If Not m_FPPrint Is Nothing Then
                        m_FPSerialNumber = m_FPPrint.GetFPSerial()
                    Else
                        m_FPSerialNumber = DefaultFiscalRegisterNumber
                    End If
                End If
            Catch ex As Exception
                m_FPSerialNumber = DefaultFiscalRegisterNumber
            End Try
        End Sub

        Private Sub PrepareUniqueSerialNumber()

            Dim tmp As Object = "1"
            Dim saleRow As DataRow
            Dim ReceiptId As Int64
            Dim acct As Int32 = m_ECRData.SourceDocs(0).SourceAcct
            Dim op As Int32 = m_ECRData.SourceDocs(0).SourceOpertype
            Dim UserID As Integer
            ' Only the first source document is examined; any operation type outside the two Case
            ' groups leaves the current number untouched and saves nothing.
            Select Case m_ECRData.SourceDocs(0).OperType
                Case TOperType.ecrReversal, TOperType.ecrCanceledSale, TOperType.ecrCanceledOtstup,
                    TOperType.ecrReceiptOverview, TOperType.ecrNoFiscalReceipt, TOperType.ecrReadOnlyJournal _
                    , TOperType.ecrNoFiscalReceiptOverview, TOperType.ecrCertByExceptions
                    ' Applies when the document points to a different, positive source operation
                    ' and account, so the number can be derived from that source sale.
                    If acct > 0 And op > 0 And op <> m_ECRData.SourceDocs(0).OperType Then
                        m_USNExists = GetExistingUSNForOperation()
                        Dim dt As New DataTable

                        ' Any existing row for the current operation has already set m_USNExists,
                        ' so a number rebuilt below replaces the found one in memory but is not
                        ' inserted again.
                        dt = m_dbApplication.ExecuteDataset("SELECT ECRID, ReceiptID, u.Code AS OperatorCode, u.ID AS UserID, ecr.Description, ecr.ReceiptDate " &
                                                        "FROM ecrreceipts ecr " &
                                                        "LEFT JOIN users u ON u.ID = ecr.UserID " &
                                                        "WHERE OperType = ? AND Acct = ? AND ReceiptType = ? ", op, acct, CInt(TFiscalReceiptType.rtFinal)).Tables(0).Copy

                        If dt.Rows.Count > 0 Then
                            saleRow = dt.Rows(0)

                            Dim OldUSN As String = saleRow("Description").ToString()
                            Dim FPSerial As String

                            ' A stored 21-character description is split into its three parts;
                            ' otherwise the parts come from the device serial, the joined user's
                            ' code (the default when it is not a string, e.g. no matching user)
                            ' and the row's ReceiptID.
                            If OldUSN.Length = 21 Then
                                FPSerial = OldUSN.Split(USNDelimiter)(0)
                                tmp = OldUSN.Split(USNDelimiter)(1)
                                ReceiptId = OldUSN.Split(USNDelimiter)(2)
                            Else
                                FPSerial = m_FPSerialNumber
                                tmp = saleRow("OperatorCode")

                                tmp = If(TypeOf tmp Is String, tmp.ToString(), DefaultOperatorCode)
                                ReceiptId = saleRow("ReceiptID")
                            End If


                            ' Normalizes to four characters: "12" becomes "0012", and "123456"
                            ' keeps its last four, "3456".
                            If CStr(tmp).Length > 4 Then
                                tmp = Right(CStr(tmp), 4)
                            ElseIf CStr(tmp).Length < 4 Then
                                tmp = StrDup(4 - CStr(tmp).Length, "0") & CStr(tmp)
                            End If

                            m_OperatorCode = CStr(tmp)
                            ' With ReceiptID 42 this yields serial-code-0000042. A sequence above
                            ' 9999999 gets more digits, so the result then exceeds 21 characters.
                            m_UniqueSaleNumber = String.Format(USNPattern, USNDelimiter, FPSerial, m_OperatorCode, Format(ReceiptId, "0000000"))

                            UserID = m_Config.ActiveUserID

                        Else
                            ' No source sale row: reuse a recorded number or generate the next
                            ' one, then read the sequence back from the third segment.
                            m_USNExists = GetExistingUSNForOperation()
                            If Not m_USNExists Then m_UniqueSaleNumber = GetNewUniqueSaleNumber(m_FPSerialNumber)
                            ReceiptId = m_UniqueSaleNumber.Split(USNDelimiter)(2)
                            UserID = m_Config.ActiveUserID
                        End If

                    Else
                        m_USNExists = GetExistingUSNForOperation()
                        If Not m_USNExists Then m_UniqueSaleNumber = GetNewUniqueSaleNumber(m_FPSerialNumber)
                        ReceiptId = m_UniqueSaleNumber.Split(USNDelimiter)(2)
                        UserID = m_Config.ActiveUserID
                    End If

                ' These types never generate a new sequence. They only take an existing, supplied
                ' or source-operation number; if none is found, the number stays empty and nothing
                ' is saved.
                Case TOperType.ecrServicReport, TOperType.ecrFinalSale, TOperType.ecrPayment
                    m_USNExists = GetExistingUSNForOperation()

                    If Not m_USNExists Then
                        If Not m_ECRData.SourceDocs(0).UniqueSerialNumber Is Nothing Then
                            m_UniqueSaleNumber = m_ECRData.SourceDocs(0).UniqueSerialNumber
                        End If
                        ' Checked after UniqueSerialNumber, so refund parameters win when both are
                        ' present.
                        If Not m_ECRData.SourceDocs(0).RefundParameters Is Nothing Then
                            m_UniqueSaleNumber = m_ECRData.SourceDocs(0).RefundParameters.UniqueSaleNumber
                        End If

                        'check the uniqueserialnumber in the source operation
                        'so that can be used when print ANNULMENT OF SALE(28)
                        If m_UniqueSaleNumber = String.Empty And m_ECRData.SourceDocs(0).SourceOpertype <> TOperType.None _
                        AndAlso m_ECRData.SourceDocs(0).SourceAcct <> 0 Then
                            ' The lookup's return value is ignored and m_USNExists stays False, so
                            ' a number found on the source operation is saved again under the
                            ' current operation.
                            GetExistingUSNForOperation(True)
                        End If

                        If m_UniqueSaleNumber <> String.Empty Then   'if we find a unique number - separate the receipt ID from the uniqueserialnumber
                            ReceiptId = m_UniqueSaleNumber.Split(USNDelimiter)(2)
                            UserID = m_Config.ActiveUserID
                            'get the fiscal device serial that is fixed in the unique number and assign it to m_FPSerialNumber
                            m_FPSerialNumber = m_UniqueSaleNumber.Split(USNDelimiter)(0)
                        End If
                    End If

                Case Else
                    Exit Sub
            End Select

            Console.WriteLine("Генериран УНП: " & m_UniqueSaleNumber)

            ' Saving requires auto-save, a number not already recorded, and a non-empty number;
            ' failures inside the save are logged, not raised.
            If m_AutoSave AndAlso Not m_USNExists AndAlso m_UniqueSaleNumber <> String.Empty Then
                SaveUniqueSaleNumberIntoECRReceipts(m_ECRData, m_FPSerialNumber, ReceiptId, UserID)
            End If
        End Sub

        ''' <summary>
        ''' With CheckSourceOperation the source operation type and account are searched; otherwise
        ''' the current ones are used.
        ''' </summary>
        Private Function GetExistingUSNForOperation(Optional CheckSourceOperation As Boolean = False) As Boolean

            Dim sqlUSN As String = "SELECT Description FROM ecrreceipts ecr " &
                                   "WHERE ReceiptType = ? AND Opertype = ? AND Acct = ?"

            ' A zero account is searched as -1, so a document without an account is not matched
            ' against rows stored with account 0.
            m_UniqueSaleNumber = m_dbApplication.ExecuteScalar(sqlUSN, CInt(TFiscalReceiptType.rtFinal), CInt(IIf(CheckSourceOperation, m_ECRData.SourceDocs(0).SourceOpertype, m_ECRData.SourceDocs(0).OperType)), IIf(CheckSourceOperation, m_ECRData.SourceDocs(0).SourceAcct, IIf(m_ECRData.SourceDocs(0).Acct = 0, -1, m_ECRData.SourceDocs(0).Acct)))

            ' A missing value and a number built on the default register number both count as no
            ' number.
            If (m_UniqueSaleNumber Is Nothing) OrElse m_UniqueSaleNumber.StartsWith(DefaultFiscalRegisterNumber) Then
                m_UniqueSaleNumber = String.Empty
            End If

            Return (m_UniqueSaleNumber.Length > 0)
        End Function

        ''' <summary>
        ''' Used only when no recorded number exists; the operator code is normalized in place and
        ''' kept for later calls.
        ''' </summary>
        Private Function GetNewUniqueSaleNumber(ByVal fiscalRegisterNumber As String) As String
            Try
                Dim receiptId As Object
                If m_OperatorCode = "" Then
                    Dim tmp As Object = "1"
                    ' The explicit operator ID wins when positive; a non-string or blank code
                    ' falls back to the default operator code.
                    tmp = m_dbApplication.ExecuteScalar("SELECT Code FROM users WHERE ID = ?", IIf(m_OperatorID > 0, m_OperatorID, m_Config.ActiveUserID))
                    tmp = If(TypeOf tmp Is String, tmp.ToString(), String.Empty)
                    If IsNullOrWhiteSpace(CStr(tmp)) Then
                        tmp = DefaultOperatorCode
                    End If
                    m_OperatorCode = CStr(tmp)
                End If

                If IsNullOrWhiteSpace(fiscalRegisterNumber) Then
                    fiscalRegisterNumber = DefaultFiscalRegisterNumber
                End If

                ' Pads or trims to eight characters so it matches the ECRID stored by the save
                ' step; "12345" becomes "00012345".
                If fiscalRegisterNumber.Length > 8 Then
                    fiscalRegisterNumber = Right(fiscalRegisterNumber, 8)
                ElseIf fiscalRegisterNumber.Length < 8 Then
                    fiscalRegisterNumber = StrDup(8 - fiscalRegisterNumber.Length, "0") & fiscalRegisterNumber
                End If

                If m_OperatorCode.Length > 4 Then
                    m_OperatorCode = Right(m_OperatorCode, 4)
                ElseIf m_OperatorCode.Length < 4 Then
                    m_OperatorCode = StrDup(4 - m_OperatorCode.Length, "0") & m_OperatorCode
                End If

                ' Takes the highest final-receipt sequence recorded for this device, excluding the
                ' listed operation types, so those types do not advance the sequence.
                receiptId = m_dbApplication.ExecuteScalar("SELECT MAX(ReceiptID) AS ReceiptID FROM ecrreceipts ecr " &
                         "WHERE ReceiptType = ? AND ECRID = ? AND Opertype NOT IN (27, 1027, 2027, 3027, 34, 1034, 2034, 3034)",
                                        CInt(TFiscalReceiptType.rtFinal), fiscalRegisterNumber)

                ' No rows give the first sequence plus the offset; a maximum of 41 with no offset
                ' gives 0000042. A maximum of zero or less falls through to the first sequence
                ' below.
                If IsDBNull(receiptId) Then
                    Return String.Format(USNPattern, USNDelimiter, fiscalRegisterNumber, m_OperatorCode, Format(CLng(DefaultSaleNumber) + m_AutoIncrement, "0000000"))
                Else
                    If CLng(receiptId) > 0 Then
                        Return String.Format(USNPattern, USNDelimiter, fiscalRegisterNumber, m_OperatorCode, Format(CLng(receiptId) + 1 + m_AutoIncrement, "0000000"))
                    End If
                End If
            Catch
                ' Any failure in the lookup or conversion also falls back to the first sequence.
                Return String.Format(USNPattern, USNDelimiter, fiscalRegisterNumber, m_OperatorCode, Format(CLng(DefaultSaleNumber) + m_AutoIncrement, "0000000"))
            End Try

            Return String.Format(USNPattern, USNDelimiter, fiscalRegisterNumber, m_OperatorCode, Format(CLng(DefaultSaleNumber) + m_AutoIncrement, "0000000"))
        End Function

        ''' <summary>
        ''' Builds a number entirely from the defaults; IsValidUniqueSerialNumber reports it invalid
        ''' and the save step skips it.
        ''' </summary>
        Private Function GetDefaultUniqueSaleNumber() As String
            Return String.Format(USNPattern, USNDelimiter, DefaultFiscalRegisterNumber, DefaultOperatorCode, DefaultSaleNumber)
        End Function

        Private Function SaveUniqueSaleNumberIntoECRReceipts(ecrData As ECRReceipt, ECRID As String, ReceiptID As Int64, UserID As Integer) As Boolean
            ' Numbers on the default register number are reported as saved without writing
            ' anything.
            If m_UniqueSaleNumber.StartsWith(DefaultFiscalRegisterNumber) Then
                Return True
            End If
            Try
                Dim sql As String = "INSERT INTO ecrreceipts (OperType, Acct, ReceiptID, ReceiptDate, ReceiptType, ECRID, [Description], [Total], UserID, UserRealTime) " &
                    "VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, GETDATE())"
                ' Description carries the number itself, which is the column
                ' GetExistingUSNForOperation later reads; Total is zero, and ReceiptDate is local
                ' time at minute precision.
                Dim params As Object() = New Object() {CInt(ecrData.SourceDocs(0).OperType), ecrData.SourceDocs(0).Acct, ReceiptID, Now.ToString("yyyy-MM-dd HH:mm"), CInt(TFiscalReceiptType.rtFinal), ECRID, m_UniqueSaleNumber, 0, UserID}

                m_dbApplication.ExecuteNonQuery(sql, params)
                Return True
            Catch ex As Exception
                ' The error is logged and False is returned instead of raising.
                WriteError(ex, "Regulation18.SaveUniqueSaleNumberIntoECRReceipts")
            End Try
            Return False
        End Function

    End Class

End Namespace
