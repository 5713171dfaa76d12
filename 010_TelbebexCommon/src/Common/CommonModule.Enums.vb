Namespace Common

    Partial Public Module CommonModule

        ''' <summary>Operation types, as stored in operations.OperType, payments.OperType and documents.OperType.</summary>
        ''' <remarks>
        ''' Each number comes from the SQL or the number lists in the callers (noted beside it). Regulation 18
        ''' moves annulled rows by 2000 or 3000 and archived rows sit at 1000 and above, so every type stays below 1000.
        ''' </remarks>
        Public Enum TOperType
            None = 0   ' no operation; DocumentTransformationForm/QuickSearchForm reset the source type to 0
            Delivery = 1   ' transformation forms map strDeliveryOp to 1; InvoiceDeliveryForm drops ' 2001,' for it
            Sale = 2   ' TouchScreenNewForm and Operations_DBL hard-code the sale as OperType = 2
            Waste = 3   ' transformation forms: strWasteOp = 3
            Revision = 4   ' transformation forms: strRevisionOp = 4
            ProductionOut = 5   ' the products side of a production (sign 1); operations.8 names production as OperType 5 or 6
            Production = 6   ' transformation forms: strProductionToolbar = 6; the materials side (sign -1) and document key
            Transfer = 7   ' transformation forms: strTransferOp = 7; ImportExportOperations treats 7 and 8 as the transfer
            TransferOut = 8   ' the receiving side of a transfer; QuickTransformationForm lists the transfer as 8
            WriteOut = 11   ' transformation forms: strWriteOutToolbar = 11
            Request = 12   ' transformation forms: strRequest = 12
            Offer = 13   ' transformation forms: strOffer = 13
            ProformaInvoice = 14   ' transformation forms: strProformInvoice = 14; operations.7 removes documents row 14 for it
            ConsignationGiving = 15   ' transformation forms: strConsigGivingTooltip = 15; ConsignationBase: 15 opens the chain 15/16/17
            ConsignationAccounting = 16   ' transformation forms: strHelpConsigAcct = 16; Payments: sales are OperType IN (2, 16)
            ConsignationReturn = 17   ' third step of the consignation chain (ConsignationBase, ChooseDocument_DBL: first type + 2)
            Order = 19   ' transformation forms: strOrderOp = 19
            ComplexProductionOut = 24   ' the products side of a complex production, paired with 25 as 5 is with 6
            ComplexProduction = 25   ' transformation forms: strComplexProductionTooltip = 25
            DebitNote = 26   ' transformation forms: strDebitNote = 26
            CreditNote = 27   ' transformation forms: strCreditNote = 27; PrintToSmartPrinter 'OPER_27'
            WarrantyCard = 28   ' QuickTransformationForm lists the warranty card as 28
            Product = 33   ' RecalculatePriceIn's excludeOperType33 excludes this type
            Refund = 34   ' transformation forms: strRefund = 34; PrintToSmartPrinter 'OPER_34'
            AdvancePayment = 36   ' PaymentsForm and operations.12 read advance payments as OperType = 36
            ReceivedDebitNote = 37   ' DocumentTransformationForm: strReceivedDebitNote = 37
            ReceivedCreditNote = 38   ' DocumentTransformationForm: strReceivedCreditNote = 38; InvoiceDeliveryForm drops ' 2038,'
            InputControl = 40   ' ChooseDocument_DBL marks it '40; operations.7 compares delivery numbers with OperType = 40
            ReceiveConsignationGiving = 41   ' transformation forms: mnuOperReceiveConsignationGive = 41; ConsignationBase: 41 opens 41/42/43
            ReceiveConsignationAccounting = 42   ' transformation forms: mnuOperReceiveConsignationAccounting = 42
            ReceiveConsignationReturn = 43   ' third step of the supplier consignation chain (41 + 2)
            ' No SQL or list in the files fixes a number for these; they are numbered from 100 on.
            ActOfTake = 100
            Admin1 = 101
            Admin2 = 102
            Advanced = 36   ' Operations.PatchPaymentTable books the advance used by a sale as a due row of this type, as Payments.AddAdvancePayment does on 36
            AdvancedCPCPayment = 104
            AdvancedCreditNote = 105
            AdvancedRefund = 106
            AdvancedSale = 107
            AdvanceReturn = 108
            Archived_Book_balance = 109
            Archived_Payment = 110
            Assembling = 111
            AssemblyComplexProduct = 112
            BeforeRetImmediately = 113
            Calculation = 114
            CashOut = 115
            Cessions = 116
            ClosingBalance = 117
            ClosureSale = 118
            Collection = 119
            CollectionFromEmployee = 120
            Complex = 121
            ComplexRecipeIn = 22   ' RecipeChooseForm lists complex recipes as OperType = 22 (materials, recipe name in Note)
            ComplexRecipeOut = 23   ' Complex.vb reads a complex recipe's products as OperType 23 of its Acct
            ConsignationTransform = 124
            Consumption = 125
            ControlExpenses = 126
            ControlIncome = 127
            Correction = 128
            CPCPayment = 129
            CustomProduction = 130
            Deassembling = 131
            DeliveryNote = 132
            DeliveryNotePurchase = 133
            DeliveryReturning = 134
            Discount = 135
            Dividend = 136
            DocLimited = 137
            DocProductionCustomInp = 138
            DocProductionCustomOut = 139
            ecrCanceledOtstup = 140
            ecrCanceledSale = 141
            ecrCertByExceptions = 142
            ecrFinalSale = 143
            ecrNoFiscalReceipt = 144
            ecrNoFiscalReceiptOverview = 145
            ecrPayment = 146
            ecrReadOnlyJournal = 147
            ecrReceiptOverview = 148
            ecrReversal = 149
            ecrServicReport = 150
            Expense = 151
            Expenses = 152
            ExportProducts = 153
            GoodsEntering = 154
            ImportInvoice = 155
            Invoice = 156
            Invoice2 = 157
            InvoiceClient = 158
            InvoiceComplex = 159
            InvoicePartner = 160
            InvoicePayment = 161
            InvoicePurchase = 162
            InvoiceRKO = 163
            InvoiceServer = 164
            InvoiceSubPartner = 165
            ISPrihod = 166
            ISReceipt = 167
            LossFound = 168
            LossFromForeignExchange = 169
            Materials = 170
            Movement = 171
            OPER_INCOM_AV_PAY = 172
            OPER_PAYMENT = 173
            OPER_PAYMENT_REQUEST = 174
            OPERATION_CLIENT_RETURN = 175
            OPERATION_VALUABLE_RETURN = 176
            OPERATION_VOID_OPERATION = 177
            otActiveOperationsListItem = 178
            otBankPayment = 179
            otBegin = 180
            otBeginInput = 181
            otCashIncomeOrder = 182
            otCashInOffice = 183
            otCashOrder = 1000   ' a cash order of the till (GetTipsByOperatorForm): no document, so at 1000 and above, out of the payments' lists (OperType < 1000)
            otCashOutcomeOrder = 185
            otCashOutOffice = 186
            otCashPayment = 187
            otClientAccount = 188
            otClientInvoice = 189
            otClientTaxInvoice = 190
            otCloseDay = 191
            otCloseDayB = 192
            otConsignment = 193
            otConsignmentOut = 194
            otContract = 195
            otConversionIn = 196
            otConversionOut = 197
            otCorrectiveInvoiceIn = 198
            otCorrectiveInvoiceOut = 199
            otDeliveryAcceptance = 200
            otDeliveryAdvice = 201
            otDemaged = 202
            otDirectClientWHTaxInvoice = 203
            otExpedition = 204
            otExPerOp = 205
            otGoodVoucherReturn = 206
            otGuaranteeService = 207
            otInbound = 208
            otInterchange = 209
            otInventory = 210
            otInventoryControl = 211
            otInvoice = 212
            otInvoice_Export_Prince_Edward = 213
            otInvoiceIncoming = 214
            otInvoiceIncomingFixedAssets = 215
            otInvoiceOutgoing = 216
            otInvoiceOutgoingFixedAssets = 217
            otInvoiceWaste = 218
            otInvPrihod = 219
            otInvRashod = 220
            otLocationChange = 221
            otManualPrice = 222
            otMovePermanent = 223
            otMovingBatch = 224
            otMovingDetailed = 225
            otOperatePayments = 226
            otOperationChangeTypeOnproduction = 227
            otOtherPrihod = 228
            otOtherRashod = 229
            otOutAcceptance = 230
            otPartner = 231
            otPartnerDiscount = 232
            otPartnerOrder = 233
            otPartnerReturn = 234
            otPerOp = 235
            otPrepayment = 236
            otPreturnFromClient = 237
            otPreturnToSupplier = 238
            otPrice = 239
            otProduce = 240
            otProductionCalculation = 241
            otProfit = 242
            otProfitFromMake = 243
            otPurchase = 244
            otPurchaseFromMake = 245
            otReceipt = 246
            otReceiptVoucher = 247
            otRecipy = 248
            otRegularInvoice = 249
            otRemnantsChange = 250
            otRepackConsignation = 251
            otReturn = 252
            otReturnFromPartner = 253
            otReturnOut = 254
            otReturnSaleFromClient = 255
            otSaleOut = 256
            otSaleService = 257
            otSalesInvoice_Prince_Edward = 258
            otSalesSlip = 259
            otService = 260
            otStorageInput = 261
            otSupplierAccount = 262
            otTransferComing = 263
            otTransferExpense = 264
            otTransferOutDetailed = 265
            otTransformation = 266
            otUslugaIN = 267
            otUslugaOut = 268
            otVendorPayoff = 269
            otWage = 270
            otWaybillRSGE = 271
            Payment = 272
            PaymentOffset = 273
            PlanPrihod = 274
            PlanRashod = 275
            PODkupen = 276
            Prihod = 277
            Produce = 278
            ProduceOrderIn = 279
            ProduceOrderOut = 280
            ProductIncome = 281
            Products = 282
            PurchaseWithInvoice = 283
            Receipt = 284
            ReceivedCreditNoteForBalance = 285
            ReceiveFromPartner = 286
            Recipe = 287
            RecipeComplespects = 288
            RecipeIn = 289
            RecipeOut = 290
            RegulationEighteen = 291
            Report = 292
            Reservation = 293
            Reserve = 294
            RetCust = 295
            RetSup = 296
            ReturnBuy = 297
            ReturnGiven = 298
            ReturnInvoice = 299
            ReturnSold = 300
            Revision_From_Bad = 301
            Revision_To_Bad = 302
            SaleReceipt = 303
            SaleServiceInvoice = 304
            SalesNP = 305
            ServiceExpense = 306
            ServiceExpenseReturning = 307
            ServiceIn = 308
            ServiceOut = 309
            Supplier = 310
            TalonRB = 311
            TouchScreenSales = 312
            TradeShop = 313
            WarrantyIn = 314
            WarrantyOut = 315
            WPCashPlus = 316
            WPReturnFromInvoice = 317
            ' The consignation forms tell these apart from their own document types (first commit): the consignation
            ' sale offers its options, not the navigation, to annulment and mobile synchronization, the return to ConsignationInc.
            ConsignationAnnulate = 318
            MobileSynchronization = 319
            ConsignationInc = 320
        End Enum

        ''' <summary>The state an operation is in (operations.OperState).</summary>
        ''' <remarks>
        ''' operations starts a new document at 0 (New), LoadOperationFromDatabase(acct) sets Edit,
        ''' LoadOperationFromDatabase(sourceType, numbers) sets Transformation, ImportOperation sets Import and
        ''' ConsignationBase.LoadConsignation sets View.
        ''' </remarks>
        Public Enum TOperationState
            [New] = 0   ' operations starts with m_operState = Nothing
            Edit = 1
            Copy = 2
            Transformation = 3
            Import = 4
            View = 5
            ' No SQL or list in the files fixes a number for these; they are numbered from 100 on.
            AutoSaveDraft = 100
            Draft = 101
            EditDraft = 102
            EDITING_DELIVERY = 103
            EntireDisc = 104
            OperLiked = 105
            osCheck = 106
            osLogged = 107
            osNormal = 0   ' a new document (New): the state OperationsForm.CheckPermissionToDraft keeps drafts for
            osWeb = 109
            PrintDraft = 110
            REVIEWING_DELIVERY = 111
            Varied = 112
        End Enum

        ''' <summary>The country the program is set up for (Configuration.Country).</summary>
        ''' <remarks>
        ''' AdvancePaymentForm reads Country = 0 as Bulgaria. The other numbers are free; the callers that compare
        ''' Config.Country with 1, 3 or 35 keep those numbers as written.
        ''' </remarks>
        Public Enum TCountry
            Bulgaria = 0   ' AdvancePaymentForm takes Country = 0 for the Bulgarian unique sale number
            ' No SQL or list in the files fixes a number for these; they are numbered from 1 on.
            Albania = 1
            Algeria = 2
            Armenia = 3
            Austria = 4
            Azerbaijan = 5
            Belarus = 6
            BOLIVIA = 7
            Bosnia = 8
            Canada = 9
            cEnglish = 10
            Chile = 11
            China = 12
            CountryAustriaLinz = 13
            CountryAustriaVienna = 14
            CountryGermany_noVAT = 15
            Croatia = 16
            Cyprus = 17
            Czech = 18
            England = 19
            Estonia = 20
            France = 21
            Georgia = 22
            Germany = 23
            Greece = 24
            Hungary = 25
            Indonesia = 26
            Ireland = 27
            Italy = 28
            Kazakhstan = 29
            Kosovo = 30
            Kyrgyzstan = 31
            Latvia = 32
            Latvia_LVL = 33
            Lithuania = 34
            Macedonia = 35
            Moldova = 36
            Mongolia = 37
            Montenegro = 38
            NA = 39
            None = 40
            NorthMacedonia = 41
            Peru = 42
            Philippines = 43
            Poland = 44
            Romania = 45
            Russia = 46
            SaudiArabia = 47
            Serbia = 48
            Slovakia = 49
            SouthKorea = 50
            Spain = 51
            SRIAANKA = 52
            Tajikistan = 53
            Turkey = 54
            tz = 55
            UAE = 56
            uk = 57
            Ukraine = 58
            USA = 59
            USAEuro = 60
            Uzbekistan = 61
            Vietnam = 62
        End Enum

        ''' <summary>The language of the program (Configuration.Language; 006 and 009 cast it from a byte).</summary>
        Public Enum TLanguage
            Bulgarian = 0   ' first language of the program
            English = 1   ' the fall-back of GetCultureName
            ' No SQL or list in the files fixes a number for these; they are numbered from 2 on.
            Albanian = 2
            Croatian = 3
            Czech = 4
            French = 5
            Georgian = 6
            German = 7
            Greek = 8
            Hungarian = 9
            Italian = 10
            Kazakh = 11
            laLebanon = 12
            langDefault = 13
            Latvian = 14
            lBulgarianLatin = 15
            lEnglish_US = 16
            lSerbianLatin = 17
            Macedonian = 18
            Polish = 19
            Portuguese = 20
            Romanian = 21
            Russian = 22
            Serbian = 23
            Slovak = 24
            Spanish = 25
            Swedish = 26
            Turkish = 27
            Ukrainian = 28
            Vietnamese = 29
        End Enum

        ''' <summary>The kind of database the configuration points at.</summary>
        Public Enum TDBAccessType
            dbUnknown = -1   ' no database configured yet (009 Default.aspx)
            Access = 0   ' Microsoft Access file
            ODBC = 1   ' SQL Server; CashBookForm reads the two SQL Server kinds as 1 and 3
            MySQL = 2   ' MySQL / MariaDB
            OLE = 3   ' SQL Server over OLE DB (SQLOLEDB)
            ORCL = 4   ' Oracle
        End Enum

        ''' <summary>Payment methods; paymenttypes.PaymentMethod stores the value + 1.</summary>
        Public Enum TPaymentType
            None = -1   ' no payment type chosen yet (OperationsForm.13)
            Cash = 0   ' PaymentTypes and MixedPaymentForm: paymenttypes.PaymentMethod holds this value + 1
            Bank = 1   ' order of the payment methods in PaymentTypes
            Card = 2
            Voucher = 3
            ElectronicPoints = 4
            Other1 = 5
            Other2 = 6
            Other3 = 7
            Other4 = 8
            ' No SQL or list in the files fixes a number for these; they are numbered from 100 on.
            Combined = 100
            PaymentOrder = 101
            Check = 102   ' a cheque: like a card or a voucher, it takes a transaction number (PaymentsEditForm)
            pttAny = 100   ' the same as Combined: MixedPaymentForm lists every payment type and the advance for either (TouchScreenNewForm passes Combined)
            pttPrepaid = 103
        End Enum

        ''' <summary>Sale price groups: the value + 1 names the goods column PriceOut1 to PriceOut10.</summary>
        Public Enum GoodPriceGroup
            PriceOut1 = 0   ' column PriceOut1 (callers read PriceOut & (value + 1))
            PriceOut2 = 1   ' column PriceOut2 (callers read PriceOut & (value + 1))
            PriceOut3 = 2   ' column PriceOut3 (callers read PriceOut & (value + 1))
            PriceOut4 = 3   ' column PriceOut4 (callers read PriceOut & (value + 1))
            PriceOut5 = 4   ' column PriceOut5 (callers read PriceOut & (value + 1))
            PriceOut6 = 5   ' column PriceOut6 (callers read PriceOut & (value + 1))
            PriceOut7 = 6   ' column PriceOut7 (callers read PriceOut & (value + 1))
            PriceOut8 = 7   ' column PriceOut8 (callers read PriceOut & (value + 1))
            PriceOut9 = 8   ' column PriceOut9 (callers read PriceOut & (value + 1))
            PriceOut10 = 9   ' column PriceOut10 (callers read PriceOut & (value + 1))
            LastReceived = 10   ' group 11: keeps the last received price
            LastSold = 11   ' group 12: last sold price
            LastOffered = 12   ' last offered price
            ' No SQL or list in the files fixes a number for these; they are numbered from 100 on.
            Store = 100
        End Enum

        ''' <summary>The kind of an item (goods.Type).</summary>
        Public Enum GoodType
            Standard = 0   ' plain item
            FixedPrice = 1   ' items whose price is not changed (IsFixedPrice)
            ' No SQL or list in the files fixes a number for these; they are numbered from 2 on.
            Recipe = 2
            WorkItem = 3
            ' The kinds that Operations_DBL.RebuildStore leaves out of the stock rebuild; no number is fixed in the files.
            Product = 4
            Offered = 5
            InStore = 6
            Archieve = 7
            Family = 8
            ServiceType = 9
            ComplexMultiType = 10
        End Enum

        ''' <summary>How the operator and location fields of an operation form are locked.</summary>
        Public Enum OperatorLockMode
            OperatorLockOff = 0   ' nothing locked
            OperatorLockSet = 1   ' the operator is the active user
            OperatorLockReadOnly = 2   ' location and operator come from the configuration
            ' No SQL or list in the files fixes a number for these; they are numbered from 3 on.
            olmHardChecked = 3
            SQL = 4
        End Enum

        ''' <summary>What to do with a printed document: print it, send it by e-mail or both.</summary>
        Public Enum PrintAndSendEmail
            None = 0
            Print = 1
            Send = 2
            PrintAndSend = 3   ' Print Or Send
        End Enum

        ''' <summary>Which price of an operation the discount is taken from.</summary>
        Public Enum DiscountedPrice
            None = 0
            PriceIn = 1   ' the discount is taken off the purchase price
            PriceOut = 2   ' off the sale price
            PriceInOut = 3   ' both
        End Enum

        ''' <summary>What the user chose to do with a document after saving.</summary>
        Public Enum PrintAction
            None = 0
            Print = 1
            Preview = 2
            DontPrint = 3
            Ask = 4
            Cancel = 5
            ' No SQL or list in the files fixes a number for these; they are numbered from 6 on.
            FacturaReport = 6
        End Enum

        ''' <summary>Document kinds, as stored in documents.DocumentType.</summary>
        Public Enum TDocumentType
            None = -1   ' no document type chosen
            Invoice = 0   ' DocumentsSource matches documents of DocumentType 0, 1 or 2
            DebitNote = 1
            CreditNote = 2
            DeliveryNote = 3
            ImportProcessing = 4
            OSS = 5
            OSSCreditNote = 6
            Original = 7
        End Enum

        ''' <summary>The role of a user (users.UserLevel).</summary>
        Public Enum UserLevel
            User = 0   ' plain user; GetOperatorRole falls back to it
            Manager = 1
            Administrator = 2
        End Enum

        ''' <summary>Cash book entry types, as stored in cashbook.OperType.</summary>
        Public Enum TExpenceType
            Undefined = 0   ' sign 0 in CashBook
            Delivery = 1   ' CashBookForm names cashbook.OperType 1 to 9 strExpence1 to 9
            OwnSpendings = 2
            Expense = 3
            Salary = 4
            Sale = 5
            Order = 6   ' sign 0: CashBookEditForm's type 6 prints no cash order
            Revenue = 7   ' income (Operations_DBL books it with sign 1), as PaidIn and WithdrawnFromBank
            PaidIn = 8
            WithdrawnFromBank = 9
            AdvancePayment = 10   ' CashBookForm: cashbook.OperType 10 is strAdvancePayment
        End Enum

        ''' <summary>What a scanned label of a labeled (excise) item is.</summary>
        Public Enum eLabeledItemsType
            None = 0
            ' No SQL or list in the files fixes a number for these; they are numbered from 100 on.
            [error] = 100
            IsItem = 101
            IsSet = 102
            LItemUnknown = 103
        End Enum

        ''' <summary>Style of a printed document.</summary>
        Public Enum TDocStyles
            BlueDark = 0
            BlueLight = 1
            BrightRed = 2
            Classic = 3
            Custom = 4
            Cyan = 5
            DesertYellow = 6
            DocumentStyle01 = 7
            DocumentStyle02 = 8
            DocumentStyle03 = 9
            DocumentStyle04 = 10
            DocumentStyle05 = 11
            DocumentStyle06 = 12
            DocumentStyle07 = 13
            Flesh = 14
            ForestGreen = 15
            Green = 16
            Invisible = 17
            Logo = 18
            Matrix = 19
            NavyBlue = 20
            NeutralGray = 21
            OfficeXP = 22
            Special = 23
            TurquoiseBlue = 24
            Unknown = 25
            VolcanoRed = 26
            vsBarLabels = 27
            vsCorrect = 28
            vsDescription = 29
            vsDoctor = 30
            vsOrderPrinting = 31
            vsOrel = 32
            vsPriceView = 33
            vsSpecial = 34
            vsUndefined = 35
        End Enum

        ''' <summary>Groups of countries that share a rule (CountryGroup).</summary>
        Public Enum TCountryGroups
            Bulgaria = 0
            CIS = 1
            eCountryGroupLabeledItemsExport = 2
            tcgFiscalECRs = 3
            PL = 4
        End Enum

        ''' <summary>Where the second text of a touch button stands.</summary>
        Public Enum TGravity
            Bottom = 0
            Top = 1
        End Enum

        ''' <summary>Kind of partner in an import.</summary>
        Public Enum PartnerType
            Partner_Customer = 1   ' not the default type 0: AdvancePaymentForm stores its advances negated, and the sale forms take only a positive advance
        End Enum

        ''' <summary>Result of printing a document.</summary>
        Public Enum PrintResult
            [Error] = 0
            Printed = 1
        End Enum

        ''' <summary>
        ''' Kinds of ecrreceipts row the fiscal receipt code writes besides DeviceManagerSettings.CommonEnums.ReceiptTypes:
        ''' rtFinal holds the unique sale number of a document in Description (Regulation18, RefundParametersForm read 8).
        ''' </summary>
        Public Enum TFiscalReceiptType
            rtFinal = 8
        End Enum

        ''' <summary>Result of checking a GS1 DataMatrix code.</summary>
        Public Enum eGS1ValidationResult
            Valid = 0   ' the code reads as a GS1 DataMatrix (ExciseLabeling.CheckGS1Datamatrix)
            Invalid = 1
            GS1Duplicate = 2   ' the code was already recorded
        End Enum

        ''' <summary>How a price revaluation changes the prices (Revaluation).</summary>
        Public Enum TRevaluation
            MarkupValue = 0
            DiscountValue = 1
            Coefficient = 2
            InvCoefficient = 3
            MarkupPercent = 4
            DiscountPercent = 5
            EndingPrice = 6
            Rounding = 7
            RoundingDown = 8
            RoundingUp = 9
            InOtherCurrency = 10
        End Enum

        ''' <summary>The arithmetic of a price revaluation column (DocumentsSource.GetRevaluationPrintDataSet).</summary>
        Public Enum ArithmeticOperators
            aoAddition = 0
            aoSubtraction = 1
            aoMultiplication = 2
            aoDivision = 3
            aoPercentageIncrease = 4
            aoPercentageIncreaseBack = 5
            aoPercentageDecrease = 6
        End Enum

    End Module

End Namespace
