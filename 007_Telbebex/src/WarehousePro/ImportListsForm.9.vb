' Builds preview rows for importing goods from a worksheet, and matches each row against the goods
' table. FillItemsData reads the column mapping from dtParameters, whose rows sit at fixed offsets
' from m_rowIndices.Name and m_rowIndices.LastRow. It pulls cell text or numbers from objWorksheet
' and asks GetItemFromDatabase for an existing item, using only the key fields ticked in
' chbKeyField1 to chbKeyField3. When an ID above zero comes back, GetRowDataForItem loads that
' item's stored values once, so each unmapped field can fall back to them. The match must run
' before any field is filled, because the found ID decides both the fallbacks and the mode
' returned for the row.
Imports Telbebex.Common
Imports Telbebex.CommonForms

Imports System.Data.OleDb

Imports Telbebex.Setup
Imports Telbebex.Nomenclatures
Imports Telbebex.Setup.ConfigurationConstants
Imports Telbebex.Common.Utilities

Imports xlsgen
Imports Crystal

Namespace WarehousePro
Partial Public Class ImportListsForm
    Inherits Telbebex.Controls.MIForm

#Region " Private fields "

#End Region


#Region " Processing methods "

    ''' <summary>
    ''' Fills one preview row from sheet row rowNumber. Each field takes the mapped sheet column
    ''' when one is set, else the stored item's value when a match was found, else stays as it is.
    ''' Returns the mode to apply: ImportMode.Add unless an existing item was found, in which case
    ''' the current mode is returned (Ignore leaves the item out).
    ''' </summary>
    Private Function FillItemsData(ByVal rowNumber As Integer, _
        ByRef drPreview As DataRow) As ImportMode

        Dim tempValue As String
        Dim sqlComm As String

        ' Stays 0 unless a lookup runs and finds a row; every fallback branch below depends on it
        ' being above zero.
        Dim itemID As Integer = 0
        ' Loaded only when itemID is above zero, so the fallback branches never read it while it
        ' is Nothing.
        Dim itemValues As Hashtable = Nothing
        Dim currentImportMode As ImportListsForm.ImportMode

        currentImportMode = Me.GetImportMode()
        ' Reset first so a row without a match never keeps an ID.
        drPreview("NomenclatureID") = 0
        ' Default result, replaced by the current mode only after a stored item is found. For
        ' example, mode Replace with a match of ID 57 returns Replace and sets NomenclatureID to
        ' 57, while no match returns Add with NomenclatureID 0.
        FillItemsData = ImportMode.Add

        ' Matching runs only in these three modes. In any other mode itemID stays 0, so no stored
        ' fallback is ever applied and unmapped fields keep what the preview row held.
        If currentImportMode = ImportMode.Add _
            OrElse currentImportMode = ImportMode.Replace _
            OrElse currentImportMode = ImportMode.Ignore Then
            ' An empty string here tells GetItemFromDatabase to skip that key, since it ignores
            ' blank key text.
            Dim barcode As String = String.Empty
            Dim code As String = String.Empty
            Dim name As String = String.Empty

            'Get Barcode
            tempValue = Me.dtParameters.Rows(Me.m_rowIndices.Name + 1)("Value").ToString().Trim()
            ' The parameter at Name + 1 is the Barcode1 column, which is the column
            ' GetItemFromDatabase compares the barcode key against.
            If tempValue <> String.Empty Then
                barcode = Me.objWorksheet.Label(rowNumber, Me.GetColumnNumber(tempValue)).Trim()
            End If

            'Get Code
            tempValue = Me.dtParameters.Rows(Me.m_rowIndices.LastRow + 2)("Value").ToString().Trim()
            ' The code column lives at LastRow + 2, outside the run of offsets from Name that the
            ' other fields use.
            If tempValue <> String.Empty Then
                code = Me.objWorksheet.Label(rowNumber, Me.GetColumnNumber(tempValue)).Trim()
            End If

            'Get Name
            tempValue = Me.dtParameters.Rows(Me.m_rowIndices.Name)("Value").ToString().Trim()
            ' Unlike barcode and code, the name cell is read without checking its mapping, so this
            ' path expects the Name parameter to hold a column.
            name = Me.objWorksheet.Label(rowNumber, Me.GetColumnNumber(tempValue)).Trim()

            ' Each checkbox enables one key; a key that is ticked but blank on this sheet row is
            ' left out of the lookup.
            itemID = Me.GetItemFromDatabase(Me.chbKeyField1.Checked, barcode, Me.chbKeyField2.Checked, code, Me.chbKeyField3.Checked, name)
            drPreview("NomenclatureID") = itemID

            ' Stored values are fetched once here and reused by every fallback below, rather than
            ' queried per field.
            If itemID > 0 Then
                FillItemsData = currentImportMode
                itemValues = Me.GetRowDataForItem(itemID)
            End If
        End If

        ' The group column sits at LastRow + 1. A mapped group path, taken untrimmed from the
        ' cell, is resolved by GetGroupItem into the group's ID, name and new-group flag, and the
        ' raw path is stored in GroupPath as well.
        tempValue = Me.dtParameters.Rows(Me.m_rowIndices.LastRow + 1)("Value").ToString().Trim()
        If tempValue <> String.Empty Then
            Dim groupPath As String = Me.objWorksheet.Label(rowNumber, Me.GetColumnNumber(tempValue))
            Dim groupItem As TGroupItem = Me.GetGroupItem("goods", groupPath)
            drPreview("GroupID") = groupItem.GroupID
            drPreview("Group") = groupItem.GroupName
            drPreview("IsNewGroup") = groupItem.IsNewGroup
            drPreview("GroupPath") = groupPath
        ElseIf itemID > 0 Then
            ' Without a mapped group column, a matched item keeps its stored group. Its name is
            ' looked up only when the preview table has a Group column to hold it.
            drPreview("GroupID") = itemValues("GroupID")
            If Me.dtPreview.Columns.Contains("Group") Then
                sqlComm = "SELECT Name FROM goodsgroups WHERE ID = " & CInt(drPreview("GroupID"))
                drPreview("Group") = Me.dbApplication.ExecuteScalar(sqlComm)
            End If
        End If
        ' Applied after both sources, so a GroupID of 1 becomes -1 whether it came from the sheet
        ' or from the stored item. When neither branch above ran, GroupID must already hold a
        ' number, because Convert.ToInt32 reads it here.
        If Convert.ToInt32(drPreview("GroupID")) = 1 Then
            drPreview("GroupID") = -1
        End If

        ' Matching and filling read the same code, name and barcode cells independently, so the
        ' values shown here are re-read from the sheet, not taken from the lookup step.
        tempValue = Me.dtParameters.Rows(Me.m_rowIndices.LastRow + 2)("Value").ToString().Trim()
        If tempValue <> String.Empty Then
            'Trim Code and Name
            drPreview("Code") = Me.objWorksheet.Label(rowNumber, Me.GetColumnNumber(tempValue)).Trim()
        ElseIf itemID > 0 Then
            drPreview("Code") = itemValues("Code")
        End If

        ' Name is set before Name2, whose blank fallback further down copies it.
        tempValue = Me.dtParameters.Rows(Me.m_rowIndices.Name)("Value").ToString().Trim()
        If tempValue <> String.Empty Then
            drPreview("Name") = Me.objWorksheet.Label(rowNumber, Me.GetColumnNumber(tempValue)).Trim()
        ElseIf itemID > 0 Then
            drPreview("Name") = itemValues("Name")
        End If

        ' Offsets from Name run in a fixed order: +1 to +3 barcodes, +4 to +6 catalogs, +7
        ' description, +8 and +9 measures, +10 ratio, +11 to +21 prices, +22 and +23 quantities,
        ' +24 VAT, +25 IsVeryUsed, +26 Name2 and +27 to +38 the chain fields. Reordering the
        ' parameter rows shifts every field.
        tempValue = Me.dtParameters.Rows(Me.m_rowIndices.Name + 1)("Value").ToString().Trim()
        If tempValue <> String.Empty Then
            drPreview("Barcode1") = Me.objWorksheet.Label(rowNumber, Me.GetColumnNumber(tempValue)).Trim()
        ElseIf itemID > 0 Then
            drPreview("Barcode1") = itemValues("Barcode1")
        End If

        tempValue = Me.dtParameters.Rows(Me.m_rowIndices.Name + 2)("Value").ToString().Trim()
        If tempValue <> String.Empty Then
            drPreview("Barcode2") = Me.objWorksheet.Label(rowNumber, Me.GetColumnNumber(tempValue)).Trim()
        ElseIf itemID > 0 Then
            drPreview("Barcode2") = itemValues("Barcode2")
        End If

        tempValue = Me.dtParameters.Rows(Me.m_rowIndices.Name + 3)("Value").ToString().Trim()
        If tempValue <> String.Empty Then
            drPreview("Barcode3") = Me.objWorksheet.Label(rowNumber, Me.GetColumnNumber(tempValue)).Trim()
        ElseIf itemID > 0 Then
            drPreview("Barcode3") = itemValues("Barcode3")
        End If

        tempValue = Me.dtParameters.Rows(Me.m_rowIndices.Name + 4)("Value").ToString().Trim()
        If tempValue <> String.Empty Then
            drPreview("Catalog1") = Me.objWorksheet.Label(rowNumber, Me.GetColumnNumber(tempValue)).Trim()
        ElseIf itemID > 0 Then
            drPreview("Catalog1") = itemValues("Catalog1")
        End If

        tempValue = Me.dtParameters.Rows(Me.m_rowIndices.Name + 5)("Value").ToString().Trim()
        If tempValue <> String.Empty Then
            drPreview("Catalog2") = Me.objWorksheet.Label(rowNumber, Me.GetColumnNumber(tempValue)).Trim()
        ElseIf itemID > 0 Then
            drPreview("Catalog2") = itemValues("Catalog2")
        End If

        tempValue = Me.dtParameters.Rows(Me.m_rowIndices.Name + 6)("Value").ToString().Trim()
        If tempValue <> String.Empty Then
            drPreview("Catalog3") = Me.objWorksheet.Label(rowNumber, Me.GetColumnNumber(tempValue)).Trim()
        ElseIf itemID > 0 Then
            drPreview("Catalog3") = itemValues("Catalog3")
        End If

        tempValue = Me.dtParameters.Rows(Me.m_rowIndices.Name + 7)("Value").ToString().Trim()
        If tempValue <> String.Empty Then
            drPreview("Description") = Me.objWorksheet.Label(rowNumber, Me.GetColumnNumber(tempValue)).Trim()
        ElseIf itemID > 0 Then
            drPreview("Description") = itemValues("Description")
        End If

        tempValue = Me.dtParameters.Rows(Me.m_rowIndices.Name + 8)("Value").ToString().Trim()
        If tempValue <> String.Empty Then
            drPreview("Measure1") = Me.objWorksheet.Label(rowNumber, Me.GetColumnNumber(tempValue)).Trim()
        ElseIf itemID > 0 Then
            drPreview("Measure1") = itemValues("Measure1")
        End If

        tempValue = Me.dtParameters.Rows(Me.m_rowIndices.Name + 9)("Value").ToString().Trim()
        If tempValue <> String.Empty Then
            drPreview("Measure2") = Me.objWorksheet.Label(rowNumber, Me.GetColumnNumber(tempValue)).Trim()
        ElseIf itemID > 0 Then
            drPreview("Measure2") = itemValues("Measure2")
        End If

        tempValue = Me.dtParameters.Rows(Me.m_rowIndices.Name + 10)("Value").ToString().Trim()
        If tempValue <> String.Empty Then
            ' Ratio is stored as the raw Double from GetCellValueDouble, while the price and
            ' quantity cells below are turned into strings with a configured format.
            drPreview("Ratio") = Me.GetCellValueDouble(rowNumber, Me.GetColumnNumber(tempValue))
        ElseIf itemID > 0 Then
            drPreview("Ratio") = itemValues("Ratio")
        End If

        tempValue = Me.dtParameters.Rows(Me.m_rowIndices.Name + 11)("Value").ToString().Trim()
        If tempValue <> String.Empty Then
            ' Sheet prices are formatted with config.StringFormatPrice, but a stored price from
            ' itemValues is copied unformatted, so the two sources can look different in the
            ' preview.
            drPreview("PriceIn") = Me.GetCellValueDouble(rowNumber, Me.GetColumnNumber(tempValue)).ToString(Me.config.StringFormatPrice)
        ElseIf itemID > 0 Then
            drPreview("PriceIn") = itemValues("PriceIn")
        End If

        tempValue = Me.dtParameters.Rows(Me.m_rowIndices.Name + 12)("Value").ToString().Trim()
        If tempValue <> String.Empty Then
            drPreview("PriceOut1") = Me.GetCellValueDouble(rowNumber, Me.GetColumnNumber(tempValue)).ToString(Me.config.StringFormatPrice)
        ElseIf itemID > 0 Then
            drPreview("PriceOut1") = itemValues("PriceOut1")
        End If

        tempValue = Me.dtParameters.Rows(Me.m_rowIndices.Name + 13)("Value").ToString().Trim()
        If tempValue <> String.Empty Then
            drPreview("PriceOut2") = Me.GetCellValueDouble(rowNumber, Me.GetColumnNumber(tempValue)).ToString(Me.config.StringFormatPrice)
        ElseIf itemID > 0 Then
            drPreview("PriceOut2") = itemValues("PriceOut2")
        End If

        tempValue = Me.dtParameters.Rows(Me.m_rowIndices.Name + 14)("Value").ToString().Trim()
        If tempValue <> String.Empty Then
            drPreview("PriceOut3") = Me.GetCellValueDouble(rowNumber, Me.GetColumnNumber(tempValue)).ToString(Me.config.StringFormatPrice)
        ElseIf itemID > 0 Then
            drPreview("PriceOut3") = itemValues("PriceOut3")
        End If

        tempValue = Me.dtParameters.Rows(Me.m_rowIndices.Name + 15)("Value").ToString().Trim()
        If tempValue <> String.Empty Then
            drPreview("PriceOut4") = Me.GetCellValueDouble(rowNumber, Me.GetColumnNumber(tempValue)).ToString(Me.config.StringFormatPrice)
        ElseIf itemID > 0 Then
            drPreview("PriceOut4") = itemValues("PriceOut4")
        End If

        tempValue = Me.dtParameters.Rows(Me.m_rowIndices.Name + 16)("Value").ToString().Trim()
        If tempValue <> String.Empty Then
            drPreview("PriceOut5") = Me.GetCellValueDouble(rowNumber, Me.GetColumnNumber(tempValue)).ToString(Me.config.StringFormatPrice)
        ElseIf itemID > 0 Then
            drPreview("PriceOut5") = itemValues("PriceOut5")
        End If

        tempValue = Me.dtParameters.Rows(Me.m_rowIndices.Name + 17)("Value").ToString().Trim()
        If tempValue <> String.Empty Then
            drPreview("PriceOut6") = Me.GetCellValueDouble(rowNumber, Me.GetColumnNumber(tempValue)).ToString(Me.config.StringFormatPrice)
        ElseIf itemID > 0 Then
            drPreview("PriceOut6") = itemValues("PriceOut6")
        End If

        tempValue = Me.dtParameters.Rows(Me.m_rowIndices.Name + 18)("Value").ToString().Trim()
        If tempValue <> String.Empty Then
            drPreview("PriceOut7") = Me.GetCellValueDouble(rowNumber, Me.GetColumnNumber(tempValue)).ToString(Me.config.StringFormatPrice)
        ElseIf itemID > 0 Then
            drPreview("PriceOut7") = itemValues("PriceOut7")
        End If

        tempValue = Me.dtParameters.Rows(Me.m_rowIndices.Name + 19)("Value").ToString().Trim()
        If tempValue <> String.Empty Then
            drPreview("PriceOut8") = Me.GetCellValueDouble(rowNumber, Me.GetColumnNumber(tempValue)).ToString(Me.config.StringFormatPrice)
        ElseIf itemID > 0 Then
            drPreview("PriceOut8") = itemValues("PriceOut8")
        End If

        tempValue = Me.dtParameters.Rows(Me.m_rowIndices.Name + 20)("Value").ToString().Trim()
        If tempValue <> String.Empty Then
            drPreview("PriceOut9") = Me.GetCellValueDouble(rowNumber, Me.GetColumnNumber(tempValue)).ToString(Me.config.StringFormatPrice)
        ElseIf itemID > 0 Then
            drPreview("PriceOut9") = itemValues("PriceOut9")
        End If

        tempValue = Me.dtParameters.Rows(Me.m_rowIndices.Name + 21)("Value").ToString().Trim()
        If tempValue <> String.Empty Then
            drPreview("PriceOut10") = Me.GetCellValueDouble(rowNumber, Me.GetColumnNumber(tempValue)).ToString(Me.config.StringFormatPrice)
        ElseIf itemID > 0 Then
            drPreview("PriceOut10") = itemValues("PriceOut10")
        End If

        tempValue = Me.dtParameters.Rows(Me.m_rowIndices.Name + 22)("Value").ToString().Trim()
        If tempValue <> String.Empty Then
            ' Quantities use config.StringFormatQuantity instead of the price format.
            drPreview("MinQtty") = Me.GetCellValueDouble(rowNumber, Me.GetColumnNumber(tempValue)).ToString(Me.config.StringFormatQuantity)
        ElseIf itemID > 0 Then
            drPreview("MinQtty") = itemValues("MinQtty")
        End If

        tempValue = Me.dtParameters.Rows(Me.m_rowIndices.Name + 23)("Value").ToString().Trim()
        If tempValue <> String.Empty Then
            drPreview("NormalQtty") = Me.GetCellValueDouble(rowNumber, Me.GetColumnNumber(tempValue)).ToString(Me.config.StringFormatQuantity)
        ElseIf itemID > 0 Then
            drPreview("NormalQtty") = itemValues("NormalQtty")
        End If

        tempValue = Me.dtParameters.Rows(Me.m_rowIndices.Name + 24)("Value").ToString().Trim()
        If tempValue <> String.Empty Then
            ' The cell is read as a percentage, and both the VAT text and the VAT group ID are
            ' derived from that same number; the cell is read once for each of the two calls.
            drPreview("VATGroupText") = Me.GetVATGroupTextValue(Me.GetCellValueDouble(rowNumber, Me.GetColumnNumber(tempValue)))
            drPreview("VATGroupID") = Me.GetVATGroupID(Me.GetCellValueDouble(rowNumber, Me.GetColumnNumber(tempValue)))
        ElseIf itemID > 0 Then
            drPreview("VATGroupText") = Me.GetVATGroupTextValue(CDbl(itemValues("VATPercent")))
            ' The stored fallback uses VATPercent, the alias for vatgroups.VATValue selected by
            ' GetRowDataForItem, so both sources go through the same percent-based conversion.
            drPreview("VATGroupID") = Me.GetVATGroupID(CDbl(itemValues("VATPercent")))
        End If

        tempValue = Me.dtParameters.Rows(Me.m_rowIndices.Name + 25)("Value").ToString().Trim()
        If tempValue <> String.Empty Then
            ' The raw cell label, untrimmed, is passed to GetIsVeryUsedValue; the stored value is
            ' converted with CStr so both sources reach it as text.
            drPreview("IsVeryUsed") = Me.GetIsVeryUsedValue(Me.objWorksheet.Label(rowNumber, Me.GetColumnNumber(tempValue)))
        ElseIf itemID > 0 Then
            drPreview("IsVeryUsed") = Me.GetIsVeryUsedValue(CStr(itemValues("IsVeryUsed")))
        End If

        tempValue = Me.dtParameters.Rows(Me.m_rowIndices.Name + 26)("Value").ToString().Trim()
        If tempValue <> String.Empty Then
            ' Name2 is taken untrimmed, unlike Name.
            drPreview("Name2") = Me.objWorksheet.Label(rowNumber, Me.GetColumnNumber(tempValue))
        ElseIf itemID > 0 Then
            drPreview("Name2") = CStr(itemValues("Name2"))
        End If
        ' A blank Name2, whether from the sheet, the stored item or left unset, is filled with the
        ' row's Name, which is why Name has to be assigned first.
        If drPreview("Name2").ToString().Trim() = String.Empty Then
            drPreview("Name2") = drPreview("Name")
        End If

        tempValue = Me.dtParameters.Rows(Me.m_rowIndices.Name + 27)("Value").ToString().Trim()
        If tempValue <> String.Empty Then
            ' The chain columns from here on follow the same override-then-fallback pattern and
            ' are trimmed like Code and Name.
            drPreview("chainMETRO") = Me.objWorksheet.Label(rowNumber, Me.GetColumnNumber(tempValue)).Trim()
        ElseIf itemID > 0 Then
            drPreview("chainMETRO") = itemValues("chainMETRO")
        End If

        tempValue = Me.dtParameters.Rows(Me.m_rowIndices.Name + 28)("Value").ToString().Trim()
        If tempValue <> String.Empty Then
            drPreview("chainBilla") = Me.objWorksheet.Label(rowNumber, Me.GetColumnNumber(tempValue)).Trim()
        ElseIf itemID > 0 Then
            drPreview("chainBilla") = itemValues("chainBilla")
        End If

        tempValue = Me.dtParameters.Rows(Me.m_rowIndices.Name + 29)("Value").ToString().Trim()
        If tempValue <> String.Empty Then
            drPreview("chainKaufland") = Me.objWorksheet.Label(rowNumber, Me.GetColumnNumber(tempValue)).Trim()
        ElseIf itemID > 0 Then
            drPreview("chainKaufland") = itemValues("chainKaufland")
        End If

        tempValue = Me.dtParameters.Rows(Me.m_rowIndices.Name + 30)("Value").ToString().Trim()
        If tempValue <> String.Empty Then
            drPreview("chainCarrefour") = Me.objWorksheet.Label(rowNumber, Me.GetColumnNumber(tempValue)).Trim()
        ElseIf itemID > 0 Then
            drPreview("chainCarrefour") = itemValues("chainCarrefour")
        End If

        tempValue = Me.dtParameters.Rows(Me.m_rowIndices.Name + 31)("Value").ToString().Trim()
        If tempValue <> String.Empty Then
            drPreview("chainBaumax") = Me.objWorksheet.Label(rowNumber, Me.GetColumnNumber(tempValue)).Trim()
        ElseIf itemID > 0 Then
            drPreview("chainBaumax") = itemValues("chainBaumax")
        End If

        tempValue = Me.dtParameters.Rows(Me.m_rowIndices.Name + 32)("Value").ToString().Trim()
        If tempValue <> String.Empty Then
            drPreview("chainHIT") = Me.objWorksheet.Label(rowNumber, Me.GetColumnNumber(tempValue)).Trim()
        ElseIf itemID > 0 Then
            drPreview("chainHIT") = itemValues("chainHIT")
        End If

        tempValue = Me.dtParameters.Rows(Me.m_rowIndices.Name + 33)("Value").ToString().Trim()
        If tempValue <> String.Empty Then
            drPreview("chainPiccadilly") = Me.objWorksheet.Label(rowNumber, Me.GetColumnNumber(tempValue)).Trim()
        ElseIf itemID > 0 Then
            drPreview("chainPiccadilly") = itemValues("chainPiccadilly")
        End If

        tempValue = Me.dtParameters.Rows(Me.m_rowIndices.Name + 34)("Value").ToString().Trim()
        If tempValue <> String.Empty Then
            drPreview("chainPlus") = Me.objWorksheet.Label(rowNumber, Me.GetColumnNumber(tempValue)).Trim()
        ElseIf itemID > 0 Then
            drPreview("chainPlus") = itemValues("chainPlus")
        End If

        tempValue = Me.dtParameters.Rows(Me.m_rowIndices.Name + 35)("Value").ToString().Trim()
        If tempValue <> String.Empty Then
            drPreview("chainMaxima") = Me.objWorksheet.Label(rowNumber, Me.GetColumnNumber(tempValue)).Trim()
        ElseIf itemID > 0 Then
            drPreview("chainMaxima") = itemValues("chainMaxima")
        End If

        tempValue = Me.dtParameters.Rows(Me.m_rowIndices.Name + 36)("Value").ToString().Trim()
        If tempValue <> String.Empty Then
            drPreview("chainMercator") = Me.objWorksheet.Label(rowNumber, Me.GetColumnNumber(tempValue)).Trim()
        ElseIf itemID > 0 Then
            drPreview("chainMercator") = itemValues("chainMercator")
        End If

        tempValue = Me.dtParameters.Rows(Me.m_rowIndices.Name + 37)("Value").ToString().Trim()
        If tempValue <> String.Empty Then
            drPreview("chainBricolage") = Me.objWorksheet.Label(rowNumber, Me.GetColumnNumber(tempValue)).Trim()
        ElseIf itemID > 0 Then
            drPreview("chainBricolage") = itemValues("chainBricolage")
        End If

        tempValue = Me.dtParameters.Rows(Me.m_rowIndices.Name + 38)("Value").ToString().Trim()
        If tempValue <> String.Empty Then
            drPreview("chainPraktiker") = Me.objWorksheet.Label(rowNumber, Me.GetColumnNumber(tempValue)).Trim()
        ElseIf itemID > 0 Then
            drPreview("chainPraktiker") = itemValues("chainPraktiker")
        End If
    End Function

    ''' <summary>
    ''' Loads one goods row, joined to its VAT group, into a Hashtable keyed by the column names the
    ''' reader reports; FillItemsData looks up its fallbacks by those keys.
    ''' </summary>
    Private Function GetRowDataForItem(ByVal itemID As Integer) As Hashtable
        Dim itemData As Hashtable = New Hashtable()
        Dim sqlComm As String
        Dim dataReader As IDataReader

        ' The inner join on goods.TaxGroup = vatgroups.ID means an item whose TaxGroup has no
        ' matching vatgroups row yields no row, and the Hashtable comes back empty.
        sqlComm = "SELECT GroupID, goods.Code, goods.Name, goods.Name2, Barcode1, " & _
            "Barcode2, Barcode3, Catalog1, Catalog2, Catalog3, " & _
            "Description, Measure1, Measure2, Ratio, PriceIn, " & _
            "PriceOut1, PriceOut2, PriceOut3, PriceOut4, PriceOut5, " & _
            "PriceOut6, PriceOut7, PriceOut8, PriceOut9, PriceOut10, " & _
            "MinQtty, NormalQtty, IsVeryUsed, vatgroups.VATValue AS VATPercent " & _
            "FROM goods, vatgroups " & _
            "WHERE goods.TaxGroup = vatgroups.ID AND " & _
                  "goods.ID = ?"

        ' The ID is bound by position to the single ? placeholder.
        dataReader = Me.dbApplication.ExecuteReader(sqlComm, itemID)
        ' Expects at most one row: a second row would repeat the same column names, and
        ' Hashtable.Add throws on a duplicate key.
        While dataReader.Read()
            Dim maxOrdinal As Integer = dataReader.FieldCount - 1
            For currentOrdinal As Integer = 0 To maxOrdinal
                itemData.Add(dataReader.GetName(currentOrdinal), dataReader.GetValue(currentOrdinal))
            Next
        End While

        dataReader.Close()
        Return itemData
    End Function

    ''' <summary>
    ''' Reads one column of one goods row by ID. fieldName is placed into the select list exactly as
    ''' given, so it must be a column or expression valid for goods.
    ''' </summary>
    Private Function GetItemFieldValueByID(ByVal fieldName As String, ByVal itemID As Integer) As Object
        Dim sqlComm As String

        sqlComm = "SELECT " & fieldName & " FROM goods WHERE ID = " & itemID
        Return Me.dbApplication.ExecuteScalar(sqlComm)
    End Function

    ''' <summary>
    ''' Returns the ID of a goods row matching every enabled, non-blank key, or 0 when no key
    ''' applies or nothing matches.
    ''' </summary>
    Private Function GetItemFromDatabase(ByVal keyBarcode As Boolean, ByVal barcode As String, _
        ByVal keyCode As Boolean, ByVal code As String, ByVal keyName As Boolean, ByVal name As String) As Integer
        Dim sqlComm As String
        Dim commandResult As Object
        Dim returnValue As Integer
        Dim parameters As ArrayList = New ArrayList()

        ' 1 = 1 lets each optional key be appended with AND without tracking whether it is the
        ' first condition.
        sqlComm = "SELECT ID FROM goods WHERE 1 = 1"
        ' Conditions and parameters are added in the same order because ? placeholders are bound
        ' by position. For example, with barcode and name ticked, barcode 123 and name Nail give
        ' "AND Barcode1 = ? AND Name = ?" with parameters 123 and Nail.
        If keyBarcode AndAlso barcode.Trim() <> String.Empty Then
            sqlComm &= " AND Barcode1 = ?"
            parameters.Add(barcode)
        End If
        If keyCode AndAlso code.Trim() <> String.Empty Then
            sqlComm &= " AND Code = ?"
            parameters.Add(code)
        End If
        If keyName AndAlso name.Trim() <> String.Empty Then
            sqlComm &= " AND Name = ?"
            parameters.Add(name)
        End If

        ' With no key in use the query would match every row, so the method returns 0 without
        ' running it.
        If parameters.Count = 0 Then
            Return 0
        End If

        commandResult = Me.dbApplication.ExecuteScalar(sqlComm, parameters.ToArray)

        ' A Nothing result means no goods row matched; it maps to 0, the same value FillItemsData
        ' treats as no match.
        If Not commandResult Is Nothing Then
            returnValue = CInt(commandResult)
        Else
            returnValue = 0
        End If

        Return returnValue
    End Function

#End Region

End Class
End Namespace
