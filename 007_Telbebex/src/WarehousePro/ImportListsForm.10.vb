' Imports goods rows from a preview table into the goods database. It also supports the import
' wizard's group matching and parameter grid. InsertItemsData walks each preview row: it creates
' missing groups, normalises text, measures and ratio, and builds the combined catalog string
' through GetCatalog3Value. It then either updates an existing goods record, plus the key columns
' the user left unchecked, or inserts a new one with zero-quantity store rows, optionally logging
' each change. Group matching relies on a tree that FillGroupsRecursively builds from hierarchical
' group codes; GetGroupItem resolves a slash-separated path against it through FindNodeByPath and
' memoises the result in groupPathCache. The event handlers keep chain parameters and the target
' code parameter mutually exclusive and describe the chosen import mode.
Imports Telbebex.Common
Imports Telbebex.Data
Imports Telbebex.Nomenclatures
Imports Telbebex.Setup
Imports Telbebex.WarehousePro.Entities

Namespace WarehousePro
Partial Public Class ImportListsForm
    Inherits Telbebex.Controls.MIForm

#Region "Declarations"

    ''' <summary>
    ''' Member values equal the item indices of cmbImportMode, because ImportModeChanged casts
    ''' SelectedIndex straight to this enum.
    ''' </summary>
    Private Enum ImportMode
        Add = 0
        Replace = 1
        Ignore = 2
    End Enum

    Private Structure TRowIndices
        Public SheetName As Integer
        Public FirstRow As Integer
        Public LastRow As Integer
        Public Name As Integer
    End Structure

    ''' <summary>
    ''' Stored boxed in TreeNode.Tag and in groupPathCache; a GroupID of -1 with IsNewGroup set
    ''' marks a path that has no matching node in the groups tree.
    ''' </summary>
    Private Structure TGroupItem
        Public GroupID As Integer
        Public GroupCode As String
        Public GroupName As String
        Public IsNewGroup As Boolean
    End Structure

#End Region

#Region "Private methods"

    ''' <summary>
    ''' Writes every row of dtPreview to the goods table, one row at a time, and finishes by filling
    ''' LotOrder for store rows that were created without one.
    ''' </summary>
    Private Sub InsertItemsData()
        Dim statement As String
        Dim par() As Object
        Dim row As DataRow = Nothing
        Dim isVeryUsed As Boolean
        Dim updateKeyFieldsRequired As Boolean = False
        Dim code As String
        Dim name As String
        Dim name2 As String
        Dim measureDir1 As String
        Dim measureDir2 As String
        Dim ratio As Double
        Dim catalog3 As String = String.Empty
        Dim action As TNomenclatureActionSource
        Dim actionName As String = String.Empty
        Dim oldNomenclatureID As Integer
        Dim isRecipe As Integer
        Dim deleted As Integer
        Dim barcode1 As String = String.Empty
        Dim oldCode As String = String.Empty
        Dim oldName As String = String.Empty
        Dim newNomenclatureItem = New List(Of Object)()
        Dim logAdvancedData As Boolean = Config.MustLogAdvancedData
        ' groupsInstance is replaced here, so new groups created during this run go through a
        ' Groups object bound to the goodsgroups and goods tables.
        Dim nomenclature As New Nomenclatures.Goods(dbApplication, dbApplication, config)
        groupsInstance = New Nomenclatures.Groups(dbApplication, dbApplication, "goodsgroups", "goods")

        'prepare a statement for bulk update
        Dim keyFieldsStatement As String = "UPDATE goods SET "
        ' Builds one shared UPDATE for the key columns whose checkboxes are cleared; a checked box
        ' keeps that column untouched. With boxes 1 and 2 cleared and 3 checked, the text is
        ' "UPDATE goods SET Barcode1 = ?, Code = ?, " and the trailing ", " is cut below. The
        ' statement is only run when at least one box is cleared.
        If Not chbKeyField1.Checked Then
            keyFieldsStatement = keyFieldsStatement & "Barcode1 = ?, "
            updateKeyFieldsRequired = True
        End If
        If Not chbKeyField2.Checked Then
            keyFieldsStatement = keyFieldsStatement & "Code = ?, "
            updateKeyFieldsRequired = True
        End If
        If Not chbKeyField3.Checked Then
            keyFieldsStatement = keyFieldsStatement & "Name = ?"
            updateKeyFieldsRequired = True
        End If
        If keyFieldsStatement.EndsWith(", ") Then
            keyFieldsStatement = keyFieldsStatement.Substring(0, keyFieldsStatement.Length - 2)
        End If
        ' The ID parameter is always last, which is why the parameter list built per row appends
        ' NomenclatureID after the key values.
        keyFieldsStatement = keyFieldsStatement & " WHERE ID = ?"

        For rowsIterator = 0 To dtPreview.Rows.Count - 1
            row = dtPreview.Rows(rowsIterator)
            ' Cleared for each row so the log receives only the current item's values.
            newNomenclatureItem.Clear()

            'check whether a new group should be added
            If CBool(row("IsNewGroup")) Then
                ' The new group's ID is written back into the row before it is read by the UPDATE
                ' or INSERT below, so the item lands in the freshly created group.
                row("GroupID") = InsertAndGetNewGroup(CStr(row("GroupPath")))
            End If

            ' Compares against the localised yes text shown in the preview grid, so any other
            ' text, including an empty cell, counts as not very used.
            If CStr(row("IsVeryUsed")) = Telbebex.Resources.Dictionary.GetResource("strYes") Then
                isVeryUsed = True
            Else
                isVeryUsed = False
            End If

            ' Code, Name and Name2 are cut to at most 255 characters before they reach the
            ' database.
            code = row("Code").ToString
            If code.Length > 255 Then code = row("Code").ToString.Substring(0, 255)
            name = row("Name").ToString
            If name.Length > 255 Then name = row("Name").ToString.Substring(0, 255)
            name2 = row("Name2").ToString
            If name2.Length > 255 Then name2 = row("Name2").ToString.Substring(0, 255)
            measureDir1 = row("Measure1").ToString
            ' A blank or whitespace-only measure falls back to the localised default measure name;
            ' Measure2 follows the same rule below.
            If measureDir1.Trim.Length = 0 Then
                measureDir1 = Telbebex.Resources.Dictionary.GetResource("strMeasureName")
            End If
            If measureDir1.Length > 255 Then
                measureDir1 = row("Measure1").ToString.Substring(0, 255)
            End If

            measureDir2 = row("Measure2").ToString
            If measureDir2.Trim.Length = 0 Then
                measureDir2 = Telbebex.Resources.Dictionary.GetResource("strMeasureName")
            End If
            If measureDir2.Length > 255 Then
                measureDir2 = row("Measure2").ToString.Substring(0, 255)
            End If

            ratio = CDbl(row("Ratio"))
            ' A ratio of zero is stored as 1, so a missing ratio in the source does not end up as
            ' a zero divisor between the two measures.
            If ratio = CDbl(0) Then
                ratio = 1
            End If

            ' Merges the twelve per-chain columns with any existing Catalog3 text; see
            ' GetCatalog3Value for how empty chain values are filled.
            catalog3 = GetCatalog3Value(row("Catalog3").ToString, _
                                        row("chainMETRO").ToString, _
                                        row("chainBilla").ToString, _
                                        row("chainKaufland").ToString, _
                                        row("chainCarrefour").ToString, _
                                        row("chainBaumax").ToString, _
                                        row("chainHIT").ToString, _
                                        row("chainPiccadilly").ToString, _
                                        row("chainPlus").ToString, _
                                        row("chainMaxima").ToString, _
                                        row("chainMercator").ToString, _
                                        row("chainBricolage").ToString, _
                                        row("chainPraktiker").ToString)

            ' A positive NomenclatureID means the preview matched an existing goods record; zero
            ' or a negative value leads to an insert.
            If CInt(row("NomenclatureID")) > 0 Then
                'existing record - update this item
                statement = "UPDATE goods SET " & _
                            "Barcode2 = ?, Barcode3 = ?, " & _
                            "Catalog1 = ?, Catalog2 = ?, Catalog3 = ?, " & _
                            "Measure1 = ?, Measure2 = ?, " & _
                            "[Ratio] = ?, " & _
                            "PriceIn = ?, " & _
                            "PriceOut1 = ?, PriceOut2 = ?, PriceOut3 = ?, PriceOut4 = ?, " & _
                            "PriceOut5 = ?, PriceOut6 = ?, PriceOut7 = ?, PriceOut8 = ?, " & _
                            "PriceOut9 = ?, PriceOut10 = ?, " & _
                            "MinQtty = ?, NormalQtty = ?, " & _
                            "[Description] = ?, " & _
                            "IsVeryUsed = ?, GroupID = ?, TaxGroup = ?, " & _
                            "Name2 = ? WHERE ID = ?"

                ' Parameter order must follow the placeholders in the statement exactly; Barcode1,
                ' Code and Name are left out and handled by the key-field update.
                par = New Object() {CStr(row("Barcode2")), CStr(row("Barcode3")), _
                                    CStr(row("Catalog1")), CStr(row("Catalog2")), catalog3, _
                                    measureDir1, measureDir2, _
                                    ratio, _
                                    CDbl(row("PriceIn")), _
                                    CDbl(row("PriceOut1")), CDbl(row("PriceOut2")), CDbl(row("PriceOut3")), CDbl(row("PriceOut4")), _
                                    CDbl(row("PriceOut5")), CDbl(row("PriceOut6")), CDbl(row("PriceOut7")), CDbl(row("PriceOut8")), _
                                    CDbl(row("PriceOut9")), CDbl(row("PriceOut10")), _
                                    CDbl(row("MinQtty")), CDbl(row("NormalQtty")), _
                                    CStr(row("Description")), _
                                    CInt(isVeryUsed), CInt(row("GroupID")), CInt(row("VATGroupID")), _
                                    name2, _
                                    CInt(row("NomenclatureID"))}
                dbApplication.ExecuteNonQuery(statement, par)

                'get nomenclature's current item data
                If logAdvancedData Then
                    ' Reads the stored IsRecipe, Deleted, Barcode1, Code and Name of the record so
                    ' the log entry carries values that the import does not change; NULL columns
                    ' become 0 or an empty string.
                    action = TNomenclatureActionSource.Edit
                    actionName = "E"
                    oldNomenclatureID = CInt(row("NomenclatureID"))
                    Dim reader As IDataReader = dbApplication.ExecuteReader("SELECT IsRecipe, Deleted, Barcode1, Code, Name FROM goods WHERE ID = ?", _
                                                                            New Object() {CInt(row("NomenclatureID"))})
                    Try
                        While (reader.Read())
                            isRecipe = If(reader("IsRecipe") Is Nothing OrElse IsDBNull(reader("IsRecipe")), 0, CInt(reader("IsRecipe")))
                            deleted = If(reader("Deleted") Is Nothing OrElse IsDBNull(reader("Deleted")), 0, CInt(reader("Deleted")))
                            barcode1 = If(reader("Barcode1") Is Nothing OrElse IsDBNull(reader("Barcode1")), String.Empty, CStr(reader("Barcode1")))
                            oldCode = If(reader("Code") Is Nothing OrElse IsDBNull(reader("Code")), String.Empty, CStr(reader("Code")))
                            oldName = If(reader("Name") Is Nothing OrElse IsDBNull(reader("Name")), String.Empty, CStr(reader("Name")))
                        End While
                    Finally
                        reader.Close()
                    End Try
                End If

                'update key fields depending on user's choice
                If updateKeyFieldsRequired Then
                    ' When a key column is rewritten, the matching log variable is overwritten
                    ' too, so the logged code, name and barcode reflect what is now stored.
                    Dim updateParams As New ArrayList()
                    If Not chbKeyField1.Checked Then
                        updateParams.Add(row("Barcode1").ToString)
                        barcode1 = row("Barcode1").ToString
                    End If
                    If Not chbKeyField2.Checked Then
                        updateParams.Add(code)
                        oldCode = code
                    End If
                    If Not chbKeyField3.Checked Then
                        updateParams.Add(name)
                        oldName = name
                    End If
                    updateParams.Add(CInt(row("NomenclatureID")))
                    dbApplication.ExecuteNonQuery(keyFieldsStatement, updateParams.ToArray())
                End If
            Else
                'new record - insert this item
                statement = "INSERT INTO goods " & _
                             "(Code, Name, Name2, " & _
                             "Barcode1, Barcode2, Barcode3, " & _
                             "Catalog1, Catalog2, Catalog3, " & _
                             "Measure1, Measure2, " & _
                             "Ratio, " & _
                             "PriceIn, PriceOut1, PriceOut2, PriceOut3, PriceOut4, " & _
                             "PriceOut5, PriceOut6, PriceOut7, PriceOut8, PriceOut9, PriceOut10, " & _
                             "MinQtty, " & _
                             "NormalQtty, " & _
                             "Description, " & _
                             "Type, " & _
                             "IsRecipe, " & _
                             "TaxGroup, " & _
                             "IsVeryUsed, " & _
                             "GroupID, " & _
                             "[Deleted]) " & _
                             "VALUES (?, ?, ?, " & _
                             "?, ?, ?, " & _
                             "?, ?, ?, " & _
                             "?, ?, " & _
                             "?, " & _
                             "?, ?, ?, ?, ?, " & _
                             "?, ?, ?, ?, ?, ?," & _
                             "?, " & _
                             "?, " & _
                             "?, " & _
                             "?, " & _
                             "?, " & _
                             "?, " & _
                             "?, ?, " & _
                             "?)"
                ' Type, IsRecipe and Deleted are fixed to 0 for imported goods; unlike the update
                ' path, the key columns Code, Name and Barcode1 are always written.
                par = New Object() {code, name, name2, _
                                    CStr(row("Barcode1")), CStr(row("Barcode2")), CStr(row("Barcode3")), _
                                    CStr(row("Catalog1")), CStr(row("Catalog2")), catalog3, _
                                    measureDir1, measureDir2, _
                                    ratio, _
                                    CDbl(row("PriceIn")), CDbl(row("PriceOut1")), CDbl(row("PriceOut2")), CDbl(row("PriceOut3")), CDbl(row("PriceOut4")), _
                                    CDbl(row("PriceOut5")), CDbl(row("PriceOut6")), CDbl(row("PriceOut7")), CDbl(row("PriceOut8")), CDbl(row("PriceOut9")), CDbl(row("PriceOut10")), _
                                    CDbl(row("MinQtty")), _
                                    CDbl(row("NormalQtty")), _
                                    CStr(row("Description")), _
                                    0, _
                                    0, _
                                    CInt(row("VATGroupID")), _
                                    CInt(isVeryUsed), _
                                    CInt(row("GroupID")), _
                                    0}
                dbApplication.ExecuteNonQuery(statement, par)

                'log nomenclature's new data
                If (logAdvancedData) Then
                    ' Identity returns the ID produced by the INSERT just above, so it must be
                    ' read before any other insert runs on the connection.
                    action = TNomenclatureActionSource.Add
                    actionName = "A"
                    oldNomenclatureID = dbApplication.Identity("goods")
                    isRecipe = 0
                    deleted = 0
                    barcode1 = CStr(row("Barcode1"))
                    oldCode = code
                    oldName = name
                End If

                ' Without lot tracking, each new item gets one store row per object with quantity
                ' 0, the import purchase price, a blank lot and LotID 1. For example, with three
                ' objects, three store rows are added for that item.
                If Not Config.Lot Then
                    Dim stmt As String
                    Dim newNomenclatureID = dbApplication.Identity("goods")
                    Dim price As Double = CDbl(row("PriceIn"))

                    stmt = "INSERT INTO store (ObjectID, GoodID, Qtty, Price, Lot, LotID) " & _
                            "SELECT ID, ?, 0, ?, ' ', 1 " & _
                            "FROM objects"
                    dbApplication.ExecuteNonQuery(stmt, New Object() {newNomenclatureID, price})
                End If
            End If
            If (logAdvancedData) Then
                ' The order of values follows the goods column order used by the insert statement,
                ' which LogNomenclatureData receives as a positional list.
                newNomenclatureItem.AddRange(New Object() {
                    oldCode, oldName, barcode1,
                    row("Barcode2"), row("Barcode3"),
                    row("Catalog1"), row("Catalog2"), catalog3,
                    row("Measure1"), row("Measure2"), row("Ratio"), row("PriceIn"),
                    row("PriceOut1"), row("PriceOut2"), row("PriceOut3"), row("PriceOut4"), row("PriceOut5"),
                    row("PriceOut6"), row("PriceOut7"), row("PriceOut8"), row("PriceOut9"), row("PriceOut10"),
                    row("MinQtty"), row("NormalQtty"),
                    row("Description"), isRecipe,
                    row("VATGroupID"), CInt(isVeryUsed), row("GroupID"),
                    deleted
                    })
                nomenclature.LogNomenclatureData(Telbebex.Resources.Dictionary.GetResource("strGoods"), action, actionName, oldNomenclatureID, oldName, newNomenclatureItem)
            End If
        Next

        'update LotOrder for items added in the Store table
        statement = "UPDATE store SET LotOrder = ID WHERE LotOrder IS NULL"
        ' Store rows inserted above have no LotOrder, so each takes its own ID as its order; any
        ' other store row with a NULL LotOrder is set the same way.
        dbApplication.ExecuteNonQuery(statement)
    End Sub

    ''' <summary>
    ''' Returns the formatted Catalog3 string built from twelve chain values, filling any empty
    ''' chain value from the matching 15-character slice of the existing Catalog3 text.
    ''' </summary>
    Private Function GetCatalog3Value(originalCatalog3 As String, chainMetro As String, chainBilla As String, chainKaufland As String, _
    chainCarrefour As String, chainBaumax As String, chainHIT As String, chainPiccadilly As String, chainPlus As String, chainMaxima As String, _
    chainMercator As String, chainBricolage As String, chainPraktiker As String) As String

        If Not originalCatalog3.Trim = String.Empty Then
            'split original catalog3 and build three strings
            Dim index As Integer = 0
            Do
                Select Case index
                    Case 0
                        If chainMetro = String.Empty Then chainMetro = Mid(originalCatalog3, 1, 15)
                    Case 15
                        If chainBilla = String.Empty Then chainBilla = Mid(originalCatalog3, 16, 15)
                    Case 30
                        If chainKaufland = String.Empty Then chainKaufland = Mid(originalCatalog3, 31, 15)
                    Case 45
                        If chainCarrefour = String.Empty Then chainCarrefour = Mid(originalCatalog3, 46, 15)
                    Case 60
                        If chainBaumax = String.Empty Then chainBaumax = Mid(originalCatalog3, 61, 15)
                    Case 75
                        If chainHIT = String.Empty Then chainHIT = Mid(originalCatalog3, 76, 15)
                    Case 90
                        If chainPiccadilly = String.Empty Then chainPiccadilly = Mid(originalCatalog3, 91, 15)
                    Case 105
                        If chainPlus = String.Empty Then chainPlus = Mid(originalCatalog3, 106, 15)
                    Case 120
                        If chainMaxima = String.Empty Then chainMaxima = Mid(originalCatalog3, 121, 15)
                    Case 135
                        If chainMercator = String.Empty Then chainMercator = Mid(originalCatalog3, 136, 15)
                    Case 150
                        If chainBricolage = String.Empty Then chainBricolage = Mid(originalCatalog3, 151, 15)
                    Case 165
                        If chainPraktiker = String.Empty Then chainPraktiker = Mid(originalCatalog3, 166, 15)
                End Select
                index = index + 15
            Loop While index <= 165
        End If

        ' Chain values that were passed in non-empty always win over the slices taken from the old
        ' text.
        Return ItemsService.GetCatalog3ChainFormattedString(chainMetro, chainBilla, chainKaufland, chainCarrefour, chainBaumax,
                                                            chainHIT, chainPiccadilly, chainPlus, chainMaxima,
                                                            chainMercator, chainBricolage, chainPraktiker)
    End Function

    ''' <summary>
    ''' Delegates to the Groups object created in InsertItemsData, so it must only be called after
    ''' that assignment.
    ''' </summary>
    Private Function InsertAndGetNewGroup(groupPath As String) As Integer
        Return groupsInstance.AddGroupPath(groupPath)
    End Function

    ''' <summary>
    ''' Resolves a group path from the import file to a group item. A blank path maps to the service
    ''' group with ID -1 and code "-1".
    ''' </summary>
    Private Function GetGroupItem(listName As String, groupPath As String) As TGroupItem
        Dim groupItem As TGroupItem

        groupItem.GroupID = -1
        groupItem.GroupCode = "-1"
        groupItem.GroupName = Telbebex.Resources.Dictionary.GetResource("strServiceGroupName")

        If groupPath.Trim = String.Empty Then
            Return groupItem
        End If

        ' Results are cached per exact path string, so repeated rows with the same path search the
        ' tree only once.
        If Not groupPathCache.Contains(groupPath) Then
            'try to find a group depending on the group path
            Dim treeNode As TreeNode = FindNodeByPath(groupsTree, Nothing, groupPath)

            ' Node comparison is trimmed and case-insensitive (see FindNodeByPath), so
            ' "food/dairy" matches a node path of "Food/Dairy".
            If treeNode IsNot Nothing Then
                'there is such a node, use its data
                groupItem = treeNode.Tag
            Else
                'there is no such node, set new status and figure out a group name
                groupItem.GroupID = -1
                ' An unmatched path becomes a new group named after its last segment. For example,
                ' "Food/Dairy/Milk" gives "Milk"; a path made only of separators keeps the service
                ' group name.
                groupItem.GroupCode = String.Empty
                groupItem.IsNewGroup = True

                Dim separator() As String = {"/", "\"}
                Dim strs() As String = groupPath.Split(separator, StringSplitOptions.RemoveEmptyEntries)
                If strs.Length > 0 Then
                    groupItem.GroupName = strs(strs.GetLength(0) - 1)
                End If
            End If

            groupPathCache.Add(groupPath, groupItem)
        Else
            groupItem = groupPathCache.Item(groupPath)
        End If

        Return groupItem
    End Function

    ''' <summary>
    ''' Builds the groups tree from hierarchical codes in which each level adds three characters. It
    ''' issues one query per node, so its cost grows with the number of groups.
    ''' </summary>
    Private Sub FillGroupsRecursively(tableName As String, ByRef groupsTreeView As TreeView, parentNode As TreeNode)
        Dim statement As String
        Dim dt As DataTable
        Dim treeNode As TreeNode
        Dim code As String

        ' The top level takes codes of length 3 plus the special "-1" code; each accepted row is
        ' recursed into immediately.
        If parentNode Is Nothing Then
            'bring only first group level
            statement = "SELECT ID, Name, Code FROM " & tableName

            Dim ds As DataSet = dbApplication.ExecuteDataset(statement)
            dt = ds.Tables(0)

            For Each row As DataRow In dt.Rows
                code = CStr(row("Code"))
                If code = "-1" OrElse code.Length = 3 Then
                    Dim groupItem As New TGroupItem
                    groupItem.GroupID = CInt(row("ID"))
                    groupItem.GroupCode = CStr(row("Code"))
                    groupItem.GroupName = CStr(row("Name"))
                    groupItem.IsNewGroup = False

                    treeNode = groupsTreeView.Nodes.Add(CStr(row("Name")))
                    treeNode.Tag = groupItem
                    FillGroupsRecursively(tableName, groupsTreeView, treeNode)
                End If
            Next
        Else
            'bring sub-elements of current parent only
            Dim groupItem As TGroupItem = parentNode.Tag
            ' The LIKE query returns every descendant of the parent, so only codes exactly three
            ' characters longer are kept. With parent "001", "001002" becomes a child here, while
            ' "001002003" is added one level down by the recursion.
            Dim parentCode As String
            parentCode = groupItem.GroupCode

            statement = "SELECT ID, Name, Code FROM " & tableName & " WHERE Code LIKE ?"

            Dim ds As DataSet = dbApplication.ExecuteDataset(statement, New Object() {parentCode & "%"})
            dt = ds.Tables(0)

            For Each row As DataRow In dt.Rows
                code = CStr(row("Code"))
                If code.Length = (parentCode.Length + 3) Then
                    groupItem = New TGroupItem
                    groupItem.GroupID = CInt(row("ID"))
                    groupItem.GroupCode = CStr(row("Code"))
                    groupItem.GroupName = CStr(row("Name"))
                    groupItem.IsNewGroup = False

                    treeNode = parentNode.Nodes.Add(CStr(row("Name")))
                    treeNode.Tag = groupItem
                    FillGroupsRecursively(tableName, groupsTreeView, treeNode)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Walks the tree one path segment at a time, splitting on "/" or "\" and ignoring empty
    ''' segments, then recurses on the remainder rejoined with "/". For example, "Food\Dairy"
    ''' matches "Food" at the top and searches its children for "Dairy".
    ''' </summary>
    Private Function FindNodeByPath(ByRef groupTreeView As TreeView, parentNode As TreeNode, groupPath As String) As TreeNode
        Dim separator() As String = {"/", "\"}
        Dim strs() As String = groupPath.Split(separator, StringSplitOptions.RemoveEmptyEntries)
        If strs.Length = 0 Then Return Nothing

        If parentNode Is Nothing Then
            'check first-level group nodes
            For Each treeNode As TreeNode In groupTreeView.Nodes
                ' The first sibling whose trimmed text matches case-insensitively is followed; if
                ' the rest of the path fails under it, Nothing is returned without trying later
                ' siblings of the same name.
                If strs(0).Trim.ToLowerInvariant = treeNode.Text.Trim.ToLowerInvariant Then
                    If strs.GetLength(0) > 1 Then
                        Return FindNodeByPath(groupTreeView, treeNode, String.Join("/", strs, 1, strs.GetLength(0) - 1))
                    Else
                        Return treeNode
                    End If
                End If
            Next
        Else
            'check sub-level group nodes
            For Each treeNode As TreeNode In parentNode.Nodes
                If strs(0).Trim.ToLowerInvariant = treeNode.Text.Trim.ToLowerInvariant Then
                    If strs.GetLength(0) > 1 Then
                        Return FindNodeByPath(groupTreeView, treeNode, String.Join("/", strs, 1, strs.GetLength(0) - 1))
                    Else
                        Return treeNode
                    End If
                End If
            Next
        End If

        Return Nothing
    End Function

    Private Sub dgParams_CellValueChanged(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgParams.CellValueChanged
        'this handler is for items import only
        If rdbItems.Checked Then
            'after select "Name from chain" the "Цел номенклатурен код" field should be cleared
            'similarly if something is typed in "Цел номенклатурен код, chain name fileds should be cleared
            If Not String.IsNullOrEmpty(dgParams.Item(e.ColumnIndex, e.RowIndex).Value.ToString) Then
                ' Only a non-empty value triggers the clearing, so the CellValueChanged events
                ' raised by the empty assignments below stop here instead of clearing back and
                ' forth.
                Select Case e.RowIndex
                    'if "Цел номенклатурен код" is selected
                    Case 11
                        'clear every "Name from chain" field
                        For chainRowIndex = 32 To 43
                            ' Column 1 holds the chosen values; rows 32 to 43 are the chain-name
                            ' parameters cleared when row 11 is set.
                            dgParams.Item(1, chainRowIndex).Value = String.Empty
                        Next
                    Case 32, 33, 34, 35, 36, 37, 38, 39, 40, 41, 42, 43
                        dgParams.Item(1, 11).Value = String.Empty
                End Select
            End If
        End If
    End Sub

    Private Sub ImportWizard_Load(sender As Object, e As EventArgs) Handles ImportWizard.Load

    End Sub

    ''' <summary>
    ''' Runs on any change of list type or import mode, so the description always names the current
    ''' list and mode.
    ''' </summary>
    Private Sub ImportModeChanged(sender As Object, e As EventArgs) Handles rdbPartners.CheckedChanged, rdbItems.CheckedChanged, cmbImportMode.SelectedIndexChanged
        Dim listName As String = String.Empty
        If rdbPartners.Checked Then
            listName = Telbebex.Resources.Dictionary.GetResource("strPartnersLower")
        ElseIf rdbItems.Checked Then
            listName = Telbebex.Resources.Dictionary.GetResource("strGoodsLower")
        End If

        ' Case Else covers an index with no matching member, such as -1 when nothing is selected,
        ' and shows the add description.
        Select Case CType(cmbImportMode.SelectedIndex, ImportMode)
            Case ImportMode.Add
                lblImportModeDescription.Text = String.Format(Telbebex.Resources.Dictionary.GetResource("strImportAddDescription"), listName)
            Case ImportMode.Replace
                lblImportModeDescription.Text = String.Format(Telbebex.Resources.Dictionary.GetResource("strImportReplaceDescription"), listName)
            Case ImportMode.Ignore
                lblImportModeDescription.Text = String.Format(Telbebex.Resources.Dictionary.GetResource("strImportIgnoreDescription"), listName)
            Case Else
                lblImportModeDescription.Text = String.Format(Telbebex.Resources.Dictionary.GetResource("strImportAddDescription"), listName)
        End Select
    End Sub

#End Region

End Class
End Namespace
