Imports System.Globalization
Imports Telbebex.Common.CommonModule
Imports Telbebex.Data
Imports Telbebex.Setup

Namespace Nomenclatures

    ''' <summary>
    ''' The goods (table goods, groups goodsgroups), with their VAT rate and, when loaded for an
    ''' object, their quantity in store. Good is the current good; its PriceOut is the sale price
    ''' of the group in DisplayPriceOut.
    ''' </summary>
    Public Class Goods
        Inherits Nomenclature

        Private m_good As TGood
        Private m_displayPriceOut As GoodPriceGroup
        Private m_partnerIDLastPrice As Integer
        Private m_showAvailableItems As Boolean
        Private m_objectName As String = String.Empty
        Private m_objectNameTo As String = String.Empty

        Public Sub New(ByVal dbApp As Database, ByVal dbRepl As Database, ByVal config As Configuration)
            MyBase.New(dbApp, dbRepl, config, "goods", "goodsgroups")
        End Sub

#Region "Nomenclature"

        Protected Overrides ReadOnly Property KeyColumns() As String()
            Get
                Return New String() {"Code", "Name", "BarCode1", "BarCode2", "Catalog1", "Catalog2", "Catalog3"}
            End Get
        End Property

        Protected Overrides ReadOnly Property NameColumn() As String
            Get
                Return "Name"
            End Get
        End Property

        Protected Overrides Property Current() As Object
            Get
                Return m_good
            End Get
            Set(ByVal value As Object)
                m_good = DirectCast(value, TGood)
            End Set
        End Property

        Protected Overrides ReadOnly Property ColumnAliases() As IDictionary(Of String, String)
            Get
                Dim aliases As IDictionary(Of String, String) = MyBase.ColumnAliases
                aliases("NominalQtty") = "NormalQtty"
                aliases("VATGroupID") = "TaxGroup"
                aliases("Qtty") = "Quantity"
                ' The documents reckon VAT with the rate as a fraction (0.2); the list shows the percent.
                aliases("VATValue") = "VATRate"
                Return aliases
            End Get
        End Property

        ''' <summary>The good of the row, with the sale price of DisplayPriceOut.</summary>
        Protected Overrides Sub SetCurrent(ByVal row As DataRow)
            MyBase.SetCurrent(row)
            If row IsNot Nothing Then m_good.PriceOut = PriceOutOf(row)
        End Sub

        Protected Overrides Function SelectStatement() As String
            Return GoodsStatement(String.Empty, False)
        End Function

#End Region

#Region "Properties"

        Public Property Good() As TGood
            Get
                Return m_good
            End Get
            Set(ByVal value As TGood)
                m_good = value
            End Set
        End Property

        ''' <summary>The price group whose sale price Good.PriceOut takes.</summary>
        Public Property DisplayPriceOut() As GoodPriceGroup
            Get
                Return m_displayPriceOut
            End Get
            Set(ByVal value As GoodPriceGroup)
                m_displayPriceOut = value
            End Set
        End Property

        ''' <summary>The partner whose last prices the last-sold and last-offered groups read.</summary>
        Public Property PartnerIDLastPrice() As Integer
            Get
                Return m_partnerIDLastPrice
            End Get
            Set(ByVal value As Integer)
                m_partnerIDLastPrice = value
            End Set
        End Property

        ''' <summary>While True, loading for an object keeps only the goods it has in store.</summary>
        Public Property ShowAvailableItems() As Boolean
            Get
                Return m_showAvailableItems
            End Get
            Set(ByVal value As Boolean)
                m_showAvailableItems = value
            End Set
        End Property

        ''' <summary>The object whose quantities the list shows (the caption of the Quantity column).</summary>
        Public Property ObjectName() As String
            Get
                Return m_objectName
            End Get
            Set(ByVal value As String)
                m_objectName = If(value, String.Empty)
            End Set
        End Property

        ''' <summary>The object that a transfer goes to (the caption of QuantityTo_Transfer).</summary>
        Public Property ObjectNameTo_Transfer() As String
            Get
                Return m_objectNameTo
            End Get
            Set(ByVal value As String)
                m_objectNameTo = If(value, String.Empty)
            End Set
        End Property

#End Region

#Region "Load"

        ''' <summary>The goods with the quantity in store of an object (and of a second one for a transfer).</summary>
        ''' <param name="showAll">Also the deleted goods.</param>
        Public Overloads Sub Load(ByVal objectID As Long, ByVal objectToID As Long, ByVal showAll As Boolean)
            Dim quantities As String = ", (SELECT SUM(s.Qtty) FROM store s WHERE s.GoodID = g.ID AND s.ObjectID = ?) AS Quantity"
            If objectToID > 0 Then
                quantities &= ", (SELECT SUM(s.Qtty) FROM store s WHERE s.GoodID = g.ID AND s.ObjectID = ?) AS QuantityTo_Transfer"
                Fill(GoodsStatement(quantities, showAll), objectID, objectToID)
            Else
                Fill(GoodsStatement(quantities, showAll), objectID)
            End If
            KeepAvailable()
        End Sub

        ''' <summary>The goods with the quantity an object held at the end of a day (from the operations).</summary>
        Public Overloads Sub Load(ByVal objectID As Long, ByVal atDate As Date, ByVal showAll As Boolean)
            Dim quantities As String = ", (SELECT SUM(o.Qtty * o.Sign) FROM operations o WHERE o.GoodID = g.ID AND o.ObjectID = ? AND o.Date < ?) AS Quantity"
            Fill(GoodsStatement(quantities, showAll), objectID, atDate.Date.AddDays(1))
            KeepAvailable()
        End Sub

        ''' <summary>All goods, without quantities.</summary>
        ''' <param name="showAll">Also the deleted goods.</param>
        ''' <param name="onlyRecipes">Only the goods made by a recipe.</param>
        Public Overloads Sub Load(ByVal showAll As Boolean, ByVal onlyRecipes As Boolean)
            Fill(GoodsStatement(String.Empty, showAll) & If(onlyRecipes, " AND g.IsRecipe <> 0", String.Empty))
        End Sub

        ''' <summary>The goods made by a recipe, with their quantity in store of an object.</summary>
        Public Sub LoadRecipe(ByVal objectID As Long)
            Fill(GoodsStatement(", (SELECT SUM(s.Qtty) FROM store s WHERE s.GoodID = g.ID AND s.ObjectID = ?) AS Quantity", False) &
                 " AND g.IsRecipe <> 0", objectID)
        End Sub

        Private Function GoodsStatement(ByVal quantities As String, ByVal showAll As Boolean) As String
            Return "SELECT g.*, v.VATValue, v.VATValue / 100 AS VATRate" & quantities & " FROM goods g LEFT JOIN vatgroups v ON g.TaxGroup = v.ID WHERE " &
                   If(showAll, "1 = 1", "g.Deleted = 0")
        End Function

        Private Sub KeepAvailable()
            If Not m_showAvailableItems Then Return
            Dim table As DataTable = NomenclatureDataSet.Tables(0)
            For Each row As DataRow In table.Select("Quantity IS NULL OR Quantity <= 0")
                table.Rows.Remove(row)
            Next
            table.AcceptChanges()
        End Sub

#End Region

#Region "Find"

        ''' <summary>
        ''' Finds a good by a barcode: one of its three barcodes, or a scale barcode (2 + the first
        ''' six digits of the good's barcode + the weight in grams), which sets Good.WeightQtty.
        ''' </summary>
        Public Function FindByBarcode(ByVal barcode As String) As Boolean
            barcode = If(barcode, String.Empty).Trim()
            If barcode = String.Empty Then Return False
            Dim quoted As String = barcode.Replace("'", "''")
            Dim rows() As DataRow = Table.Select(CombineFilters(String.Format("BarCode1 = '{0}' OR BarCode2 = '{0}' OR BarCode3 = '{0}'", quoted), GroupFilter))
            Dim weight As Double
            If rows.Length = 0 AndAlso IsScaleBarcode(barcode, weight) Then
                rows = Table.Select(CombineFilters(String.Format("BarCode1 = '{0}'", barcode.Substring(0, 7)), GroupFilter))
            End If
            If rows.Length = 0 Then Return False
            SetCurrent(rows(0))
            m_good.WeightQtty = weight
            Return True
        End Function

        ''' <summary>A scale barcode: 13 digits starting with 2, digits 8 to 12 the weight in grams.</summary>
        Friend Shared Function IsScaleBarcode(ByVal barcode As String, ByRef weight As Double) As Boolean
            weight = 0
            If barcode.Length <> 13 OrElse barcode(0) <> "2"c OrElse Not barcode.All(AddressOf Char.IsDigit) Then Return False
            weight = Integer.Parse(barcode.Substring(7, 5), CultureInfo.InvariantCulture) / 1000.0
            Return True
        End Function

        ''' <summary>Finds the good of a lot (its number or serial number) that has stock.</summary>
        Public Function FindByLot(ByVal lot As String) As Boolean
            lot = If(lot, String.Empty).Trim()
            If lot = String.Empty Then Return False
            Dim goodID As Object = dbReplication.ExecuteScalar("SELECT MIN(s.GoodID) FROM store s WHERE s.Lot = ? AND s.Qtty > 0", lot)
            If goodID Is Nothing OrElse IsDBNull(goodID) Then
                goodID = dbReplication.ExecuteScalar("SELECT MIN(s.GoodID) FROM store s, lots l WHERE s.LotID = l.ID AND l.SerialNo = ?", lot)
            End If
            If goodID Is Nothing OrElse IsDBNull(goodID) Then Return False
            Return Find(CLng(goodID)) = INomenclature.SearchResultsType.SingleResult
        End Function

#End Region

#Region "Prices"

        Private Function PriceOutOf(ByVal row As DataRow) As Double
            Dim price As Object = Nothing
            Select Case m_displayPriceOut
                Case GoodPriceGroup.lastSold
                    price = dbReplication.ExecuteScalar("SELECT " & GetLastSalePriceStatement(m_partnerIDLastPrice) & " FROM goods WHERE ID = ?", m_partnerIDLastPrice, row("ID"))
                Case GoodPriceGroup.lastOffered
                    price = dbReplication.ExecuteScalar("SELECT " & GetLastOfferPriceStatement(m_partnerIDLastPrice) & " FROM goods WHERE ID = ?", m_partnerIDLastPrice, row("ID"))
                Case GoodPriceGroup.lastReceived
                    price = row("PriceIn")
                Case Else
                    Dim column As String = "PriceOut" & (CInt(m_displayPriceOut) + 1).ToString(CultureInfo.InvariantCulture)
                    If row.Table.Columns.Contains(column) Then price = row(column)
            End Select
            If price Is Nothing OrElse IsDBNull(price) Then price = row("PriceOut1")
            Return CDbl(RowMapper.ConvertTo(price, GetType(Double)))
        End Function

        ''' <summary>
        ''' The SQL expression of the last price at which a good of the goods table was sold to a
        ''' partner. The partner stands in it as a `?`: the command gives partnerID as that value.
        ''' </summary>
        Public Function GetLastSalePriceStatement(ByVal partnerID As Integer) As String
            Return LastPriceStatement(TOperType.Sale)
        End Function

        ''' <summary>The SQL expression of the last price at which a good was offered to a partner (a `?`, as above).</summary>
        Public Function GetLastOfferPriceStatement(ByVal partnerID As Integer) As String
            Return LastPriceStatement(TOperType.Offer)
        End Function

        Private Shared Function LastPriceStatement(ByVal operType As TOperType) As String
            Return String.Format(CultureInfo.InvariantCulture,
                                 "(SELECT lp.PriceOut FROM operations lp WHERE lp.ID = (SELECT MAX(lo.ID) FROM operations lo " &
                                 "WHERE lo.GoodID = goods.ID AND lo.PartnerID = ? AND lo.OperType = {0}))", CInt(operType))
        End Function

#End Region

#Region "Add"

        ''' <summary>Completes the current good before Add: no empty texts, a measure and a ratio.</summary>
        Public Function Validate() As Boolean
            Dim item As ValueType = m_good
            For Each field As Reflection.FieldInfo In GetType(TGood).GetFields()
                If field.FieldType Is GetType(String) AndAlso field.GetValue(item) Is Nothing Then field.SetValue(item, String.Empty)
            Next
            m_good = DirectCast(item, TGood)
            If m_good.Measure2.Trim() = String.Empty Then m_good.Measure2 = m_good.Measure1
            If m_good.Ratio = 0 Then m_good.Ratio = 1
            Return m_good.Name.Trim() <> String.Empty
        End Function

#End Region

    End Class

End Namespace
