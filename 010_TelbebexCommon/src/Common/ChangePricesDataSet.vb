Imports System.Globalization

Namespace Common

    Partial Public Module CommonModule

        ''' <summary>
        ''' The print data of the sale prices that a delivery changed (report "PurchasePriceChange"):
        ''' the own company (MyCompany) and one row per item whose prices changed (ItemPrices), with the
        ''' prices before (Old...) and after the change.
        ''' </summary>
        Public Class ChangePricesDataSet
            Inherits DataSet

            ''' <summary>
            ''' Created once with the data set and never replaced; the constructor adds it to
            ''' Tables, so this table belongs to this data set and cannot be added to another one.
            ''' </summary>
            Private ReadOnly m_myCompany As New MyCompanyDataTable
            Private ReadOnly m_itemPrices As New ItemPricesDataTable

            ''' <summary>
            ''' Registers both tables in a fixed order: MyCompany is Tables(0) and ItemPrices is
            ''' Tables(1). Code that looks tables up by index depends on this order, and code that
            ''' looks them up by name depends on the strings passed to each table's base
            ''' constructor.
            ''' </summary>
            Public Sub New()
                DataSetName = "ChangePricesDataSet"
                ' Must run before any rows are filled through the MyCompany property, since the
                ' same instance is what the property hands out.
                Tables.Add(m_myCompany)
                Tables.Add(m_itemPrices)
            End Sub

            ''' <summary>
            ''' Returns the table added in the constructor, not a copy, so rows added through it are
            ''' part of this data set.
            ''' </summary>
            Public ReadOnly Property MyCompany As MyCompanyDataTable
                Get
                    Return m_myCompany
                End Get
            End Property

            ''' <summary>
            ''' Same instance as Tables("ItemPrices"); filling rows here fills the data set that is
            ''' passed on.
            ''' </summary>
            Public ReadOnly Property ItemPrices As ItemPricesDataTable
                Get
                    Return m_itemPrices
                End Get
            End Property

            ''' <summary>The company the report is printed for.</summary>
            Public Class MyCompanyDataTable
                Inherits DataTable

                ''' <summary>
                ''' Creates the fifteen text columns under the table name "MyCompany". Each one
                ''' defaults to an empty string, so a row from NewMyCompanyRow reads "" in every
                ''' column it does not set, instead of DBNull.
                ''' </summary>
                Public Sub New()
                    MyBase.New("MyCompany")
                    For Each name As String In {"CompanyName", "MOL", "Bulstat", "City", "Address", "Phone", "Fax", "Email",
                                                "VatID", "BankCode", "BankName", "BankAccount", "Note1", "Note2", "UserName"}
                        ' Columns.Add returns the new DataColumn, so the default is set on that
                        ' column in the same statement. Adding a name that already exists would
                        ' throw, so the names in the list must stay distinct.
                        Columns.Add(name, GetType(String)).DefaultValue = String.Empty
                    Next
                End Sub

                ''' <summary>
                ''' NewRow builds the row through the NewRowFromBuilder override below, which is why
                ''' this cast to MyCompanyRow succeeds. The row is detached: it takes the table's
                ''' schema and defaults, but it is not in Rows until the caller adds it.
                ''' </summary>
                Public Function NewMyCompanyRow() As MyCompanyRow
                    Return CType(NewRow(), MyCompanyRow)
                End Function

                ''' <summary>
                ''' DataTable calls this for every row it creates. Returning the typed row here is
                ''' what lets the typed properties work on rows from NewRow and on rows already in
                ''' Rows.
                ''' </summary>
                Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
                    Return New MyCompanyRow(builder)
                End Function

                ''' <summary>
                ''' Keeps the row type that DataTable reports in step with the type
                ''' NewRowFromBuilder creates; both must name MyCompanyRow.
                ''' </summary>
                Protected Overrides Function GetRowType() As Type
                    Return GetType(MyCompanyRow)
                End Function
            End Class

            ''' <summary>A row of MyCompany; the values read from the database (DBNull included) are kept as text.</summary>
            Public Class MyCompanyRow
                Inherits DataRow

                ''' <summary>
                ''' Friend, so code outside this assembly gets rows only through the table, which
                ''' supplies the builder.
                ''' </summary>
                Friend Sub New(ByVal builder As DataRowBuilder)
                    MyBase.New(builder)
                End Sub

                ''' <summary>
                ''' Shared by every public property of this row. The getter returns the stored
                ''' column value unchanged. The setter turns Nothing and DBNull into an empty string
                ''' and any other value into its text under the current culture. Under a culture
                ''' with a comma decimal separator, a Decimal 1234.5 is stored as "1234,5"; under
                ''' en-US it is stored as "1234.5".
                ''' </summary>
                Private Property Text(ByVal column As String) As Object
                    Get
                        Return Me(column)
                    End Get
                    Set(ByVal value As Object)
                        ' Because of this mapping, callers can pass a database field straight in
                        ' without testing it for DBNull first, and a column set through these
                        ' properties always holds a String.
                        Me(column) = If(value Is Nothing OrElse IsDBNull(value), String.Empty, Convert.ToString(value, CultureInfo.CurrentCulture))
                    End Set
                End Property

                ''' <summary>
                ''' Typed Object so that raw database values of any type can be assigned; the getter
                ''' still yields the stored String boxed as Object, so callers that need a String
                ''' must convert it.
                ''' </summary>
                Public Property CompanyName As Object
                    Get
                        Return Text("CompanyName")
                    End Get
                    Set(ByVal value As Object)
                        Text("CompanyName") = value
                    End Set
                End Property

                ''' <summary>
                ''' Like the other properties of this row, it only forwards to Text with its own
                ''' column name; the literal must match a name from the constructor's list, or the
                ''' indexer throws at run time.
                ''' </summary>
                Public Property MOL As Object
                    Get
                        Return Text("MOL")
                    End Get
                    Set(ByVal value As Object)
                        Text("MOL") = value
                    End Set
                End Property

                ''' <summary>
                ''' Numbers read into this field are stored as culture-formatted text, not as
                ''' numbers; see the Text setter.
                ''' </summary>
                Public Property Bulstat As Object
                    Get
                        Return Text("Bulstat")
                    End Get
                    Set(ByVal value As Object)
                        Text("Bulstat") = value
                    End Set
                End Property

                Public Property City As Object
                    Get
                        Return Text("City")
                    End Get
                    Set(ByVal value As Object)
                        Text("City") = value
                    End Set
                End Property

                Public Property Address As Object
                    Get
                        Return Text("Address")
                    End Get
                    Set(ByVal value As Object)
                        Text("Address") = value
                    End Set
                End Property

                Public Property Phone As Object
                    Get
                        Return Text("Phone")
                    End Get
                    Set(ByVal value As Object)
                        Text("Phone") = value
                    End Set
                End Property

                Public Property Fax As Object
                    Get
                        Return Text("Fax")
                    End Get
                    Set(ByVal value As Object)
                        Text("Fax") = value
                    End Set
                End Property

                Public Property Email As Object
                    Get
                        Return Text("Email")
                    End Get
                    Set(ByVal value As Object)
                        Text("Email") = value
                    End Set
                End Property

                ''' <summary>
                ''' A numeric value assigned here is kept as text in the form the current culture
                ''' gives it, so the printed form follows the machine's culture settings.
                ''' </summary>
                Public Property VatID As Object
                    Get
                        Return Text("VatID")
                    End Get
                    Set(ByVal value As Object)
                        Text("VatID") = value
                    End Set
                End Property

                Public Property BankCode As Object
                    Get
                        Return Text("BankCode")
                    End Get
                    Set(ByVal value As Object)
                        Text("BankCode") = value
                    End Set
                End Property

                Public Property BankName As Object
                    Get
                        Return Text("BankName")
                    End Get
                    Set(ByVal value As Object)
                        Text("BankName") = value
                    End Set
                End Property

                Public Property BankAccount As Object
                    Get
                        Return Text("BankAccount")
                    End Get
                    Set(ByVal value As Object)
                        Text("BankAccount") = value
                    End Set
                End Property

                Public Property Note1 As Object
                    Get
                        Return Text("Note1")
                    End Get
                    Set(ByVal value As Object)
                        Text("Note1") = value
                    End Set
                End Property

                Public Property Note2 As Object
                    Get
                        Return Text("Note2")
                    End Get
                    Set(ByVal value As Object)
                        Text("Note2") = value
                    End Set
                End Property

                ''' <summary>
                ''' Last of the fifteen columns; adding a field means adding the name to the
                ''' constructor's list and a property like this one, with the same spelling in both
                ''' places.
                ''' </summary>
                Public Property UserName As Object
                    Get
                        Return Text("UserName")
                    End Get
                    Set(ByVal value As Object)
                        Text("UserName") = value
                    End Set
                End Property
            End Class

            ''' <summary>One row per item whose sale prices changed.</summary>
            Public Class ItemPricesDataTable
                Inherits DataTable

                ''' <summary>
                ''' Builds 26 columns in this order: Code, Name, Measure (ordinals 0 to 2); then
                ''' PriceOut1, OldPriceOut1, PriceOut2, OldPriceOut2 and so on up to OldPriceOut10
                ''' (ordinals 3 to 22); then SelectedPrice (23), OldSelectedPrice (24) and Qtty
                ''' (25). Code that reads columns by ordinal depends on this interleaved order.
                ''' </summary>
                Public Sub New()
                    MyBase.New("ItemPrices")
                    Columns.Add("Code", GetType(String)).DefaultValue = String.Empty
                    Columns.Add("Name", GetType(String)).DefaultValue = String.Empty
                    Columns.Add("Measure", GetType(String)).DefaultValue = String.Empty
                    ' The loop builds the names by concatenation, for example "PriceOut" & 3 gives
                    ' "PriceOut3". The property getters below use literal names, so both sides
                    ' must keep the same spelling and the same range 1 to 10.
                    For i As Integer = 1 To 10
                        ' A Double default of 0.0 makes every price that is left unset read as 0
                        ' through the CDbl getters, rather than failing on DBNull.
                        Columns.Add("PriceOut" & i, GetType(Double)).DefaultValue = 0.0
                        Columns.Add("OldPriceOut" & i, GetType(Double)).DefaultValue = 0.0
                    Next
                    Columns.Add("SelectedPrice", GetType(Double)).DefaultValue = 0.0
                    Columns.Add("OldSelectedPrice", GetType(Double)).DefaultValue = 0.0
                    ' Qtty is a Decimal column while the prices are Double, so the default is the
                    ' Decimal literal 0D to match the column type.
                    Columns.Add("Qtty", GetType(Decimal)).DefaultValue = 0D
                End Sub

                ''' <summary>
                ''' Works the same way as NewMyCompanyRow: the cast relies on NewRowFromBuilder, and
                ''' the row stays detached until the caller adds it to Rows.
                ''' </summary>
                Public Function NewItemPricesRow() As ItemPricesRow
                    Return CType(NewRow(), ItemPricesRow)
                End Function

                ''' <summary>
                ''' Every row this table creates, through NewRow or when rows are loaded, is an
                ''' ItemPricesRow, so the typed properties can be used on any of its rows.
                ''' </summary>
                Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
                    Return New ItemPricesRow(builder)
                End Function

                Protected Overrides Function GetRowType() As Type
                    Return GetType(ItemPricesRow)
                End Function
            End Class

            Public Class ItemPricesRow
                Inherits DataRow

                ''' <summary>
                ''' Only the table creates rows, passing its builder through NewRowFromBuilder.
                ''' </summary>
                Friend Sub New(ByVal builder As DataRowBuilder)
                    MyBase.New(builder)
                End Sub

                ''' <summary>
                ''' The getter uses CStr on the stored value. It stays a String because the column
                ''' default is "" and the setter writes "" for Nothing. A DBNull written straight
                ''' through the indexer would make CStr throw when this property is read.
                ''' </summary>
                Public Property Code As String
                    Get
                        Return CStr(Me("Code"))
                    End Get
                    Set(ByVal value As String)
                        ' If(value, String.Empty) is the null-coalescing form: assigning Nothing
                        ' stores an empty string, so the report never gets a DBNull code.
                        Me("Code") = If(value, String.Empty)
                    End Set
                End Property

                ''' <summary>
                ''' Same null-to-empty handling as Code, so reading Name on a row built with
                ''' NewItemPricesRow returns "" until it is set.
                ''' </summary>
                Public Property Name As String
                    Get
                        Return CStr(Me("Name"))
                    End Get
                    Set(ByVal value As String)
                        Me("Name") = If(value, String.Empty)
                    End Set
                End Property

                Public Property Measure As String
                    Get
                        Return CStr(Me("Measure"))
                    End Get
                    Set(ByVal value As String)
                        Me("Measure") = If(value, String.Empty)
                    End Set
                End Property

#Region "Prices"
                ''' <summary>
                ''' The setter stores the Double as given, with no rounding, so any rounding for
                ''' printing has to happen where the value is formatted. The getter relies on the
                ''' 0.0 default for rows where the price was never set.
                ''' </summary>
                Public Property PriceOut1 As Double
                    Get
                        Return CDbl(Me("PriceOut1"))
                    End Get
                    Set(ByVal value As Double)
                        Me("PriceOut1") = value
                    End Set
                End Property

                Public Property PriceOut2 As Double
                    Get
                        Return CDbl(Me("PriceOut2"))
                    End Get
                    Set(ByVal value As Double)
                        Me("PriceOut2") = value
                    End Set
                End Property

                Public Property PriceOut3 As Double
                    Get
                        Return CDbl(Me("PriceOut3"))
                    End Get
                    Set(ByVal value As Double)
                        Me("PriceOut3") = value
                    End Set
                End Property

                Public Property PriceOut4 As Double
                    Get
                        Return CDbl(Me("PriceOut4"))
                    End Get
                    Set(ByVal value As Double)
                        Me("PriceOut4") = value
                    End Set
                End Property

                Public Property PriceOut5 As Double
                    Get
                        Return CDbl(Me("PriceOut5"))
                    End Get
                    Set(ByVal value As Double)
                        Me("PriceOut5") = value
                    End Set
                End Property

                Public Property PriceOut6 As Double
                    Get
                        Return CDbl(Me("PriceOut6"))
                    End Get
                    Set(ByVal value As Double)
                        Me("PriceOut6") = value
                    End Set
                End Property

                Public Property PriceOut7 As Double
                    Get
                        Return CDbl(Me("PriceOut7"))
                    End Get
                    Set(ByVal value As Double)
                        Me("PriceOut7") = value
                    End Set
                End Property

                Public Property PriceOut8 As Double
                    Get
                        Return CDbl(Me("PriceOut8"))
                    End Get
                    Set(ByVal value As Double)
                        Me("PriceOut8") = value
                    End Set
                End Property

                Public Property PriceOut9 As Double
                    Get
                        Return CDbl(Me("PriceOut9"))
                    End Get
                    Set(ByVal value As Double)
                        Me("PriceOut9") = value
                    End Set
                End Property

                ''' <summary>
                ''' Highest of the ten current price columns; the constructor's loop must keep
                ''' running to 10, or this column name will not exist.
                ''' </summary>
                Public Property PriceOut10 As Double
                    Get
                        Return CDbl(Me("PriceOut10"))
                    End Get
                    Set(ByVal value As Double)
                        Me("PriceOut10") = value
                    End Set
                End Property

                ''' <summary>
                ''' The value from before the change, paired with PriceOut1; the two are filled
                ''' independently, so nothing here checks that they differ.
                ''' </summary>
                Public Property OldPriceOut1 As Double
                    Get
                        Return CDbl(Me("OldPriceOut1"))
                    End Get
                    Set(ByVal value As Double)
                        Me("OldPriceOut1") = value
                    End Set
                End Property

                Public Property OldPriceOut2 As Double
                    Get
                        Return CDbl(Me("OldPriceOut2"))
                    End Get
                    Set(ByVal value As Double)
                        Me("OldPriceOut2") = value
                    End Set
                End Property

                Public Property OldPriceOut3 As Double
                    Get
                        Return CDbl(Me("OldPriceOut3"))
                    End Get
                    Set(ByVal value As Double)
                        Me("OldPriceOut3") = value
                    End Set
                End Property

                Public Property OldPriceOut4 As Double
                    Get
                        Return CDbl(Me("OldPriceOut4"))
                    End Get
                    Set(ByVal value As Double)
                        Me("OldPriceOut4") = value
                    End Set
                End Property

                Public Property OldPriceOut5 As Double
                    Get
                        Return CDbl(Me("OldPriceOut5"))
                    End Get
                    Set(ByVal value As Double)
                        Me("OldPriceOut5") = value
                    End Set
                End Property

                Public Property OldPriceOut6 As Double
                    Get
                        Return CDbl(Me("OldPriceOut6"))
                    End Get
                    Set(ByVal value As Double)
                        Me("OldPriceOut6") = value
                    End Set
                End Property

                Public Property OldPriceOut7 As Double
                    Get
                        Return CDbl(Me("OldPriceOut7"))
                    End Get
                    Set(ByVal value As Double)
                        Me("OldPriceOut7") = value
                    End Set
                End Property

                Public Property OldPriceOut8 As Double
                    Get
                        Return CDbl(Me("OldPriceOut8"))
                    End Get
                    Set(ByVal value As Double)
                        Me("OldPriceOut8") = value
                    End Set
                End Property

                Public Property OldPriceOut9 As Double
                    Get
                        Return CDbl(Me("OldPriceOut9"))
                    End Get
                    Set(ByVal value As Double)
                        Me("OldPriceOut9") = value
                    End Set
                End Property

                ''' <summary>
                ''' The pair OldPriceOut10 and PriceOut10 holds the two values of the same price,
                ''' before and after the change.
                ''' </summary>
                Public Property OldPriceOut10 As Double
                    Get
                        Return CDbl(Me("OldPriceOut10"))
                    End Get
                    Set(ByVal value As Double)
                        Me("OldPriceOut10") = value
                    End Set
                End Property

                ''' <summary>
                ''' Its own column, not computed from any of the ten prices in this class; whoever
                ''' fills the row must set it, or it stays 0.0.
                ''' </summary>
                Public Property SelectedPrice As Double
                    Get
                        Return CDbl(Me("SelectedPrice"))
                    End Get
                    Set(ByVal value As Double)
                        Me("SelectedPrice") = value
                    End Set
                End Property

                ''' <summary>
                ''' Filled independently of SelectedPrice; if it is left unset, the before value
                ''' reads 0.0.
                ''' </summary>
                Public Property OldSelectedPrice As Double
                    Get
                        Return CDbl(Me("OldSelectedPrice"))
                    End Get
                    Set(ByVal value As Double)
                        Me("OldSelectedPrice") = value
                    End Set
                End Property
#End Region

                ''' <summary>
                ''' CDec reads the Decimal column; a new row reads 0 until a quantity is assigned.
                ''' </summary>
                Public Property Qtty As Decimal
                    Get
                        Return CDec(Me("Qtty"))
                    End Get
                    Set(ByVal value As Decimal)
                        ' The value is stored as a Decimal, so no floating-point conversion
                        ' happens, unlike the Double price columns.
                        Me("Qtty") = value
                    End Set
                End Property
            End Class

        End Class

    End Module

End Namespace
