Namespace Common

    Partial Public Module CommonModule

        ''' <summary>
        ''' An item (goods row). Nomenclatures.Goods fills the fields from the columns of the same name;
        ''' PriceOut is the price of the chosen price group, Qtty the store quantity, VATValue the VAT rate as a fraction
        ''' (0.2 for 20%).
        ''' </summary>
        Public Structure TGood
            Public ID As Integer
            Public Code As String
            Public Name As String
            Public Name2 As String
            Public DisplayName As String
            Public BarCode1 As String
            Public BarCode2 As String
            Public BarCode3 As String
            Public Catalog1 As String
            Public Catalog2 As String
            Public Catalog3 As String
            Public Measure1 As String
            Public Measure2 As String
            Public Ratio As Double
            Public PriceIn As Double
            Public PriceOut As Double
            Public PriceOut1 As Double
            Public PriceOut2 As Double
            Public PriceOut3 As Double
            Public PriceOut4 As Double
            Public PriceOut5 As Double
            Public PriceOut6 As Double
            Public PriceOut7 As Double
            Public PriceOut8 As Double
            Public PriceOut9 As Double
            Public PriceOut10 As Double
            Public MinQtty As Double
            Public NominalQtty As Double
            Public Description As String
            Public Type As GoodType
            Public IsRecipe As Boolean
            Public RecipeAcct As Integer
            Public VATGroupID As Integer
            Public VATValue As Double
            Public GroupID As Integer
            Public IsVeryUsed As Boolean
            Public Qtty As Double
            Public WeightQtty As Double
            Public EndDate As Date
            Public ProductionDate As Date
        End Structure

        ''' <summary>A partner (partners row); the Display fields hold the texts shown in the forms.</summary>
        Public Structure TPartner
            Public ID As Integer
            Public Code As String
            Public Company As String
            Public Company2 As String
            Public DisplayCompany As String
            Public MOL As String
            Public DisplayMOL As String
            Public City As String
            Public DisplayCity As String
            Public Address As String
            Public DisplayAddress As String
            Public Phone As String
            Public DisplayPhone As String
            Public Fax As String
            Public email As String
            Public TaxNo As String
            Public Bulstat As String
            Public BankName As String
            Public BankCode As String
            Public BankAcct As String
            Public BankVATName As String
            Public BankVATCode As String
            Public BankVATAcct As String
            Public PriceGroup As GoodPriceGroup
            Public Discount As Double
            Public Type As Integer
            Public PaymentDays As Integer
            Public CardNumber As String
            Public Note1 As String
            Public Note2 As String
            Public GroupID As Integer
            Public IsVeryUsed As Boolean
        End Structure

        ''' <summary>A location (objects row).</summary>
        Public Structure TObject
            Public ID As Integer
            Public Code As String
            Public Name As String
            Public Name2 As String
            Public DisplayName As String
            Public PriceGroup As GoodPriceGroup
            Public GroupID As Integer
            Public IsVeryUsed As Boolean
        End Structure

        ''' <summary>The registration data of the own company (registration row).</summary>
        Public Structure TObjectRegistration
            Public ID As Integer
            Public Code As String
            Public Company As String
            Public MOL As String
            Public City As String
            Public Address As String
            Public Phone As String
            Public Fax As String
            Public email As String
            Public Bulstat As String
            Public TaxNo As String
            Public BankName As String
            Public BankCode As String
            Public BankAcct As String
            Public BankVATAcct As String
            Public Note1 As String
            Public Note2 As String
            Public IsDefault As Integer
        End Structure

        ''' <summary>A user (users row).</summary>
        Public Structure TUser
            Public ID As Integer
            Public Code As String
            Public Name As String
            Public Name2 As String
            Public DisplayName As String
            Public Password As String
            Public UserLevel As UserLevel
            Public GroupID As Integer
            Public IsVeryUsed As Boolean
        End Structure

        ''' <summary>Why an operation did not pass its validation, and the cell to show it at.</summary>
        Public Structure TInvalidData
            Public Message As String
            Public RowIndex As Integer
            Public ColumnName As String
        End Structure

        ''' <summary>A cash book entry (cashbook row).</summary>
        Public Structure TCashBook
            Public ID As Integer
            Public [Date] As String
            Public Desc As String
            Public OperType As TExpenceType
            Public Sign As Integer
            Public Profit As Double
            Public ObjectID As Integer
            Public UserID As Integer
        End Structure

        ''' <summary>The group chosen in a group tree.</summary>
        Public Structure TGroupResult
            Public ID As Integer
            Public Code As String
        End Structure

        ''' <summary>A document chosen for an invoice or a tax document.</summary>
        Public Structure SelectedAccountDetails
            Public Acct As Long
            Public OperType As TOperType
            Public PartnerID As Integer
        End Structure

        ''' <summary>One line of a receipt written to a BON file (PrintToFP).</summary>
        Public Structure BONElement
            Public GoodCode As String
            Public GoodName As String
            Public Quantity As Double
            Public Price As Double
        End Structure

        ''' <summary>The recipient of a document sent by e-mail.</summary>
        Public Class TEmailProperties
            Public Property [To] As String = String.Empty
        End Class

        ''' <summary>What the main window does with a report result (ReportsResultStructure.CommandID).</summary>
        Public Enum ReportResultsCommands
            None = 0
            ImportGoodsFromSpreadsheet = 1
        End Enum

        ''' <summary>
        ''' A result handed to the main window to open an operation from it (Delegates.CreateOperationFromReportResult):
        ''' the rows to import (an ImportOperationTable), the operation type and partner.
        ''' </summary>
        Public Class ReportsResultStructure
            Public Property CommandID As ReportResultsCommands
            Public Property ReportID As String = String.Empty
            Public Property DocumentNumber As Integer
            Public Property OperType As TOperType
            Public Property PartnerID As Integer
            Public Property IsAdvancedPurchase As Boolean
            ''' <summary>The import rows; an ImportOperationTable of the program.</summary>
            Public Property ResultTable As Object
        End Class

        ''' <summary>The data read from the label (GS1 DataMatrix) of a labeled or excise item.</summary>
        Public Class TLabeledItemType
            Public Property LabelType As eLabeledItemsType
            Public Property Excise As String = String.Empty
            Public Property GTIN As String = String.Empty
            Public Property Serial As String = String.Empty
            Public Property Prefix As String = String.Empty
            ''' <summary>The maximum retail price printed on the label; 0 when it has none.</summary>
            Public Property MRP As Double
            Public Property Quantity As Double
            Public Property BarcodeType As Integer
        End Class

        ''' <summary>The kind of an imported file, told by its content (GetRealFileType).</summary>
        Public Enum FileTypes
            NaN = 0
            XLS = 1
            XLSX = 2
            HTML = 3
            CSV = 4
        End Enum

        ''' <summary>The Windows version (GetOSVersion); Unknown on other systems.</summary>
        Public Enum OSVersion
            Unknown = 0
            Win95 = 1
            Win98 = 2
            Windows2000 = 3
            WindowsXP = 4
            Win2003 = 5
            Vista = 6
            Windows7 = 7
            OSWinCE = 8
            OSGPRS = 9
        End Enum

    End Module

End Namespace
