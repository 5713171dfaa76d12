' Value types describing a document row, its edit state, price-rule terms and rule definitions
' (name, script, active flag, priority) used in price-rule processing.
Namespace Operations.PriceRules

''' <summary>
''' Assigning a TRowData copies its fields, but PriceGroups is an array, so the copy shares the same
''' price-group elements.
''' </summary>
Public Structure TRowData
    Public RowNumber As Integer
    Public GoodID As Integer
    Public GroupCode As String
    Public Qtty As Double
    Public Price As Double
    Public QttySum As Integer
    Public Discount As Double
    Public CurrencyRate As Double
    Public Currency As String
    Public PriceSum As Double
    Public LastSalePrice As Double
    Public PriceIn As Double
    Public PriceGroups() As Double

    ' this is the same for all documents, so it found to be useful to have it here
    Public State As RowState

    Public OperType As Common.CommonModule.TOperType

    Public LotSerialNumber As String
    Public LotEndDate As Date
    Public LotProductionDate As Date
    Public LotLocation As String

    Public Catalog1 As String
    Public Catalog2 As String
    Public Catalog3 As String
    Public Barcode1 As String
    Public Barcode2 As String
    Public Barcode3 As String
    Public Description As String

End Structure

''' <summary>
''' NotChanged is 0, so a freshly created TRowData reports NotChanged until State is set.
''' </summary>
Public Enum RowState
    NotChanged
    Changed
    AddedItem
    CreateOperation
End Enum

Public Structure TPriceRuleTerm
    Public Term As String
    Public Logic As Boolean
End Structure

''' <summary>
''' NoTerms is 0 and is what an unset field holds.
''' </summary>
Public Enum TermsState
    NoTerms
    AllTermsValid
    InvalidTerm
End Enum

Public Structure TRuleStructure
    Public Name As String
    Public Script As String
    Public Active As Boolean
    Public Priority As Integer
End Structure

End Namespace
