' Supports an operations form by splitting a grid row into one-unit rows, printing fiscal
' receipts, applying item notes, placing the lots grid and showing the unique sale number.
' DuplicateOperationRow reads the current bound row and uses GetSerialNumberParts to number the
' copies, then writes them back through m_operation. PrintCashReceipt picks the printer object
' from configuration, decides whether and how to print, and records the outcome in
' m_operation.BONCreated. m_ECRData is built at most once per print path and reused between its
' Bulgarian and device branches. GetUSNLabelText refreshes m_UniqueSaleNumber only under
' regulation 18 with a SUPTO operation, otherwise reusing the stored value.
#Region "Imports"

Imports System
Imports System.ComponentModel
Imports System.Collections.Generic
Imports System.Data
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Globalization
Imports Telbebex.Common
Imports Telbebex.Controls
Imports Telbebex.Nomenclatures
Imports Telbebex.Resources
Imports Telbebex.WarehousePro

#End Region

Namespace Operations

Partial Public Class OperationsForm
    Inherits MIForm

    'Operation object

    'barcode reader stuff

    Protected Overridable Sub DuplicateOperationRow()
        ' True only for the first loop pass, so the original grid row is overwritten as the first
        ' one-unit row and only later passes insert new rows.
        Dim InsertRow As Boolean = True
        Dim OperationRow As OperationData
        Dim _RowView As DataRowView
        Dim _CurrentRowIndex As Int32
        Dim ExpirationDate, ProductionDate As Date
        Dim nRowCount As Integer
        Dim sLocation As String = String.Empty
        Dim sSerialNo As String = String.Empty

        ' Commits any pending cell edit so the Quantity read next is the value the user just
        ' typed.
        dgView.EndEdit()
        ' The quantity is floored to decide how many one-unit rows to produce: 3.7 gives 3 rows,
        ' and anything below 1 gives 0 passes, leaving the grid unchanged.
        nRowCount = CInt(Math.Floor(CType(dgView.CurrentRow.Cells("Quantity").Value, Double)))

        OperationRow = New OperationData
        _RowView = CType(dgView.CurrentRow.DataBoundItem, DataRowView)
        Dim vLotNumberParts, vSerialNumberParts As SerialNumberParts
        vLotNumberParts.StringPart = String.Empty
        vSerialNumberParts.StringPart = String.Empty
        ' Offsets added to the numeric part of the lot and serial; each grows by one per generated
        ' row, so the first row keeps the original number.
        Dim lotNumberSuffix, serialNumberSuffix As Integer
        lotNumberSuffix = 0
        serialNumberSuffix = 0
        ' Starts at the current row; it grows by one per pass, so the copies are inserted at
        ' consecutive indexes after the original.
        _CurrentRowIndex = dgView.CurrentRow.Index
        ' Lot data comes from the first child row of the "GoodLots" relation, so this branch
        ' requires that row to exist. Its values are captured once, before any row is modified.
        If isLotActive Then
            vLotNumberParts = GetSerialNumberParts(CStr(_RowView.Item("LotName")))
            ' The serial is truncated before splitting, so the zero-padding width used when
            ' numbering serials is based on the truncated length.
            sSerialNo = Telbebex.Common.CommonModule.Truncate(CStr(_RowView.Row.GetChildRows("GoodLots")(0)("SerialNo")), 255)
            vSerialNumberParts = GetSerialNumberParts(sSerialNo)
            ' When the database value is DBNull, the date keeps the Date default value, and that
            ' default is what each generated row receives.
            If _RowView.Row.GetChildRows("GoodLots")(0)("EndDate") IsNot DBNull.Value Then ExpirationDate = CDate(_RowView.Row.GetChildRows("GoodLots")(0)("EndDate"))
            If _RowView.Row.GetChildRows("GoodLots")(0)("ProductionDate") IsNot DBNull.Value Then ProductionDate = CDate(_RowView.Row.GetChildRows("GoodLots")(0)("ProductionDate"))
            sLocation = Telbebex.Common.CommonModule.Truncate(CStr(_RowView.Row.GetChildRows("GoodLots")(0)("Location")), 255)
        End If

        Telbebex.Common.CommonModule.Busy(True)
        For nCounter As Int32 = 1 To nRowCount
            OperationRow.GoodID = CInt(IIf(IsDBNull(_RowView.Item("GoodID")), 0, _RowView.Item("GoodID")))
            OperationRow.Code = Telbebex.Common.CommonModule.Truncate(CStr((IIf(IsDBNull(_RowView.Item("Code")), String.Empty, _RowView.Item("Code")))), 255)
            OperationRow.Barcode1 = Telbebex.Common.CommonModule.Truncate(CStr((IIf(IsDBNull(_RowView.Item("Barcode1")), String.Empty, _RowView.Item("Barcode1")))), 255)
            OperationRow.Catalog1 = Telbebex.Common.CommonModule.Truncate(CStr((IIf(IsDBNull(_RowView.Item("Catalog1")), String.Empty, _RowView.Item("Catalog1")))), 255)
            OperationRow.Name = Telbebex.Common.CommonModule.Truncate(CStr((IIf(IsDBNull(_RowView.Item("Name")), String.Empty, _RowView.Item("Name")))), 255)
            OperationRow.Measure = Telbebex.Common.CommonModule.Truncate(CStr(IIf(IsDBNull(_RowView.Item("Measure")), String.Empty, _RowView.Item("Measure"))), 255)

            ' Each generated row carries quantity 1, so one row of N becomes N rows of 1, and a
            ' fractional remainder is not carried over.
            OperationRow.Quantity = 1.0
            OperationRow.StoreQuantity = CDbl(IIf(IsDBNull(_RowView.Item("StoreQuantity")), 0, _RowView.Item("StoreQuantity")))
            OperationRow.PriceIn = CDbl(IIf(IsDBNull(_RowView.Item("PriceIn")), 0, _RowView.Item("PriceIn")))
            OperationRow.PriceOut = CDbl(IIf(IsDBNull(_RowView.Item("PriceOut")), 0, _RowView.Item("PriceOut")))
            OperationRow.VATValue = CDbl(IIf(IsDBNull(_RowView.Item("VATValue")), 0, _RowView.Item("VATValue")))
            OperationRow.Discount = CDbl(IIf(IsDBNull(_RowView.Item("Discount")), 0, _RowView.Item("Discount")))
            OperationRow.Currency = CStr(IIf(IsDBNull(_RowView.Item("Currency")), String.Empty, _RowView.Item("Currency")))
            ' DBNull defaults are 1 for CurrencyID, Ratio and ItemRatio. The other numeric fields
            ' default to 0.
            OperationRow.CurrencyID = CInt(IIf(IsDBNull(_RowView.Item("CurrencyID")), 1, _RowView.Item("CurrencyID")))
            OperationRow.Ratio = CDbl(IIf(IsDBNull(_RowView.Item("Ratio")), 1, _RowView.Item("Ratio")))
            OperationRow.ItemRatio = CDbl(IIf(IsDBNull(_RowView.Item("ItemRatio")), 1, _RowView.Item("ItemRatio")))
            OperationRow.Note = Telbebex.Common.CommonModule.Truncate(CType((IIf(IsDBNull(_RowView.Item("Note")), String.Empty, _RowView.Item("Note"))), String), 255)
            If isLotActive Then
                If vLotNumberParts.HasParts Then
                    ' The format string has one "0" per digit position of the original lot. For
                    ' LotName "AB007" it is "000", giving AB007, AB008, AB009. A value that
                    ' outgrows the width is not cut: 999 plus 1 gives 1000. Math.Abs keeps the lot
                    ' number non-negative.
                    OperationRow.Lot = vLotNumberParts.StringPart & (Math.Abs(vLotNumberParts.NumberPart) + lotNumberSuffix).ToString(StrDup(CStr(_RowView.Item("LotName")).Length - vLotNumberParts.StringPart.Length, "0"))
                    lotNumberSuffix += 1
                Else
                    OperationRow.Lot = Telbebex.Common.CommonModule.Truncate(CStr(_RowView.Item("LotName")), 255)
                End If
                If vSerialNumberParts.HasParts Then
                    ' Serials are numbered like lots, padded to the truncated serial's digit
                    ' width, but without Math.Abs, so a negative parsed number stays negative.
                    OperationRow.SerialNo = vSerialNumberParts.StringPart & (vSerialNumberParts.NumberPart + serialNumberSuffix).ToString(StrDup(sSerialNo.Length - vSerialNumberParts.StringPart.Length, "0"))
                    serialNumberSuffix += 1
                Else
                    OperationRow.SerialNo = Telbebex.Common.CommonModule.Truncate(sSerialNo, 255)
                End If
                OperationRow.EndDate = ExpirationDate
                OperationRow.ProductionDate = ProductionDate
                OperationRow.Location = sLocation
            End If
            ' The first pass rewrites the bound row in place; later passes add new rows at the
            ' advancing index.
            If InsertRow Then
                m_operation.ModifyOperationRow(CType(dgView.CurrentRow.DataBoundItem, DataRowView).Row, OperationRow)
                InsertRow = False
            Else
                m_operation.InsertOperationRow(OperationRow, _CurrentRowIndex)
            End If
            _CurrentRowIndex += 1
        Next
        Telbebex.Common.CommonModule.Busy(False)
    End Sub

    ''' <summary>
    ''' Scans split points from the left and stops at the first one whose remainder parses as a
    ''' Long, giving the longest numeric tail. "ABC123" fails at 0, 1 and 2 and succeeds at 3,
    ''' giving "ABC" and 123. "345" succeeds at 0 with an empty StringPart. A one-character
    ''' non-numeric string ends with HasParts False.
    ''' </summary>
    Private Function GetSerialNumberParts(serialNo As String) As SerialNumberParts
        Dim splitPoint As Integer = 0
        Dim sNoParts As New SerialNumberParts
        sNoParts.StringPart = String.Empty
        sNoParts.NumberPart = 0
        sNoParts.HasParts = False
        If String.IsNullOrEmpty(serialNo) Then Return sNoParts ' if serial number is empty string or null then return .HasParts = False
        Do ' try to find if the serial number - 345 or ABC123 or 3.4.5 or 1-2-3 where all the digits are in the end
            ' A tail beginning with "-" is never tried. "1-2-3" skips positions 1 and 3 and fails
            ' on "1-2-3" and "2-3", ending with StringPart "1-2-" and NumberPart 3.
            If serialNo.Substring(splitPoint, 1) <> "-" Then    'if it is not going to be parsed to zero
                If Long.TryParse(serialNo.Substring(splitPoint), NumberStyles.Any, CultureInfo.InvariantCulture, Nothing) Then
                    sNoParts.HasParts = True
                    sNoParts.StringPart = serialNo.Substring(0, splitPoint)
                    sNoParts.NumberPart = CLng(serialNo.Substring(splitPoint))
                End If
            End If
            splitPoint += 1
        Loop Until splitPoint = serialNo.Length OrElse sNoParts.HasParts
        Return sNoParts
    End Function

    Protected Sub PriceCorrection(ByVal RowIndex As Integer)
        'nothing done here
    End Sub

    Public Function RowSumCorrection(ByVal RowSum As Double) As Double
        'nothing done here
        Return RowSum
    End Function

    ''' <summary>
    ''' The additional-measure total is shown with at most two decimals ("0.##"), so 2.5 shows as
    ''' "2.5" and 3 as "3". The base-measure total uses default formatting.
    ''' </summary>
    Protected Sub RefreshSummaryLabels()
        Me.lblRowsCountShort.Text = Dictionary.GetResource("lblRowsCountShort.Text") _
                                        & Me.dgView.Rows.Count.ToString()
        Me.lblBaseMeasureShort.Text = Dictionary.GetResource("lblBaseMeasureShort.Text") & m_operation.CalculateBaseMeasureQuantity().ToString()
        Me.lblAdditionalMeasureShort.Text = Dictionary.GetResource("lblAdditionalMeasureShort.Text") & Format(m_operation.CalculateAdditionalMeasureQuantity(), "0.##")
    End Sub

#Region "Reporting programming"

    ''' <summary>
    ''' Chooses the fiscal printer implementation, decides whether a receipt is due, builds a
    ''' per-country message, and routes printing either through Payment.PrintReceipt or directly
    ''' through FPPrint.PrintReceipt.
    ''' </summary>
    Protected Sub PrintCashReceipt()
        Dim PaymentID As Common.TPaymentType = Common.TPaymentType.None
        Dim PayTypes As New PaymentTypes(m_operation.DatabaseApplication, m_operation.DatabaseReplication)
        ' BONCreated is only reassigned inside the printing branches, so it stays True whenever an
        ' earlier condition skips printing.
        m_operation.BONCreated = True ' initialy we think we will success
        ' The payment type is read from the second payment-table row, and only when there is more
        ' than one row. Otherwise it stays None.
        If m_operation.Payment.PaymentTable.Rows.Count > 1 Then PaymentID = PayTypes.GetPaymentMethodByID(CInt(m_operation.Payment.PaymentTable.Rows(1)("Type")))
        Select Case m_operation.Config.FPPrintSource
            Case Setup.Configuration.TPrintReceiptSource.PrintToFPServerOld : Me.FPPrint = New PrintToFPServerOld(m_operation.DatabaseReplication, m_operation.Config)
            Case Setup.Configuration.TPrintReceiptSource.PrintToFPManagerNew : Me.FPPrint = New PrintToFPManagerNew(m_operation.DatabaseReplication, m_operation.Config)
            ' The device-manager source keeps the FPPrint instance the form already holds instead
            ' of creating one.
            Case Setup.Configuration.TPrintReceiptSource.PrintToDeviceManager : Me.FPPrint = Me.FPPrint ' As FP was created already as the object to be closed
            Case Setup.Configuration.TPrintReceiptSource.PrintToSmartPrinter : Me.FPPrint = New PrintToSmartPrinter(m_operation.DatabaseReplication, m_operation.Config)
            ' For any other source FPPrint becomes Nothing, which skips all printing further down.
            Case Else : FPPrint = Nothing
        End Select
        ' Bank payments reach printing only when the regulation 18 flag is set.
        If PaymentID <> Common.TPaymentType.Bank OrElse m_operation.Config.isRegulation18 Then
            ' PaidBank is not among these amounts, although it is added into CashReceiptTotal
            ' below.
            Dim ShouldPrintReceipt As Boolean = m_operation.CashReceipt.PaidCash > 0.0 Or _
                m_operation.CashReceipt.PaidCard > 0.0 Or _
                m_operation.CashReceipt.PaidAdvanced > 0.0 Or _
                m_operation.CashReceipt.PaidVoucher > 0.0 Or m_operation.CashReceipt.PaidElectronicPoints > 0.0 Or _
                m_operation.CashReceipt.PaidOther1 > 0.0 Or _
                m_operation.CashReceipt.PaidOther2 > 0.0 Or _
                m_operation.CashReceipt.PaidOther3 > 0.0 Or _
                m_operation.CashReceipt.PaidOther4 > 0.0
            ' For Russia with PrintZeroPayment and a positive total, the whole total is booked as
            ' voucher and every receipt line gets payment type 6, which forces a receipt.
            If m_operation.Config.PrintZeroPayment And m_operation.Config.Country = Common.TCountry.Russia And m_operation.TotalSum > 0 Then
                m_operation.CashReceipt.PaidVoucher = m_operation.TotalSum
                ShouldPrintReceipt = True
                For Each _line As ReceiptLine In m_operation.CashReceipt.ReceiptLines
                    _line.PaymentType = 6
                Next
            End If
            If FPPrint IsNot Nothing Then
                FPPrint.Partners = m_partners
                FPPrint.Users = m_users
                FPPrint.Locations = m_objects
                If m_operation.TotalSum > 0 OrElse m_operation.Config.isRegulation18 Then
                    Dim suppressPrint As Boolean
                    ' Because AndAlso binds tighter than OrElse, suppression applies only under
                    ' regulation 18, and then when: the total is not positive, or payment is by
                    ' bank, or zero payments are not printed and nothing was paid. It is passed
                    ' only to the direct FPPrint call.
                    suppressPrint = m_operation.Config.isRegulation18 AndAlso (Not (m_operation.TotalSum > 0) OrElse PaymentID = Common.TPaymentType.Bank OrElse
                                                                               Not m_operation.Config.PrintZeroPayment AndAlso Not ShouldPrintReceipt)
                    If ShouldPrintReceipt OrElse m_operation.Config.PrintZeroPayment OrElse m_operation.Config.isRegulation18 Then
                        Dim messageText As New System.Text.StringBuilder
                        ' The message is a ";"-separated list of key:value pairs. The Russian user
                        ' entry has no leading ";", while the Kazakh one does. Belarus writes
                        ' "taxno: " with a space. Other countries send an empty message.
                        Select Case m_operation.Config.Country
                            Case Common.TCountry.Russia
                                m_users.Load()
                                m_users.Find(m_operation.Config.ActiveUserID)
                                If m_users.User.Code IsNot Nothing AndAlso m_users.User.DisplayName IsNot Nothing Then
                                    messageText.AppendFormat("userid:{0}#{1}", m_users.User.Code.Trim, m_users.User.DisplayName)
                                End If
                                ' Phone takes precedence; the email pair is added only when no
                                ' phone is given.
                                If Not IsNullOrWhiteSpace(customerPhone) Then
                                    messageText.AppendFormat(";phone:{0}", customerPhone.Trim())
                                ElseIf Not IsNullOrWhiteSpace(customerEmail) Then
                                    ' Inserting at position 0 puts the sender first, for example
                                    ' "mailfrom:<sender>;userid:<code>#<name>;mailto:<customer>".
                                    messageText.Insert(0, "mailfrom:" & FPPrint.DefaultObjectRegistration.email.Trim() & ";")
                                    messageText.AppendFormat(";mailto:{0}", customerEmail.Trim())
                                End If
                                ' Buyer fields are added only when the partner's Bulstat passes
                                ' INN validation.
                                If m_partners IsNot Nothing AndAlso Partners.ValidateINN(m_partners.Partner.Bulstat) Then
                                    messageText.AppendFormat(";clientName:{0}", m_partners.Partner.Company.Trim())
                                    messageText.AppendFormat(";clientINN:{0}", m_partners.Partner.Bulstat.Trim())
                                    messageText.AppendFormat(";clientPhone:{0}", m_partners.Partner.Phone.Trim())
                                End If
                            Case Common.TCountry.Belarus
                                If Not IsNullOrWhiteSpace(customerTaxNumber) Then
                                    messageText.AppendFormat("taxno: {0}", customerTaxNumber.Trim())
                                End If
                            Case Common.TCountry.Kazakhstan
                                m_users.Load()
                                m_users.Find(m_operation.Config.ActiveUserID)
                                If m_users.User.Code IsNot Nothing AndAlso m_users.User.DisplayName IsNot Nothing Then
                                    messageText.AppendFormat(";userid:{0}#{1}", m_users.User.Code.Trim, m_users.User.DisplayName)
                                End If
                                If Not IsNullOrWhiteSpace(customerTaxNumber) Then
                                    messageText.AppendFormat(";taxno:{0}", customerTaxNumber.Trim())
                                End If
                        End Select
                        FPPrint.Message = messageText.ToString
                        Dim CashReceiptTotal As Double = m_operation.CashReceipt.PaidCash + m_operation.CashReceipt.PaidCard + m_operation.CashReceipt.PaidAdvanced + m_operation.CashReceipt.PaidElectronicPoints +
                        m_operation.CashReceipt.PaidVoucher + m_operation.CashReceipt.PaidOther1 + m_operation.CashReceipt.PaidOther2 + m_operation.CashReceipt.PaidOther3 + m_operation.CashReceipt.PaidOther4 + m_operation.CashReceipt.PaidBank
                        Dim OperationSum As Double
                        ' Both totals are passed through "0.00" formatting and parsed back, so
                        ' they are compared at two decimals. For example, 10.004 becomes 10.00.
                        MINumericParse(Format(m_operation.CashReceipt.Total, "0.00"), OperationSum)
                        MINumericParse(Format(CashReceiptTotal, "0.00"), CashReceiptTotal)
                        ' For Bulgarian SUPTO operations, the ECR data is built once and its first
                        ' source document is stamped with the next unique sale number before
                        ' printing.
                        If m_operation.Config.Country = TCountry.Bulgaria And IsSUPTOOperation(False) Then
                            If m_ECRData Is Nothing Then
                                m_ECRData = m_operation.GetECRReceiptDataFromOperation(RefundParams)
                            End If
                            Dim regulation18 As New Regulation18(m_operation.DatabaseApplication, m_operation.Config, FPPrint,
                                                                 m_ECRData, 0, 0, True)
                            m_ECRData.SourceDocs(0).UniqueSerialNumber = regulation18.GetNextUniqueSaleNumber
                            regulation18 = Nothing
                        End If

                        ' For a Bulgarian advance operation, the payment's SaleAcct is set to the
                        ' first source document number.
                        If m_operation.Config.Country = TCountry.Bulgaria And m_operation.OperType = TOperType.Advanced And m_operation.DocSourceNumber.Count > 0 Then
                            m_operation.Payment.SaleAcct = m_operation.DocSourceNumber(0)
                        End If
                        ' The branches are tried in order: total-amount mode, then a regulation 18
                        ' mismatch between paid and operation totals, then any advance payment,
                        ' and finally a direct device print with ECR data. The first three
                        ' branches print through Payment.PrintReceipt with -1.
                        If m_operation.Config.FiscalReceiptCalculationMode = Setup.Configuration.TFiscalReceiptCalculationMode.ByTotalAmounts Then
                            m_operation.CashReceipt.Total = CashReceiptTotal
                            m_operation.Payment.ExternalDocNumber = m_operation.DocNumber
                            m_operation.BONCreated = m_operation.Payment.PrintReceipt(-1, m_operation.CashReceipt, Nothing)
                        ElseIf ShouldPrintReceipt AndAlso PaymentID <> Common.TPaymentType.Bank AndAlso Math.Abs(CashReceiptTotal - OperationSum) > 0.00001 AndAlso m_operation.Config.isRegulation18 Then
                            ' dowe need to print on FP if Advanced payment done via non bank transfer and don't equal to operation total
                            ' we need to print fiscal receipt to issue invoice if the user wants to do this
                            m_operation.CashReceipt.Total = CashReceiptTotal
                            m_operation.BONCreated = m_operation.Payment.PrintReceipt(-1, m_operation.CashReceipt, Nothing)
                        ElseIf m_operation.CashReceipt.PaidAdvanced > 0.0 Then
                            m_operation.BONCreated = m_operation.Payment.PrintReceipt(-1, m_operation.CashReceipt, Nothing)
                        Else
                            ' Reuses ECR data already built by the Bulgarian SUPTO branch, if
                            ' there was one.
                            If m_ECRData Is Nothing Then
                                m_ECRData = m_operation.GetECRReceiptDataFromOperation(RefundParams)
                            End If
                            m_operation.BONCreated = FPPrint.PrintReceipt(m_operation.CashReceipt, m_ECRData, suppressPrint)
                        End If
                    End If
                End If
            End If
        End If
    End Sub
#End Region

    Protected Overridable Sub ShowRawMaterials()
    End Sub
    Protected Overridable Sub IssueInvoice()
    End Sub
    Protected Overridable Sub RequestPrintCashReceipt()
    End Sub
    Protected Overridable Function GetQuantityHeaderText() As String
        Return m_operation.GetResourceString("strSortQtty")
    End Function
    Protected Overridable Sub PostUpdatePrices()
    End Sub
    ''' <summary>
    ''' Sizes the lots grid to the header plus one data row, plus a horizontal scrollbar when shown,
    ''' and moves it so its bottom sits 5 pixels above the panel's bottom. For example, a 25 px
    ''' header, a 22 px row and a 300 px panel give a height of 47 and Y = 248.
    ''' </summary>
    Protected Sub CalculateDgLotsPosition()
        Try
            If dgLots.RowCount > 0 AndAlso dgLots.RowCount > 0 Then
                dgLots.Height = dgLots.Rows(0).Height + dgLots.ColumnHeadersHeight
                If dgLots.IsHorizontalScrollBar Then dgLots.Height += dgLots.HorizontalScrollBarHeight
                If (dgLots.Height + dgLots.Location.Y) <> (FieldsLayoutPanel.Height - 5) Then
                    dgLots.Location = New Point(dgLots.Location.X, FieldsLayoutPanel.Height - 5 - dgLots.Height)
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    Protected Overridable Sub SaveOperationState()
    End Sub

    ''' <summary>
    ''' Appends notes for each item to corresponding rows in OperationTable
    ''' </summary>
    ''' <param name="isApplyToAll">this flag specifies if the note will be appended to all items or only to empty </param>
    Protected Overridable Sub SetOperationNotes(ByVal note As String, ByVal isApplyToAll As Boolean)
        ' A blank note is applied only with isApplyToAll, which then clears the notes of all goods
        ' rows. Without it, rows that already have a non-blank note keep it, so only empty notes
        ' are filled.
        If Not IsNullOrWhiteSpace(note) OrElse isApplyToAll Then
            For Each _row As DataRow In m_operation.OperationTable.Rows
                If Not IsDBNull(_row("Note")) Then
                    Dim rowNote As String
                    rowNote = _row("Note").ToString
                    If Not IsNullOrWhiteSpace(rowNote) AndAlso Not isApplyToAll Then Continue For
                End If
                'in case note for every item we need to exclude empty row
                If Not IsDBNull(_row("GoodID")) AndAlso CInt(_row("GoodID")) <> 0 Then
                    _row("Note") = note
                End If
            Next
            ' The button state is recalculated after the table changes, because BtnNoteEnabled
            ' reads the notes just written.
            btnNote.Enabled = BtnNoteEnabled()
        End If
    End Sub

    ''' <summary>
    ''' Determines if Note can be applied to each item on receipt.. etc
    ''' </summary>
    ''' <returns>True if applicable, False if not</returns>
    Protected Overridable Function BtnNoteEnabled() As Boolean
        ' Correction and Refund operations are checked first, so they stay disabled even for
        ' Russia.
        If (m_operation.OperType = TOperType.Correction OrElse m_operation.OperType = TOperType.Refund) Then
            Return False
        End If
        If m_operation.Config.Country = TCountry.Russia Then
            Return True 'Note button is always enabled for Russia
        End If
        ' Otherwise the button is enabled for new or copied operations, when any goods row has a
        ' blank note, or when every goods row's trimmed note equals the first row's note.
        ' Apostrophes in that note are doubled to keep the filter valid. Notes "A","A" enable it;
        ' "A","B" on a saved operation disable it.
        Return m_operation.OperState = TOperationState.New OrElse m_operation.OperState = TOperationState.Copy OrElse
            (m_operation.OperationTable.Select("(Note IS NULL OR LEN(TRIM(Note)) = 0) AND GoodID <> 0").Length > 0) OrElse
            (m_operation.OperationTable.Rows.Count > 0 AndAlso
             m_operation.OperationTable.Select("TRIM(Note) <> '" & m_operation.OperationTable.Rows(0)("Note").ToString.Trim.Replace("'", "''") & "' AND GoodID <> 0").Length = 0)
    End Function
    Protected Sub SetlblUSN()
        lblUSN.Text = GetUSNLabelText()
    End Sub

    ''' <summary>
    ''' m_UniqueSaleNumber is recalculated only under regulation 18 for a SUPTO operation; otherwise
    ''' the label shows the last stored value.
    ''' </summary>
    Protected Function GetUSNLabelText() As String
        If (m_operation.Config.isRegulation18 And Me.IsSUPTOOperation(False)) Then
            Dim _receipt As ECRReceipt = m_operation.GetECRReceiptDataFromOperation(RefundParams)
            Dim regulation18 As New Regulation18(m_operation.DatabaseApplication, m_operation.Config, FPPrint,
                                                 _receipt, m_operation.OperatorID, m_AutoIncrementUSN, False)
            ' Unlike the printing path, this call passes the operator ID, m_AutoIncrementUSN and
            ' False to Regulation18. The number is kept for later label refreshes.
            m_UniqueSaleNumber = regulation18.GetNextUniqueSaleNumber
            regulation18 = Nothing
            _receipt = Nothing
        End If
        Return String.Format("УНП: {0}", m_UniqueSaleNumber)
    End Function

End Class
End Namespace
