Imports System.Globalization
Imports Telbebex.Common.CommonModule
Imports Telbebex.Data

Namespace Nomenclatures

    ''' <summary>A good that a scanned code names, with what the code itself carries (quantity, lot, dates).</summary>
    Public Class BarcodeItemDetails
        Public goodID As Integer
        Public code As String = String.Empty
        Public goodName As String = String.Empty
        Public goodType As GoodType
        Public measure As String = String.Empty
        Public ratio As Double = 1
        Public measureRatio As Double = 1
        Public priceIn As Double
        Public priceOut1 As Double
        Public vatValue As Double
        Public primaryBarcode As String = String.Empty
        Public primaryCatalog As String = String.Empty
        ''' <summary>The quantity the code carries (a weight, a count), else 0.</summary>
        Public qtty As Double
        Public lot As String = String.Empty
        Public serialNumber As String = String.Empty
        Public expiryDate As Date = Date.MinValue
        Public productionDate As Date = Date.MinValue
        Public storageLocation As String = String.Empty
        ''' <summary>The code carries a price (none of the codes read here does).</summary>
        Public IsPriceBarcode As Boolean
        ''' <summary>The code is a scale label or a GS1 code with a net weight.</summary>
        Public IsWeightBarcode As Boolean
        ''' <summary>The marking (GS1 DataMatrix) of a labelled item.</summary>
        Public LabeledItemData As New TLabeledItemType
    End Class

    ''' <summary>
    ''' Finds the good of a scanned code among loaded goods: a barcode or catalog number of the
    ''' good, a GS1 code (DataMatrix, GS1-128: GTIN with lot, dates, serial, weight), or a scale
    ''' label (2 + the first six digits of the good's barcode + the weight in grams).
    ''' </summary>
    Public Class BarcodeSearchProvider

        Private Const GroupSeparator As Char = ChrW(29)
        Private ReadOnly dbApplication As Database
        Private m_isMultiple As Boolean

        Public Sub New(ByVal dbApp As Database)
            dbApplication = dbApp
        End Sub

        ''' <summary>True when the last Find matched several goods (it then returns Nothing).</summary>
        Public ReadOnly Property IsMultiple() As Boolean
            Get
                Return m_isMultiple
            End Get
        End Property

        ''' <summary>The good of a scanned code among the rows of the view, or Nothing.</summary>
        Public Function Find(ByVal view As DataView, ByVal text As String, ByVal country As TCountry) As BarcodeItemDetails
            m_isMultiple = False
            text = If(text, String.Empty).Trim()
            If text = String.Empty OrElse view Is Nothing Then Return Nothing

            Dim details As New BarcodeItemDetails
            Dim ais As Dictionary(Of String, String) = ParseGS1(text)
            Dim rows() As DataRow
            If ais IsNot Nothing Then
                Dim gtin As String = ais("01")
                rows = SelectGoods(view, ColumnsFilter(view, "{0} = '{1}'", gtin, BarcodeColumns) & " OR " &
                                         ColumnsFilter(view, "{0} = '{1}'", gtin.TrimStart("0"c), BarcodeColumns))
                If ais.ContainsKey("10") Then details.lot = ais("10")
                If ais.ContainsKey("21") Then details.serialNumber = ais("21")
                If ais.ContainsKey("17") Then details.expiryDate = GS1Date(ais("17"))
                If ais.ContainsKey("11") Then details.productionDate = GS1Date(ais("11"))
                For Each ai As String In ais.Keys
                    If ai.StartsWith("310") Then
                        details.qtty = Double.Parse(ais(ai), CultureInfo.InvariantCulture) / Math.Pow(10, Val(ai.Substring(3, 1)))
                        details.IsWeightBarcode = True
                    ElseIf ai = "30" OrElse ai = "37" Then
                        details.qtty = Double.Parse(ais(ai), CultureInfo.InvariantCulture)
                    End If
                Next
                details.LabeledItemData.GTIN = gtin
                details.LabeledItemData.Serial = details.serialNumber
                details.LabeledItemData.Excise = text.Replace(GroupSeparator, String.Empty)
                details.LabeledItemData.LabelType = If(details.serialNumber <> String.Empty, eLabeledItemsType.IsItem, eLabeledItemsType.None)
            Else
                rows = SelectGoods(view, ColumnsFilter(view, "{0} = '{1}'", text, BarcodeColumns.Concat(CatalogColumns)) & " OR " &
                                         ColumnsFilter(view, "{0} LIKE '*{1}*'", Nomenclature.LikePattern(text).Replace("''", "'"), {"BarCode3"}))
                Dim weight As Double
                If rows.Length = 0 AndAlso Goods.IsScaleBarcode(text, weight) Then
                    rows = SelectGoods(view, ColumnsFilter(view, "{0} = '{1}'", text.Substring(0, 7), {"BarCode1"}))
                    details.qtty = weight
                    details.IsWeightBarcode = True
                End If
            End If

            If rows.Length <> 1 Then
                m_isMultiple = rows.Length > 1
                Return Nothing
            End If
            Fill(details, rows(0))
            Return details
        End Function

        Private Shared ReadOnly BarcodeColumns As String() = {"BarCode1", "BarCode2", "BarCode3"}
        Private Shared ReadOnly CatalogColumns As String() = {"Catalog1", "Catalog2", "Catalog3"}

        ''' <summary>The condition on each of the columns that the goods have, joined by OR ("1 = 0" for none).</summary>
        Private Shared Function ColumnsFilter(ByVal view As DataView, ByVal format As String, ByVal value As String,
                                              ByVal columns As IEnumerable(Of String)) As String
            Dim parts As New List(Of String)
            For Each column As String In columns
                If view.Table.Columns.Contains(column) Then parts.Add(String.Format(format, column, value.Replace("'", "''")))
            Next
            Return If(parts.Count = 0, "1 = 0", String.Join(" OR ", parts.ToArray()))
        End Function

        Private Shared Function SelectGoods(ByVal view As DataView, ByVal filter As String) As DataRow()
            Return view.Table.Select(Nomenclature.CombineFilters(view.RowFilter, filter))
        End Function

        Private Shared Sub Fill(ByVal details As BarcodeItemDetails, ByVal row As DataRow)
            Dim value = Function(column As String, type As Type) RowMapper.ConvertTo(If(row.Table.Columns.Contains(column), row(column), Nothing), type)
            details.goodID = CInt(value("ID", GetType(Integer)))
            details.code = CStr(value("Code", GetType(String)))
            details.goodName = CStr(value("Name", GetType(String)))
            details.goodType = CType(value("Type", GetType(GoodType)), GoodType)
            details.measure = CStr(value("Measure1", GetType(String)))
            details.ratio = CDbl(value("Ratio", GetType(Double)))
            details.measureRatio = details.ratio
            details.priceIn = CDbl(value("PriceIn", GetType(Double)))
            details.priceOut1 = CDbl(value("PriceOut1", GetType(Double)))
            details.vatValue = CDbl(value("VATRate", GetType(Double)))
            details.primaryBarcode = CStr(value("BarCode1", GetType(String)))
            details.primaryCatalog = CStr(value("Catalog1", GetType(String)))
        End Sub

        Private Shared Function GS1Date(ByVal yymmdd As String) As Date
            Dim result As Date
            If yymmdd.EndsWith("00") Then yymmdd = yymmdd.Substring(0, 4) & "01"
            If Date.TryParseExact(yymmdd, "yyMMdd", CultureInfo.InvariantCulture, DateTimeStyles.None, result) Then Return result
            Return Date.MinValue
        End Function

        ''' <summary>Lengths of the fixed-length application identifiers read here.</summary>
        Private Shared ReadOnly FixedLengths As New Dictionary(Of String, Integer) From {
            {"00", 18}, {"01", 14}, {"02", 14}, {"11", 6}, {"13", 6}, {"15", 6}, {"17", 6}}

        ''' <summary>
        ''' The application identifiers of a GS1 code that starts with a GTIN (01), or Nothing.
        ''' Variable-length fields end at a group separator (or the end); 310n weights have 6 digits.
        ''' </summary>
        Friend Shared Function ParseGS1(ByVal text As String) As Dictionary(Of String, String)
            Dim code As String = text
            If code.StartsWith("]d2") OrElse code.StartsWith("]C1") OrElse code.StartsWith("]Q3") Then code = code.Substring(3)
            code = code.TrimStart(GroupSeparator)
            If code.Length < 16 OrElse Not code.StartsWith("01") OrElse Not code.Substring(2, 14).All(AddressOf Char.IsDigit) Then Return Nothing
            Dim result As New Dictionary(Of String, String)
            Dim i As Integer
            While i < code.Length
                If code(i) = GroupSeparator Then
                    i += 1
                    Continue While
                End If
                If i + 2 > code.Length Then Exit While
                Dim ai As String = code.Substring(i, 2)
                Dim length As Integer
                If FixedLengths.TryGetValue(ai, length) Then
                    i += 2
                ElseIf ai = "31" AndAlso i + 4 <= code.Length Then
                    ai = code.Substring(i, 4)
                    length = 6
                    i += 4
                Else
                    i += 2
                    Dim endIndex As Integer = code.IndexOf(GroupSeparator, i)
                    length = If(endIndex < 0, code.Length, endIndex) - i
                End If
                length = Math.Min(length, code.Length - i)
                result(ai) = code.Substring(i, length)
                i += length
            End While
            Return result
        End Function

    End Class

End Namespace
