Imports Telbebex.Common.CommonModule
Imports Telbebex.Data
Imports Telbebex.Nomenclatures
Imports Telbebex.Setup
Imports Xunit

Namespace Nomenclatures

    ''' <summary>
    ''' The lists of the documents over the warehouse database (.ci/db.sh): what a document finds
    ''' when a code, a barcode or a part of a name is typed, and the groups it keeps to.
    ''' </summary>
    Public Class NomenclaturesTests

        ''' <summary>
        ''' Inserts a live good (Deleted = 0) with measure "pcs", PriceOut1 2.5 and PriceOut3 7.0,
        ''' and returns its new ID from db.Identity. Each caller deletes that ID again in its
        ''' Finally block, and callers pass -1 as the group for a good placed in no created group.
        ''' </summary>
        Private Shared Function AddGood(ByVal db As Database, ByVal code As String, ByVal name As String, ByVal barcode As String,
                                        ByVal groupID As Integer) As Integer
            db.ExecuteNonQuery("INSERT INTO goods (Code, Name, Barcode1, Measure1, PriceOut1, PriceOut3, GroupID, Deleted) VALUES (?, ?, ?, ?, ?, ?, ?, 0)",
                               code, name, barcode, "pcs", 2.5, 7.0, groupID)
            Return db.Identity("goods")
        End Function

        <Fact>
        Public Sub GoodIsFoundByCodeAndByBarcode()
            ' The unique number is added to every code, name and barcode, so a search in the
            ' shared database matches only the rows made here.
            Dim u As String = Telbebex.Tests.Data.TestDatabase.UniqueNumber().ToString()
            Using db As Database = Telbebex.Tests.Data.TestDatabase.Open()
                Dim first As Integer = AddGood(db, "C" & u, "Tea " & u, "3800" & u, -1)
                ' The weighed good's barcode is "2" followed by the first six digits of the unique
                ' number, so that number needs at least six digits or Substring throws.
                Dim scale As Integer = AddGood(db, "S" & u, "Cheese " & u, "2" & u.Substring(0, 6), -1)
                Try
                    ' Each test calls Load before searching, and a successful find makes the found
                    ' row the current Good.
                    Dim goods As New Goods(db, db, New Configuration())
                    goods.Load()
                    ' The sale price is that of the display group: group 2 reads PriceOut3.
                    goods.DisplayPriceOut = CType(2, GoodPriceGroup)

                    Assert.Equal(INomenclature.SearchResultsType.SingleResult, goods.Find("C" & u, False))
                    Assert.Equal(first, goods.Good.ID)
                    Assert.Equal("Tea " & u, goods.Good.Name)
                    ' The expected 7.0 is the inserted PriceOut3, which is read because the
                    ' display price group was set to 2.
                    Assert.Equal(7.0, goods.Good.PriceOut)

                    ' This is a weighed-good label made of "2", the six-digit item part, the five
                    ' digits 01250 and one final digit. The good whose Barcode1 is the item part
                    ' is expected, with 01250 read as 1.25.
                    Assert.True(goods.FindByBarcode("2" & u.Substring(0, 6) & "01250" & "3"))
                    Assert.Equal(scale, goods.Good.ID)
                    Assert.Equal(1.25, goods.Good.WeightQtty)
                    Assert.True(goods.FindByBarcode("3800" & u))
                    Assert.Equal(first, goods.Good.ID)
                    ' A barcode that matches nothing returns False and leaves the previous good
                    ' current, as the next assertion checks.
                    Assert.False(goods.FindByBarcode("9" & u))
                    Assert.Equal(first, goods.Good.ID)

                    ' The scanner path of the document forms: the barcode provider over the loaded goods.
                    Dim details As BarcodeItemDetails = New BarcodeSearchProvider(db).Find(goods.NomenclatureDataSet.Tables("Goods").DefaultView, "3800" & u, TCountry.Bulgaria)
                    Assert.Equal(first, details.goodID)
                    Assert.Equal("pcs", details.measure)
                Finally
                    ' This runs even when an assertion fails, so the two inserted goods do not
                    ' stay in the shared database.
                    db.ExecuteNonQuery("DELETE FROM goods WHERE ID IN (?, ?)", first, scale)
                End Try
            End Using
        End Sub

        <Fact>
        Public Sub GS1CodeGivesGoodLotAndExpiry()
            ' An in-memory table with only the ID, Name and Barcode1 columns is enough for the
            ' provider, which is built here without a database.
            Dim goods As New DataTable("Goods")
            goods.Columns.Add("ID", GetType(Integer))
            goods.Columns.Add("Name", GetType(String))
            goods.Columns.Add("Barcode1", GetType(String))
            goods.Rows.Add(5, "Milk", "3800123456789")
            goods.Rows.Add(6, "Bread", "3800123456796")

            Dim provider As New BarcodeSearchProvider(Nothing)
            ' A GS1 element string: AI 01 carries the 14-digit GTIN 03800123456789, AI 10 the lot
            ' "LOT7" ended by the group separator ChrW(29) because its length varies, AI 17 the
            ' YYMMDD expiry 250131 and AI 21 the serial "SN1" up to the end. The GTIN without its
            ' leading zero equals Milk's Barcode1, which gives ID 5.
            Dim details As BarcodeItemDetails = provider.Find(goods.DefaultView, "0103800123456789" & "10LOT7" & ChrW(29) & "17250131" & "21SN1", TCountry.Bulgaria)

            Assert.Equal(5, details.goodID)
            Assert.Equal("LOT7", details.lot)
            Assert.Equal(New Date(2025, 1, 31), details.expiryDate)
            Assert.Equal("SN1", details.serialNumber)
            Assert.Equal("03800123456789", details.LabeledItemData.GTIN)
            ' A well-formed GTIN that no row carries gives Nothing instead of details.
            Assert.Null(provider.Find(goods.DefaultView, "0104000000000000", TCountry.Bulgaria))
            Assert.False(provider.IsMultiple)
        End Sub

        <Fact>
        Public Sub PartnersAreSearchedByPartOfTheirName()
            Dim u As String = Telbebex.Tests.Data.TestDatabase.UniqueNumber().ToString()
            Using db As Database = Telbebex.Tests.Data.TestDatabase.Open()
                Dim ids As New List(Of Integer)
                For Each company As String In New String() {"P" & u & " Alpha Trade", "P" & u & " Alpha Foods", "P" & u & " Beta"}
                    db.ExecuteNonQuery("INSERT INTO partners (Code, Company, Deleted) VALUES (?, ?, 0)", company.GetHashCode().ToString(), company)
                    ids.Add(db.Identity("partners"))
                Next
                Try
                    Dim partners As New Partners(db, db, New Configuration())
                    partners.Load()

                    ' The start of a name that several partners share: the first is current, the pick form gets them all.
                    Assert.Equal(INomenclature.SearchResultsType.MultipleResults, partners.Find("P" & u, False))
                    ' After Find, SearchFilter holds the filter of the matches, and selecting with
                    ' it on Table gives the three partners whose names start with "P" & u.
                    Assert.Equal(3, partners.Table.Select(partners.SearchFilter).Length)
                    ' Matching ignores case. The lowercase prefix fits only "Alpha Trade", the
                    ' first partner inserted, so ids(0) becomes current.
                    Assert.Equal(INomenclature.SearchResultsType.SingleResult, partners.Find("p" & u & " alpha t", False))
                    Assert.Equal(ids(0), partners.Partner.ID)
                    ' A part from the middle of the name is found by Search only.
                    Assert.Equal(INomenclature.SearchResultsType.NoResults, partners.Find("Foods", True))
                    ' The search text starts after the leading "P", inside the name, where a
                    ' prefix match fails, and Search finds "Alpha Foods" alone.
                    Assert.Equal(INomenclature.SearchResultsType.SingleResult, partners.Search(u & " Alpha Foods"))
                    Assert.Equal(ids(1), partners.Partner.ID)
                    Assert.Equal("P" & u & " Alpha Foods", partners.Partner.Company)
                    ' Nothing found leaves no partner current: a document adds no stale entry.
                    Assert.Equal(INomenclature.SearchResultsType.NoResults, partners.Search("Gamma" & u))
                    Assert.Equal(0, partners.Partner.ID)
                    Assert.Equal(String.Empty, partners.Partner.Company)
                Finally
                    ' Deletes the inserted partners by ID even when an assertion fails.
                    For Each id As Integer In ids
                        db.ExecuteNonQuery("DELETE FROM partners WHERE ID = ?", id)
                    Next
                End Try
            End Using
        End Sub

        <Fact>
        Public Sub GroupFilterKeepsToAGroupAndItsSubgroups()
            Dim u As String = Telbebex.Tests.Data.TestDatabase.UniqueNumber().ToString()
            Using db As Database = Telbebex.Tests.Data.TestDatabase.Open()
                ' Groups is given the group table and the goods table by name, and Load reads the
                ' existing groups before AddGroupPath adds to them.
                Dim groups As New Groups(db, db, "goodsgroups", "goods")
                groups.Load()
                ' Creates the top group "Drinks " & u with its subgroup "Juices" and returns the
                ' subgroup's ID.
                Dim subID As Integer = groups.AddGroupPath("Drinks " & u & "/Juices")
                Dim subCode As String = CStr(groups.FindByID(subID)("Code"))
                ' The parent's code is taken as the first three characters of the subgroup's code,
                ' and the cleanup below deletes by the same prefix.
                Dim topCode As String = subCode.Substring(0, 3)
                Dim inSub As Integer = AddGood(db, "J" & u, "Juice " & u, String.Empty, subID)
                Dim inDefault As Integer = AddGood(db, "D" & u, "Default " & u, String.Empty, -1)
                Try
                    ' The same path again is the same group; the path reads back from the codes.
                    Assert.Equal(subID, groups.AddGroupPath("Drinks " & u & "\Juices"))
                    Assert.Equal("Drinks " & u & "/Juices", groups.FullPath(subCode))

                    Dim goods As New Goods(db, db, New Configuration())
                    goods.Load()
                    ' The filter of the top code is expected to admit goods of its subgroups, so
                    ' the juice is found while the good of group -1 is not.
                    goods.GroupFilter = groups.EntriesFilter(topCode)
                    Assert.Equal(INomenclature.SearchResultsType.SingleResult, goods.Find("J" & u, False))
                    Assert.Equal(inSub, goods.Good.ID)
                    Assert.Equal(INomenclature.SearchResultsType.NoResults, goods.Find("D" & u, False))

                    ' FindWithGroupChange finds the good by ID outside the filter and clears
                    ' GroupFilter to an empty string.
                    goods.FindWithGroupChange(inDefault)
                    Assert.Equal(inDefault, goods.Good.ID)
                    Assert.Equal(String.Empty, goods.GroupFilter)
                Finally
                    db.ExecuteNonQuery("DELETE FROM goods WHERE ID IN (?, ?)", inSub, inDefault)
                    ' LIKE topCode & "%" removes both the top group and the subgroup, whose code
                    ' starts with it.
                    db.ExecuteNonQuery("DELETE FROM goodsgroups WHERE Code LIKE ?", topCode & "%")
                End Try
            End Using
        End Sub

        <Fact>
        Public Sub AddedGoodIsFoundAgain()
            Dim u As String = Telbebex.Tests.Data.TestDatabase.UniqueNumber().ToString()
            Using db As Database = Telbebex.Tests.Data.TestDatabase.Open()
                Dim goods As New Goods(db, db, New Configuration())
                goods.Load()
                ' Only Code, Name, BarCode1, Measure1 and GroupID are set, and Validate is
                ' expected to accept that before Add writes the good.
                Dim good As New TGood
                good.Code = "A" & u
                good.Name = "Coffee " & u
                good.BarCode1 = "4000" & u
                good.Measure1 = "kg"
                good.GroupID = -1
                goods.Good = good
                Assert.True(goods.Validate())
                Assert.True(goods.Add(False))
                Try
                    ' A second Goods loads from the database, so finding the good there shows that
                    ' it was written and not only kept in the first list.
                    Dim again As New Goods(db, db, New Configuration())
                    again.Load()
                    Assert.Equal(INomenclature.SearchResultsType.SingleResult, again.Find("Coffee " & u, False))
                    Assert.Equal(goods.NomenclatureID, again.Good.ID)
                    ' No second measure was given, yet the good reads back with Measure2 equal to
                    ' Measure1 ("kg") and Ratio 1.
                    Assert.Equal("kg", again.Good.Measure2)
                    Assert.Equal(1.0, again.Good.Ratio)
                    ' The list that added it has it too.
                    Assert.True(goods.FindByBarcode("4000" & u))
                Finally
                    ' After Add, NomenclatureID holds the ID of the new row.
                    db.ExecuteNonQuery("DELETE FROM goods WHERE ID = ?", goods.NomenclatureID)
                End Try
            End Using
        End Sub

    End Class

End Namespace
