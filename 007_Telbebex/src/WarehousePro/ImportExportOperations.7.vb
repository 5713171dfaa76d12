Imports Telbebex.Common.CommonModule
Imports Telbebex.Common
Imports Telbebex.Common.Delegates
Imports Telbebex.Controls
Imports Dictionary = Telbebex.Resources.Dictionary

Namespace WarehousePro
Partial Public Class ImportExportOperations
    Inherits MIForm

#Region "Функции за импортиране"

#Region "Основни функции за импортиране"

    ''' <summary>
    ''' Writes every row of the OperationsRelated table into the target database, in one
    ''' transaction. Each row becomes an operations row and, where needed, a documents header and a
    ''' store quantity change. Payments, cash-book data and lot cleanup follow. Nomenclature IDs are
    ''' mapped before each row is written. Returns True when there is no operations log or the whole
    ''' import commits, and False when the table is missing, a stock check fails or an exception is
    ''' caught.
    ''' </summary>
    Private Function ImportData() As Boolean

        ' These two hold the source Acct and OperType of the previous row. A documents header is
        ' written only when the current pair differs from them, so the rows of one document must
        ' follow each other in the table. Otherwise the header is written again. Both start at 0,
        ' and the variable reused later for payments is overwritten there.
        Dim intLastInvoiceAcct As Integer
        Dim intLastOperType As Integer

        ' With no operations log the import counts as done: True is returned before the busy
        ' state, the hashtables or the database are touched.
        If Not operationsLogExists Then
            Return True
        End If

        ' Busy(True) is undone either at the early exit just below or in the Finally block, which
        ' covers every path that enters the Try.
        Busy(True)

        ' Тази хаштаблица съдържа ефективните идентификатори на импортираните стоки.
        htGoods = New Hashtable
        ' Тази хаштаблица съдържа ефективните идентификатори на импортираните контрагенти.
        htPartners = New Hashtable
        ' Тази хаштаблица съдържа ефективните идентификатори на импортираните обекти.
        htObjects = New Hashtable
        ' Тази хаштаблица съдържа ефективните идентификатори на импортираните служители.
        htUsers = New Hashtable
        ' Тази хаштаблица съдържа ефективните идентификатори на импортираните валути.
        htCurrencies = New Hashtable
        ' Тази хаштаблица съдържа ефективните идентификатори на масивите от документи.
        htOperations = New Hashtable
        ' Тази хаш таблица съдържа ефективните идентификатори на импортираните партиди.
        htLots = New Hashtable
        ' Тази хаш таблица са обектите използвани в касова книга.
        htObjectsInCashBook = New Hashtable

        ' В този масив са записани номерата на наличните стоки.
        arrExistingGoodsIDs = New ArrayList
        ' В този масив са записани номерата на неналичните стоки.
        arrNonExistingGoodsIDs = New ArrayList
        ' В този масив са записани номерата на неналичните контрагенти.
        arrNonExistingPartnersIDs = New ArrayList
        ' В този масив са записани номерата на неналичните обекти.
        arrNonExistingObjectsIDs = New ArrayList
        ' В този масив са записани номерата на неналичните служители.
        arrNonExistingUsersIDs = New ArrayList
        ' В този масив са старите ИД-та на нов вид разплащателни операции.
        arrPaymentTypesOldIDs = New ArrayList
        ' В този масив са новите ИД-та на нов вид разплащателни операции.
        arrPaymentTypesNewIDs = New ArrayList

        ' The whole import is driven by OperationsRelated. Without it the user is told and False
        ' is returned. Busy is cleared by hand here because this exit lies before the Try, so its
        ' Finally would not run.
        If IsNothing(dsImportExport.Tables("OperationsRelated")) Then
            MIMessageBox.Show(Dictionary.GetResource("strImportImpossible1"), Dictionary.GetResource("strImportCaption"),
                            MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Information)
            Busy(False)
            Return False
        End If

        Dim strSQL As String
        Dim strPrefix As String
        Dim intOperationsCount As Integer
        ' Left untyped because ExecuteScalar returns DBNull when no row of the queried types
        ' exists yet, and the code checks for that before converting.
        Dim nextNumber

        ' Брояч по-записите в таблица OperationsRelated
        Dim i As Integer = 0

        ' These three Boolean flag columns live on OperationsRelated only for the length of the
        ' import. They are found or added here and removed again after the commit.
        Dim columnIsItemsUpdated As DataColumn
        Dim columnIsPartnersUpdated As DataColumn
        Dim columnIsObjectsUpdated As DataColumn

        ' If a column named IsUpdated is present, the three flag columns are taken as they stand
        ' and are not created. Otherwise each one is reused if present, or added with a default of
        ' False.
        If dsImportExport.Tables("OperationsRelated").Columns.Contains("IsUpdated") Then
            columnIsItemsUpdated = dsImportExport.Tables("OperationsRelated").Columns("IsItemsUpdated")

            columnIsPartnersUpdated = dsImportExport.Tables("OperationsRelated").Columns("IsPartnersUpdated")

            columnIsObjectsUpdated = dsImportExport.Tables("OperationsRelated").Columns("IsObjectsUpdated")
        Else
            If dsImportExport.Tables("OperationsRelated").Columns.Contains("IsItemsUpdated") Then
                columnIsItemsUpdated = dsImportExport.Tables("OperationsRelated").Columns("IsItemsUpdated")
            Else
                ' DefaultValue is set only after Add, so rows already in the table hold DBNull in
                ' the new column. The reset loop below is what gives them False.
                columnIsItemsUpdated = dsImportExport.Tables("OperationsRelated").Columns.Add("IsItemsUpdated", GetType(System.Boolean))
                columnIsItemsUpdated.DefaultValue = False
            End If

            If dsImportExport.Tables("OperationsRelated").Columns.Contains("IsPartnersUpdated") Then
                columnIsPartnersUpdated = dsImportExport.Tables("OperationsRelated").Columns("IsPartnersUpdated")
            Else
                columnIsPartnersUpdated = dsImportExport.Tables("OperationsRelated").Columns.Add("IsPartnersUpdated", GetType(System.Boolean))
                columnIsPartnersUpdated.DefaultValue = False
            End If

            If dsImportExport.Tables("OperationsRelated").Columns.Contains("IsObjectsUpdated") Then
                columnIsObjectsUpdated = dsImportExport.Tables("OperationsRelated").Columns("IsObjectsUpdated")
            Else
                columnIsObjectsUpdated = dsImportExport.Tables("OperationsRelated").Columns.Add("IsObjectsUpdated", GetType(System.Boolean))
                columnIsObjectsUpdated.DefaultValue = False
            End If
        End If

        ' Задаваме стойности на нововъведената колона по подразбиране
        For Each drRelatedOps As DataRow In dsImportExport.Tables("OperationsRelated").Rows
            ' Задаваме стойности, които показват, че не е създаден или променен елемент от номенклатурата
            drRelatedOps("IsItemsUpdated") = False
            ' Every row is reset, including rows whose flag columns already existed, so no flag
            ' value from an earlier run carries into this one.
            drRelatedOps("IsPartnersUpdated") = False
            drRelatedOps("IsObjectsUpdated") = False
        Next


        ' Everything from here to CommitTransaction shares one transaction. A failed stock check,
        ' or any caught exception other than a connection failure, rolls the whole import back, so
        ' the target never keeps part of it.
        dbApplication.BeginTransaction()

        Try
            ' Извикваме делегат за промяна на прогреса и текста в долния статус бар  на MDI родителя
            ' (това се прави с цел визуализация)
            SetMDIStatus.Invoke(Dictionary.GetResource("strImportData"))

            ' Импортираме всички възможни нови видове разплащателни операции
            ImportPaymentTypes(dsImportExport)

            ' Обновяване или създаване на обектите преди да се импортира аналитичната част на документите
            For Each drRelatedOps As DataRow In dsImportExport.Tables("OperationsRelated").Rows
                ' Objects are processed for every row, including the type 7 rows skipped later,
                ' before any operation is written. Object IDs used by numbering, store updates and
                ' payments are then already settled.
                ProcessObjects(drRelatedOps, False)
            Next

            ' На този етам сме сигурни, че номенклатурите от импортираната база
            ' и от масовата операция са едни и същи и няма да се сгрешат данните в таблиците на операциите
            ' с оглед на фокта, че всеки документ може да съдържа различни количества от една и съща стока.

            For Each drRelatedOps As DataRow In dsImportExport.Tables("OperationsRelated").Rows

                ' Проверка дали текущият запис не касае Сторно фактура. Пропускаме този запис,
                ' Тъй като тази операция не съществува в производството на програмата и няма
                ' да съществува, след промяна в концепцията
                If Val(drRelatedOps.Item("operations_OperType")) = 7 Then
                    ' Type 7 rows are never inserted by this loop; they reach the database only
                    ' through the type 8 matching further down. The counter still advances, so the
                    ' progress percentage keeps counting them.
                    i += 1
                    Continue For
                End If

                ' Обновяване на номенклатурите
                ProcessGoods(drRelatedOps, False)
                ' These calls run before the insert for the same row. The insert copies GoodID,
                ' PartnerID, ObjectID and the rest straight from the row, so the IDs must be
                ' brought into line first.
                ProcessPartners(drRelatedOps, False)
                ProcessUsers(drRelatedOps, False)
                ProcessCurrencies(drRelatedOps, False)
                ' Lots are processed only when lot tracking is on, which matches the lot columns
                ' written into the insert below.
                If config.Lot Then
                    ProcessLots(drRelatedOps, False)
                End If

                Dim intSign As Integer = CInt(drRelatedOps("Operations_Sign"))
                Dim strAcctKey As String = drRelatedOps("operations_OperType").ToString & "_" & _
                    drRelatedOps("operations_Acct").ToString

                ' htOperations maps a source key "OperType_Acct" to the number used in the target.
                ' The first row of a source document allocates a new number, and later rows with
                ' the same key reuse it, so all lines of a document share one Acct. Example:
                ' source type 3, number 12, target already holding type 3 up to 40. The query
                ' returns 41, "3_12" maps to 41, and every later row of that document gets 41.
                If Not htOperations.Contains(strAcctKey) Then
                    ' Ако все още не е обработван нито документ от съответния вид,
                    ' то в базата все още няма нито един документ от този вид,
                    ' т.е. номерацията започва от 1 или поновяващия се номер.
                    Dim operType As String = String.Empty

                    ' Ако това е сторно или рекламация, намираме следващия свободен номер
                    ' като прибавим обема на двата вида. Същото правим за ПКО и РКО.
                    Dim dOperType As Double = Val(drRelatedOps("operations_OperType"))
                    ' The IN list sets which counters are shared. Transfer and TransferOut are
                    ' queried together, so both draw from one sequence. WPCashPlus takes its next
                    ' number from CashOut rows, and WPReturnFromInvoice takes it from
                    ' PurchaseWithInvoice rows.
                    If dOperType = Common.CommonModule.TOperType.Transfer OrElse dOperType = Common.CommonModule.TOperType.TransferOut Then
                        ' Сторно и Рекламация
                        operType = CInt(Common.CommonModule.TOperType.Transfer) & "," & CInt(Common.CommonModule.TOperType.TransferOut)
                    ElseIf dOperType = Common.CommonModule.TOperType.WPCashPlus Then
                        ' КИ
                        operType = CInt(Common.CommonModule.TOperType.CashOut) & ""
                    ElseIf dOperType = Common.CommonModule.TOperType.WPReturnFromInvoice Then
                        ' Фактурен Сторно
                        operType = CInt(Common.CommonModule.TOperType.PurchaseWithInvoice) & ""
                    Else
                        ' Any other type is numbered only against rows of its own type, optionally
                        ' narrowed to the row's object when DocsByObjects is set.
                        operType = drRelatedOps("operations_OperType").ToString
                    End If

                    ' Проверяваме максимален свободен номер в операциите от този вид.
                    strSQL = "SELECT MAX(Acct)+1 FROM operations WHERE OperType IN (" & operType & ")"

                    ' Настройки: Номерата на документите от един вид се водят поотделно за 
                    ' всеки обект или един общ брояч за всички обекти и контрагенти.
                    If config.DocsByObjects Then
                        ' Брояч за всеки обект.
                        strSQL &= " AND ObjectID=" & drRelatedOps("operations_ObjectID").ToString
                    Else
                        ' За всички обекти и контрагенти.
                    End If

                    ' Следващия номер на операция от същия вид
                    nextNumber = dbApplication.ExecuteScalar(strSQL)

                    ' Проверка дали съществува поне един документ от даден вид или не
                    If IsDBNull(nextNumber) Then
                        ' Тази проверка се прави, за да се реши куда да започне броене на Ордерите.
                        intOperationsCount = 1
                    Else
                        ' DBNull means no matching row exists yet, in the whole table or in this
                        ' object when DocsByObjects is set, so numbering starts at 1. Otherwise
                        ' MAX(Acct)+1 is used unchanged.
                        intOperationsCount = CType(nextNumber, Integer)
                    End If

                    ' Префикса на документите
                    strPrefix = GetPrefix( _
                        CType(drRelatedOps("operations_OperType"), CommonModule.TOperType))

                    ' Увеличаваме следващия номер на ордер от съответния вид на операцията
                    strSQL = "INSERT INTO nextacct (NextAcct) VALUES ('" & strPrefix & intOperationsCount.ToString & "')"
                    ' The allocated number, preceded by the type's prefix from GetPrefix, goes
                    ' into nextacct once per source document. This happens before any operations
                    ' row carrying that number is inserted.
                    dbApplication.ExecuteNonQuery(strSQL)

                    ' Запис на следващия свободен номер в съответния списък INSERT
                    If Val(drRelatedOps("operations_OperType")) = CommonModule.TOperType.Transfer Or Val(drRelatedOps("operations_OperType")) = CommonModule.TOperType.TransferOut Then
                        ' Това е Сторно
                        ' Записваме следващия номер на ордер и за двата вида операции
                        ' Същото за Рекламации
                        strAcctKey = Val(CommonModule.TOperType.Transfer) & "_" & drRelatedOps("operations_Acct").ToString
                        ' For Transfer and TransferOut both keys get the same number. A later row
                        ' of the other type with the same source Acct then finds its key and
                        ' reuses the number instead of allocating a second one.
                        htOperations.Add(strAcctKey, intOperationsCount)

                        strAcctKey = Val(CommonModule.TOperType.TransferOut) & "_" & drRelatedOps("operations_Acct").ToString
                        htOperations.Add(strAcctKey, intOperationsCount)
                    Else
                        htOperations.Add(strAcctKey, intOperationsCount)
                    End If
                Else
                    ' A document already seen takes its stored number, so no further MAX query or
                    ' nextacct row is produced for it.
                    intOperationsCount = CType(htOperations(strAcctKey), Integer)
                End If

                ' Creating a new insert operation SQL Command
                If CInt(drRelatedOps.Item("operations_OperType")) = 16 Then
                    ' Type 16 rows are stored as type 2 with Sign fixed at -1, whatever sign the
                    ' source row carried. The store change further down negates the quantity in
                    ' the same way.
                    strSQL = "INSERT INTO operations (OperType, Acct, GoodID, PartnerID, ObjectID, OperatorID, Qtty, Sign, " & _
                        "PriceIn, PriceOut, VATIn, VATOut, Discount, CurrencyID, CurrencyRate, [Date], Lot, LotID, [Note], " & _
                        "SrcDocID, UserID, UserRealTime) " & _
                        " VALUES (2, " & _
                        intOperationsCount.ToString & ", " & _
                        drRelatedOps.Item("operations_GoodID").ToString() & ", " & _
                        drRelatedOps.Item("operations_PartnerID").ToString() & ", " & _
                        drRelatedOps.Item("operations_ObjectID").ToString() & ", " & _
                        drRelatedOps.Item("operations_OperatorID").ToString() & ", " & _
                        drRelatedOps.Item("operations_Qtty").ToString() & ", " & _
                        "-1, " & _
                        drRelatedOps.Item("operations_PriceIn").ToString() & ", " & _
                        drRelatedOps.Item("operations_PriceOut").ToString() & ", " & _
                        drRelatedOps.Item("operations_VATIn").ToString() & ", " & _
                        drRelatedOps.Item("operations_VATOut").ToString() & ", " & _
                        drRelatedOps.Item("operations_Discount").ToString() & ", " & _
                        drRelatedOps.Item("operations_CurrencyID").ToString() & ", " & _
                        drRelatedOps.Item("currencies_ExchangeRate").ToString() & ", " & _
                        "'" & Format(CDate(drRelatedOps.Item("operations_Date")), "yyyy-MM-dd") & "',"
                ElseIf CInt(drRelatedOps.Item("operations_OperType")) = 42 Then
                    ' Type 42 rows are stored as type 1 with Sign fixed at 1, and the store change
                    ' further down uses the positive quantity.
                    strSQL = "INSERT INTO operations (OperType, Acct, GoodID, PartnerID, ObjectID, OperatorID, Qtty, Sign, " & _
                        "PriceIn, PriceOut, VATIn, VATOut, Discount, CurrencyID, CurrencyRate, [Date], Lot, LotID, [Note], " & _
                        "SrcDocID, UserID, UserRealTime) " & _
                        " VALUES (1, " & _
                        intOperationsCount.ToString & ", " & _
                        drRelatedOps.Item("operations_GoodID").ToString() & ", " & _
                        drRelatedOps.Item("operations_PartnerID").ToString() & ", " & _
                        drRelatedOps.Item("operations_ObjectID").ToString() & ", " & _
                        drRelatedOps.Item("operations_OperatorID").ToString() & ", " & _
                        drRelatedOps.Item("operations_Qtty").ToString() & ", " & _
                        "1, " & _
                        drRelatedOps.Item("operations_PriceIn").ToString() & ", " & _
                        drRelatedOps.Item("operations_PriceOut").ToString() & ", " & _
                        drRelatedOps.Item("operations_VATIn").ToString() & ", " & _
                        drRelatedOps.Item("operations_VATOut").ToString() & ", " & _
                        drRelatedOps.Item("operations_Discount").ToString() & ", " & _
                        drRelatedOps.Item("operations_CurrencyID").ToString() & ", " & _
                        drRelatedOps.Item("currencies_ExchangeRate").ToString() & ", " & _
                        "'" & Format(CDate(drRelatedOps.Item("operations_Date")), "yyyy-MM-dd") & "',"
                Else
                    ' All other rows keep their own OperType and Sign. Values are placed as the
                    ' row's text form, and the operation Date is cut to yyyy-MM-dd, so its time of
                    ' day is not kept.
                    strSQL = "INSERT INTO operations (OperType, Acct, GoodID, PartnerID, ObjectID, OperatorID, Qtty, Sign, " & _
                        "PriceIn, PriceOut, VATIn, VATOut, Discount, CurrencyID, CurrencyRate, [Date], Lot, LotID, [Note], " & _
                        "SrcDocID, UserID, UserRealTime) " & _
                        " VALUES (" & _
                        drRelatedOps.Item("operations_OperType").ToString() & ", " & _
                        intOperationsCount.ToString & ", " & _
                        drRelatedOps.Item("operations_GoodID").ToString() & ", " & _
                        drRelatedOps.Item("operations_PartnerID").ToString() & ", " & _
                        drRelatedOps.Item("operations_ObjectID").ToString() & ", " & _
                        drRelatedOps.Item("operations_OperatorID").ToString() & ", " & _
                        drRelatedOps.Item("operations_Qtty").ToString() & ", " & _
                        drRelatedOps.Item("operations_Sign").ToString() & ", " & _
                        drRelatedOps.Item("operations_PriceIn").ToString() & ", " & _
                        drRelatedOps.Item("operations_PriceOut").ToString() & ", " & _
                        drRelatedOps.Item("operations_VATIn").ToString() & ", " & _
                        drRelatedOps.Item("operations_VATOut").ToString() & ", " & _
                        drRelatedOps.Item("operations_Discount").ToString() & ", " & _
                        drRelatedOps.Item("operations_CurrencyID").ToString() & ", " & _
                        drRelatedOps.Item("currencies_ExchangeRate").ToString() & ", " & _
                        "'" & Format(CDate(drRelatedOps.Item("operations_Date")), "yyyy-MM-dd") & "',"
                End If

                ' Lot and LotID come next in the column list, so each branch adds exactly those
                ' two values. Lots off gives a blank lot and LotID 1. A source with a LotID column
                ' gives the row's lot and LotID. A source without that column gives the row's lot
                ' with LotID 1.
                If Not config.Lot Then 'No need to separate the current qtty by lots
                    strSQL &= " ' ', 1, "
                Else
                    If dsImportExport.Tables("OperationsRelated").Columns.Contains("operations_LotID") Then
                        'Lotted Nomenclature
                        strSQL &= "'" & AvoidNullText(drRelatedOps.Item("operations_Lot").ToString) & "', "
                        strSQL &= " " & drRelatedOps.Item("operations_LotID").ToString & ", "
                    Else
                        'Pre-lotted Nomenclatures
                        strSQL &= "'" & AvoidNullText(drRelatedOps.Item("operations_Lot").ToString) & "', 1, "
                    End If
                End If

                ' The statement closes with Note, SrcDocID, UserID and UserRealTime. Free text
                ' goes through AvoidNullText before quoting, and UserRealTime keeps seconds,
                ' unlike the operation Date.
                strSQL &= "'" & AvoidNullText(drRelatedOps.Item("operations_Note").ToString()) & "', " & _
                    drRelatedOps.Item("operations_SrcDocID").ToString() & ", " & _
                    drRelatedOps.Item("operations_UserID").ToString() & ", " & _
                    "'" & Format(CDate(drRelatedOps.Item("operations_UserRealTime")), _
                                "yyyy-MM-dd HH:mm:ss") & "')"
                ' Each processed source row yields exactly one operations row here. For type 8 the
                ' block below may add one more under the same number.
                dbApplication.ExecuteNonQuery(strSQL)

                ' Signed stock change for the current row, set further down and reused for the
                ' matched type 7 row.
                Dim qtty As Double

                'Retur from invoice with customer
                If Val(drRelatedOps.Item("operations_OperType")) = 8 Then
                    ' Find the correspondive return invoice and insert the related costs,
                    ' if there are some
                    For Each drRelation As DataRow In dsImportExport.Tables("OperationsRelated").Rows
                        ' For a type 8 row the table is scanned for the first type 7 row with the
                        ' same source Acct and GoodID. That row is inserted as Transfer with the
                        ' type 8 row's target number, so it lands in the same target document.
                        ' Exit For means a second such row is ignored.
                        If drRelatedOps.Item("operations_Acct").ToString = drRelation.Item("operations_Acct").ToString AndAlso _
                            CInt(drRelation.Item("operations_OperType")) = 7 AndAlso _
                            drRelatedOps.Item("operations_GoodID").ToString = drRelation.Item("operations_GoodID").ToString Then
                            ' Creating a new insert operation SQL Command for the transport discount of the credit note
                            strSQL = "INSERT INTO operations (OperType, Acct, GoodID, PartnerID, ObjectID, OperatorID, Qtty, Sign, " & _
                                "PriceIn, PriceOut, VATIn, VATOut, Discount, CurrencyID, CurrencyRate, [Date], Lot, LotID, [Note], " & _
                                "SrcDocID, UserID, UserRealTime) " & _
                                " VALUES (" & _
                                CInt(Common.CommonModule.TOperType.Transfer) & ", " & _
                                intOperationsCount.ToString & ", " & _
                                drRelation.Item("operations_GoodID").ToString() & ", " & _
                                drRelation.Item("operations_PartnerID").ToString() & ", " & _
                                drRelation.Item("operations_ObjectID").ToString() & ", " & _
                                drRelation.Item("operations_OperatorID").ToString() & ", " & _
                                drRelation.Item("operations_Qtty").ToString() & ", " & _
                                drRelation.Item("operations_Sign").ToString() & ", " & _
                                drRelation.Item("operations_PriceIn").ToString() & ", " & _
                                drRelation.Item("operations_PriceOut").ToString() & ", " & _
                                drRelation.Item("operations_VATIn").ToString() & ", " & _
                                drRelation.Item("operations_VATOut").ToString() & ", " & _
                                drRelation.Item("operations_Discount").ToString() & ", " & _
                                drRelation.Item("operations_CurrencyID").ToString() & ", " & _
                                drRelation.Item("currencies_ExchangeRate").ToString() & ", " & _
                                "'" & Format(CDate(drRelation.Item("operations_Date")), "yyyy-MM-dd") & "',"

                            ' Same lot rules as for the main row, but read from the matched type 7
                            ' row.
                            If Not config.Lot Then 'No need to separate the current qtty by lots
                                strSQL &= " ' ', 1, "
                            Else
                                If dsImportExport.Tables("OperationsRelated").Columns.Contains("operations_LotID") Then
                                    'Lotted Nomenclature
                                    strSQL &= "'" & AvoidNullText(drRelation.Item("operations_Lot").ToString) & "', "
                                    strSQL &= " " & drRelation.Item("operations_LotID").ToString & ", "
                                Else
                                    'Pre-lotted Nomenclatures
                                    strSQL &= "'" & AvoidNullText(drRelation.Item("operations_Lot").ToString) & "', 1, "
                                End If
                            End If

                            strSQL &= "'" & AvoidNullText(drRelation.Item("operations_Note").ToString()) & "', " & _
                                drRelation.Item("operations_SrcDocID").ToString() & ", " & _
                                drRelation.Item("operations_UserID").ToString() & ", " & _
                                "'" & Format(CDate(drRelation.Item("operations_UserRealTime")), _
                                            "yyyy-MM-dd HH:mm:ss") & "')"
                            dbApplication.ExecuteNonQuery(strSQL)

                            Exit For
                        End If
                    Next
                End If

                ' A header is written only when the source has an invoice number column, the value
                ' is not null, and this row starts a new (Acct, OperType) pair. Example: rows
                ' 12/3, 12/3, 13/3 give headers on the first and third rows only.
                If dsImportExport.Tables("OperationsRelated").Columns.Contains("documents_InvoiceNumber") AndAlso _
                    Not IsDBNull(drRelatedOps.Item("documents_InvoiceNumber")) AndAlso _
                    (Not CInt(drRelatedOps.Item("operations_Acct")) = intLastInvoiceAcct Or Not CInt(drRelatedOps.Item("operations_OperType")) = intLastOperType) Then
                    Dim strPaymentType As String = "1"
                    ' PaymentType below 5 is copied as is. From 5 up, the new ID sits at the same
                    ' position in arrPaymentTypesNewIDs as the old ID in arrPaymentTypesOldIDs, so
                    ' the two lists must stay parallel. If either list is empty the default "1"
                    ' remains. An old ID missing from a non-empty list gives IndexOf -1, which
                    ' throws and rolls the import back.
                    If CInt(drRelatedOps.Item("documents_PaymentType")) < 5 Then
                        strPaymentType = drRelatedOps.Item("documents_PaymentType").ToString()
                    Else
                        If arrPaymentTypesOldIDs.Count > 0 AndAlso arrPaymentTypesNewIDs.Count > 0 Then
                            strPaymentType = arrPaymentTypesNewIDs(arrPaymentTypesOldIDs.IndexOf(CInt(drRelatedOps.Item("documents_PaymentType")))).ToString()
                        End If
                    End If

                    ' The header OperType is chosen apart from the operations mapping. WPCashPlus
                    ' headers are stored as 2 and type 42 headers as 1, while every other type, 16
                    ' included, keeps its source value.
                    If CInt(drRelatedOps.Item("operations_OperType")) = Common.CommonModule.TOperType.WPCashPlus Then
                        strSQL = "INSERT INTO documents (Acct, InvoiceNumber, OperType, InvoiceDate, DocumentType, " & _
                                                        "PaymentType, Recipient, EGN, Provider, TaxDate, " & _
                                                        "Reason, Description, Place) " & _
                                                        "VALUES (" & intOperationsCount.ToString & ", " & _
                                                                "?," & _
                                                                "2," & _
                                                                "'" & Format(CDate(drRelatedOps.Item("documents_InvoiceDate")), "yyyy-MM-dd") & "'," & _
                                                                drRelatedOps.Item("documents_DocumentType").ToString & "," & _
                                                                strPaymentType & "," & _
                                                                "'" & AvoidNullText(drRelatedOps.Item("documents_Recipient").ToString) & "'," & _
                                                                "'" & AvoidNullText(dbApplication.ParseInputParameter(drRelatedOps.Item("documents_EGN").ToString, False)) & "'," & _
                                                                "'" & AvoidNullText(drRelatedOps.Item("documents_Provider").ToString) & "'," & _
                                                                "'" & Format(CDate(drRelatedOps.Item("documents_TaxDate")), "yyyy-MM-dd") & "'," & _
                                                                "'" & AvoidNullText(drRelatedOps.Item("documents_Reason").ToString) & "'," & _
                                                                "'" & AvoidNullText(drRelatedOps.Item("documents_Description").ToString) & "'," & _
                                                                "'" & AvoidNullText(drRelatedOps.Item("documents_Place").ToString) & "')"
                    ElseIf CInt(drRelatedOps.Item("operations_OperType")) = 42 Then
                        strSQL = "INSERT INTO documents (Acct, InvoiceNumber, OperType, InvoiceDate, DocumentType, " & _
                                                        "PaymentType, Recipient, EGN, Provider, TaxDate, " & _
                                                        "Reason, Description, Place) " & _
                                                        "VALUES (" & intOperationsCount.ToString & ", " & _
                                                                "?," & _
                                                                "1," & _
                                                                "'" & Format(CDate(drRelatedOps.Item("documents_InvoiceDate")), "yyyy-MM-dd") & "'," & _
                                                                drRelatedOps.Item("documents_DocumentType").ToString & "," & _
                                                                strPaymentType & "," & _
                                                                "'" & AvoidNullText(drRelatedOps.Item("documents_Recipient").ToString) & "'," & _
                                                                "'" & AvoidNullText(dbApplication.ParseInputParameter(drRelatedOps.Item("documents_EGN").ToString, False)) & "'," & _
                                                                "'" & AvoidNullText(drRelatedOps.Item("documents_Provider").ToString) & "'," & _
                                                                "'" & Format(CDate(drRelatedOps.Item("documents_TaxDate")), "yyyy-MM-dd") & "'," & _
                                                                "'" & AvoidNullText(drRelatedOps.Item("documents_Reason").ToString) & "'," & _
                                                                "'" & AvoidNullText(drRelatedOps.Item("documents_Description").ToString) & "'," & _
                                                                "'" & AvoidNullText(drRelatedOps.Item("documents_Place").ToString) & "')"
                    Else
                        strSQL = "INSERT INTO documents (Acct, InvoiceNumber, OperType, InvoiceDate, DocumentType, " & _
                                                        "PaymentType, Recipient, EGN, Provider, TaxDate, " & _
                                                        "Reason, Description, Place) " & _
                                                        "VALUES (" & intOperationsCount.ToString & ", " & _
                                                                "?," & _
                                                                drRelatedOps.Item("operations_OperType").ToString & "," & _
                                                                "'" & Format(CDate(drRelatedOps.Item("documents_InvoiceDate")), "yyyy-MM-dd") & "'," & _
                                                                drRelatedOps.Item("documents_DocumentType").ToString & "," & _
                                                                strPaymentType & "," & _
                                                                "'" & AvoidNullText(drRelatedOps.Item("documents_Recipient").ToString) & "'," & _
                                                                "'" & AvoidNullText(dbApplication.ParseInputParameter(drRelatedOps.Item("documents_EGN").ToString, False)) & "'," & _
                                                                "'" & AvoidNullText(drRelatedOps.Item("documents_Provider").ToString) & "'," & _
                                                                "'" & Format(CDate(drRelatedOps.Item("documents_TaxDate")), "yyyy-MM-dd") & "'," & _
                                                                "'" & AvoidNullText(drRelatedOps.Item("documents_Reason").ToString) & "'," & _
                                                                "'" & AvoidNullText(drRelatedOps.Item("documents_Description").ToString) & "'," & _
                                                                "'" & AvoidNullText(drRelatedOps.Item("documents_Place").ToString) & "')"
                    End If
                    ' Only the invoice number is bound as a parameter, to the single ?
                    ' placeholder. The header's Acct is the same target number given to the
                    ' operations rows.
                    dbApplication.ExecuteNonQuery(strSQL, New Object() {drRelatedOps.Item("documents_InvoiceNumber").ToString})
                End If

                ' Запис на цена вход в каталога
                If chbCopyPriceIn.Checked Then
                    ' With chbCopyPriceIn checked, the row's PriceIn overwrites the good's
                    ' catalogue PriceIn and the Price of every store row of that good, in all
                    ' objects. Rows are applied in order, so the last row for a good sets the
                    ' final value.
                    strSQL = "UPDATE goods SET PriceIn = " & drRelatedOps.Item("operations_PriceIn").ToString() & _
                        " WHERE ID=" & CInt(drRelatedOps.Item("operations_GoodID").ToString())
                    dbApplication.ExecuteNonQuery(strSQL)

                    strSQL = "UPDATE store SET Price = " & drRelatedOps.Item("operations_PriceIn").ToString() & _
                        " WHERE GoodID = " & CInt(drRelatedOps.Item("operations_GoodID").ToString())
                    dbApplication.ExecuteNonQuery(strSQL)
                End If

                ' Запис на продажни цени в номенклатурата
                If chbCopyPriceOut.Checked Then
                    ' PriceOut2 takes the operation's own selling price. PriceOut1 and PriceOut3
                    ' to PriceOut10 take the source goods prices carried on the row, one UPDATE
                    ' each, and the last row for a good again wins.
                    strSQL = "UPDATE goods SET PriceOut2=" & drRelatedOps.Item("operations_PriceOut").ToString() & _
                             " WHERE ID=" & drRelatedOps.Item("operations_GoodID").ToString()
                    dbApplication.ExecuteNonQuery(strSQL)

                    strSQL = "UPDATE goods SET PriceOut1 = " & drRelatedOps.Item("goods_PriceOut1").ToString() & " WHERE ID = " & _
                        drRelatedOps.Item("operations_GoodID").ToString()
                    dbApplication.ExecuteNonQuery(strSQL)

                    strSQL = "UPDATE goods SET PriceOut3 = " & drRelatedOps.Item("goods_PriceOut3").ToString() & " WHERE ID = " & _
                        drRelatedOps.Item("operations_GoodID").ToString()
                    dbApplication.ExecuteNonQuery(strSQL)

                    strSQL = "UPDATE goods SET PriceOut4 = " & drRelatedOps.Item("goods_PriceOut4").ToString() & " WHERE ID = " & _
                        drRelatedOps.Item("operations_GoodID").ToString()
                    dbApplication.ExecuteNonQuery(strSQL)

                    strSQL = "UPDATE goods SET PriceOut5 = " & drRelatedOps.Item("goods_PriceOut5").ToString() & " WHERE ID = " & _
                        drRelatedOps.Item("operations_GoodID").ToString()
                    dbApplication.ExecuteNonQuery(strSQL)

                    strSQL = "UPDATE goods SET PriceOut6 = " & drRelatedOps.Item("goods_PriceOut6").ToString() & " WHERE ID = " & _
                        drRelatedOps.Item("operations_GoodID").ToString()
                    dbApplication.ExecuteNonQuery(strSQL)

                    strSQL = "UPDATE goods SET PriceOut7 = " & drRelatedOps.Item("goods_PriceOut7").ToString() & " WHERE ID = " & _
                        drRelatedOps.Item("operations_GoodID").ToString()
                    dbApplication.ExecuteNonQuery(strSQL)

                    strSQL = "UPDATE goods SET PriceOut8 = " & drRelatedOps.Item("goods_PriceOut8").ToString() & " WHERE ID = " & _
                        drRelatedOps.Item("operations_GoodID").ToString()
                    dbApplication.ExecuteNonQuery(strSQL)

                    strSQL = "UPDATE goods SET PriceOut9 = " & drRelatedOps.Item("goods_PriceOut9").ToString() & " WHERE ID = " & _
                        drRelatedOps.Item("operations_GoodID").ToString()
                    dbApplication.ExecuteNonQuery(strSQL)

                    strSQL = "UPDATE goods SET PriceOut10 = " & drRelatedOps.Item("goods_PriceOut10").ToString() & " WHERE ID = " & _
                        drRelatedOps.Item("operations_GoodID").ToString()
                    dbApplication.ExecuteNonQuery(strSQL)
                End If

                ' Implicit conversions: the row must hold numeric IDs and a goods_type value that
                ' fits GoodType. That type decides below whether the store is touched at all.
                Dim objectId As Integer = drRelatedOps("operations_ObjectID")
                Dim goodId As Integer = drRelatedOps("operations_GoodID")
                Dim goodType As Common.CommonModule.GoodType = drRelatedOps("goods_type")

                ' The stock sign follows the Sign stored above. Type 16 gives -Qtty, type 42 gives
                ' +Qtty, and any other type gives Qtty times Sign. Example: Qtty 5 with Sign -1
                ' gives -5 to UpdateQttyInStore.
                If CInt(drRelatedOps("operations_OperType")) = 16 Then
                    qtty = CDbl(drRelatedOps("operations_Qtty")) * -1
                ElseIf CInt(drRelatedOps("operations_OperType")) = 42 Then
                    qtty = CDbl(drRelatedOps("operations_Qtty")) * 1
                Else
                    qtty = CDbl(drRelatedOps("operations_Qtty")) * CInt(drRelatedOps("operations_Sign"))
                End If

                ' OrElse means non-inventoriable goods never reach UpdateQttyInStore. For the
                ' others in lot mode, the change goes to the lot named by the lot text, PriceIn
                ' and LotID. A False result is handled as not enough stock: message, rollback,
                ' status cleared and False returned.
                If config.Lot Then

                    Dim lot As String = String.Empty
                    Dim lotID As Integer
                    Dim price As Double

                    lot = drRelatedOps("operations_Lot").ToString()
                    ' PriceIn is passed with the lot because UpdateQttyInStore takes the lot price
                    ' as an argument; the conversion needs a numeric value in the row.
                    price = drRelatedOps("operations_PriceIn")

                    If dsImportExport.Tables("OperationsRelated").Columns.Contains("operations_LotID") Then
                        lotID = drRelatedOps("operations_LotID")
                    Else
                        'Pre-lotted Nomenclatures
                        lotID = 1
                    End If

                    'Lot operation and the current good is lotted nomenclature
                    If IsNonInventoriableItem(goodType) OrElse _
                        UpdateQttyInStore(objectId, goodId, qtty, lot, price, lotID) Then
                        ' Наличността стигна
                        ' Или, стоката е нескладова номенклатура, което значи, че и без това
                        ' няма да имаме запис в store таблицата за нея, значи няма за какво да броим
                        ' наличността и следва да продължим, все едно е налична
                    Else
                        ' Няма достатъчна наличност.
                        MIMessageBox.Show(String.Format(Dictionary.GetResource("strInvalidEnoughQttyLots"), CStr(drRelatedOps("goods_Name")), CStr(drRelatedOps("operations_Lot"))), _
                    Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK,
                                MIMessageBox.MIMessageBoxIcon.Warning)
                        ' The rollback undoes every row written so far in this import, not only
                        ' the current one. The Return inside Try still passes through Finally,
                        ' which clears the busy state and disposes the dataset.
                        dbApplication.RollBackTransaction()
                        ' Изчистване на прогреса и текста в долния статус бар на MDI родителя
                        SetMDIStatus.Invoke(String.Empty)
                        SetMDIPercent.Invoke(-1)
                        Return False
                    End If
                Else
                    'Lot nomenclature doesnt project to this part
                    If Not IsNonInventoriableItem(goodType) AndAlso _
                        Not UpdateQttyInStore(objectId, goodId, qtty) Then
                        ' Няма достатъчна наличност.
                        MIMessageBox.Show(String.Format(Dictionary.GetResource("strInvalidEnoughQtty"), CStr(drRelatedOps("goods_Name"))), _
                    Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK,
                                MIMessageBox.MIMessageBoxIcon.Warning)
                        ' Without lots the same rule holds, using a plain quantity change per
                        ' object and good, and goods that are not inventoriable are again skipped
                        ' before the call.
                        dbApplication.RollBackTransaction()
                        ' Изчистване на прогреса и текста в долния статус бар на MDI родителя
                        SetMDIStatus.Invoke(String.Empty)
                        SetMDIPercent.Invoke(-1)
                        Return False
                    End If
                End If

                ' For type 8 rows the stock change of the matching type 7 row, with the same
                ' source Acct and GoodID, is applied after the type 8 row's own change. This pairs
                ' with the insert of that row earlier in this pass.
                If Val(drRelatedOps.Item("operations_OperType")) = 8 Then
                    ' Search for a Credit note with the same good
                    For Each drRelation As DataRow In dsImportExport.Tables("OperationsRelated").Rows
                        If drRelatedOps.Item("operations_Acct").ToString = drRelation.Item("operations_Acct").ToString AndAlso _
                           CInt(drRelation.Item("operations_OperType")) = 7 AndAlso _
                           drRelatedOps.Item("operations_GoodID").ToString = drRelation.Item("operations_GoodID").ToString Then

                            objectId = drRelation("operations_ObjectID")
                            goodId = drRelation("operations_GoodID")

                            ' The matched row is always type 7, so the 16 and 42 branches are not
                            ' taken here and the quantity is that row's Qtty times its own Sign.
                            If CInt(drRelation("operations_OperType")) = 16 Then
                                qtty = CDbl(drRelation("operations_Qtty")) * -1
                            ElseIf CInt(drRelation("operations_OperType")) = 42 Then
                                qtty = CDbl(drRelation("operations_Qtty")) * 1
                            Else
                                qtty = CDbl(drRelation("operations_Qtty")) * CInt(drRelation("operations_Sign"))
                            End If

                            If config.Lot Then
                                'To substract the orginal quantity from store table for the new goods

                                Dim lot As String = String.Empty
                                Dim lotID As Integer
                                Dim price As Double

                                lot = drRelation("operations_Lot").ToString()
                                price = drRelation("operations_PriceIn")

                                If dsImportExport.Tables("OperationsRelated").Columns.Contains("operations_LotID") Then
                                    lotID = drRelation("operations_LotID")
                                Else
                                    'Pre-lotted Nomenclatures
                                    lotID = 1
                                End If

                                ' Exit For stops at the first match, as the insert does, so
                                ' exactly one type 7 row is both written and applied to stock for
                                ' each type 8 row. A shortage rolls everything back as above.
                                If UpdateQttyInStore(objectId, goodId, qtty, lot, price, lotID) Then
                                    Exit For
                                Else
                                    ' Няма достатъчна наличност.
                                    MIMessageBox.Show(String.Format(Dictionary.GetResource("strInvalidEnoughQttyLots"), CStr(drRelation("goods_Name")), CStr(drRelation("operations_Lot"))), _
                                Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK,
                                            MIMessageBox.MIMessageBoxIcon.Warning)
                                    dbApplication.RollBackTransaction()
                                    ' Изчистване на прогреса и текста в долния статус бар на MDI родителя
                                    SetMDIStatus.Invoke(String.Empty)
                                    SetMDIPercent.Invoke(-1)
                                    Return False
                                End If
                            Else
                                If UpdateQttyInStore(objectId, goodId, qtty) Then
                                    Exit For
                                Else
                                    ' Няма достатъчна наличност.
                                    MIMessageBox.Show(String.Format(Dictionary.GetResource("strInvalidEnoughQtty"), CStr(drRelation("goods_Name"))), _
                                Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK,
                                            MIMessageBox.MIMessageBoxIcon.Warning)
                                    dbApplication.RollBackTransaction()
                                    ' Изчистване на прогреса и текста в долния статус бар на MDI родителя
                                    SetMDIStatus.Invoke(String.Empty)
                                    SetMDIPercent.Invoke(-1)
                                    Return False
                                End If
                            End If


                        End If
                    Next
                End If

                ' Save local variables representing the main key and columns of the table OperationsRelated

                Dim currentAcct As Integer = drRelatedOps("operations_Acct")

                ' Stored for the next row's header check. It compares these source values, not the
                ' target number.
                intLastInvoiceAcct = CType(drRelatedOps("operations_Acct"), Integer)
                intLastOperType = drRelatedOps("operations_OperType")

                ' Promp user about the progress status
                SetMDIPercent.Invoke(CInt(100 / dsImportExport.Tables("OperationsRelated").Rows.Count * (i + 1)))

                ' i counts every row handled, skipped type 7 rows included. Progress used i+1
                ' before this increment, so for 200 rows with i at 49 the percentage is 100 / 200
                ' * 50 = 25.
                i += 1
            Next

            ' The Payments table is optional. paymentObjectID starts as "1" and is replaced by
            ' each row's own value whenever the column exists.
            If dsImportExport.Tables.Contains("Payments") Then
                ' Име на обекта
                Dim paymentObjectID As String = "1"

                For Each drPayments As DataRow In dsImportExport.Tables("Payments").Rows

                    If drPayments.Table.Columns.Contains("payments_ObjectID") Then
                        paymentObjectID = drPayments.Item("payments_ObjectID").ToString
                    End If

                    ' Името на вида разплащателна операция
                    Dim strPaymentType As String = "1"
                    ' Same payment type mapping as for document headers: values below 5 are
                    ' copied, and higher ones go through the parallel old and new ID lists.
                    If CInt(drPayments.Item("payments_Type")) < 5 Then
                        ' Разплащателен вид 
                        strPaymentType = drPayments.Item("payments_Type").ToString()
                    Else
                        ' Нов разплащателен вид 
                        If arrPaymentTypesOldIDs.Count > 0 AndAlso arrPaymentTypesNewIDs.Count > 0 Then
                            strPaymentType = arrPaymentTypesNewIDs(arrPaymentTypesOldIDs.IndexOf( _
                                CInt(drPayments.Item("payments_Type")))).ToString()
                        End If
                    End If

                    ' Payments of types 16 and 42 are not imported. Other payments look up their
                    ' target Acct in htOperations under "OperType_Acct". When that key was never
                    ' stored, the Hashtable returns Nothing and the Acct becomes 0.
                    If CInt(drPayments.Item("payments_OperType")) <> 16 AndAlso _
                            CInt(drPayments.Item("payments_OperType")) <> 42 Then
                        intLastInvoiceAcct = htOperations(drPayments.Item("payments_OperType").ToString() & "_" & drPayments.Item("payments_Acct").ToString())
                        strSQL = "INSERT INTO payments (Acct, OperType, PartnerID, Qtty, Mode, [Date], " &
                                                        "UserID, Type, TransactionNumber, ObjectID, [Sign], " &
                                                        "EndDate, UserRealTime) " &
                                                        "VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, GETDATE())"
                        ' The order must match the placeholders. Partner and object IDs go through
                        ' MapID with htPartners and htObjects. Sign comes from GetPaymentSign for
                        ' the operation type, not from the source, and UserRealTime is set by the
                        ' server's GETDATE.
                        Dim params() As Object = {intLastInvoiceAcct, _
                                                                    drPayments.Item("payments_OperType").ToString(), _
                                                                    MapID(htPartners, drPayments.Item("payments_PartnerID")), _
                                                                    CDbl(drPayments.Item("payments_Qtty").ToString()), _
                                                                    drPayments.Item("payments_Mode").ToString, _
                                                                    CDate(drPayments.Item("payments_Date")), _
                                                                    drPayments.Item("payments_UserID").ToString(), _
                                                                    strPaymentType, _
                                                                    drPayments.Item("payments_TransactionNumber").ToString(), _
                                                                    MapID(htObjects, paymentObjectID), _
                                                                    GetPaymentSign(CType( _
                                                                   drPayments.Item("payments_OperType"), CommonModule.TOperType)), _
                                                                    CDate(drPayments.Item("payments_EndDate"))}
                        ' Insert the current payment in the payments table by using the new operation key. 
                        dbApplication.ExecuteNonQuery(strSQL, params)
                    End If
                Next
            End If

            ' Cash-book data is imported inside the same transaction, after operations and
            ' payments, so a failure there also rolls those back.
            ImportCashBookData()

            ' Lots: The zero quantity partitions are without real LotOrder after import from another database
            If config.Lot Then

                ' Fix the partitions with null LotOrder prior t the lots version implimentarion
                strSQL = "UPDATE store SET LotOrder = ID WHERE LotOrder IS NULL"
                ' Store rows with a null LotOrder get their own ID, giving each a distinct order
                ' value. Rows whose quantity came to exactly 0 after the imported changes are then
                ' deleted.
                dbApplication.ExecuteNonQuery(strSQL)

                ' Delete zero quantity partitions
                strSQL = "DELETE FROM store WHERE Qtty = 0"
                dbApplication.ExecuteNonQuery(strSQL)

            End If

            'Потвърди промените
            dbApplication.CommitTransaction()

            ' Runs after the commit, so it is outside the transaction that holds the imported
            ' data.
            LogNomenclatureData()

            ' Delete newly added columns
            dsImportExport.Tables("OperationsRelated").Columns.Remove(columnIsItemsUpdated)
            ' All three flag columns are removed, including any that were found already present
            ' rather than added at the start.
            dsImportExport.Tables("OperationsRelated").Columns.Remove(columnIsPartnersUpdated)
            dsImportExport.Tables("OperationsRelated").Columns.Remove(columnIsObjectsUpdated)

        Catch ex As DatabaseConnectionException
            ' A lost connection gets no rollback attempt, unlike the handlers below. The status
            ' text is cleared, the error is reported and shown, and False is returned.
            SetMDIStatus.Invoke("")
            ErrorReport.ShowError(ex, "ImportExportOperations.ImportData", "")
            MIMessageBox.Show(Dictionary.GetResource("strNoConnection"), Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Error)
            Return False
        Catch ex As DatabaseNoSpaceException
            ' Full space, corruption and any other exception all roll back the transaction first,
            ' then clear the status, report the error, show a message and return False.
            dbApplication.RollBackTransaction()
            SetMDIStatus.Invoke("")
            ErrorReport.ShowError(ex, "ImportExportOperations.ImportData", "")
            MIMessageBox.Show(Dictionary.GetResource("strDatabaseSpaceIsFull"), Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Error)
            Return False
        Catch ex As DatabaseCorruptedException
            dbApplication.RollBackTransaction()
            SetMDIStatus.Invoke("")
            ErrorReport.ShowError(ex, "ImportExportOperations.ImportData", "")
            MIMessageBox.Show(Dictionary.GetResource("strDatabaseIsCorrupted"), Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Error)
            Return False
        Catch ex As Exception
            dbApplication.RollBackTransaction()
            SetMDIStatus.Invoke("")
            ErrorReport.ShowError(ex, "ImportExportOperations.ImportData", "")
            MIMessageBox.Show(Dictionary.GetResource("strImportError"), Dictionary.GetResource("strImportCaption"),
                              MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Information)
            Return False
        Finally
            ' Runs on every exit from the Try, the early returns after failed stock checks
            ' included, so the busy state is always cleared and dsImportExport is disposed when it
            ' is set.
            Busy(False)
            If Not dsImportExport Is Nothing Then dsImportExport.Dispose()
        End Try

        ' Reached only after the commit and the removal of the flag columns have gone through with
        ' no exception.
        Return True
    End Function

#End Region


#End Region

End Class
End Namespace
