Namespace Nomenclatures

    ''' <summary>Picks goods (several at once with multiSelect: SelectedNomenclatures holds TGood), or lists them.</summary>
    Public Class GoodsForm
        Inherits NomenclatureForm

        Public Sub New(ByVal goods As Goods, ByVal multiSelect As Boolean, ByVal isChoice As Boolean)
            MyBase.New(goods, multiSelect, isChoice)
            ' Replaces the table name that the base constructor put in Text.
            Text = "Goods"
        End Sub

        Protected Overrides ReadOnly Property GridColumns() As String()
            Get
                ' The order here is the column order in the grid. Names the table lacks simply
                ' match no column.
                Return New String() {"Code", "Name", "Measure1", "Quantity", "QuantityTo_Transfer", "PriceIn", "PriceOut1", "PriceOut2",
                                     "VATValue", "BarCode1", "Catalog1"}
            End Get
        End Property

        Protected Overrides Function CreateEditForm(ByVal isEdit As Boolean) As Form
            ' Goods get their own edit form with its own field list, not GridColumns.
            Return New GoodsEditForm(DirectCast(m_nomenclature, Goods), m_nomenclature.Nomenclature_Groups, isEdit)
        End Function

        ''' <summary>The quantity columns are named after their objects.</summary>
        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            ' Runs after the base load, when the grid columns exist under the table's column
            ' names.
            MyBase.OnLoad(e)
            Dim goods As Goods = DirectCast(m_nomenclature, Goods)
            ' The header is renamed only when the column exists and the Goods object name is not
            ' empty; otherwise the default header stays.
            If dgView.Columns.Contains("Quantity") AndAlso goods.ObjectName <> String.Empty Then dgView.Columns("Quantity").HeaderText = goods.ObjectName
            If dgView.Columns.Contains("QuantityTo_Transfer") AndAlso goods.ObjectNameTo_Transfer <> String.Empty Then
                dgView.Columns("QuantityTo_Transfer").HeaderText = goods.ObjectNameTo_Transfer
            End If
        End Sub

    End Class

    ''' <summary>Picks a partner (Partners.Partner after OK), or lists them.</summary>
    Public Class PartnersForm
        Inherits NomenclatureForm

        Public Sub New(ByVal partners As Partners, ByVal multiSelect As Boolean, ByVal isChoice As Boolean)
            MyBase.New(partners, multiSelect, isChoice)
            Text = "Partners"
        End Sub

        Protected Overrides ReadOnly Property GridColumns() As String()
            Get
                Return New String() {"Code", "Company", "MOL", "City", "Address", "Phone", "Bulstat", "TaxNo", "CardNumber", "Discount"}
            End Get
        End Property

        Protected Overrides Function CreateEditForm(ByVal isEdit As Boolean) As Form
            ' Opened from the list, so fromDocument is False and no field is given the focus on
            ' show.
            Return New PartnersEditForm(DirectCast(m_nomenclature, Partners), m_nomenclature.Nomenclature_Groups, isEdit, False)
        End Function

    End Class

    ''' <summary>Picks an object (Objects.Object after OK), or lists them.</summary>
    Public Class ObjectsForm
        Inherits NomenclatureForm

        Public Sub New(ByVal objects As Objects, ByVal multiSelect As Boolean, ByVal isChoice As Boolean)
            MyBase.New(objects, multiSelect, isChoice)
            Text = "Objects"
        End Sub

        Protected Overrides ReadOnly Property GridColumns() As String()
            Get
                ' With no CreateEditForm override, the base edit form receives these same columns
                ' as its fields.
                Return New String() {"Code", "Name", "Name2", "PriceGroup", "IsVeryUsed"}
            End Get
        End Property

    End Class

    ''' <summary>Picks a user (Users.User after OK), or lists them.</summary>
    Public Class UsersForm
        Inherits NomenclatureForm

        Public Sub New(ByVal users As Users, ByVal multiSelect As Boolean, ByVal isChoice As Boolean)
            MyBase.New(users, multiSelect, isChoice)
            Text = "Users"
        End Sub

        Protected Overrides ReadOnly Property GridColumns() As String()
            Get
                Return New String() {"Code", "Name", "Name2", "UserLevel", "IsVeryUsed"}
            End Get
        End Property

        Protected Overrides Function CreateEditForm(ByVal isEdit As Boolean) As Form
            ' The edit form's field list adds Password, which GridColumns leaves out of the grid.
            Return New NomenclatureEditForm(m_nomenclature, m_nomenclature.Nomenclature_Groups, isEdit,
                                            New String() {"Code", "Name", "Name2", "UserLevel", "Password", "IsVeryUsed"})
        End Function

    End Class

    ''' <summary>Adds a good or changes the current one.</summary>
    Public Class GoodsEditForm
        Inherits NomenclatureEditForm

        Public Sub New(ByVal goods As Goods, ByVal groups As Groups, ByVal isEdit As Boolean)
            MyBase.New(goods, groups, isEdit,
                       New String() {"Code", "Name", "Name2", "Measure1", "Measure2", "Ratio", "BarCode1", "BarCode2", "BarCode3",
                                     "Catalog1", "Catalog2", "Catalog3", "PriceIn", "PriceOut1", "PriceOut2", "PriceOut3", "TaxGroup",
                                     "Type", "IsRecipe", "IsVeryUsed", "MinQtty", "NormalQtty", "Description"})
            Text = "Good"
            ' The VAT groups are read through the goods' database and configuration, and then feed
            ' the TaxGroup lookup.
            Dim vatGroups As New VATGroup(goods.DatabaseApplication, goods.DatabaseApplication, goods.Config)
            vatGroups.Load()
            AddLookup("TaxGroup", vatGroups.Table)
            SetDefault("TaxGroup", 1)
            SetDefault("Ratio", 1)
        End Sub

    End Class

    ''' <summary>Adds a partner or changes the current one.</summary>
    Public Class PartnersEditForm
        Inherits NomenclatureEditForm

        ''' <summary>
        ''' Set once in the constructor and read only by OnShown.
        ''' </summary>
        Private ReadOnly m_fromDocument As Boolean

        ''' <param name="isEdit">Changes the current partner (else adds one, into GroupCode).</param>
        ''' <param name="fromDocument">Opened from a document for the partner of the document.</param>
        Public Sub New(ByVal partners As Partners, ByVal groups As Groups, ByVal isEdit As Boolean, ByVal fromDocument As Boolean)
            MyBase.New(partners, groups, isEdit,
                       New String() {"Code", "Company", "Company2", "MOL", "City", "Address", "Phone", "Fax", "eMail", "TaxNo",
                                     "Bulstat", "BankName", "BankCode", "BankAcct", "PriceGroup", "Discount", "CardNumber",
                                     "Note1", "Note2", "PaymentDays", "IsVeryUsed"})
            m_fromDocument = fromDocument
            Text = "Partner"
        End Sub

        ''' <summary>From a document the e-mail is what is missing: it gets the focus.</summary>
        Protected Overrides Sub OnShown(ByVal e As EventArgs)
            ' Runs after MyBase.OnShown, once the form is visible and its controls can take the
            ' focus.
            MyBase.OnShown(e)
            ' Field gives Nothing when the field list has no eMail, so Select is called only on a
            ' field that exists.
            If m_fromDocument AndAlso Field("eMail") IsNot Nothing Then Field("eMail").Select()
        End Sub

    End Class

End Namespace
