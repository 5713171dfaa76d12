' Turns the operation form's user actions into changes on the current operation and its grid. The
' actions are adding goods from a table or a picked list, applying price rules, launching an
' external barcode printing program, filling the header fields and re-dating a saved document.
' Most members read and write the shared m_operation object. The m_goods, m_partners, m_objects,
' m_users and m_currency lists must be created by InitNomenclatures before the goods-adding and
' header-filling methods look anything up. The AddSelectedGoods overloads follow the same path for
' each good: build an OperationData, let the overridable hooks adjust it, write it to the
' operation table, then refresh the grid state, the totals and the duplicate check.
Option Explicit On

Imports System.Drawing.Drawing2D
Imports Telbebex.Common
Imports Telbebex.Common.CommonModule
Imports Telbebex.Common.Crypto
Imports Telbebex.Controls
Imports Telbebex.Data
Imports Telbebex.Documents
Imports Telbebex.Nomenclatures
Imports Telbebex.Operations.PriceRules
Imports Telbebex.Reports
Imports Telbebex.Resources
Imports Telbebex.Setup
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Globalization.CultureInfo
Imports System.IO
Imports System.Runtime.InteropServices

Namespace Operations

    Partial Public Class OperationsForm
        Inherits MIForm

        ''' <summary>
        ''' Passes the current database connection settings to an external barcode program, then
        ''' starts it for this document. Nothing happens if the program's install path does not
        ''' exist. Any failure, either writing settings or starting the program, is silently
        ''' ignored.
        ''' </summary>
        Protected Overridable Sub PrintBarcode()
            Try
                Dim path = GetBarcodePrinterProInstallPath()
                If IO.File.Exists(path) Then
                    Dim barcodeRegisterKey As String
                    Dim barcodeRegisterValue As String = String.Empty
                    barcodeRegisterKey = "HKEY_LOCAL_MACHINE\SOFTWARE\Telbebex\Barcode Printer Pro"
                    Try
                        ' barcodeRegisterValue holds the registry value name, not the value. Every
                        ' setting is passed through EncryptText before it is stored. The database
                        ' type is stored as its integer enum value turned into text.
                        barcodeRegisterValue = "WHPdatabasetype"
                        My.Computer.Registry.SetValue(barcodeRegisterKey, barcodeRegisterValue, EncryptText(CInt(m_operation.Config.DatabaseType).ToString))
                        barcodeRegisterValue = "WHPdatabasepath"
                        My.Computer.Registry.SetValue(barcodeRegisterKey, barcodeRegisterValue, EncryptText(m_operation.Config.DatabasePath))
                        barcodeRegisterValue = "WHPdatabasename"
                        My.Computer.Registry.SetValue(barcodeRegisterKey, barcodeRegisterValue, EncryptText(m_operation.Config.DatabaseName))
                        barcodeRegisterValue = "WHPservername"
                        My.Computer.Registry.SetValue(barcodeRegisterKey, barcodeRegisterValue, EncryptText(m_operation.Config.ServerName))
                        barcodeRegisterValue = "WHPusername"
                        My.Computer.Registry.SetValue(barcodeRegisterKey, barcodeRegisterValue, EncryptText(m_operation.Config.UserName))
                        barcodeRegisterValue = "WHPuserpassword"
                        My.Computer.Registry.SetValue(barcodeRegisterKey, barcodeRegisterValue, EncryptText(m_operation.Config.UserPassword))
                    Catch
                    End Try
                    ' The operation type (as a number) and the document number go to the program
                    ' as space-separated command-line arguments.
                    Shell(path & " " & CStr(m_operation.OperType) & " " & m_operation.DocNumber)
                End If
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Only an operation in Edit state can be re-dated. In other states the call does nothing.
        ''' Cancelling the calendar dialog leaves DocDate as it is.
        ''' </summary>
        Protected Overridable Sub ChangeDateForSavedOperation()
            If (m_operation.OperState = CommonModule.TOperationState.Edit) Then
                Dim docCalendarForm As New CalendarForm()
                If (docCalendarForm.ShowDialog() = DialogResult.OK) Then
                    ' Only the date part of the picked value is kept, so the stored document date
                    ' has no time of day. The caption is rebuilt because it shows the document
                    ' date.
                    m_operation.DocDate = docCalendarForm.MyCalendar.Date.Date
                    lblCaption.Text = m_operation.GetCaptionText()
                End If
                docCalendarForm.Dispose()
            End If
        End Sub

#Region "Price rules"
        ''' <summary>
        ''' Runs the side effects of the loaded price rule results, then applies the rules, either
        ''' directly or after the user confirms a preview. Returns False only when a result asks to
        ''' stop the operation. It returns True when no rules load, and also when the user cancels
        ''' the preview without applying anything.
        ''' </summary>
        Protected Function ProcessPriceRules() As Boolean
            If m_operation.LoadPriceRules Then
                Dim frmRules As New PriceRulesPreview(m_operation.DatabaseApplication, m_operation.DatabaseReplication, m_operation.Config, m_operation.OperType)
                frmRules.PRParameter = m_operation.PriceRulesParam
                frmRules.PRResults = m_operation.PriceRulesResults
                ' Results are handled in list order. A StopOperation result ends the loop at once,
                ' so any results after it get no message, email or sound.
                For Each prResult As PRInterpretator.TResultStructure In m_operation.PriceRulesResults
                    Select Case prResult.RuleResult
                        Case PRInterpretator.Result.StopOperation
                            MIMessageBox.Show(prResult.Message, m_operation.GetResourceString("strWarning"), MIMessageBox.MIMessageBoxButtons.OK,
                                                MIMessageBox.MIMessageBoxIcon.None)
                            ' The preview form is disposed here because this early return skips
                            ' the Dispose at the end.
                            frmRules.Dispose()
                            Return False
                        ' ExitRules shows its message like a warning but does not leave the loop.
                        ' The later results are still processed.
                        Case PRInterpretator.Result.ExitRules
                            MIMessageBox.Show(prResult.Message, m_operation.GetResourceString("strWarning"), MIMessageBox.MIMessageBoxButtons.OK,
                                                MIMessageBox.MIMessageBoxIcon.None)
                        Case PRInterpretator.Result.Message
                            MIMessageBox.Show(prResult.Message, m_operation.GetResourceString("strWarning"), MIMessageBox.MIMessageBoxButtons.OK,
                                                MIMessageBox.MIMessageBoxIcon.Information)
                        Case PRInterpretator.Result.Email
                            SendEmail(prResult.Message)
                        Case PRInterpretator.Result.CreateOperation
                            ' These flags only record what the rules asked for. The code that
                            ' creates the follow-up operation or advance payment reads them
                            ' elsewhere.
                            Me.createNewOperationFlag = True
                        Case PRInterpretator.Result.Payment
                            Me.m_operation.HasAdvancePaymentFromPriceRule = True
                            ' An advance payment is flagged for creation only when the rule
                            ' parameters carry no payment transaction yet (value 0).
                            If Me.m_operation.PriceRulesParam.PaymentTransaction = 0 Then
                                Me.createAdvancedPaymentFlag = True
                            End If
                        Case PRInterpretator.Result.PlayWAV
                            PlayWAVFile(prResult.Message)
                    End Select
                Next
                ' Reset first so that a cancelled preview leaves the rules marked as not
                ' confirmed.
                m_operation.PriceRulesConfirmed = False
                If m_operation.ShowPriceRulesPreview Then
                    If frmRules.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        m_operation.PriceRulesConfirmed = True
                        m_operation.ApplyPriceRules()
                    End If
                Else
                    m_operation.PriceRulesConfirmed = True
                    m_operation.ApplyPriceRules()
                End If

                frmRules.Dispose()
            End If
            Return True
        End Function

        ''' <summary>
        ''' Parses a rule's email script of the form "recipient|message". Everything before the
        ''' first "|" becomes the recipient and everything after it becomes the message. For
        ''' example, "a@b|Low stock" gives recipient "a@b" and message "Low stock". A script without
        ''' "|" leaves both empty. The sender comes from the default registration record.
        ''' </summary>
        Sub SendEmail(ByVal Script As String)

            Dim strEmailTo As String = String.Empty
            Dim strEmailFrom As String = String.Empty
            Dim strMessage As String = String.Empty
            Dim nPosition As Integer

            nPosition = Script.IndexOf("|")
            strEmailFrom = GetRegistrationMail.Trim
            If nPosition > -1 Then
                strEmailTo = Script.Substring(0, nPosition)
                strMessage = Script.Substring(nPosition + 1)
            End If
        End Sub

        ''' <summary>
        ''' Plays a sound file named by a price rule. A missing file shows a warning instead of an
        ''' error. Any other exception is reported through ErrorReport rather than passed to the
        ''' caller.
        ''' </summary>
        Public Sub PlayWAVFile(ByVal filePath As String)
            Try
                If System.IO.File.Exists(filePath) Then
                    Dim player As New System.Media.SoundPlayer(filePath)
                    ' Load reads the whole file synchronously, so a bad WAV fails here inside the
                    ' Try before Play is reached.
                    player.Load()
                    player.Play()
                    player.Dispose()
                Else
                    MIMessageBox.Show(m_operation.GetResourceString("strFileNotExists"), m_operation.GetResourceString("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                End If
            Catch ex As Exception
                ErrorReport.ShowError(ex, "OperationsForm.PlayWAVFile()", "")
            End Try
        End Sub

        ''' <summary>
        ''' Returns the email of the registration row marked as default, or a fixed fallback
        ''' address. The fallback is used when the query fails, returns nothing, or returns only
        ''' whitespace.
        ''' </summary>
        Private Function GetRegistrationMail() As String
            Dim uMail As String = String.Empty
            ' IsDefault is compared with -1, the value Visual Basic uses for True.
            Dim strSQLString As String = "SELECT email FROM Registration WHERE IsDefault = -1"
            Try
                ' CStr fails on a DBNull result. The Catch reports that, uMail stays empty, and
                ' the fallback below applies.
                uMail = CStr(m_operation.DatabaseReplication.ExecuteScalar(strSQLString))
            Catch ex As Exception
                ErrorReport.ShowError(ex, "OperationsForm.GetRegistrationMail()", "")
            End Try
            If uMail Is Nothing OrElse String.IsNullOrEmpty(uMail.Trim()) Then
                uMail = "mail@shop.example"
            End If

            Return uMail
        End Function
#End Region

        ''' <summary>
        ''' Fills the partner, object and operator boxes from the operation according to its state.
        ''' It then disables whichever boxes the operator lock mode fixes. A new operation may get
        ''' the last partner pre-filled. Every other state shows the stored names and recalculates
        ''' the totals.
        ''' </summary>
        Protected Overridable Sub FillOperationFields()
            Select Case m_operation.OperState
                Case CommonModule.TOperationState.New
                    'save last selected partner
                    If AutoFillPartner AndAlso _
                        m_operation.PartnerID > 0 AndAlso _
                        m_partners.Find(m_operation.PartnerID) = Nomenclatures.INomenclature.SearchResultsType.srtFullMatch Then
                        ' Pre-filling happens only when AutoFillPartner is on, a partner ID is
                        ' kept and that ID is still found exactly in the partner list.
                        tbPartner.Text = m_partners.Partner.Company.Trim
                        If operatorLock = CommonModule.OperatorLockMode.OperatorLockReadOnly Then
                            ' Under the read-only lock the goods list is not loaded by
                            ' LoadNomenclatures for a new operation. It is loaded here once the
                            ' partner is known, with the partner's output price setting.
                            SetDisplayPriceOut()
                            LoadGoods(False)
                        End If
                        tbPartner.Focus()

                        ' A Tab keystroke is sent so focus moves on from the partner box, as it
                        ' would after typing a partner by hand.
                        SendKeys.SendWait("{TAB}")
                    End If
                    Select Case operatorLock
                        Case CommonModule.OperatorLockMode.OperatorLockSet
                            m_operation.FillOperator(m_operation.Config.ActiveUserID)
                            tbOperator.Text = m_operation.OperatorName
                        Case CommonModule.OperatorLockMode.OperatorLockReadOnly
                            ' Under the read-only lock both the object and the operator are forced
                            ' to the configured object ID and the active user, whatever was chosen
                            ' before.
                            m_operation.FillOperatorAndLocation(m_operation.Config.GetObjectID(m_operation.DatabaseApplication, True), m_operation.Config.ActiveUserID)
                            tbObject.Text = m_operation.ObjectName
                            tbOperator.Text = m_operation.OperatorName
                    End Select
                Case TOperationState.Copy, TOperationState.Edit, TOperationState.Transformation, TOperationState.Import, TOperationState.View
                    Select Case operatorLock
                        Case CommonModule.OperatorLockMode.OperatorLockSet
                            m_operation.FillOperator(m_operation.Config.ActiveUserID)
                        Case CommonModule.OperatorLockMode.OperatorLockReadOnly
                            m_operation.FillOperatorAndLocation(m_operation.Config.GetObjectID(m_operation.DatabaseApplication, True), m_operation.Config.ActiveUserID)
                    End Select

                    tbPartner.Text = m_operation.PartnerName
                    tbObject.Text = m_operation.ObjectName
                    tbOperator.Text = m_operation.OperatorName
                    CalculateTotals()
                    'If doc by objects then we can not make copy of it
                    If m_operation.OperState = CommonModule.TOperationState.Edit And m_operation.Config.DocsByObjects Then
                        tbObject.Enabled = False
                    End If
            End Select

            ' This runs for every state, so the lock mode always wins over anything enabled above.
            ' OperatorLockSet fixes only the operator. The read-only lock fixes both the object
            ' and the operator.
            Select Case operatorLock
                Case CommonModule.OperatorLockMode.OperatorLockSet
                    tbOperator.Enabled = False
                Case CommonModule.OperatorLockMode.OperatorLockReadOnly
                    tbObject.Enabled = False
                    tbOperator.Enabled = False
            End Select
        End Sub

        ''' <summary>
        ''' Creates new lookup lists that share the operation's two database connections and its
        ''' configuration. Calling it again replaces the lists and drops any loaded data or current
        ''' selection.
        ''' </summary>
        Protected Sub InitNomenclatures()
            m_goods = New Goods(m_operation.DatabaseApplication, m_operation.DatabaseReplication, m_operation.Config)
            m_partners = New Partners(m_operation.DatabaseApplication, m_operation.DatabaseReplication, m_operation.Config)
            m_objects = New Objects(m_operation.DatabaseApplication, m_operation.DatabaseReplication, m_operation.Config)
            m_users = New Users(m_operation.DatabaseApplication, m_operation.DatabaseReplication, m_operation.Config)
            m_currency = New Currency(m_operation.DatabaseApplication, m_operation.DatabaseReplication, m_operation.Config)
        End Sub

        ''' <summary>
        ''' Builds and loads the lookup lists the form needs. Objects and users are skipped under
        ''' the read-only lock, because FillOperatorAndLocation supplies those values. Goods are
        ''' loaded only for an operation that is not new. For a new one they are loaded later, once
        ''' the partner's prices apply.
        ''' </summary>
        Protected Overridable Sub LoadNomenclatures()
            InitNomenclatures()

            'load Partners nomenclatures
            m_partners.Load()

            'load Currency nomenclatures
            m_currency.Load()

            'load Objects nomenclatures
            If operatorLock <> CommonModule.OperatorLockMode.OperatorLockReadOnly Then
                m_objects.Load()
                'load Operators nomenclatures
                m_users.Load(CLng(m_operation.Config.ActiveUserID))
            End If

            'load Goods nomenclatures
            If m_operation.OperState <> CommonModule.TOperationState.New Then
                SetDisplayPriceOut()
                LoadGoods(False)
            End If
        End Sub

        ''' <summary>
        ''' Replaces the whole operation table with the goods in the given table. That table must
        ''' have GoodID, Quantity, PriceOut, Discount and Measure columns. Quantity, output price
        ''' and discount come from each source row, and every other field comes from the good's
        ''' card. Rows whose GoodID is 0 or not found exactly are skipped.
        ''' </summary>
        Protected Overridable Sub AddSelectedGoods(ByVal operationTable As DataTable)
            Dim opData As OperationData

            opData = New OperationData
            SetOperationData(opData)
            m_operation.OperationTable.Clear()
            ' After Clear, changing the RowNumber auto-increment seed and step to -1 and back to 1
            ' restarts the column's counter, so the rebuilt rows are numbered from 1 again.
            m_operation.OperationTable.Columns("RowNumber").AutoIncrementStep = -1
            m_operation.OperationTable.Columns("RowNumber").AutoIncrementSeed = -1
            m_operation.OperationTable.Columns("RowNumber").AutoIncrementStep = 1
            m_operation.OperationTable.Columns("RowNumber").AutoIncrementSeed = 1

            For Each row As DataRow In operationTable.Rows
                ' The Find lookup is skipped when the good currently held by m_goods already has
                ' this ID.
                If CLng(row("GoodID")) <> 0 AndAlso (m_goods.Good.ID = CLng(row("GoodID")) OrElse m_goods.Find(CLng(row("GoodID"))) = Nomenclatures.INomenclature.SearchResultsType.srtFullMatch) Then
                    ' A fresh opData is created for every row, so no field keeps the previous
                    ' row's value.
                    opData = New OperationData
                    SetOperationData(opData)
                    opData.GoodID = m_goods.Good.ID
                    opData.Code = m_goods.Good.Code
                    opData.Barcode1 = m_goods.Good.BarCode1
                    opData.Catalog1 = m_goods.Good.Catalog1
                    opData.Name = m_goods.Good.Name
                    opData.Measure = m_goods.Good.Measure1
                    opData.Quantity = CDbl(row("Quantity"))
                    opData.StoreQuantity = m_goods.Good.Qtty
                    opData.PriceIn = m_goods.Good.PriceIn
                    opData.PriceOut = CDbl(row("PriceOut"))
                    opData.VATValue = m_goods.Good.VATValue
                    opData.Discount = CDbl(row("Discount"))
                    opData.CurrencyID = Currency.DefaultCurrency.ID
                    opData.CurrencyRate = Currency.DefaultCurrency.ExchangeRate
                    opData.Currency = Currency.DefaultCurrency.Currency
                    opData.IsRecipe = m_goods.Good.IsRecipe
                    opData.FixedPrice = m_goods.Good.PriceOut2
                    opData.ItemRatio = m_goods.Good.Ratio
                    opData.IsFixedPrice = (m_goods.Good.Type = CommonModule.GoodType.FixedPrice)
                    opData.GoodType = m_goods.Good.Type
                    ' The override hook runs after the common fields are set, so values it sets
                    ' replace them. It runs before the row is stored.
                    SetSpecificOperationDataValues(opData)
                    m_operation.AddOperationRow(opData)
                    'ASK FOR LABELED ITEMS IMPORT
                    If Len(m_goods.Good.Catalog3) >= 150 AndAlso (m_operation.OperType = CommonModule.TOperType.Sale Or m_operation.OperType = CommonModule.TOperType.TradeShop) Then
                        If Trim(Mid(m_goods.Good.Catalog3, 136, 15)) = "2" Then
                            If CountryGroup(m_operation.Config.Country, TCountryGroups.eCountryGroupLabeledItemsExport) Then
                                ' The scan dialog is shown only when the line has no excise data
                                ' yet.
                                If IsNullOrWhiteSpace(opData.LabeledItemData.Excise) Then
                                    ' labeled items export
                                    Dim objLabeledItemsLabeled As CommonModule.TLabeledItemType = New ExciseLabeling(m_operation.DatabaseReplication, m_operation.Config.Country).ShowDatamatrixForm(CType(opData.GoodType, CommonModule.GoodType))
                                    ' Cancelling the scan (LabelType None) sets the quantity to 0.
                                    ' Otherwise the scanned quantity is used.
                                    If objLabeledItemsLabeled.LabelType = eLabeledItemsType.None Then
                                        opData.Quantity = 0
                                    Else
                                        opData.Quantity = objLabeledItemsLabeled.Quantity
                                        If m_operation.Config.Country = TCountry.Bulgaria Then
                                            ' When the configured country is Bulgaria, a non-zero
                                            ' MRP from the label replaces the price. For example,
                                            ' MRP 0 with a PriceOut of 2.50 keeps 2.50, while MRP
                                            ' 3.10 sets 3.10.
                                            opData.PriceOut = If(objLabeledItemsLabeled.MRP = 0, opData.PriceOut, objLabeledItemsLabeled.MRP)
                                        End If
                                    End If
                                    If objLabeledItemsLabeled.LabelType = eLabeledItemsType.None Then
                                        ' None is stored as -1 in the line's label data, so a
                                        ' refused scan can be told apart later from a line that
                                        ' was never scanned.
                                        objLabeledItemsLabeled.LabelType = -1
                                    End If
                                    opData.LabeledItemData = objLabeledItemsLabeled
                                End If
                            End If
                        End If
                    End If
                    ' With lots active, each line starts on the operation's default lot with an
                    ' empty serial number and location.
                    If isLotActive Then
                        opData.Lot = m_operation.GetDefaultLot()
                        opData.SerialNo = String.Empty
                        opData.Location = String.Empty
                    End If

                    If m_operation.Options.SplitLots AndAlso CDbl(row("Quantity")) > 0 Then
                        ' The row just added is the last row of the operation table. Its lots are
                        ' filled for the source row's quantity and measure, and the row is then
                        ' split by lot at that index. Zero or negative quantities are not split.
                        m_operation.FillGoodLots(m_goods.Good.ID, m_goods.Good.Measure1, m_goods.Good.Ratio, CDbl(row("Quantity")), CStr(row("Measure")), m_operation.OperationTable.Rows(m_operation.OperationTable.Rows.Count - 1), False)
                        m_operation.SplitByLots(opData, m_operation.OperationTable.Rows(m_operation.OperationTable.Rows.Count - 1), m_operation.OperationTable.Rows.Count - 1, False)
                    End If
                End If
            Next

            ' An empty row is always appended after the imported lines.
            m_operation.AddEmptyRow()
            ' CInt of the last grid row's GoodID is used as a Boolean. Any non-zero ID means True,
            ' so a new row is allowed only when the grid's last row holds a real good.
            dgView.AllowNewRow = (dgView.RowCount > 0) AndAlso CInt(CType((dgView.Rows(dgView.RowCount - 1).DataBoundItem), DataRowView)("GoodID"))

            If dgView.AllowNewRow Then
                Call RestoreInvalidRow()
            Else
                Call DisableInvalidRow()
            End If
            Call RefreshSummaryLabels()
            Call m_operation.CheckForDuplicatedGoods()
            btnNote.Enabled = BtnNoteEnabled()

            If Not isTouchScreen Then
                ' The event reports the good last looked up in m_goods, which is the last matched
                ' source row.
                RaiseEvent ReportItemValueChanged("good", m_goods.Good)
            End If
        End Sub

        ''' <summary>
        ''' opData is ByRef, so an override can replace the caller's object, for example with its
        ''' own instance. The base version just gives a new default one.
        ''' </summary>
        Protected Overridable Sub SetOperationData(ByRef opData As OperationData)
            opData = New OperationData
        End Sub

        ''' <summary>
        ''' Empty hook for derived forms to set their own fields on each line. Both the table and
        ''' list overloads of AddSelectedGoods call it after the common fields are filled and before
        ''' the line is written.
        ''' </summary>
        Protected Overridable Sub SetSpecificOperationDataValues(ByRef opData As OperationData)
        End Sub

        ''' <summary>
        ''' Writes the given goods into the grid starting at the current row. Each good overwrites
        ''' the row at rowIndex if that row exists, or is appended otherwise, and rowIndex then
        ''' moves down one. For example, with the cursor on row 4 and three goods in a grid of five
        ''' rows, rows 4 and 5 are overwritten and a third row is appended. Entries with ID 0 are
        ''' skipped and do not advance rowIndex.
        ''' </summary>
        Protected Overridable Sub AddSelectedGoods(ByVal goodsRows As ArrayList, Optional ByVal qtty As Double = 0)
            Dim opData As OperationData
            Dim newGood As TGood
            Dim rowIndex As Integer
            Dim opRow As DataRow

            opData = New OperationData
            SetOperationData(opData)
            rowIndex = dgView.CurrentRow.Index

            For Each newGood In goodsRows
                If newGood.ID <> 0 Then
                    opData = New OperationData
                    SetOperationData(opData)
                    opData.GoodID = newGood.ID
                    opData.Code = newGood.Code
                    opData.Barcode1 = newGood.BarCode1
                    opData.Catalog1 = newGood.Catalog1
                    opData.Name = newGood.Name
                    opData.Measure = newGood.Measure1
                    ' A qtty of 0 (the default) means the configured default quantity is used.
                    opData.Quantity = If(qtty = 0, m_operation.Config.DefaultQtty, qtty)
                    opData.StoreQuantity = newGood.Qtty
                    opData.PriceIn = newGood.PriceIn
                    opData.PriceOut = newGood.PriceOut
                    opData.VATValue = newGood.VATValue
                    ' The discount is the currently selected partner's discount, not a discount
                    ' stored on the good.
                    opData.Discount = m_partners.Partner.Discount
                    opData.CurrencyID = Currency.DefaultCurrency.ID
                    opData.CurrencyRate = Currency.DefaultCurrency.ExchangeRate
                    opData.Currency = Currency.DefaultCurrency.Currency
                    opData.IsRecipe = newGood.IsRecipe
                    opData.FixedPrice = newGood.PriceOut2
                    opData.ItemRatio = newGood.Ratio
                    opData.Note = m_operation.GetPermanentNote()
                    opData.IsFixedPrice = (newGood.Type = CommonModule.GoodType.FixedPrice)
                    opData.GoodType = newGood.Type
                    'LabeledItems imports
                    If Len(newGood.Catalog3) >= 150 And (m_operation.OperType = TOperType.Sale Or m_operation.OperType = TOperType.TradeShop) Then
                        If Trim(Mid(newGood.Catalog3, 136, 15)) = "2" Then
                            If CountryGroup(m_operation.Config.Country, TCountryGroups.eCountryGroupLabeledItemsExport) Then
                                If IsNullOrWhiteSpace(opData.LabeledItemData.Excise) Then
                                    ' labeled items export
                                    Dim objLabeledItemLabeled As CommonModule.TLabeledItemType = New ExciseLabeling(m_operation.DatabaseReplication, m_operation.Config.Country).ShowDatamatrixForm(CType(opData.GoodType, CommonModule.GoodType))
                                    If objLabeledItemLabeled.LabelType = eLabeledItemsType.None Then
                                        opData.Quantity = 0
                                    Else
                                        opData.Quantity = objLabeledItemLabeled.Quantity
                                        If m_operation.Config.Country = TCountry.Bulgaria Then
                                            opData.PriceOut = If(objLabeledItemLabeled.MRP = 0, opData.PriceOut, objLabeledItemLabeled.MRP)
                                        End If
                                    End If

                                    If objLabeledItemLabeled.LabelType = eLabeledItemsType.None Then
                                        objLabeledItemLabeled.LabelType = -1
                                    End If
                                    opData.LabeledItemData = objLabeledItemLabeled
                                End If
                            End If
                        End If
                    End If
                    If isLotActive Then
                        opData.Lot = m_operation.GetDefaultLot()
                        ' Non-inventory goods get the lot "NA" instead of the default lot.
                        If IsNonInventoriableItem(newGood.Type) Then
                            opData.Lot = "NA"
                        End If
                        opData.SerialNo = String.Empty
                        opData.Location = String.Empty
                    End If
                    ' The last input price is looked up only for operation tables that have a
                    ' LastPriceIn column.
                    If m_operation.OperationTable.Columns.Contains("LastPriceIn") Then
                        opData.LastPriceIn = m_operation.GetLastPriceIn(newGood.ID)
                    End If

                    SetSpecificOperationDataValues(opData)
                    ' This tests whether rowIndex still points at an existing row.
                    If rowIndex <= dgView.Rows.Count - 1 Then
                        opRow = CType(dgView.Rows(rowIndex).DataBoundItem, DataRowView).Row
                        ' List-change events are switched off while the row is rewritten, so the
                        ' grid does not refresh once per field. ResetBindings(False) then
                        ' refreshes the values once, without rebuilding the columns.
                        Me.BindingSourceOperations.RaiseListChangedEvents = False
                        m_operation.ModifyOperationRow(opRow, opData)
                        Me.BindingSourceOperations.RaiseListChangedEvents = True
                        Me.BindingSourceOperations.ResetBindings(False)
                    Else
                        m_operation.AddOperationRow(opData)
                    End If

                    ' Price correction runs on the row just written, before rowIndex moves on.
                    PriceCorrection(rowIndex)

                    If Me.isTouchScreen AndAlso m_operation.Config.MustLogAdvancedData Then
                        ' The log line reads like "label: 3. Name, 2 kg, 1.5". The row number is
                        ' 1-based. The quantity shown is the qtty argument, not the quantity
                        ' stored on the line.
                        Dim strAddGoodToList As String = String.Format("{0}: {1}. {2}, {3} {4}, {5}",
                                                            m_operation.GetResourceString("strAddGood"),
                                                            rowIndex + 1,
                                                            newGood.Name,
                                                            qtty,
                                                            newGood.Measure1,
                                                            newGood.PriceOut)
                        LogAdvancedData(strAddGoodToList)
                    End If

                    ''Get value from the weigth scales
                    If (opData.Measure = Dictionary.GetResource("strMeasureKg")) And (opData.Barcode1.Contains("w")) Then
                        GetQuantityFromScale()
                    End If

                    rowIndex = rowIndex + 1
                End If
            Next

            ' Same rule as in the table overload: a new row is allowed only when the last grid row
            ' holds a non-zero GoodID.
            dgView.AllowNewRow = (dgView.RowCount > 0) AndAlso CInt(CType((dgView.Rows(dgView.RowCount - 1).DataBoundItem), DataRowView)("GoodID"))

            If dgView.AllowNewRow Then
                Call RestoreInvalidRow()
            Else
                Call DisableInvalidRow()
            End If

            ' When the command line contains "pellara" (any case), an empty row is appended and
            ' locked instead of moving focus to the quantity cell.
            If Command.ToLowerInvariant.Contains("pellara") Then
                m_operation.AddEmptyRow()
                dgView.AllowNewRow = False
                DisableInvalidRow()
            Else
                Call FocusOnCell("Quantity")
            End If
            Call RefreshSummaryLabels()
            m_operation.CheckForDuplicatedGoods()
            btnNote.Enabled = BtnNoteEnabled()
            If Not isTouchScreen Then
                RaiseEvent ReportItemValueChanged("good", m_goods.Good)
            End If
        End Sub

        ''' <summary>
        ''' Adds a single good through the list overload. When lots are split, it may then split the
        ''' new line into lots. The measure is read from the previousRow cell before the good is
        ''' added, and falls back to the resource for pieces when the grid has no Measure column.
        ''' </summary>
        Protected Sub AddSelectedGoods(ByVal goodToAdd As TGood, ByVal qtty As Double, Optional ByVal processLots As Boolean = True)
            Dim goodsList As ArrayList
            Dim measure As String

            goodsList = New ArrayList
            measure = Dictionary.GetResource("strMeasureNumber")
            If dgView.Columns.Contains("Measure") Then
                measure = CStr(dgView.Rows(previousRow).Cells("Measure").Value)
            End If
            goodsList.Add(goodToAdd)
            Call AddSelectedGoods(goodsList, qtty)

            If m_operation.Options.SplitLots Then
                Dim retValue As DialogResult = DialogResult.OK

                Dim quantity As Double
                Dim lot As String
                Dim good As String
                Dim goodID As Integer
                ' EndEdit commits any pending cell edit so that the quantity, lot and name read
                ' below are the stored values.
                dgView.EndEdit()
                quantity = CType((dgView.Rows(previousRow).Cells("Quantity").Value), Double)
                lot = CType((dgView.Rows(previousRow).Cells("LotName").Value), String)
                good = CType((dgView.Rows(previousRow).Cells("Name").Value), String)
                goodID = CInt(CType(dgView.Rows(previousRow).DataBoundItem, DataRowView)("GoodID"))

                ' Lots are filled and split only for a positive quantity with no lot yet, and only
                ' when processLots is True. Callers pass False to leave the line unsplit.
                If quantity > 0 AndAlso lot.Trim = String.Empty Then
                    If processLots Then
                        ' Find moves m_goods to this good so that its measure and ratio are used
                        ' for the lot filling.
                        m_goods.Find(goodID)
                        m_operation.FillGoodLots(goodID, m_goods.Good.Measure1, m_goods.Good.Ratio, quantity, measure, CType(dgView.CurrentRow.DataBoundItem, DataRowView).Row, False)
                        ' The line is read back after FillGoodLots, so the split works on the data
                        ' as it is after the lots were filled.
                        Dim loadedOperationData As OperationData = m_operation.GetOperationRow(CType(dgView.CurrentRow.DataBoundItem, DataRowView).Row)
                        If retValue = DialogResult.OK Then
                            m_operation.SplitByLots(loadedOperationData, CType(dgView.CurrentRow.DataBoundItem, DataRowView).Row, dgView.CurrentRow.Index, False)
                        End If

                    End If
                End If
            End If
        End Sub

#Region " Variables "

#End Region

    End Class

End Namespace
