Namespace Operations

    ''' <summary>
    ''' The print data of the sale prices changed by a delivery or consignment: the company
    ''' (MyCompany) and one row per item whose sale price changed (ItemPrices), printed through
    ''' PrintCenter after the document is saved.
    ''' </summary>
    Public Class ChangePricesDataSet
        Inherits DataSet

        Private ReadOnly m_myCompany As New MyCompanyDataTable
        Private ReadOnly m_itemPrices As New ItemPricesDataTable

        Public Sub New()
            DataSetName = "ChangePricesDataSet"
            Tables.Add(m_myCompany)
            Tables.Add(m_itemPrices)
        End Sub

        Public ReadOnly Property MyCompany As MyCompanyDataTable
            Get
                Return m_myCompany
            End Get
        End Property

        Public ReadOnly Property ItemPrices As ItemPricesDataTable
            Get
                Return m_itemPrices
            End Get
        End Property

        ''' <summary>The company the price list is printed for.</summary>
        Public Class MyCompanyDataTable
            Inherits DataTable

            Friend Shared ReadOnly ColumnNames() As String = {"CompanyName", "MOL", "Bulstat", "City", "Address", "Phone", "Fax", "Email",
                                                              "VatID", "BankCode", "BankName", "BankAccount", "Note1", "Note2", "UserName"}

            Public Sub New()
                MyBase.New("MyCompany")
                For Each name As String In ColumnNames
                    Columns.Add(name, GetType(String)).DefaultValue = String.Empty
                Next
            End Sub

            Public Function NewMyCompanyRow() As MyCompanyRow
                Return CType(NewRow(), MyCompanyRow)
            End Function

            Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
                Return New MyCompanyRow(builder)
            End Function

            Protected Overrides Function GetRowType() As Type
                Return GetType(MyCompanyRow)
            End Function
        End Class

        Public Class MyCompanyRow
            Inherits DataRow

            Friend Sub New(ByVal builder As DataRowBuilder)
                MyBase.New(builder)
            End Sub

            Private Property Text(ByVal column As String) As String
                Get
                    Return If(IsNull(column), String.Empty, CStr(Me(column)))
                End Get
                Set(ByVal value As String)
                    Me(column) = If(value, String.Empty)
                End Set
            End Property

            Public Property CompanyName As String
                Get
                    Return Text("CompanyName")
                End Get
                Set(ByVal value As String)
                    Text("CompanyName") = value
                End Set
            End Property

            Public Property MOL As String
                Get
                    Return Text("MOL")
                End Get
                Set(ByVal value As String)
                    Text("MOL") = value
                End Set
            End Property

            Public Property Bulstat As String
                Get
                    Return Text("Bulstat")
                End Get
                Set(ByVal value As String)
                    Text("Bulstat") = value
                End Set
            End Property

            Public Property City As String
                Get
                    Return Text("City")
                End Get
                Set(ByVal value As String)
                    Text("City") = value
                End Set
            End Property

            Public Property Address As String
                Get
                    Return Text("Address")
                End Get
                Set(ByVal value As String)
                    Text("Address") = value
                End Set
            End Property

            Public Property Phone As String
                Get
                    Return Text("Phone")
                End Get
                Set(ByVal value As String)
                    Text("Phone") = value
                End Set
            End Property

            Public Property Fax As String
                Get
                    Return Text("Fax")
                End Get
                Set(ByVal value As String)
                    Text("Fax") = value
                End Set
            End Property

            Public Property Email As String
                Get
                    Return Text("Email")
                End Get
                Set(ByVal value As String)
                    Text("Email") = value
                End Set
            End Property

            Public Property VatID As String
                Get
                    Return Text("VatID")
                End Get
                Set(ByVal value As String)
                    Text("VatID") = value
                End Set
            End Property

            Public Property BankCode As String
                Get
                    Return Text("BankCode")
                End Get
                Set(ByVal value As String)
                    Text("BankCode") = value
                End Set
            End Property

            Public Property BankName As String
                Get
                    Return Text("BankName")
                End Get
                Set(ByVal value As String)
                    Text("BankName") = value
                End Set
            End Property

            Public Property BankAccount As String
                Get
                    Return Text("BankAccount")
                End Get
                Set(ByVal value As String)
                    Text("BankAccount") = value
                End Set
            End Property

            Public Property Note1 As String
                Get
                    Return Text("Note1")
                End Get
                Set(ByVal value As String)
                    Text("Note1") = value
                End Set
            End Property

            Public Property Note2 As String
                Get
                    Return Text("Note2")
                End Get
                Set(ByVal value As String)
                    Text("Note2") = value
                End Set
            End Property

            Public Property UserName As String
                Get
                    Return Text("UserName")
                End Get
                Set(ByVal value As String)
                    Text("UserName") = value
                End Set
            End Property
        End Class

        ''' <summary>The items whose sale price changed: the price before and after.</summary>
        Public Class ItemPricesDataTable
            Inherits DataTable

            Public Sub New()
                MyBase.New("ItemPrices")
                Columns.Add("Code", GetType(String)).DefaultValue = String.Empty
                Columns.Add("Name", GetType(String)).DefaultValue = String.Empty
                Columns.Add("OldSelectedPrice", GetType(Double)).DefaultValue = 0
                Columns.Add("SelectedPrice", GetType(Double)).DefaultValue = 0
                Columns.Add("Qtty", GetType(Decimal)).DefaultValue = 0
            End Sub

            Public Function NewItemPricesRow() As ItemPricesRow
                Return CType(NewRow(), ItemPricesRow)
            End Function

            Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
                Return New ItemPricesRow(builder)
            End Function

            Protected Overrides Function GetRowType() As Type
                Return GetType(ItemPricesRow)
            End Function
        End Class

        Public Class ItemPricesRow
            Inherits DataRow

            Friend Sub New(ByVal builder As DataRowBuilder)
                MyBase.New(builder)
            End Sub

            Public Property Code As String
                Get
                    Return CStr(Me("Code"))
                End Get
                Set(ByVal value As String)
                    Me("Code") = value
                End Set
            End Property

            Public Property Name As String
                Get
                    Return CStr(Me("Name"))
                End Get
                Set(ByVal value As String)
                    Me("Name") = value
                End Set
            End Property

            Public Property OldSelectedPrice As Double
                Get
                    Return CDbl(Me("OldSelectedPrice"))
                End Get
                Set(ByVal value As Double)
                    Me("OldSelectedPrice") = value
                End Set
            End Property

            Public Property SelectedPrice As Double
                Get
                    Return CDbl(Me("SelectedPrice"))
                End Get
                Set(ByVal value As Double)
                    Me("SelectedPrice") = value
                End Set
            End Property

            Public Property Qtty As Decimal
                Get
                    Return CDec(Me("Qtty"))
                End Get
                Set(ByVal value As Decimal)
                    Me("Qtty") = value
                End Set
            End Property
        End Class

    End Class

End Namespace
