' Runs the SQL queries and nomenclature inserts behind the waybill service through one shared
' Database object, which Initialize must set before the other methods are called. Lookups find
' partners by TIN, goods by barcode or name, and VAT group codes and names, while the loaders fill
' tables of waybills, waybill lines and goods. Adding a partner or a good inserts through the
' Nomenclatures classes with the next free code. GetPartnerIdByTIN chains a lookup, an optional
' add and a repeated lookup to return a usable id.
Imports Telbebex.Common.CommonModule
Imports Telbebex.Data
Imports Telbebex.Operations.ServiceRSGE.DTOs

Namespace Operations.ServiceRSGE.Helpers
    ''' <summary>Class for working with database.</summary>
    Friend NotInheritable Class DatabaseHelper

#Region "Fields"

        ''' <summary>The database.</summary>
        Private Shared _database As Database

#End Region

#Region "Public methods"

        ''' <summary>
        '''   Initializes the <see cref="Database" /> object.
        ''' </summary>
        ''' <param name="database">Object for initialization.</param>
        ''' <exception cref="ArgumentNullException">
        '''   <paramref name="database" /> is <B>Nothing</B>.
        ''' </exception>
        Friend Shared Sub Initialize(database As Database)
            ' Rejecting Nothing keeps the shared field from being cleared, since most other
            ' methods use it without a check.
            If database Is Nothing Then
                Throw New ArgumentNullException(NameOf(database), $"Object for initialization is Nothing!")
            End If
            _database = database
        End Sub

        ''' <summary>
        ''' Returns the partner's ID, with 0 meaning no partner: when the TIN is not found it offers
        ''' to add the partner and, once the add succeeds, queries again so the new row's ID is
        ''' returned.
        ''' </summary>
        Friend Shared Function GetPartnerIdByTIN(partnerDTO As PartnerDTO) As Integer
            If partnerDTO Is Nothing Then
                Throw New ArgumentNullException(NameOf(partnerDTO))
            End If

            ' The TIN goes as a parameter; a Nothing TIN is searched for as an empty string.
            Dim commandText As String = "SELECT ID FROM Partners WHERE Bulstat = ?"
            ' Bulstat is the column where AddNewPartner stores the TIN, which is why a newly added
            ' partner is found on the second query.
            Dim id As Integer = CInt(_database.ExecuteScalar(commandText, If(partnerDTO.TIN, String.Empty)))

            If id = 0 Then
                If AddNewPartner(partnerDTO) Then
                    Return GetPartnerIdByTIN(partnerDTO)
                Else
                    Return Nothing
                End If
            End If

            Return id
        End Function

        ''' <summary>
        ''' Lists one row per waybill, grouping the lines of operation types 2, 39 and 7 by Acct,
        ''' date and partner. TotalSum adds each line's quantity times price out, so lines of 3 ×
        ''' 2.50 and 1 × 4 give 11.50. Either date bound is optional and inclusive, written as
        ''' yyyy-MM-dd text, and rows come with the highest Acct first.
        ''' </summary>
        Friend Shared Sub LoadWaybills(ByRef dataTable As System.Data.DataTable, Optional startDate As Date? = Nothing, Optional endDate As Date? = Nothing)
            Dim commandText As String = "SELECT Operations.Acct as WaybillNumber, Partners.Company as BuyerName, Partners.Bulstat as BuyerTIN, " &
                                        "SUM(Operations.Qtty * Operations.PriceOut) as TotalSum, Operations.Date " &
                                        "FROM Operations, Partners WHERE Operations.PartnerID = Partners.ID " &
                                        IIf(startDate IsNot Nothing, $"AND Operations.Date >= '{startDate?.ToString("yyyy-MM-dd")}' ", "").ToString &
                                        IIf(endDate IsNot Nothing, $"AND Operations.Date <= '{endDate?.ToString("yyyy-MM-dd")}' ", "").ToString &
                                        "AND ( Operations.OperType = 2 OR Operations.OperType = 39 OR Operations.OperType = 7) GROUP BY Acct, Date, Company, Bulstat ORDER BY Operations.Acct DESC"
            Dim dataReader As System.Data.IDataReader = _database.ExecuteReader(commandText)
            ' Rows are loaded into the caller's table, and the reader is closed afterwards.
            dataTable.Load(dataReader)
            dataReader.Close()
        End Sub

        ''' <summary>
        ''' Returns the TaxGroup of a good with exactly this name; a Nothing name searches for an
        ''' empty one.
        ''' </summary>
        Friend Shared Function GetGoodVatGroup(goodName As String) As Integer
            Dim commandText As String = "SELECT TaxGroup FROM Goods WHERE [Name] = ?"
            Dim value As Object = _database.ExecuteScalar(commandText, If(goodName, String.Empty))
            Return CType(value, Integer)
        End Function


        ''' <summary>
        ''' Turns a VAT group code, as GetGoodVatGroup returns it, back into the group's name.
        ''' </summary>
        Friend Shared Function GetVatGroupNameByCode(vatGroupCode As Integer) As String
            Dim commandText As String = $"SELECT [Name] FROM VATGroups WHERE Code = {vatGroupCode}"
            Return CStr(_database.ExecuteScalar(commandText))
        End Function

        ''' <summary>
        ''' Loads the lines of one waybill, with the column aliases that
        ''' DataModelConverter.ConvertToGoods reads by name.
        ''' </summary>
        Friend Shared Sub LoadWaybillDetails(ByRef dataTable As System.Data.DataTable, acct As Integer)
            ' Total is worked out per row, for example 3 × 2.50 = 7.50. A good without a second name goes by its name.
            Dim commandText As String = "SELECT Acct as WaybillNumber, ISNULL(NULLIF(Goods.Name2, ''), Goods.Name) as ProductName, Goods.BarCode1 as Barcode, Goods.Measure1 as Measure, " &
                                        "Operations.Qtty as Quantity, Operations.PriceOut as Price, Operations.PriceOut * Operations.Qtty as Total " &
                                        "FROM Operations, Goods " &
                                        $"WHERE Operations.GoodID = Goods.ID AND Operations.Acct = {acct} AND Operations.OperType IN (2, 39, 7)"
            Dim dataReader As System.Data.IDataReader = _database.ExecuteReader(commandText)
            dataTable.Load(dataReader)
            dataReader.Close()
        End Sub

        ''' <summary>
        ''' Returns the partner's Bulstat as the first item and the Bulstat from Registration as the
        ''' second, for the given Acct.
        ''' </summary>
        Friend Shared Function LoadOperationParticipant(acct As Integer) As Tuple(Of String, String)
            Dim commandText As String = "SELECT Partners.Bulstat, Registration.Bulstat " &
                                        "FROM Operations, Partners, Registration " &
                                        $"WHERE Operations.PartnerID = Partners.ID AND Operations.Acct = {acct} AND Operations.OperType IN (2, 39, 7)"
            Dim dataReader As System.Data.IDataReader = _database.ExecuteReader(commandText)
            ' Only the first row is read. No row, or a NULL TIN, gives empty text.
            Dim participantTuple As New Tuple(Of String, String)(String.Empty, String.Empty)
            If dataReader.Read() Then participantTuple = New Tuple(Of String, String)(dataReader(0).ToString(), dataReader(1).ToString())
            dataReader.Close()
            Return participantTuple
        End Function

		''' <summary>
		''' Returns Nothing while Initialize has not set the database; the columns are the ones
		''' GoodsHelper matches on.
		''' </summary>
		Friend Shared Function LoadGoods() As System.Data.DataTable
			Dim commandText As String = "SELECT Goods.BarCode1, Goods.BarCode2, Goods.BarCode3, Goods.[Name], Goods.Measure1 FROM Goods"
			Return _database?.ExecuteDataset(commandText).Tables(0)
		End Function

        Friend Shared Function AddNewGood(newGood As GoodDTO) As Boolean
            If newGood Is Nothing Then
                Throw New ArgumentNullException(NameOf(newGood))
            End If

            ' The new good takes the next code after the highest existing one, for example 121
            ' after 120. Its single measurement is used as both Measure1 and Measure2 with a ratio
            ' of 1, its price becomes the purchase price, and missing text fields become empty
            ' strings.
            Dim goodNomenclature As New Nomenclatures.Goods(_database, _database, New Setup.Configuration())
            goodNomenclature.Good = New TGood() With {
                    .Code = (goodNomenclature.GetMaxCode() + 1).ToString(),
                    .Name = newGood.Name,
                    .DisplayName = newGood.Name,
                    .Measure1 = If(String.IsNullOrEmpty(newGood.Measurement), String.Empty, newGood.Measurement),
                    .Measure2 = If(String.IsNullOrEmpty(newGood.Measurement), String.Empty, newGood.Measurement),
                    .PriceIn = newGood.Price,
                    .BarCode1 = If(String.IsNullOrEmpty(newGood.Barcode), String.Empty, newGood.Barcode),
                    .GroupID = -1,
                    .BarCode2 = String.Empty,
                    .BarCode3 = String.Empty,
                    .Catalog1 = String.Empty,
                    .Catalog2 = String.Empty,
                    .Catalog3 = String.Empty,
					.Description = String.Empty,
					.Ratio = 1.0
				}

            Return goodNomenclature.Add(True)
        End Function

        ''' <summary>
        ''' Declining the question adds nothing and returns False, which GetPartnerIdByTIN turns
        ''' into an ID of 0.
        ''' </summary>
        Friend Shared Function AddNewPartner(partner As PartnerDTO) As Boolean
            If Not QuestionsHelper.AskForNewPartnerAdding() Then
                Return False
            End If

            ' The partner takes the next code after the highest existing one and stores the TIN as
            ' Bulstat; every other text field is left empty.
            Dim partnersNomenclature As New Nomenclatures.Partners(_database, _database, New Setup.Configuration())
            partnersNomenclature.Partner = New TPartner() With {
                    .Code = (partnersNomenclature.GetMaxCode() + 1).ToString(),
                    .Company = partner.Name,
                    .DisplayCompany = partner.Name,
                    .Bulstat = partner.TIN,
                    .GroupID = -1,
                    .MOL = String.Empty,
                    .DisplayMOL = String.Empty,
                    .Address = String.Empty,
                    .DisplayAddress = String.Empty,
                    .Phone = String.Empty,
                    .DisplayPhone = String.Empty,
                    .Fax = String.Empty,
                    .email = String.Empty,
                    .TaxNo = String.Empty,
                    .BankAcct = String.Empty,
                    .BankCode = String.Empty,
                    .BankName = String.Empty,
                    .BankVATAcct = String.Empty,
                    .City = String.Empty,
                    .DisplayCity = String.Empty,
                    .CardNumber = String.Empty,
                    .Note1 = String.Empty,
                    .Note2 = String.Empty
                }

            Return partnersNomenclature.Add(True)
        End Function

        ''' <summary>Finds the good id by Barcode.</summary>
        ''' <param name="barcode">The barcode.</param>
        ''' <param name="name">The good's name, for a good without a barcode.</param>
        ''' <returns>The ID of the found good.</returns>
        Friend Shared Function GetGoodIdByBarcode(barcode As String, name As String) As Integer
            ' Only BarCode1 is searched, while GoodsHelper also matches BarCode2 and BarCode3. A good without a barcode
            ' is the first of its name, the one the downloading page shows (GoodsHelper.FindGoodInDatabase).
            If String.IsNullOrEmpty(barcode) Then Return CType(_database.ExecuteScalar("SELECT TOP 1 ID FROM Goods WHERE [Name] = ? ORDER BY ID", name), Integer)
            Dim commandText As String = "SELECT ID FROM Goods WHERE BarCode1 = ?"
            Return CType(_database.ExecuteScalar(commandText, barcode), Integer)
        End Function

#End Region

    End Class

End Namespace
