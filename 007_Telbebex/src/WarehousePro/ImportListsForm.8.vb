' Builds the column layout of the items table that the list import fills and previews. Each field
' gets a typed data column with a default through AddDataColumn. It also gets a visible preview
' column through AddPreviewColumn, but only when its row in dtParameters has a non-blank Value;
' the header text comes from that row's Param. Parameter rows are addressed by offsets from
' m_rowIndices: Group and Code sit right after LastRow, and every other field sits at a fixed
' offset from Name. The row order of dtParameters must therefore match these offsets, and both
' must be filled before the columns are built.
Imports Telbebex.CommonLibrary
Imports Telbebex.WarehousePro.CommonLibrary
Imports Telbebex.WarehousePro.CommonDatabase
Imports Telbebex.WarehousePro.CommonDatabase.BaseDataClasses
Imports Telbebex.WarehousePro.Nomenclatures
Imports Telbebex.WarehousePro.Documents
Imports Telbebex.Controls
Imports System.Text.RegularExpressions
Imports Telbebex.CommonLibrary.Components
Namespace WarehousePro
Partial Public Class ImportListsForm
    Inherits MIForm

#Region " Variables and Properties "

#End Region

#Region " Private methods "

    ''' <summary>
    ''' Add columns of the items view
    ''' </summary>
    ''' <remarks>
    ''' Создание колонок таблицы товаров
    ''' </remarks>
    Private Sub AddItemsColumns()
        ' GroupID defaults to -1 and IsNewGroup to False, and neither gets a preview column, so
        ' both are internal columns filled later rather than mapped from the source. A default of
        ' -1 lets a row whose group has not yet been resolved be told apart from any real ID.
        AddDataColumn("GroupID", GetType(System.Int32), -1)
        AddDataColumn("IsNewGroup", GetType(System.Boolean), False)

        ' GroupPath is always created but never previewed, so it holds a derived value rather than
        ' one taken straight from a mapped parameter.
        AddDataColumn("GroupPath", GetType(System.String), String.Empty)

        '  Group
        '
        If dtParameters.Rows(m_rowIndices.LastRow + 1).Item("Value").ToString.Trim <> String.Empty Then
            ' Unlike every other field, Group gets its data column only when the parameter row at
            ' LastRow + 1 has a non-blank Value. Without that mapping, the table has no Group
            ' column at all, so any code that reads it must first check that it exists.
            AddDataColumn("Group", GetType(System.String), String.Empty)
            AddPreviewColumn("Group", dtParameters.Rows(m_rowIndices.LastRow + 1).Item("Param").ToString, 160)
        End If

        '  Code
        '
        AddDataColumn("Code", GetType(System.String), String.Empty)

        ' The Code data column always exists, but it is shown only when the row at LastRow + 2 is
        ' mapped. The test trims the Value, so a value of "   " counts as unmapped, and a DBNull
        ' Value turns into an empty string through ToString and is skipped as well.
        If dtParameters.Rows(m_rowIndices.LastRow + 2).Item("Value").ToString.Trim <> String.Empty Then
            AddPreviewColumn("Code", dtParameters.Rows(m_rowIndices.LastRow + 2).Item("Param").ToString, 50)
        End If

        '  Name
        '
        AddDataColumn("Name", GetType(System.String), String.Empty)
        ' Name is the one field previewed with no check: its Param header is always used. This
        ' row's index is also the base for every later field, from Barcode1 at Name + 1 up to the
        ' last field at Name + 38.
        AddPreviewColumn("Name", dtParameters.Rows(m_rowIndices.Name).Item("Param").ToString, 200)

        '  Barcodes
        '
        AddDataColumn("Barcode1", GetType(System.String), String.Empty)

        ' The barcode parameters are the three rows right after Name. For example, if
        ' m_rowIndices.Name is 5, Barcode1, Barcode2 and Barcode3 read rows 6, 7 and 8, and only
        ' those with a non-blank Value become visible.
        If dtParameters.Rows(m_rowIndices.Name + 1).Item("Value").ToString.Trim <> String.Empty Then
            AddPreviewColumn("Barcode1", dtParameters.Rows(m_rowIndices.Name + 1).Item("Param").ToString, 90)
        End If

        AddDataColumn("Barcode2", GetType(System.String), String.Empty)

        If dtParameters.Rows(m_rowIndices.Name + 2).Item("Value").ToString.Trim <> String.Empty Then
            AddPreviewColumn("Barcode2", dtParameters.Rows(m_rowIndices.Name + 2).Item("Param").ToString, 90)
        End If

        AddDataColumn("Barcode3", GetType(System.String), String.Empty)

        If dtParameters.Rows(m_rowIndices.Name + 3).Item("Value").ToString.Trim <> String.Empty Then
            AddPreviewColumn("Barcode3", dtParameters.Rows(m_rowIndices.Name + 3).Item("Param").ToString, 90)
        End If

        '  Catalogs
        '
        AddDataColumn("Catalog1", GetType(System.String), String.Empty)

        ' The catalogs continue the same sequence at offsets 4 to 6 from Name. Inserting a
        ' parameter row anywhere above them would shift every later field onto the wrong row.
        If dtParameters.Rows(m_rowIndices.Name + 4).Item("Value").ToString.Trim <> String.Empty Then
            AddPreviewColumn("Catalog1", dtParameters.Rows(m_rowIndices.Name + 4).Item("Param").ToString, 90)
        End If

        AddDataColumn("Catalog2", GetType(System.String), String.Empty)

        If dtParameters.Rows(m_rowIndices.Name + 5).Item("Value").ToString.Trim <> String.Empty Then
            AddPreviewColumn("Catalog2", dtParameters.Rows(m_rowIndices.Name + 5).Item("Param").ToString, 90)
        End If

        AddDataColumn("Catalog3", GetType(System.String), String.Empty)

        If dtParameters.Rows(m_rowIndices.Name + 6).Item("Value").ToString.Trim <> String.Empty Then
            AddPreviewColumn("Catalog3", dtParameters.Rows(m_rowIndices.Name + 6).Item("Param").ToString, 90)
        End If

        '  Description
        '
        AddDataColumn("Description", GetType(System.String), String.Empty)

        ' Description reads offset 7. Its data column defaults to an empty string, like the other
        ' text fields, so unmapped fields still hold a value rather than DBNull.
        If dtParameters.Rows(m_rowIndices.Name + 7).Item("Value").ToString.Trim <> String.Empty Then
            AddPreviewColumn("Description", dtParameters.Rows(m_rowIndices.Name + 7).Item("Param").ToString, 100)
        End If

        '  Measurements
        '
        AddDataColumn("Measure1", GetType(System.String), String.Empty)

        ' The two measure texts use offsets 8 and 9 and take a smaller third argument for the
        ' preview column than the text fields around them.
        If dtParameters.Rows(m_rowIndices.Name + 8).Item("Value").ToString.Trim <> String.Empty Then
            AddPreviewColumn("Measure1", dtParameters.Rows(m_rowIndices.Name + 8).Item("Param").ToString, 70)
        End If

        AddDataColumn("Measure2", GetType(System.String), String.Empty)

        If dtParameters.Rows(m_rowIndices.Name + 9).Item("Value").ToString.Trim <> String.Empty Then
            AddPreviewColumn("Measure2", dtParameters.Rows(m_rowIndices.Name + 9).Item("Param").ToString, 70)
        End If

        '  Ratio
        '
        AddDataColumn("Ratio", GetType(System.Double), 0)

        ' Ratio is the first Double column, with a default of 0. An unmapped ratio therefore reads
        ' as 0 rather than as missing, so code that uses it must treat 0 as "not given" where that
        ' matters.
        If dtParameters.Rows(m_rowIndices.Name + 10).Item("Value").ToString.Trim <> String.Empty Then
            AddPreviewColumn("Ratio", dtParameters.Rows(m_rowIndices.Name + 10).Item("Param").ToString, 50)
        End If

        '  Prices
        '
        AddDataColumn("PriceIn", GetType(System.Double), 0)

        ' PriceIn is offset 11. The ten sale prices that follow take offsets 12 to 21, so
        ' PriceOutN reads row Name + 11 + N; for example, PriceOut4 reads Name + 15.
        If dtParameters.Rows(m_rowIndices.Name + 11).Item("Value").ToString.Trim <> String.Empty Then
            AddPreviewColumn("PriceIn", dtParameters.Rows(m_rowIndices.Name + 11).Item("Param").ToString, 60)
        End If

        AddDataColumn("PriceOut1", GetType(System.Double), 0)

        If dtParameters.Rows(m_rowIndices.Name + 12).Item("Value").ToString.Trim <> String.Empty Then
            AddPreviewColumn("PriceOut1", dtParameters.Rows(m_rowIndices.Name + 12).Item("Param").ToString, 100)
        End If

        AddDataColumn("PriceOut2", GetType(System.Double), 0)

        If dtParameters.Rows(m_rowIndices.Name + 13).Item("Value").ToString.Trim <> String.Empty Then
            AddPreviewColumn("PriceOut2", dtParameters.Rows(m_rowIndices.Name + 13).Item("Param").ToString, 100)
        End If

        AddDataColumn("PriceOut3", GetType(System.Double), 0)

        If dtParameters.Rows(m_rowIndices.Name + 14).Item("Value").ToString.Trim <> String.Empty Then
            AddPreviewColumn("PriceOut3", dtParameters.Rows(m_rowIndices.Name + 14).Item("Param").ToString, 100)
        End If

        AddDataColumn("PriceOut4", GetType(System.Double), 0)

        If dtParameters.Rows(m_rowIndices.Name + 15).Item("Value").ToString.Trim <> String.Empty Then
            AddPreviewColumn("PriceOut4", dtParameters.Rows(m_rowIndices.Name + 15).Item("Param").ToString, 100)
        End If

        AddDataColumn("PriceOut5", GetType(System.Double), 0)

        If dtParameters.Rows(m_rowIndices.Name + 16).Item("Value").ToString.Trim <> String.Empty Then
            AddPreviewColumn("PriceOut5", dtParameters.Rows(m_rowIndices.Name + 16).Item("Param").ToString, 100)
        End If

        AddDataColumn("PriceOut6", GetType(System.Double), 0)

        If dtParameters.Rows(m_rowIndices.Name + 17).Item("Value").ToString.Trim <> String.Empty Then
            AddPreviewColumn("PriceOut6", dtParameters.Rows(m_rowIndices.Name + 17).Item("Param").ToString, 100)
        End If

        AddDataColumn("PriceOut7", GetType(System.Double), 0)

        If dtParameters.Rows(m_rowIndices.Name + 18).Item("Value").ToString.Trim <> String.Empty Then
            AddPreviewColumn("PriceOut7", dtParameters.Rows(m_rowIndices.Name + 18).Item("Param").ToString, 100)
        End If

        AddDataColumn("PriceOut8", GetType(System.Double), 0)

        If dtParameters.Rows(m_rowIndices.Name + 19).Item("Value").ToString.Trim <> String.Empty Then
            AddPreviewColumn("PriceOut8", dtParameters.Rows(m_rowIndices.Name + 19).Item("Param").ToString, 100)
        End If

        AddDataColumn("PriceOut9", GetType(System.Double), 0)

        If dtParameters.Rows(m_rowIndices.Name + 20).Item("Value").ToString.Trim <> String.Empty Then
            AddPreviewColumn("PriceOut9", dtParameters.Rows(m_rowIndices.Name + 20).Item("Param").ToString, 100)
        End If

        ' PriceOut10 is the last price, at offset 21. Adding an eleventh price would mean moving
        ' every field after it one row down in dtParameters as well.
        AddDataColumn("PriceOut10", GetType(System.Double), 0)

        If dtParameters.Rows(m_rowIndices.Name + 21).Item("Value").ToString.Trim <> String.Empty Then
            AddPreviewColumn("PriceOut10", dtParameters.Rows(m_rowIndices.Name + 21).Item("Param").ToString, 100)
        End If

        '  Quantities
        '
        AddDataColumn("MinQtty", GetType(System.Double), 0)

        ' Both quantity columns are Doubles that default to 0, read from offsets 22 and 23.
        If dtParameters.Rows(m_rowIndices.Name + 22).Item("Value").ToString.Trim <> String.Empty Then
            AddPreviewColumn("MinQtty", dtParameters.Rows(m_rowIndices.Name + 22).Item("Param").ToString, 100)
        End If

        AddDataColumn("NormalQtty", GetType(System.Double), 0)

        If dtParameters.Rows(m_rowIndices.Name + 23).Item("Value").ToString.Trim <> String.Empty Then
            AddPreviewColumn("NormalQtty", dtParameters.Rows(m_rowIndices.Name + 23).Item("Param").ToString, 100)
        End If

        '  VAT Group
        '
        AddDataColumn("VATGroupText", GetType(System.String), String.Empty)
        ' VATGroupID defaults to 1 and has no preview, while only the text form VATGroupText is
        ' mapped (offset 24). The ID is filled from that text later; rows without a mapped VAT
        ' text keep ID 1.
        AddDataColumn("VATGroupID", GetType(System.Int32), 1)

        If dtParameters.Rows(m_rowIndices.Name + 24).Item("Value").ToString.Trim <> String.Empty Then
            AddPreviewColumn("VATGroupText", dtParameters.Rows(m_rowIndices.Name + 24).Item("Param").ToString, 160)
        End If

        ' Is Very Used
        '
        AddDataColumn("IsVeryUsed", GetType(System.String), String.Empty)

        ' IsVeryUsed is stored as a String rather than a Boolean, so the raw source text is kept
        ' as it is, and any conversion to a flag happens elsewhere.
        If dtParameters.Rows(m_rowIndices.Name + 25).Item("Value").ToString.Trim <> String.Empty Then
            AddPreviewColumn("IsVeryUsed", dtParameters.Rows(m_rowIndices.Name + 25).Item("Param").ToString, 60)
        End If

        '  Additional name
        '
        AddDataColumn("Name2", GetType(System.String), String.Empty)

        ' Name2 reads offset 26, the last of the general item fields. The columns after it whose
        ' names begin with "chain" take offsets 27 to 38.
        If dtParameters.Rows(m_rowIndices.Name + 26).Item("Value").ToString.Trim <> String.Empty Then
            AddPreviewColumn("Name2", dtParameters.Rows(m_rowIndices.Name + 26).Item("Param").ToString, 200)
        End If

        ' Each "chain" column is a String that defaults to empty and follows the same rule: the
        ' data column always exists, and a preview is added only when its parameter row is filled.
        AddDataColumn("chainMETRO", GetType(System.String), String.Empty)

        If dtParameters.Rows(m_rowIndices.Name + 27).Item("Value").ToString.Trim <> String.Empty Then
            AddPreviewColumn("chainMETRO", dtParameters.Rows(m_rowIndices.Name + 27).Item("Param").ToString, 200)
        End If

        AddDataColumn("chainBilla", GetType(System.String), String.Empty)

        If dtParameters.Rows(m_rowIndices.Name + 28).Item("Value").ToString.Trim <> String.Empty Then
            AddPreviewColumn("chainBilla", dtParameters.Rows(m_rowIndices.Name + 28).Item("Param").ToString, 200)
        End If

        AddDataColumn("chainKaufland", GetType(System.String), String.Empty)

        If dtParameters.Rows(m_rowIndices.Name + 29).Item("Value").ToString.Trim <> String.Empty Then
            AddPreviewColumn("chainKaufland", dtParameters.Rows(m_rowIndices.Name + 29).Item("Param").ToString, 200)
        End If

        AddDataColumn("chainCarrefour", GetType(System.String), String.Empty)

        If dtParameters.Rows(m_rowIndices.Name + 30).Item("Value").ToString.Trim <> String.Empty Then
            AddPreviewColumn("chainCarrefour", dtParameters.Rows(m_rowIndices.Name + 30).Item("Param").ToString, 200)
        End If

        AddDataColumn("chainBaumax", GetType(System.String), String.Empty)

        If dtParameters.Rows(m_rowIndices.Name + 31).Item("Value").ToString.Trim <> String.Empty Then
            AddPreviewColumn("chainBaumax", dtParameters.Rows(m_rowIndices.Name + 31).Item("Param").ToString, 200)
        End If

        AddDataColumn("chainHIT", GetType(System.String), String.Empty)

        If dtParameters.Rows(m_rowIndices.Name + 32).Item("Value").ToString.Trim <> String.Empty Then
            AddPreviewColumn("chainHIT", dtParameters.Rows(m_rowIndices.Name + 32).Item("Param").ToString, 200)
        End If

        AddDataColumn("chainPiccadilly", GetType(System.String), String.Empty)

        If dtParameters.Rows(m_rowIndices.Name + 33).Item("Value").ToString.Trim <> String.Empty Then
            AddPreviewColumn("chainPiccadilly", dtParameters.Rows(m_rowIndices.Name + 33).Item("Param").ToString, 200)
        End If

        AddDataColumn("chainPlus", GetType(System.String), String.Empty)

        If dtParameters.Rows(m_rowIndices.Name + 34).Item("Value").ToString.Trim <> String.Empty Then
            AddPreviewColumn("chainPlus", dtParameters.Rows(m_rowIndices.Name + 34).Item("Param").ToString, 200)
        End If

        AddDataColumn("chainMaxima", GetType(System.String), String.Empty)

        If dtParameters.Rows(m_rowIndices.Name + 35).Item("Value").ToString.Trim <> String.Empty Then
            AddPreviewColumn("chainMaxima", dtParameters.Rows(m_rowIndices.Name + 35).Item("Param").ToString, 200)
        End If

        AddDataColumn("chainMercator", GetType(System.String), String.Empty)

        If dtParameters.Rows(m_rowIndices.Name + 36).Item("Value").ToString.Trim <> String.Empty Then
            AddPreviewColumn("chainMercator", dtParameters.Rows(m_rowIndices.Name + 36).Item("Param").ToString, 200)
        End If

        AddDataColumn("chainBricolage", GetType(System.String), String.Empty)

        If dtParameters.Rows(m_rowIndices.Name + 37).Item("Value").ToString.Trim <> String.Empty Then
            AddPreviewColumn("chainBricolage", dtParameters.Rows(m_rowIndices.Name + 37).Item("Param").ToString, 200)
        End If

        ' chainPraktiker uses the highest offset, Name + 38, so dtParameters must hold at least
        ' Name + 39 rows. Fewer rows make DataRowCollection throw an IndexOutOfRangeException, and
        ' LastRow + 2 must also be a valid row for the Group and Code checks.
        AddDataColumn("chainPraktiker", GetType(System.String), String.Empty)

        If dtParameters.Rows(m_rowIndices.Name + 38).Item("Value").ToString.Trim <> String.Empty Then
            AddPreviewColumn("chainPraktiker", dtParameters.Rows(m_rowIndices.Name + 38).Item("Param").ToString, 200)
        End If

    End Sub


#End Region


End Class
End Namespace
