' Holds the values of one goods line in an operation as plain auto-properties; it has no logic, so
' keeping quantities, prices, VAT and currency consistent is up to whoever fills it.
Imports Telbebex.Common.CommonModule

Namespace Operations
    Public Class OperationData
        Public Property GoodID As Integer = 0
        Public Property Code As String = String.Empty
        Public Property Barcode1 As String = String.Empty
        Public Property Catalog1 As String = String.Empty

        Public Property Name As String = String.Empty
        Public Property Measure As String = String.Empty
        ''' <summary>
        ''' Ratio starts at 1, a neutral multiplier, while ItemRatio starts at 0.
        ''' </summary>
        Public Property Ratio As Double = 1
        Public Property ItemRatio As Double = 0

        Public Property VATValue As Double = 0
        Public Property Quantity As Double = 0
        Public Property StoreQuantity As Double = 0

        Public Property PriceIn As Double = 0
        Public Property LastPriceIn As Double = 0
        Public Property PriceOut As Double = 0
        Public Property IsFixedPrice As Boolean = False
        Public Property FixedPrice As Double = 0

        Public Property Discount As Double = 0
        Public Property VATIn As Double = 0
        Public Property VATOut As Double = 0
        ''' <summary>
        ''' CurrencyID and CurrencyRate both start at 1, while the Currency text stays empty until
        ''' assigned.
        ''' </summary>
        Public Property CurrencyID As Integer = 1
        Public Property CurrencyRate As Double = 1
        Public Property Currency As String = String.Empty
        ''' <summary>
        ''' Lot starts as a single space rather than an empty string, and LotID starts at 1.
        ''' </summary>
        Public Property Lot As String = " "
        Public Property LotID As Integer = 1
        Public Property SerialNo As String = String.Empty
        ''' <summary>
        ''' Date properties with no initializer hold Date.MinValue until assigned.
        ''' </summary>
        Public Property EndDate As Date
        Public Property ProductionDate As Date

        Public Property Location As String = String.Empty
        Public Property IsRecipe As Boolean = False
        Public Property UserRealTime As Date
        Public Property Note As String = String.Empty
        Public Property GoodType As Integer = 0
        ''' <summary>
        ''' Each instance gets its own newly constructed TLabeledItemType, so this property is never
        ''' Nothing at first.
        ''' </summary>
        Public Property LabeledItemData As New TLabeledItemType
        Public Property OSSVATPercent As Double = 0.0R
        Public Property OSSVATName As String = String.Empty
        Public Property VATPercent As Double = 0.0R
    End Class
End Namespace
