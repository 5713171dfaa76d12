Imports System.Globalization
Imports Telbebex.Common.CommonModule
Imports Telbebex.Data

Namespace Setup

    ''' <summary>
    ''' The warehouse's settings, kept in the configuration table (see Configuration.Load).
    ''' </summary>
    Partial Public Class Configuration

#Region "Country and language"

        Public Property Country() As TCountry
            Get
                ' The setting is stored as an integer, and 0 is the fallback passed to DbInteger.
                ' Which country an unset value means therefore depends on which TCountry member is
                ' 0.
                Return CType(DbInteger(Key.Country, 0), TCountry)
            End Get
            Set(ByVal value As TCountry)
                ' Only the numeric value of the enum is stored. Renumbering or reordering TCountry
                ' members would change which country an existing stored setting names.
                SetDbInteger(Key.Country, CInt(value))
            End Set
        End Property

        Public Property Language() As TLanguage
            Get
                ' This is read the same way as Country: the integer is cast to TLanguage, with 0
                ' as the fallback.
                Return CType(DbInteger(Key.Language, 0), TLanguage)
            End Get
            Set(ByVal value As TLanguage)
                SetDbInteger(Key.Language, CInt(value))
            End Set
        End Property

        ''' <summary>
        ''' The culture of the program's language: its two letters in capitals ("BG"), which name
        ''' the language's column of the operationtype table, or with fullName its whole name
        ''' ("bg-BG").
        ''' </summary>
        Public Function CultureAbbreviation(ByVal fullName As Boolean) As String
            ' The full culture name is returned as GetCultureName gives it, in its original case.
            If fullName Then Return GetCultureName(Language, False)
            ' The short name is upper-cased with the invariant culture, so the result does not
            ' depend on the current culture's casing rules. For example, "bg" gives "BG", the
            ' column name of the operationtype table.
            Return GetCultureName(Language, True).ToUpperInvariant()
        End Function

        ''' <summary>
        ''' The two letters of the country (ISO 3166), which name its documents' files; empty for a
        ''' country that has none.
        ''' </summary>
        Public Function ActiveCountryAbbreviation() As String
            ' The match is on the text of the enum member's name, compared case-sensitively.
            ' Renaming a TCountry member therefore sends it silently to the empty result. Several
            ' names can share one code; for example, Austria, CountryAustriaLinz and
            ' CountryAustriaVienna all give "AT".
            Select Case Country.ToString()
                Case "Bulgaria" : Return "BG"
                Case "Albania" : Return "AL"
                Case "Algeria" : Return "DZ"
                Case "Armenia" : Return "AM"
                Case "Austria", "CountryAustriaLinz", "CountryAustriaVienna" : Return "AT"
                Case "Azerbaijan" : Return "AZ"
                Case "Belarus" : Return "BY"
                Case "BOLIVIA" : Return "BO"
                Case "Bosnia" : Return "BA"
                Case "Canada" : Return "CA"
                Case "Chile" : Return "CL"
                Case "China" : Return "CN"
                Case "CountryGermany_noVAT", "Germany" : Return "DE"
                Case "Croatia" : Return "HR"
                Case "Cyprus" : Return "CY"
                Case "Czech" : Return "CZ"
                ' "England" and "uk" both give "GB".
                Case "England", "uk" : Return "GB"
                Case "Estonia" : Return "EE"
                Case "France" : Return "FR"
                Case "Georgia" : Return "GE"
                Case "Greece" : Return "GR"
                Case "Hungary" : Return "HU"
                Case "Indonesia" : Return "ID"
                Case "Ireland" : Return "IE"
                Case "Italy" : Return "IT"
                Case "Kazakhstan" : Return "KZ"
                Case "Kosovo" : Return "XK"
                Case "Kyrgyzstan" : Return "KG"
                Case "Latvia", "Latvia_LVL" : Return "LV"
                Case "Lithuania" : Return "LT"
                Case "Macedonia", "NorthMacedonia" : Return "MK"
                Case "Moldova" : Return "MD"
                Case "Mongolia" : Return "MN"
                Case "Montenegro" : Return "ME"
                Case "Peru" : Return "PE"
                Case "Philippines" : Return "PH"
                Case "Poland" : Return "PL"
                Case "Romania" : Return "RO"
                Case "Russia" : Return "RU"
                Case "SaudiArabia" : Return "SA"
                Case "Serbia" : Return "RS"
                Case "Slovakia" : Return "SK"
                Case "SouthKorea" : Return "KR"
                Case "Spain" : Return "ES"
                Case "SRIAANKA" : Return "LK"
                Case "Tajikistan" : Return "TJ"
                Case "Turkey" : Return "TR"
                Case "UAE" : Return "AE"
                Case "Ukraine" : Return "UA"
                ' "USA" and "USAEuro" both give "US".
                Case "USA", "USAEuro" : Return "US"
                Case "Uzbekistan" : Return "UZ"
                Case "Vietnam" : Return "VN"
                ' Any name not listed here gives String.Empty. This includes any TCountry member
                ' added later.
                Case Else : Return String.Empty
            End Select
        End Function

#End Region

#Region "Prices and quantities"

        ''' <summary>Prices are stored with VAT.</summary>
        Public Property VATPrice() As Boolean
            Get
                ' The fallback is False, so when nothing is stored, prices count as stored without
                ' VAT.
                Return DbBoolean(Key.VATPrice, False)
            End Get
            Set(ByVal value As Boolean)
                SetDbBoolean(Key.VATPrice, value)
            End Set
        End Property

        ''' <summary>The company is registered for VAT.</summary>
        Public Property VATRegistration() As Boolean
            Get
                ' The fallback is True: a warehouse with no stored value counts as registered for
                ' VAT.
                Return DbBoolean(Key.VATRegistration, True)
            End Get
            Set(ByVal value As Boolean)
                SetDbBoolean(Key.VATRegistration, value)
            End Set
        End Property

        Public Property DecimalPlacesPrice() As Integer
            Get
                ' When nothing is stored, prices have two decimals.
                Return DbInteger(Key.DecimalPlacesPrice, 2)
            End Get
            Set(ByVal value As Integer)
                SetDbInteger(Key.DecimalPlacesPrice, value)
            End Set
        End Property

        ''' <summary>
        ''' Quantity decimals. The table holds them as a precision code: "1" the default (2
        ''' decimals), n from "2" on n - 2 decimals; the store rebuild reads the same code in SQL.
        ''' </summary>
        Public Property DecimalPlacesQuantity() As Integer
            Get
                ' The fallback code 1 stands for the default of two decimals.
                Dim code As Integer = DbInteger(Key.NumericPrecision, 1)
                ' Codes 1 and lower, and codes above 7, all give 2 decimals. Code 0, a negative
                ' code or code 8 therefore behave like an unset value.
                If code <= 1 OrElse code > 7 Then Return 2
                ' Codes 2 to 7 map to 0 to 5 decimals. For example, code 2 gives 0 decimals, code
                ' 4 gives 2 and code 7 gives 5.
                Return code - 2
            End Get
            Set(ByVal value As Integer)
                ' The value is clamped to 0..5 before 2 is added, so the setter only writes codes
                ' 2 to 7 and never the default code 1. For example, 3 stores 5, 9 stores 7 (five
                ' decimals) and -1 stores 2 (no decimals). Setting 2 stores 4, which reads back as
                ' 2.
                SetDbInteger(Key.NumericPrecision, Math.Max(0, Math.Min(5, value)) + 2)
            End Set
        End Property

        ''' <summary>The format of prices, e.g. "#,##0.00" for 2 decimals.</summary>
        Public ReadOnly Property StringFormatPrice() As String
            Get
                ' The format is built from the current DecimalPlacesPrice on each read. With 2
                ' decimals it is "#,##0.00"; with 0 it is "#,##0".
                Return NumberFormat(DecimalPlacesPrice)
            End Get
        End Property

        Public ReadOnly Property StringFormatQuantity() As String
            Get
                ' This follows DecimalPlacesQuantity, so it reflects the decoded precision code.
                ' For example, code 5 gives "#,##0.000".
                Return NumberFormat(DecimalPlacesQuantity)
            End Get
        End Property

        ''' <summary>The format of document numbers: ten digits.</summary>
        Public ReadOnly Property StringFormatDocument() As String
            Get
                ' The zeros pad a number on the left to ten digits. For example, 42 is formatted
                ' as "0000000042".
                Return "0000000000"
            End Get
        End Property

        ''' <summary>The price decimals plus one (as FormatNumber callers count them).</summary>
        Public ReadOnly Property PriceFormat() As Integer
            Get
                ' With the default of 2 price decimals this gives 3.
                Return DecimalPlacesPrice + 1
            End Get
        End Property

        Private Shared Function NumberFormat(ByVal decimals As Integer) As String
            ' Zero or negative decimals give a format without a decimal point. This keeps a
            ' trailing "." out of the pattern.
            If decimals <= 0 Then Return "#,##0"
            ' The comma asks for group separators, and the count of zeros after the point fixes
            ' the decimals. For example, 3 gives "#,##0.000".
            Return "#,##0." & New String("0"c, decimals)
        End Function

        Public Property DiscountCalculation() As TDiscountMethod
            Get
                ' The stored integer is cast to TDiscountMethod with 0 as the fallback. Which
                ' method 0 is depends on that enum.
                Return CType(DbInteger(Key.DiscountCalculation, 0), TDiscountMethod)
            End Get
            Set(ByVal value As TDiscountMethod)
                SetDbInteger(Key.DiscountCalculation, CInt(value))
            End Set
        End Property

        ''' <summary>The highest discount percent the user may give.</summary>
        Public Property UserDiscount() As Double
            Get
                ' The fallback is 100, so when nothing is stored, a discount of up to 100 percent
                ' may be given.
                Return DbDouble(Key.UserDiscount, 100)
            End Get
            Set(ByVal value As Double)
                SetDbDouble(Key.UserDiscount, value)
            End Set
        End Property

        ''' <summary>The quantity a new row starts with.</summary>
        Public Property DefaultQtty() As Double
            Get
                ' A new row starts with a quantity of 1 when nothing is stored.
                Return DbDouble(Key.DefaultQtty, 1)
            End Get
            Set(ByVal value As Double)
                SetDbDouble(Key.DefaultQtty, value)
            End Set
        End Property

        Public Property AllowChangeSalePrice() As Boolean
            Get
                ' The fallback is True: sale prices may be changed unless the setting says
                ' otherwise.
                Return DbBoolean(Key.AllowChangeSalePrice, True)
            End Get
            Set(ByVal value As Boolean)
                SetDbBoolean(Key.AllowChangeSalePrice, value)
            End Set
        End Property

        Public Property AllowSaleWithNoPrice() As Boolean
            Get
                ' The fallback is False, so a sale without a price is refused until the setting is
                ' stored as True.
                Return DbBoolean(Key.AllowSaleWithNoPrice, False)
            End Get
            Set(ByVal value As Boolean)
                SetDbBoolean(Key.AllowSaleWithNoPrice, value)
            End Set
        End Property

        ''' <summary>Delivery (purchase) prices are hidden from the user.</summary>
        Public Property HideDeliveryPrices() As Boolean
            Get
                Return DbBoolean(Key.HideDeliveryPrices, False)
            End Get
            Set(ByVal value As Boolean)
                SetDbBoolean(Key.HideDeliveryPrices, value)
            End Set
        End Property

        Public Property HideQuantityInGoods() As Boolean
            Get
                Return DbBoolean(Key.HideQuantityInGoods, False)
            End Get
            Set(ByVal value As Boolean)
                SetDbBoolean(Key.HideQuantityInGoods, value)
            End Set
        End Property

        ''' <summary>Transfers are valued by the sale price (else by the purchase price).</summary>
        Public Property TransferPriceOut() As Boolean
            Get
                ' The fallback is False, so transfers use the purchase price when nothing is
                ' stored.
                Return DbBoolean(Key.TransferPriceOut, False)
            End Get
            Set(ByVal value As Boolean)
                SetDbBoolean(Key.TransferPriceOut, value)
            End Set
        End Property

        ''' <summary>Write-offs are valued by the sale price.</summary>
        Public Property WriteOffByPriceOut() As Boolean
            Get
                Return DbBoolean(Key.WriteOffByPriceOut, False)
            End Get
            Set(ByVal value As Boolean)
                SetDbBoolean(Key.WriteOffByPriceOut, value)
            End Set
        End Property

        Public Property RevisionPaymentType() As TRevisionPaymentType
            Get
                ' The value is cast from the stored integer with 0 as the fallback, like the other
                ' enum settings of this class.
                Return CType(DbInteger(Key.RevisionPaymentType, 0), TRevisionPaymentType)
            End Get
            Set(ByVal value As TRevisionPaymentType)
                SetDbInteger(Key.RevisionPaymentType, CInt(value))
            End Set
        End Property

        Public Property PriceRulesActive() As Boolean
            Get
                Return DbBoolean(Key.PriceRulesActive, False)
            End Get
            Set(ByVal value As Boolean)
                SetDbBoolean(Key.PriceRulesActive, value)
            End Set
        End Property

        Public Property PriceRulesPreview() As Boolean
            Get
                Return DbBoolean(Key.PriceRulesPreview, False)
            End Get
            Set(ByVal value As Boolean)
                SetDbBoolean(Key.PriceRulesPreview, value)
            End Set
        End Property

#End Region

#Region "Stock"

        ''' <summary>The warehouse keeps lots.</summary>
        Public Property Lot() As Boolean
            Get
                Return DbBoolean(Key.Lot, False)
            End Get
            Set(ByVal value As Boolean)
                SetDbBoolean(Key.Lot, value)
            End Set
        End Property

        Public Property WorkMethod() As TWorkMethod
            Get
                Return CType(DbInteger(Key.WorkMethod, 0), TWorkMethod)
            End Get
            Set(ByVal value As TWorkMethod)
                SetDbInteger(Key.WorkMethod, CInt(value))
            End Set
        End Property

        ''' <summary>Quantities may go below zero.</summary>
        Public Property NegativeQtty() As Boolean
            Get
                Return DbBoolean(Key.NegativeQtty, False)
            End Get
            Set(ByVal value As Boolean)
                SetDbBoolean(Key.NegativeQtty, value)
            End Set
        End Property

        ''' <summary>Rows with more quantity than the store holds are coloured.</summary>
        Public Property ColoredInvalidQtty() As Boolean
            Get
                ' The fallback is True, so rows are coloured unless the setting is stored as
                ' False.
                Return DbBoolean(Key.ColoredInvalidQtty, True)
            End Get
            Set(ByVal value As Boolean)
                SetDbBoolean(Key.ColoredInvalidQtty, value)
            End Set
        End Property

        ''' <summary>A revision sets the quantity of every good (not only the counted ones).</summary>
        Public Property CompleteRevision() As Boolean
            Get
                Return DbBoolean(Key.CompleteRevision, False)
            End Get
            Set(ByVal value As Boolean)
                SetDbBoolean(Key.CompleteRevision, value)
            End Set
        End Property

        ''' <summary>Whether a production may make missing materials (above AutoProduceMode.Deny).</summary>
        Public Property AutoProduceMode() As Integer
            Get
                ' The fallback 0 equals AutoProduceMode.Deny, so a warehouse with nothing stored
                ' does not make missing materials.
                Return DbInteger(Key.AutoProduceMode, 0)
            End Get
            Set(ByVal value As Integer)
                SetDbInteger(Key.AutoProduceMode, value)
            End Set
        End Property

#End Region

#Region "Documents"

        ''' <summary>Document numbers are counted per object.</summary>
        Public Property DocsByObjects() As Boolean
            Get
                Return DbBoolean(Key.DocsByObjects, False)
            End Get
            Set(ByVal value As Boolean)
                SetDbBoolean(Key.DocsByObjects, value)
            End Set
        End Property

        ''' <summary>The documents follow Regulation 18 (fiscal receipts for every sale).</summary>
        Public Property isRegulation18() As Boolean
            Get
                Return DbBoolean(Key.Regulation18, False)
            End Get
            Set(ByVal value As Boolean)
                SetDbBoolean(Key.Regulation18, value)
            End Set
        End Property

        Public Property OperationsLockMode() As EnumLockModes
            Get
                ' The fallback is 0. GetOperationsLockDate matters only when this value is not
                ' None.
                Return CType(DbInteger(Key.OperationsLockMode, 0), EnumLockModes)
            End Get
            Set(ByVal value As EnumLockModes)
                SetDbInteger(Key.OperationsLockMode, CInt(value))
            End Set
        End Property

        ''' <summary>
        ''' Documents dated before this day are locked (when OperationsLockMode is not None).
        ''' </summary>
        Public Function GetOperationsLockDate() As Date
            Dim result As Date
            ' Only the exact "yyyy-MM-dd" form is accepted, read with the invariant culture. Any
            ' other form, an empty string or a missing key fails the parse.
            If Date.TryParseExact(DbValue(Key.OperationsLockDate, String.Empty), "yyyy-MM-dd", CultureInfo.InvariantCulture,
                                  DateTimeStyles.None, result) Then Return result
            ' Date.MinValue is returned when parsing fails. No day is earlier than it, so no
            ' document is locked by date.
            Return Date.MinValue
        End Function

        ''' <summary>An invoice may be issued once more for documents that have one (2: yes).</summary>
        Public Property DocumentModifyIsAllowed() As Integer
            Get
                ' Per the summary, 2 means yes; the fallback 0 is used when nothing is stored.
                Return DbInteger(Key.DocumentModifyIsAllowed, 0)
            End Get
            Set(ByVal value As Integer)
                SetDbInteger(Key.DocumentModifyIsAllowed, value)
            End Set
        End Property

        ''' <summary>A sale offers to issue its invoice right away.</summary>
        Public Property QuickInvoice() As Boolean
            Get
                Return DbBoolean(Key.QuickInvoice, False)
            End Get
            Set(ByVal value As Boolean)
                SetDbBoolean(Key.QuickInvoice, value)
            End Set
        End Property

        ''' <summary>Changes of nomenclatures and documents are written to the application log.</summary>
        Public Property MustLogAdvancedData() As Boolean
            Get
                Return DbBoolean(Key.MustLogAdvancedData, False)
            End Get
            Set(ByVal value As Boolean)
                SetDbBoolean(Key.MustLogAdvancedData, value)
            End Set
        End Property

        ''' <summary>
        ''' Writes the message to the application log when MustLogAdvancedData is set.
        ''' </summary>
        Public Sub LogAdvancedData(ByVal db As Database, ByVal message As String)
            ' Nothing is written when the flag is off. When it is on, the entry goes through
            ' db.ApplicationLog together with ActiveUserID.
            If MustLogAdvancedData Then db.ApplicationLog(message, ActiveUserID)
        End Sub

        ''' <summary>The registration (company details) of the user's object; 0 for the default one.</summary>
        Public Function GetObjectRegID(Optional ByVal userID As Integer = -1) As Integer
            Return DbInteger(Key.ObjectRegID, 0)
        End Function

        Public Property LogoName() As String
            Get
                ' An empty string is the fallback when no logo name is stored.
                Return DbValue(Key.LogoName, String.Empty)
            End Get
            Set(ByVal value As String)
                SetDbValue(Key.LogoName, value)
            End Set
        End Property

        Public Property PrintPreview() As Boolean
            Get
                Return DbBoolean(Key.PrintPreview, False)
            End Get
            Set(ByVal value As Boolean)
                SetDbBoolean(Key.PrintPreview, value)
            End Set
        End Property

        ''' <summary>The printers of the documents in the older form that Conversion reads.</summary>
        Public Property PrintController() As String
            Get
                ' An empty string is the fallback when no printer setting is stored.
                Return DbValue(Key.PrintController, String.Empty)
            End Get
            Set(ByVal value As String)
                SetDbValue(Key.PrintController, value)
            End Set
        End Property

        Public Property StandardPrint() As TStandartPrint
            Get
                ' The fallback is Question, so until something is stored, GetPrintAction asks the
                ' user each time.
                Return CType(DbInteger(Key.StandardPrint, CInt(TStandartPrint.Question)), TStandartPrint)
            End Get
            Set(ByVal value As TStandartPrint)
                ' GetPrintAction writes Ever or Never here when the user ticks "do not ask me
                ' again", then saves the configuration.
                SetDbInteger(Key.StandardPrint, CInt(value))
            End Set
        End Property

#End Region

#Region "Payments and fiscal receipts"

        Public Property PaymentMethod() As TPaymentMethod
            Get
                ' When nothing is stored, payments follow PaymentPerInvoice.
                Return CType(DbInteger(Key.PaymentMethod, CInt(TPaymentMethod.PaymentPerInvoice)), TPaymentMethod)
            End Get
            Set(ByVal value As TPaymentMethod)
                SetDbInteger(Key.PaymentMethod, CInt(value))
            End Set
        End Property

        Public Property IsPaymentCashAllowed() As Boolean
            Get
                ' The fallback is True, so cash payments are allowed unless the setting is stored
                ' as False.
                Return DbBoolean(Key.IsPaymentCashAllowed, True)
            End Get
            Set(ByVal value As Boolean)
                SetDbBoolean(Key.IsPaymentCashAllowed, value)
            End Set
        End Property

        ''' <summary>A payment of zero is printed too.</summary>
        Public Property PrintZeroPayment() As Boolean
            Get
                Return DbBoolean(Key.PrintZeroPayment, False)
            End Get
            Set(ByVal value As Boolean)
                SetDbBoolean(Key.PrintZeroPayment, value)
            End Set
        End Property

        ''' <summary>The partner's advance is taken into a payment by itself.</summary>
        Public Property AutoPrepaid() As Boolean
            Get
                Return DbBoolean(Key.AutoPrepaid, False)
            End Get
            Set(ByVal value As Boolean)
                SetDbBoolean(Key.AutoPrepaid, value)
            End Set
        End Property

        Public Property MixedPayment() As Boolean
            Get
                Return DbBoolean(Key.MixedPayment, False)
            End Get
            Set(ByVal value As Boolean)
                SetDbBoolean(Key.MixedPayment, value)
            End Set
        End Property

        Public Property GroupPayment() As TGroupPayment
            Get
                ' The fallback 0 is not a named TGroupPayment member. Only GroupPaymentByPartner
                ' (1) is declared.
                Return CType(DbInteger(Key.GroupPayment, 0), TGroupPayment)
            End Get
            Set(ByVal value As TGroupPayment)
                SetDbInteger(Key.GroupPayment, CInt(value))
            End Set
        End Property

        Public Property FiscalReceiptCalculationMode() As TFiscalReceiptCalculationMode
            Get
                ' The stored integer is cast with 0 as the fallback. Which mode 0 is depends on
                ' TFiscalReceiptCalculationMode.
                Return CType(DbInteger(Key.FiscalReceiptCalculationMode, 0), TFiscalReceiptCalculationMode)
            End Get
            Set(ByVal value As TFiscalReceiptCalculationMode)
                SetDbInteger(Key.FiscalReceiptCalculationMode, CInt(value))
            End Set
        End Property

        Public Property MelsatixEmail() As String
            Get
                Return DbValue(Key.MelsatixEmail, String.Empty)
            End Get
            Set(ByVal value As String)
                SetDbValue(Key.MelsatixEmail, value)
            End Set
        End Property

        Public Property MelsatixPassword() As String
            Get
                Return DbValue(Key.MelsatixPassword, String.Empty)
            End Get
            Set(ByVal value As String)
                SetDbValue(Key.MelsatixPassword, value)
            End Set
        End Property

#End Region

#Region "The user's own settings"

        Public Property AdditionalColumns() As TAdditionalColumns
            Get
                ' The fallback 0 is cast to TAdditionalColumns. Which columns that is depends on
                ' the enum.
                Return CType(DbInteger(Key.AdditionalColumns, 0), TAdditionalColumns)
            End Get
            Set(ByVal value As TAdditionalColumns)
                SetDbInteger(Key.AdditionalColumns, CInt(value))
            End Set
        End Property

        ''' <summary>Closing a changed document asks whether to save it.</summary>
        Public Property WarningSaveChanges() As Boolean
            Get
                ' The fallback is True: closing a changed document asks whether to save it unless
                ' the setting is stored as False.
                Return DbBoolean(Key.WarningSaveChanges, True)
            End Get
            Set(ByVal value As Boolean)
                SetDbBoolean(Key.WarningSaveChanges, value)
            End Set
        End Property

        Public Property SavingDraft() As CheckMatching
            Get
                ' CheckMatching.Ask is the fallback, so when nothing is stored the user is asked.
                ' RestoringDraft, ChangeAllCurrencies and ExistingInvoiceDuplicate below use the
                ' same fallback.
                Return CType(DbInteger(Key.SavingDraft, CInt(CheckMatching.Ask)), CheckMatching)
            End Get
            Set(ByVal value As CheckMatching)
                SetDbInteger(Key.SavingDraft, CInt(value))
            End Set
        End Property

        Public Property RestoringDraft() As CheckMatching
            Get
                Return CType(DbInteger(Key.RestoringDraft, CInt(CheckMatching.Ask)), CheckMatching)
            End Get
            Set(ByVal value As CheckMatching)
                SetDbInteger(Key.RestoringDraft, CInt(value))
            End Set
        End Property

        Public Property ChangeAllCurrencies() As CheckMatching
            Get
                Return CType(DbInteger(Key.ChangeAllCurrencies, CInt(CheckMatching.Ask)), CheckMatching)
            End Get
            Set(ByVal value As CheckMatching)
                SetDbInteger(Key.ChangeAllCurrencies, CInt(value))
            End Set
        End Property

        Public Property ExistingInvoiceDuplicate() As CheckMatching
            Get
                Return CType(DbInteger(Key.ExistingInvoiceDuplicate, CInt(CheckMatching.Ask)), CheckMatching)
            End Get
            Set(ByVal value As CheckMatching)
                SetDbInteger(Key.ExistingInvoiceDuplicate, CInt(value))
            End Set
        End Property

        ''' <summary>Tooltips are shown.</summary>
        Public Property Assistant() As Boolean
            Get
                ' The fallback is True, so tooltips are shown unless the setting is stored as
                ' False.
                Return DbBoolean(Key.Assistant, True)
            End Get
            Set(ByVal value As Boolean)
                SetDbBoolean(Key.Assistant, value)
            End Set
        End Property

#End Region

    End Class

    ''' <summary>How the payments list groups its rows (Configuration.GroupPayment).</summary>
    Public Enum TGroupPayment
        ''' <summary>
        ''' This is the only named value. The GroupPayment fallback 0 therefore matches no member of
        ''' this enum.
        ''' </summary>
        GroupPaymentByPartner = 1
    End Enum

End Namespace

''' <summary>Whether a production makes missing materials (Configuration.AutoProduceMode).</summary>
Public Enum AutoProduceMode
    ''' <summary>
    ''' Deny = 0 is the same value as the fallback of Configuration.AutoProduceMode, so an unset
    ''' setting reads as Deny. This enum is declared outside the Setup namespace.
    ''' </summary>
    Deny = 0
End Enum
