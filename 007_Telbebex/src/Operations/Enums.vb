' Shared enums and small value structures for document operations: document kinds, price
' calculation modes, numeric e-invoice type codes, document and payment references, and a From/To
' filter selector. The structures are plain field holders with no behavior, so each copy made on
' assignment is independent except for array fields, whose reference is shared. Most enums rely on
' implicit numbering, so member order fixes the stored values.
Imports Telbebex.WarehousePro

Namespace Operations

''' <summary>
''' Backed by Byte and numbered implicitly from 0 in declaration order (Invoice = 0, EditDelivery =
''' 1), so inserting or reordering a member shifts every later value; adding only at the end keeps
''' existing values, and the Byte base allows at most 256 members.
''' </summary>
Public Enum DocumentType As Byte
    Invoice
    EditDelivery
    EditSale
    EditOffer
    EditRequest
    EditProform
    ConsigAccounting
    ConsigReturn
    EditConsigGive
    EditConsigReturn
    EditConsigAcct
    EditRevision
    EditTransfer
    EditWaste
    EditWriteOut
    EditOrder
    EditInvoice
    EditSimpleProduction
    EditComplexProduction
    PrintSimpleProduction
    PrintComplexProduction
    EditGuarantee
    InvoicePublishCancel
    InvoiceReceiveCancel
    UnionSales
    UnionConsignations
    DeliveryInvoice
    EditDebitNote          'Refers to "Forma_Zavedenie_Spravka_64"
    EditCreditNote         'Refers to "Forma_Zavedenie_Spravka_65"
    PrintDebitNote         'Refers to "Forma_Pechat_Debit"
    PrintCreditNote        'Refers to "Forma_Pechat_Kredit"
    DebitNoteCancel        'Refers to "Forma_Anulirane_Debit"
    CreditNoteCancel       'Refers to "Forma_Anulirane_Kredit"

    ''' <summary>
    ''' The blank line does not restart numbering: CreditNoteCancel is 32, so PrintAgainDebitNote is
    ''' 33.
    ''' </summary>
    PrintAgainDebitNote    'Refers to "Forma_Pechat_Debit_Povtorno"
    PrintAgainCreditNote   'Refers to "Forma_Pechat_Kredit_Povtorno"
    PrintAgainTransfer     'Refers to "Forma_Pechat_Transfer_Povtorno"
    PrintAgainDelivery     'Refers to "Forma_Pechat_Iskane_Dostavka_Povtorno"
    PrintAgainSale         'Refers to "Forma_Pechat_Sale_Poruchka_Povtorno"
    PrintAgainWaste        'Refers to "Forma_Pechat_Razhod_Povtorno"
    PrintAgainWriteOut     'Refers to "Forma_Pechat_Spisvane_Povtorno"
    PrintAgainConsigGive   'Refers to "Forma_Pechat_Konsign_Dostavka_Povtorno"
    PrintAgainConsigAcct   'Refers to "Forma_Pechat_Konsign_Priemane_Povtorno"
    PrintAgainConsigReturn 'Refers to "Forma_Pechat_Konsign_Vryshtane_Povtorno"
    PrintAgainOrder        'Refers to "Forma_Pechat_Nalagane_Poruchka_Povtorno"
    PrintAgainRequest      'Refers to "Forma_Pechat_Iskania_Povtorno_64"
    PrintAgainOffer        'Refers to "Forma_Pechat_Oferta_Povtorno"
    PrintAgainProform      'Refers to "Forma_Pechat_Proforma_Povtorno"
    PrintAgainGuarantee    'Forma_Pechat_Garancia_Povtorno
    PrintAgainRevision     'Refers to "Forma_Pechat_Revision_Povtorno"
    RecalculatePriceIn     'Forma_Razriajane_Pre9na
    PrintAgainRefund       'Forma_Pechat_Refunda_Povtorno
    EditRefund             'Forma_zavejdane_refunda
    EditSupplierDebitNote
    EditSupplierCreditNote
    PrintAgainSupplierDebitNote
    PrintAgainSupplierCreditNote
    InvoicingReceiveDebitNote
    InvoicingReceiveCreditNote
    ReceiveDebitNoteCancel
    ReceiveCreditNoteCancel
    SelectSupplierInvoice
    DeliveryForInputControl
    EditInputControl
    PrintAgainInputControl
    ConsigAccountingBySupplier
    ConsigReturnBySupplier
    EditConsigGiveBySupplier
    EditConsigAcctBySupplier
    EditConsigReturnBySupplier
    PrintAgainConsigGiveBySupplier
    PrintAgainConsigAcctBySupplier
    PrintAgainConsigReturnBySupplier
    UnionConsignationsBySupplier
    RenewConsignment
    IssueRefund
    AdvanceInvoice
    PrintAgainProduction
End Enum

''' <summary>
''' Implicit values Classic = 0, PriceAdjust = 1, FiscalDevices = 2; Classic is what an unset field
''' holds.
''' </summary>
Public Enum CalculationMode
    Classic
    PriceAdjust
    FiscalDevices
End Enum

''' <summary>
''' Being a structure, a default DocumentData has DocNo and PartnerID at 0 and OperType at its zero
''' value.
''' </summary>
Public Structure DocumentData
    Public OperType As Common.CommonModule.TOperType
    Public DocNo As Integer
    Public PartnerID As Integer
End Structure


''' <summary>
''' Name stays Nothing until set, since a default structure leaves reference fields empty.
''' </summary>
Public Structure PaymentTypeStruct
    Public ID As Integer
    Public Name As String
    Public PaymentMethod As Telbebex.Common.CommonModule.TPaymentType
End Structure


''' <summary>
''' Values are explicit and sparse; converting an Integer that matches no member still succeeds and
''' yields an unnamed value, so a code read from storage needs [Enum].IsDefined to confirm it is one
''' of these.
''' </summary>
Public Enum EInvoiceTypeCode
    RequestForPayment = 71
    DebitNoteRelatedToGoodsOrServices = 80
    MeteredServicesInvoice = 82
    DebitNoteRelatedToFinancialAdjustments = 84
    TaxNotification = 102
    FinalPaymentRequestBasedOnCompletionOfWork = 218
    PaymentRequestForCompletedUnits = 219
    CommercialInvoiceWhichIncludesAPackingList = 331
    CommercialInvoice = 380
    CommissionNote = 382
    DebitNote = 383
    PrepaymentInvoice = 386
    TaxInvoice = 388
    FactoredInvoice = 393
    ConsignmentInvoice = 395
    ForwardersInvoiceDiscrepancyReport = 553
    InsurersInvoice = 575
    ForwardersInvoice = 623
    FiscalizedInvoice = 751
    FreightInvoice = 780
    ClaimNotification = 817
    ConsularInvoice = 870

    PartialConstructionInvoice = 875 'Частична фактура за строителство
    PartialFinalConstructionInvoice = 876 'Окончателна фактура за строителство, включваща авансово/частично плащане
    FinalConstructionInvoice = 877      'Окончателна фактура за строителство

End Enum


Namespace DBLayer
''' <summary>
''' DocNumbers starts as Nothing; copying the structure copies the array reference, so both copies
''' see the same elements.
''' </summary>
Public Structure DocNumberHelper
    Public OperType As Common.CommonModule.TOperType
    Public DocNumbers() As Integer
End Structure

Public Structure Triple
    ''' <summary>
    ''' The comma list applies As Integer to all three fields, and each defaults to 0.
    ''' </summary>
    Public First, Second, Third As Integer
End Structure

End Namespace

End Namespace

Namespace WarehousePro
''' <summary>
''' Both = 3 equals From Or [To] (1 Or 2), so a value can be tested bitwise for either end; [To] is
''' bracketed because To is a keyword.
''' </summary>
Friend Enum EnumDocFilter
    None = 0
    From = 1
    [To] = 2
    Both = 3
End Enum
End Namespace
