' Supplies shared helpers for the abstract operations document class. These cover OSS setup;
' database lookups for a partner's sums, debt, turnover and prices and for an item's group code;
' checks on whether a stored document may be edited; and routines that reset, delete or adjust the
' in-memory OperationTable. Most lookups run a parameterised scalar query on dbReplication and
' turn a DBNull result into 0 or an empty string. Deletion reloads a document, zeroes its
' quantities, validates it and then saves with m_isDeleteOperation set. Option and row structures
' and event delegates used by the class are declared at the end.
Imports System.ComponentModel
Imports Telbebex.Common
Imports Telbebex.Common.CommonModule
Imports System.IO
Imports Telbebex.Data
Imports System.Reflection
Imports Telbebex.Setup
Imports Telbebex.Controls

Namespace Operations

    Partial Public MustInherit Class operations
        Implements IDisposable

#Region " Properties "




#End Region

        ''' <summary>
        ''' Switches the operation into OSS mode and forces classic calculation and advanced
        ''' discounting. It then loads the VAT group table. A copy of OSSVATGroups.xml in the
        ''' application data folder is preferred. If that file is missing, unreadable or has no
        ''' OSSVATGroups table, the copy embedded in this assembly is read instead.
        ''' </summary>
        Protected Sub InitOSS()
            operOptions.IsOSSOperation = True
            ' Específicos for OSS
            calcMode = CalculationMode.Classic
            discountMode = Setup.Configuration.TDiscountMethod.Advanced
            Dim ds As New DataSet
            Dim filePath As String = Path.Combine(GetApplicationDataPath(), "OSSVATGroups.xml")
            If File.Exists(filePath) Then
                ' A read error is swallowed on purpose, so the check below falls through to the
                ' embedded resource.
                Try
                    ds.ReadXml(filePath)
                Catch ex As Exception
                    ' Do nothing
                End Try
            End If

            ' Checking for the named table, not just any table, means a file holding only other
            ' tables also falls back to the embedded copy.
            If ds.Tables.Count = 0 OrElse Not ds.Tables.Contains("OSSVATGroups") Then
                ds = ReadEmbeddedResourceAsDataSet("OSSVATGroups.xml", Assembly.GetExecutingAssembly)
            End If

            ' DataTable.Copy gives VATGroupsByCountries its own table, separate from the temporary
            ' DataSet.
            VATGroupsByCountries = ds.Tables("OSSVATGroups").Copy

        End Sub

#Region "Common methods"

        ''' <summary>
        ''' Pads to ten digits with leading zeros, so 42 becomes "0000000042". Longer numbers are
        ''' not truncated, and a negative keeps its minus sign in front of the padding.
        ''' </summary>
        Protected Function ConvertIntToString(intParameter As Integer) As String
            Return Format(intParameter, "0000000000")
        End Function

        ''' <summary>
        ''' Reports whether any live row that has a name and a positive GoodID is flagged
        ''' PaintPrice. The RowState test comes first so deleted rows are never read, since reading
        ''' them would throw. A row whose columns are missing or not convertible is skipped by the
        ''' Catch rather than ending the scan.
        ''' </summary>
        Private Function HasLossPrice() As Boolean
            For Each dr As DataRow In OperationTable.Rows
                Try
                    If dr.RowState <> DataRowState.Deleted AndAlso dr("Name").ToString.Trim() <> String.Empty AndAlso _
                        CInt(dr("GoodID")) > 0 Then
                        If CBool(dr("PaintPrice")) Then
                            Return True
                        End If
                    End If
                Catch ex As Exception
                    ' no paint error. Ignore
                End Try
            Next
            Return False
        End Function
        ''' <summary>
        ''' Sums Qtty*Mode over OperType 36 payment rows for one partner. For example, rows with
        ''' (Qtty 100, Mode 1) and (Qtty 30, Mode -1) give 70. A non-zero ObjectID narrows the sum
        ''' to that object, and the default 0 covers all objects. SUM over no rows comes back as
        ''' DBNull and becomes 0.
        ''' </summary>
        Private Function AdvancePaymentBalance(PartnerID As Integer, Optional ObjectID As Integer = 0) As Double
            Dim balance As Double = 0
            Dim query As String = String.Empty
            Dim param() As Object
            If ObjectID = 0 Then
                query = ("SELECT SUM(p.Qtty*p.Mode) as [sum] FROM payments as p WHERE p.PartnerID > 0 AND p.OperType = 36 AND p.PartnerID = ?")
                param = New Object() {PartnerID}
            Else
                query = ("SELECT SUM(p.Qtty*p.Mode) as [sum] FROM payments as p WHERE p.PartnerID > 0 AND p.OperType = 36 AND p.PartnerID = ? AND p.ObjectID = ?")
                param = New Object() {PartnerID, ObjectID}
            End If
            Dim objSum As Object = dbReplication.ExecuteScalar(query, param)
            If Not IsDBNull(objSum) Then
                balance = CDbl(objSum)
            Else
                balance = 0
            End If
            Return balance
        End Function

        ''' <summary>
        ''' Returns the PriceOut of the operations row with the highest ID for this good and
        ''' partner, or 0 when nothing usable comes back.
        ''' </summary>
        Private Function GetLastGoodsSalePrice(goodID As Integer, partnerID As Integer) As Double
            Dim query As String = "SELECT TOP 1 PriceOut FROM operations where GoodID = ? AND partnerID = ? ORDER BY ID DESC"
            Dim param() As Object = New Object() {goodID, partnerID}
            Dim objPrice As Object = dbReplication.ExecuteScalar(query, param)
            If Not IsDBNull(objPrice) Then
                Return CDbl(objPrice)
            Else
                Return 0
            End If
        End Function

        ''' <summary>
        ''' Връща всички активни правила за намаление
        ''' </summary>
        ''' <returns>Списък с правила за намаление</returns>
        ''' <remarks>ArrayList - TRuleStructure</remarks>
        Private Function GetActivePriceRules() As ArrayList
            Dim activeRules As New ArrayList

            Dim query As String = "SELECT Name, Formula, Priority FROM pricerules WHERE [Enabled] = -1"

            Dim reader = dbReplication.ExecuteReader(query)

            ' currentRule is declared without New and its fields are set directly, so it is a
            ' value type. Each Add therefore stores a separate boxed copy, and reusing the one
            ' variable does not make the list entries share values.
            Dim currentRule As Telbebex.Operations.PriceRules.TRuleStructure

            While reader.Read()
                currentRule.Name = CStr(CommonModule.SafeGet(reader, "Name"))
                currentRule.Script = CStr(SafeGet(reader, "Formula"))
                currentRule.Priority = CInt(SafeGet(reader, "Priority"))
                ' Every rule read here is marked active, because the query already keeps only
                ' enabled rules.
                currentRule.Active = True
                activeRules.Add(currentRule)
            End While

            reader.Close()
            reader.Dispose()

            Return activeRules
        End Function
        ''' <summary>
        ''' Данни за прилагане на ценови правила
        ''' </summary>
        Public ReadOnly Property PriceRulesParam() As Telbebex.Operations.PriceRules.PriceRuleParameter
            Get
                Return m_priceRulesParam
            End Get
        End Property

        ''' <summary>
        ''' Връща резултатите от проверките по ценовите правила
        ''' </summary>
        Public ReadOnly Property PriceRulesResults() As Collection
            Get
                Return m_priceRulesResults
            End Get
        End Property

        ''' <summary>
        ''' Read-only view of m_showPriceRulesPreview. Nothing in this code sets the field.
        ''' </summary>
        Public ReadOnly Property ShowPriceRulesPreview() As Boolean
            Get
                Return m_showPriceRulesPreview
            End Get
        End Property


        ''' <summary>
        ''' Намира кода на номенклатурната група
        ''' </summary>
        ''' <param name="nomencID">Идентификационен номер на номенклатурата</param>
        ''' <param name="tableName">Таблица с номенклатура: materials/goods</param>
        ''' <returns>Код на номенклатурната група</returns>
        Private Function GetGroupCode(ByVal nomencID As Integer, ByVal tableName As String) As String
            ' The query is built by text substitution. With tableName "goods" it joins goodsgroups
            ' to goods and matches on ABS(goods.GroupID), so a negative GroupID still finds its
            ' group. An unmatched ID gives an empty string unless the scalar comes back as
            ' Nothing.
            Dim query As String
            Dim objGroupCode As Object = Nothing

            ' .Value of the XML literal returns its inner SQL text, with {0} to {4} acting as
            ' String.Format placeholders.
            query = _
            String.Format(<sql>SELECT gr.Code AS GroupCode FROM {0}groups gr, {1} WHERE gr.ID = ABS({2}.GroupID) AND {3}.ID = {4}</sql>.Value, _
                                tableName, tableName, tableName, tableName, nomencID)
            objGroupCode = dbReplication.ExecuteScalar(query)

            If Not IsDBNull(objGroupCode) Then
                Return CStr(objGroupCode)
            Else
                Return String.Empty
            End If
        End Function

        ''' <summary>
        ''' Връща сбора на просрочените документи за избран клиент
        ''' </summary>
        ''' <returns>Сума на задълженията</returns>
        Private Function GetUnpaidDocumentsSum(ByVal partnerID As Integer, dtNow As Date) As Double
            Dim query As String

            ' Negates the Qtty*Mode sum of the partner's payment rows whose EndDate is before
            ' dtNow. For example, rows (200, -1) and (50, 1) give -1 * (-150) = 150. String.Format
            ' has no arguments here, so the text passes through unchanged.
            query = String.Format("Select -1 * SUM(Qtty * Mode) FROM payments WHERE PartnerID = ? And EndDate < ?")
            Dim param As Object() = New Object() {partnerID, dtNow}

            Dim objSum As Object = Nothing

            objSum = dbReplication.ExecuteScalar(query, param)
            If Not IsDBNull(objSum) Then
                Return CDbl(objSum)
            Else
                Return 0
            End If
        End Function

        ''' <summary>
        ''' Връща актуалното задължение на избран партньор
        ''' </summary>
        ''' <param name="partnerID">Партньор</param>
        ''' <returns>Задължение</returns>
        Private Function GetPartnerDebt(ByVal partnerID As Integer) As Double
            Dim query As String

            ' Covers seven document types. The sum of Qtty*Mode*Sign is negated in SQL and negated
            ' again on return, so the result equals the plain sum. For example, rows (100, 1, 1)
            ' and (40, -1, 1) give -60 in SQL and 60 returned.
            query = String.Format("Select -SUM(Qtty*Mode*Sign) FROM payments WHERE OperType In (?, ?, ?, ?, ?, ?, ?) And PartnerID = ?")
            Dim param As Object() = New Object() {CInt(TOperType.Delivery), CInt(TOperType.ReceiveConsignationAccounting), CInt(TOperType.Sale), _
                CInt(TOperType.ConsignationAccounting), CInt(TOperType.DebitNote), CInt(TOperType.CreditNote), CInt(TOperType.Refund), partnerID}

            Dim objDebt As Object = Nothing

            objDebt = dbReplication.ExecuteScalar(query, param)
            If Not IsDBNull(objDebt) Then
                Return -1 * CDbl(objDebt)
            Else
                Return 0
            End If
        End Function

        ''' <summary>
        ''' Геттър за оборот по диапазон дати
        ''' </summary>
        Private Function GetTurnoverSum(ByVal partnerID As Integer, startDate As Date, endDate As Date) As Double
            Dim query As String

            ' Adds Qtty of positive-Mode sale and consignation-accounting payment rows with Date
            ' in the half-open range [startDate, endDate). Because endDate is exclusive, a full
            ' period is passed as its first day and the first day of the next period.
            query = String.Format("Select SUM(Qtty) FROM payments WHERE Mode > 0 And OperType In (?, ?) And PartnerID = ? And Date >= ? And Date < ?")
            Dim param As Object() = New Object() {CInt(TOperType.Sale), CInt(TOperType.ConsignationAccounting), partnerID, startDate, endDate}

            Dim objSum As Object = Nothing

            objSum = dbReplication.ExecuteScalar(query, param)
            If Not IsDBNull(objSum) Then
                Return CDbl(objSum)
            Else
                Return 0
            End If
        End Function

        ''' <summary>
        ''' Reads the partner's BankVATCode text as a semicolon-separated list of dates, parsed with
        ''' the current culture. A text with an empty middle part yields three elements, and the
        ''' blank one keeps Date's default value. A DBNull field, an empty text or any parse failure
        ''' returns Nothing for the whole array.
        ''' </summary>
        Private Function GetPartnerBirthday(ByVal partnerID As Integer) As Date()
            Dim datesInfo As Date() = Nothing
            Try
                Dim info As Object = dbReplication.ExecuteScalar("Select BankVATCode FROM partners WHERE ID = ?", New Object() {partnerID})
                If IsDBNull(info) Then
                    Return Nothing
                End If
                Dim infoText As String = CStr(info)
                If Not String.IsNullOrEmpty(infoText) Then
                    Dim textDates As String() = infoText.Split(";"c)
                    If textDates.Length > 0 Then
                        ReDim datesInfo(textDates.Length - 1)
                        For i As Integer = 0 To textDates.Length - 1
                            If Trim(textDates(i)) <> String.Empty Then
                                datesInfo(i) = Date.Parse(textDates(i))
                            End If
                        Next
                    End If
                End If
            Catch ex As Exception
                datesInfo = Nothing
            End Try
            Return datesInfo
        End Function

        ''' <summary>
        ''' Object ID used for price rules. Derived classes can override it to supply another object
        ''' than m_objectID.
        ''' </summary>
        Protected Overridable Function GetObjectIDForPriceRules() As Integer
            Return m_objectID
        End Function

        ''' <summary>
        ''' Checks connection to the Database and reports error.
        ''' </summary>
        ''' <returns>Connection status.</returns>
        <DebuggerStepThrough()> _
        Public Function CheckConnection() As Boolean
            ' Both the operations and the replication connections must pass. A failure on either
            ' shows a warning message box, so calling this can show UI.
            If dbOperations.TestConnection AndAlso dbReplication.TestConnection Then
                Return True
            Else
                MIMessageBox.Show(Resources.Dictionary.GetResource("strNoConnection"), Resources.Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                Return False
            End If
        End Function

        ''' <summary>
        ''' Проверява дали партньора в подадения аргумент е просрочил задължения
        ''' </summary>
        ''' <param name="partnerID">Партнебр</param>
        ''' <returns>True/False</returns>
        Public Function HasPartnerOverdueDocuments(ByVal partnerID As Integer) As Boolean
            ' Groups the partner's sale and consignation-accounting payments by EndDate. Returns
            ' True at the first group whose Qtty*Mode sum, rounded to 2 decimals, is non-zero and
            ' whose EndDate is before statusBarTag. A group summing to 0.004 rounds to 0 and is
            ' ignored. Groups with a null debt or date are skipped, and any query or conversion
            ' error yields False.
            Dim balanceInfo As DataSet = New DataSet
            Dim query As String
            Try
                ' The NOLOCK table hint is inserted only for SQL Server, because it is SQL Server
                ' syntax.
                query = "SELECT EndDate, SUM(Qtty * Mode) As Debt FROM payments " & _
                        CStr(IIf(dbReplication.DatabaseType = Database.DatabaseTypes.SQLServer, "With (NOLOCK)", "")) & _
                        " WHERE OperType In (?, ?) And PartnerID = ? GROUP BY EndDate"

                Dim param As Object() = New Object() {CInt(TOperType.Sale), CInt(TOperType.ConsignationAccounting), partnerID}

                balanceInfo = dbReplication.ExecuteDataset(query, param)
                If balanceInfo.Tables.Count = 0 Then
                    Return False
                End If

                For Each row As DataRow In balanceInfo.Tables(0).Rows
                    If IsDBNull(row("Debt")) OrElse IsDBNull(row("EndDate")) Then
                        Continue For
                    End If
                    If MIRound(CDbl(row("Debt")), 2) <> 0 Then
                        If CDate(row("EndDate")) < statusBarTag Then
                            Return True
                        End If
                    End If
                Next
            Catch ex As Exception
                Return False
            Finally
                ' Finally runs on every exit path, including the early Returns inside the Try, so
                ' the DataSet is passed to DataDispose each time.
                DataDispose(balanceInfo)
            End Try
            Return False
        End Function

        ''' <summary>
        ''' Връща фактурния номер на документа. Ако е празен връща празен стринг
        ''' </summary>
        ''' <param name="acct">Номер документ</param>
        ''' <remarks>public</remarks>
        Public Function GetInvoiceNumber(ByVal acct As Integer) As String
            ' Filters on the current m_operType, so the same Acct under another operation type
            ' does not match.
            Dim result As String = String.Empty
            Dim queryString As String
            Dim objInvoiceNumber As Object

            queryString = "SELECT InvoiceNumber FROM documents WHERE Acct = ? And OperType = ?"
            objInvoiceNumber = dbReplication.ExecuteScalar(queryString, New Object() {acct, CInt(m_operType)})
            If objInvoiceNumber IsNot Nothing Then
                result = CStr(objInvoiceNumber)
            End If

            Return result
        End Function

        ''' <summary>
        ''' Проверява за модификация/изтриване на документи за периони
        ''' </summary>
        Public Function IsDocumentEditAllowed(ByVal acct As Integer, ByVal menuPath As String, Optional ByVal ignoreInvoiceCheck As Boolean = False) As Boolean
            ' Returns False at the first rule that forbids editing and leaves the reason in
            ' m_invalidData.Message. The checks run in this order: the lock period, an existing
            ' invoice, an input control linked to a delivery, Regulation 18 receipts and payments,
            ' and a blanket denial for several types when the country is Turkey.
            Dim query As String
            Dim objInvoiceNumber As Object
            Dim objDocDeliveryAcct As Object

            ' Check for lock period
            If Config.OperationsLockMode <> Configuration.EnumLockModes.None Then
                query = String.Format("SELECT [Date] FROM operations WHERE OperType = ? And Acct = ?")

                Dim objDocDate As Object = dbReplication.ExecuteScalar(query, _
                    New Object() {CInt(m_operType), acct})


                If objDocDate IsNot Nothing Then
                    ' Only dates strictly before the lock date are refused, so a document dated
                    ' exactly on the lock date passes.
                    If CDate(objDocDate) < Config.GetOperationsLockDate() Then
                        m_invalidData.Message = String.Format(Resources.Dictionary.GetResource("strDocumentLockedWarning"), acct)
                        Return False
                    End If
                End If
            End If
            objInvoiceNumber = Nothing
            objDocDeliveryAcct = Nothing

            Select Case m_operType
                Case Common.CommonModule.TOperType.Delivery, Common.CommonModule.TOperType.Sale, _
                    Common.CommonModule.TOperType.ConsignationAccounting, Common.CommonModule.TOperType.DebitNote, _
                    Common.CommonModule.TOperType.CreditNote, Common.CommonModule.TOperType.ReceivedCreditNote, _
                    Common.CommonModule.TOperType.ReceivedDebitNote, Common.CommonModule.TOperType.ReceiveConsignationAccounting

                    ' ignoreInvoiceCheck skips only the invoice lookup. The input control check
                    ' below still runs for deliveries.
                    If Not ignoreInvoiceCheck Then
                        query = String.Format("SELECT InvoiceNumber FROM documents WHERE Acct = ? And OperType = ?")

                        objInvoiceNumber = dbReplication.ExecuteScalar(query, _
                            New Object() {acct, CInt(m_operType)})

                        If objInvoiceNumber IsNot Nothing Then
                            Select Case m_operType
                                Case Common.CommonModule.TOperType.Delivery, Common.CommonModule.TOperType.ReceiveConsignationAccounting
                                    m_invalidData.Message = String.Format(Resources.Dictionary.GetResource("strDeliveryInvoiceExists"), acct, CStr(objInvoiceNumber))
                                Case Common.CommonModule.TOperType.Sale, _
                                  Common.CommonModule.TOperType.ConsignationAccounting
                                    m_invalidData.Message = String.Format(Resources.Dictionary.GetResource("strSaleInvoiceExists"), acct, CStr(objInvoiceNumber))
                                Case Common.CommonModule.TOperType.DebitNote, Common.CommonModule.TOperType.ReceivedDebitNote
                                    ' For debit and credit notes the message takes the invoice
                                    ' number first and then menuPath, which is the only place
                                    ' menuPath is used.
                                    m_invalidData.Message = String.Format(Resources.Dictionary.GetResource("strDebitCreditInvoiceExists"), CStr(objInvoiceNumber), menuPath)
                                Case Common.CommonModule.TOperType.CreditNote, Common.CommonModule.TOperType.ReceivedCreditNote
                                    m_invalidData.Message = String.Format(Resources.Dictionary.GetResource("strDebitCreditInvoiceExists"), CStr(objInvoiceNumber), menuPath)
                                Case Else
                                    m_invalidData.Message = String.Empty
                            End Select
                            Return False ' - ne mojem
                        End If
                    End If
                    If m_operType = Common.CommonModule.TOperType.Delivery OrElse m_operType = Common.CommonModule.TOperType.ReceiveConsignationAccounting Then
                        ' An InputControl operation whose SrcDocID points at this document blocks
                        ' editing, and that operation's Acct is shown in the message.
                        query = "SELECT Acct FROM operations WHERE OperType = ? And SrcDocID = ?"

                        objDocDeliveryAcct = dbReplication.ExecuteScalar(query, _
                            New Object() {CInt(Common.CommonModule.TOperType.InputControl), acct})

                        If objDocDeliveryAcct IsNot Nothing Then
                            If m_operType = Common.CommonModule.TOperType.Delivery Then
                                m_invalidData.Message = String.Format(Resources.Dictionary.GetResource("strDeliveryInputControlExists"), acct, CLng(objDocDeliveryAcct))
                            Else
                                m_invalidData.Message = String.Format(Resources.Dictionary.GetResource("strConsigAccountingBySupplierInputControlExists"), acct, CLng(objDocDeliveryAcct))
                            End If
                            Return False
                        End If
                    End If
            End Select

            If Config.isRegulation18 Then
                Select Case m_operType
                    Case Common.CommonModule.TOperType.Sale, _
                         Common.CommonModule.TOperType.ConsignationAccounting, _
                         Common.CommonModule.TOperType.CreditNote, _
                         Common.CommonModule.TOperType.DebitNote, _
                         Common.CommonModule.TOperType.Refund
                        ' Counts ecrreceipts rows for this document with ReceiptType 1 or 3. This
                        ' query and the next one use the OperType property, while the checks above
                        ' use m_operType.
                        objDocDeliveryAcct = CInt(dbReplication.ExecuteScalar("SELECT COUNT(ID) FROM ecrreceipts WHERE OperType = ? And Acct = ? And ReceiptType In (?, ?)", _
                                                  New Object() {CInt(OperType), acct, 1, 3}))

                        If objDocDeliveryAcct IsNot Nothing AndAlso CInt(objDocDeliveryAcct) > 0 Then
                            ' The message is a fixed text here rather than a resource lookup,
                            ' unlike the other messages in this method.
                            m_invalidData.Message = "За настоящата операция има издаден ФБ и следва да спазвате нормативните изисквания!" & vbCrLf & "Моля, направете Сторно!"
                            Return False
                        End If

                        ' Under Regulation 18, any payment row with Mode = 1 for this document
                        ' also blocks editing.
                        objDocDeliveryAcct = CInt(dbReplication.ExecuteScalar("SELECT COUNT(ID) FROM payments WHERE OperType = ? And Acct = ? And Mode = 1", _
                                                  New Object() {CInt(OperType), acct}))

                        If objDocDeliveryAcct IsNot Nothing AndAlso CInt(objDocDeliveryAcct) > 0 Then
                            m_invalidData.Message = "За настоящата операция има плащане и операцията не може да бъде редактирана!"
                            Return False
                        End If
                End Select
            End If

            ' For Turkey the listed types are refused even when every earlier check passed.
            If Config.Country = Common.CommonModule.TCountry.Turkey Then
                Select Case m_operType
                    Case TOperType.Sale, TOperType.ReturnBuy, _
                         TOperType.CreditNote, TOperType.DebitNote, _
                         TOperType.Refund, TOperType.BeforeRetImmediately
                        m_invalidData.Message = Resources.Dictionary.GetResource("strEditOperationDenied")
                        Return False
                End Select
            End If

            Return True
        End Function

        ''' <summary>
        ''' Изтрива подадения документ
        ''' </summary>
        ''' <param name="acct">Номер на документ</param>
        ''' <returns>succsess/failed True/False</returns>
        Public Overridable Function DeleteOperation(ByVal acct As Integer) As Boolean
            ' Deletion is carried out as a save with zero quantities. The document is loaded, each
            ' row's Quantity is set to 0, it is validated, and it is saved while
            ' m_isDeleteOperation is True. For ReturnBuy in Bulgaria, Greece or Hungary, acct is
            ' also looked up as the invoice number of a ReturnBuy document. If a match is found,
            ' that document is loaded in its place and its documents row is deleted, or kept with
            ' a shifted OperType under Regulation 18.
            LoadOperationFromDatabase(acct)
            For Each row As DataRow In Me.OperationTable.Rows
                row("Quantity") = 0
            Next

            If Not Validate() Then
                Return False
            End If

            If operOptions.HasPayment Then
                InitPayment(False, 0L)
            End If

            ' Or and And do not short-circuit, but each operand is a plain comparison, so the
            ' outcome matches OrElse and AndAlso.
            If (m_config.Country = Common.CommonModule.TCountry.Bulgaria Or m_config.Country = Common.CommonModule.TCountry.Greece Or m_config.Country = Common.CommonModule.TCountry.Hungary) _
                And OperType = TOperType.ReturnBuy Then
                Dim acctSrc As Object = dbOperations.ExecuteScalar(<sql>Select Acct FROM documents WHERE InvoiceNumber = ? And OperType = ?</sql>.Value, _
                                                                       New Object() {acct.ToString(), CInt(TOperType.ReturnBuy)})

                ' When no document matches, acct keeps its value and the same document is loaded
                ' and zeroed a second time below.
                If acctSrc IsNot Nothing AndAlso Not IsDBNull(acctSrc) Then Integer.TryParse(acctSrc.ToString(), acct)

                Me.LoadOperationFromDatabase(acct)

                For Each row As DataRow In Me.OperationTable.Rows
                    row("Quantity") = 0
                Next

                If Not Validate() Then Return False

                If operOptions.HasPayment Then
                    InitPayment(False, 0L)
                End If

                ' The invoice number is read for the resolved acct, which may differ from the one
                ' passed in.
                Dim invoiceNumber As String = GetInvoiceNumber(acct)
                If invoiceNumber <> String.Empty Then
                    If Config.isRegulation18 Then
                        ' Adding 2000 to OperType keeps the documents row but stops it matching
                        ' OperType = ReturnBuy lookups such as the one above. Without Regulation
                        ' 18 the row is deleted instead.
                        dbOperations.ExecuteNonQuery(<sql>UPDATE documents Set Opertype = (Opertype + 2000) WHERE Acct = ? And InvoiceNumber = ? And OperType = ?</sql>.Value, _
                                                 New Object() {acct, invoiceNumber, CInt(TOperType.ReturnBuy)})
                    Else
                        dbOperations.ExecuteNonQuery(<sql>DELETE FROM documents WHERE Acct = ? And InvoiceNumber = ? And OperType = ?</sql>.Value, _
                                             New Object() {acct, invoiceNumber, CInt(TOperType.ReturnBuy)})
                    End If
                End If
            End If

            m_isDeleteOperation = True

            ' m_isDeleteOperation is set just around this Save call so that Save sees it as a
            ' deletion.
            Dim resultOk As Boolean = Save(True)
            m_isDeleteOperation = False

            Return resultOk
        End Function

        Public Function GetOperationSign(ByVal OperType As Common.CommonModule.TOperType, acct As Integer) As Integer
            Dim query As String
            ' GROUP BY reduces the document's rows to their distinct Sign values. ExecuteScalar
            ' takes the first, so a document with mixed signs yields only one of them.
            query = <sql>SELECT [Sign] FROM operations WHERE OperType=? And Acct=? GROUP BY [Sign]</sql>.Value
            Return CInt(dbReplication.ExecuteScalar(query, New Object() {CInt(OperType), acct}))
        End Function

        ''' <summary>
        ''' Returns the document to a blank state for new entry. Header fields, tables, lots, the
        ''' cash receipt and price rule parameters are cleared. Then one empty row is added, the
        ''' operator and location are filled from lockedObjectID and the active user, and totals are
        ''' recalculated.
        ''' </summary>
        Public Overridable Sub ClearOperation()
            m_partnerID = 0
            m_objectID = 0
            m_operatorID = 0
            m_BONCreated = False

            m_partnerName = String.Empty
            m_objectName = String.Empty
            m_operatorName = String.Empty
            m_docNumber = 0
            ' The source number arrays are shrunk to a single zero entry rather than emptied, so
            ' code reading element 0 still works. An array that is already empty is left as it is.
            If m_docSourceNumber.Length > 0 Then
                ReDim m_docSourceNumber(0)
                m_docSourceNumber(0) = 0
            End If
            If TransformationSourceNumber.Length > 0 Then
                ReDim TransformationSourceNumber(0)
                TransformationSourceNumber(0) = 0
            End If

            m_docNote = String.Empty
            OperationTable.Clear()
            UpdateTable.Clear()
            dsChangePrices = Nothing
            ' Lot tables are touched only when lots are active.
            If IsLotsActive Then
                m_lotsTable.Clear()
                m_usedLotsInOperation.Clear()
            End If
            If m_cashReceipt IsNot Nothing Then
                m_cashReceipt.Clear()
            End If
            ' The auto-increment counter is reset before AddEmptyRow so that the new row's
            ' numbering starts afresh.
            ResetAutoIncrementColumn()
            AddEmptyRow()
            FillOperatorAndLocation(lockedObjectID, Config.ActiveUserID)

            CalculateTotal()
            If m_priceRulesParam IsNot Nothing Then
                m_priceRulesParam.Clear()
            End If

            displayManager.Clear()

            docSourceOperType = Nothing
        End Sub

        ''' <summary>
        ''' Marks each row whose key already appeared earlier in the table. The first occurrence
        ''' gets PaintDuplicate False, later ones get True, and hasDuplicateRows records whether any
        ''' duplicate was found. With lots active the key joins GoodID, PriceIn and LotName with
        ''' underscores, for example "15_2.5_A". Otherwise the key is GoodID alone.
        ''' </summary>
        Public Sub CheckForDuplicatedGoods()
            Dim goodsID As Hashtable = New Hashtable
            hasDuplicateRows = False

            For Each row As DataRow In OperationTable.Rows
                If IsLotsActive Then
                    If goodsID.Contains(row("GoodID").ToString & "_" & row("PriceIn").ToString & "_" & row("LotName").ToString) Then
                        row("PaintDuplicate") = True
                        hasDuplicateRows = True
                    Else
                        row("PaintDuplicate") = False
                        goodsID.Add(row("GoodID").ToString & "_" & row("PriceIn").ToString & "_" & row("LotName").ToString, row("Name"))
                    End If
                Else
                    If goodsID.Contains(row("GoodID").ToString) Then
                        row("PaintDuplicate") = True
                        hasDuplicateRows = True
                    Else
                        row("PaintDuplicate") = False
                        goodsID.Add(row("GoodID").ToString, row("Name"))
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' Sets PaintDuplicate on every other row matching the good, and with lots active also
        ''' matching its PriceIn and LotName. exceptRowNumber leaves out the row being edited. Rows
        ''' that do not match keep their current flag.
        ''' </summary>
        Public Sub CheckForDuplicatedGoods(goodID As Integer, priceIn As Double, lotName As String, exceptRowNumber As Integer)
            Dim dv As DataView = New DataView(OperationTable)
            If Not IsLotsActive Then
                dv.RowFilter = "(RowNumber <> " & exceptRowNumber & ") And (GoodID = " & goodID & ")"
            Else
                ' PriceIn is written with the invariant culture so the filter sees a dot as the
                ' decimal separator. Quotes in lotName are doubled to keep the string literal
                ' intact. A null lotName is treated as empty.
                dv.RowFilter = "(RowNumber <> " & exceptRowNumber & ")" & " And GoodID = " & goodID & " And PriceIn = " & priceIn.ToString(System.Globalization.CultureInfo.InvariantCulture) & " And LotName = '" & If(lotName, String.Empty).Replace("'", "''") & "'"
            End If
            For Each row As DataRowView In dv
                row("PaintDuplicate") = True
            Next
            dv.Dispose()
        End Sub

        ''' <summary>
        ''' A failing resource lookup returns a fixed placeholder text instead of throwing.
        ''' </summary>
        Public Function GetResourceString(resKey As String) As String
            Try
                Return Resources.Dictionary.GetResource(resKey)
            Catch ex As Exception
                Return "not set!!!"
            End Try
        End Function

        ''' <summary>
        ''' Sets VATFlag to 0 on every row and recalculates totals. RestoreVAT below sets 1 on every
        ''' row, not each row's earlier value.
        ''' </summary>
        Public Sub ClearVAT()
            For Each row As DataRow In OperationTable.Rows
                row("VATFlag") = 0
            Next
            CalculateTotal()
        End Sub

        Public Sub RestoreVAT()
            For Each row As DataRow In OperationTable.Rows
                row("VATFlag") = 1
            Next
            CalculateTotal()
        End Sub

        ''' <summary>
        ''' The scale manager is created on first use and then reused. The scale is queried with the
        ''' row's PriceOut. A zero reading leaves the row unchanged, and any error is ignored.
        ''' </summary>
        Public Sub GetQttyFromScale(currentRow As DataRow)
            Try
                If scaleManager Is Nothing Then
                    scaleManager = New WarehousePro.ScalesDeviceManager(DatabaseReplication, Config)
                End If
                Dim opData As OperationData = GetOperationData(currentRow)
                Dim qtty As Double = scaleManager.GetQuantity(opData.PriceOut, String.Empty, "")
                If qtty <> 0 Then
                    opData.Quantity = qtty
                    ' PriceOut and FixedPrice are taken from the row itself before
                    ' ModifyOperationRow applies the new quantity.
                    opData.PriceOut = CDbl(currentRow("PriceOut"))
                    opData.FixedPrice = CDbl(currentRow("FixedPrice"))
                    ModifyOperationRow(currentRow, opData)
                End If
            Catch ex As Exception
                ' do nothing.
            End Try
        End Sub

        Public Function GetPermanentNote() As String
            Dim note As String = ""
            ' The note form is constructed with code 25 but not shown here. Its note text is
            ' returned only when it is marked permanent, otherwise the result is an empty string.
            Using noteInfo As New NoteForm(25, DatabaseApplication, Config.Country, Nothing, Nothing, Nothing)
                If noteInfo.IsPermanentNote Then
                    note = noteInfo.GetSetNote
                End If
            End Using
            Return note
        End Function

        ''' <summary>
        ''' Derived classes override this to give their own icon. The base version returns the
        ''' application icon from resources.
        ''' </summary>
        Public Overridable Function GetOperationIcon() As System.Drawing.Icon
            Return CType(RM.GetObject("IconApp", System.Globalization.CultureInfo.InvariantCulture), System.Drawing.Icon)
        End Function

#End Region

#Region " Public Properties "

        ''' <summary>
        ''' Flags that tune an operation's behaviour. InitOSS sets IsOSSOperation, and
        ''' DeleteOperation reads HasPayment to decide whether to reset payment.
        ''' </summary>
        Public Structure TOperationOptions
            Public HasPayment As Boolean
            Public PaintQtty As Boolean
            Public SplitLots As Boolean
            Public IgnoreLots As Boolean
            Public ReadOnlyLots As Boolean
            Public ApplyPriceRules As Boolean
            Public DoNotApplyDiscount As Boolean
            Public PurchasePriceMatters As Boolean
            Public ValidatePartnerDues As Boolean
            Public POSMode As Boolean
            Public TransferPriceOut As Boolean
            Public IsAdvancedDelivery As Boolean
            Public IsOSSOperation As Boolean
        End Structure

#End Region


        Protected Enum EnVATType
            VATIn
            VATOut
        End Enum

        ''' <summary>
        ''' Carries one row's stock update: the object and good, the quantity to change, the lot
        ''' identity and price, and the current store and consignation quantities.
        ''' </summary>
        Public Structure StoreRow
            Public rowIndex As Integer
            Public objectID As Integer
            Public goodID As Integer
            Public goodName As String
            Public qttyToUpdate As Double
            Public lotName As String
            Public lotPrice As Double
            Public lotID As Integer
            Public storeQtty As Double
            Public consigQtty As Double
            Public GoodType As Common.CommonModule.GoodType
        End Structure

        Public Delegate Sub DocumentTotalChangedEventHandler()

        Public Delegate Sub OperationSavingProgressChangedEventHandler(e As ProgressChangedEventArgs)

        Public Delegate Sub nextDocNumberEventHandler(number As Integer)

    End Class
End Namespace
