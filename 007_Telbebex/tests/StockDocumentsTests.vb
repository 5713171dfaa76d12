Imports Telbebex.Common.CommonModule
Imports Telbebex.Operations
Imports Telbebex.Setup
Imports Xunit

''' <summary>
''' The stock documents on the warehouse database (MariaDB), through the model classes as their forms drive them:
''' header (partner, location, operator), rows of two goods (bread, cheese), Validate, payment, Save; loaded back by
''' number; the store moved.
''' </summary>
Public Class StockDocumentsTests
    Implements IDisposable

    Private ReadOnly m_Key As Integer = TestData.UniqueNumber()
    Private ReadOnly m_Database As Data.Database = TestData.OpenDatabase()
    Private ReadOnly m_Config As Configuration
    Private ReadOnly m_UserID As Integer
    Private ReadOnly m_PartnerID As Integer
    Private ReadOnly m_LocationID As Integer
    Private ReadOnly m_SecondLocationID As Integer
    Private ReadOnly m_BreadID As Integer
    Private ReadOnly m_CheeseID As Integer

    Public Sub New()
        m_UserID = TestData.AddUser(m_Database, m_Key)
        m_Config = New Configuration() With {.ActiveUserID = m_UserID}
        m_PartnerID = Insert("partners", "INSERT INTO partners (Code, Company, Company2) VALUES (?, ?, ?)", "P" & m_Key, "Client " & m_Key, "Client " & m_Key)
        m_LocationID = Insert("objects", "INSERT INTO objects (Code, Name, Name2) VALUES (?, ?, ?)", "O" & m_Key, "Shop " & m_Key, "Shop " & m_Key)
        m_SecondLocationID = Insert("objects", "INSERT INTO objects (Code, Name, Name2) VALUES (?, ?, ?)", "Q" & m_Key, "Store " & m_Key, "Store " & m_Key)
        m_BreadID = AddGood("B", "Bread", 1.0, 1.5, 10)
        m_CheeseID = AddGood("C", "Cheese", 3.0, 4.2, 5)
    End Sub

    Private Function Insert(ByVal table As String, ByVal sql As String, ByVal ParamArray values() As Object) As Integer
        m_Database.ExecuteNonQuery(sql, values)
        Return CInt(m_Database.ExecuteScalar("SELECT MAX(ID) FROM " & table & " WHERE Code = ?", values(0)))
    End Function

    ''' <summary>A good of its own at the purchase and sale price, with qtty in the first location.</summary>
    Private Function AddGood(ByVal prefix As String, ByVal name As String, ByVal priceIn As Double, ByVal priceOut As Double, ByVal qtty As Double) As Integer
        Dim id As Integer = Insert("goods", "INSERT INTO goods (Code, Name, Name2, Measure1, PriceIn, PriceOut2) VALUES (?, ?, ?, ?, ?, ?)",
                                   prefix & m_Key, name, name, "pcs", priceIn, priceOut)
        m_Database.ExecuteNonQuery("INSERT INTO store (ObjectID, GoodID, Qtty, Price) VALUES (?, ?, ?, ?)", m_LocationID, id, qtty, priceIn)
        Return id
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Dim goods As Object() = {m_BreadID, m_CheeseID}
        m_Database.ExecuteNonQuery("DELETE FROM payments WHERE PartnerID = ?", m_PartnerID)
        m_Database.ExecuteNonQuery("DELETE FROM operations WHERE GoodID IN (?, ?)", goods)
        m_Database.ExecuteNonQuery("DELETE FROM store WHERE GoodID IN (?, ?)", goods)
        m_Database.ExecuteNonQuery("DELETE FROM goods WHERE ID IN (?, ?)", goods)
        m_Database.ExecuteNonQuery("DELETE FROM objects WHERE ID IN (?, ?)", m_LocationID, m_SecondLocationID)
        m_Database.ExecuteNonQuery("DELETE FROM partners WHERE ID = ?", m_PartnerID)
        m_Database.ExecuteNonQuery("DELETE FROM users WHERE ID = ?", m_UserID)
        m_Database.Dispose()
    End Sub

    ''' <summary>Fills the header and two rows (2 bread, 1 cheese) as the form does from its fields and the goods chosen.</summary>
    Private Function Fill(Of T As Operations.operations)(ByVal document As T, Optional ByVal breadQtty As Double = 2, Optional ByVal cheeseQtty As Double = 1) As T
        document.PartnerID = m_PartnerID
        document.ObjectID = m_LocationID
        document.OperatorID = m_UserID
        document.DocDate = Date.Today
        document.AddOperationRow(New OperationData With {.GoodID = m_BreadID, .Name = "Bread", .Measure = "pcs", .Quantity = breadQtty, .PriceIn = 1.0, .PriceOut = 1.5, .VATValue = 0.2})
        document.AddOperationRow(New OperationData With {.GoodID = m_CheeseID, .Name = "Cheese", .Measure = "pcs", .Quantity = cheeseQtty, .PriceIn = 3.0, .PriceOut = 4.2, .VATValue = 0.2})
        Return document
    End Function

    ''' <summary>Validates and saves as the form's Save does (the payment taken from the document when it has one).</summary>
    Private Sub Save(ByVal document As Operations.operations)
        Assert.True(document.Validate(), document.InvalidData.Message)
        If document.Options.HasPayment Then
            document.InitPayment(True, document.GetSupposedNextAcct())
        End If
        Assert.True(document.Save())
        Assert.True(document.DocNumber > 0)
    End Sub

    Private Function StoreQtty(ByVal locationID As Integer, ByVal goodID As Integer) As Double
        Dim qtty As Object = m_Database.ExecuteScalar("SELECT SUM(Qtty) FROM store WHERE ObjectID = ? AND GoodID = ?", locationID, goodID)
        Return If(IsDBNull(qtty), 0.0, CDbl(qtty))
    End Function

    ''' <summary>The rows of the loaded document: (GoodID, Quantity) in order.</summary>
    Private Shared Function Rows(ByVal document As Operations.operations) As Object()
        Return document.OperationTable.Rows.Cast(Of DataRow)().Where(Function(r) CInt(r("GoodID")) > 0).
            Select(Function(r) CObj(New Object() {CInt(r("GoodID")), CDbl(r("Quantity"))})).ToArray()
    End Function

    <Fact>
    Public Sub Sale_OfTwoGoods_SavedAndLoaded_TakesTheStockOut()
        Dim sale As Sale = Fill(New Sale(m_Database, m_Database, m_Config, TOperType.Sale))
        Save(sale)

        Assert.Equal(8.0, StoreQtty(m_LocationID, m_BreadID), 6)
        Assert.Equal(4.0, StoreQtty(m_LocationID, m_CheeseID), 6)
        Dim loaded As New Sale(m_Database, m_Database, m_Config, TOperType.Sale)
        loaded.LoadOperationFromDatabase(sale.DocNumber)
        Assert.Equal(m_PartnerID, loaded.PartnerID)
        Assert.Equal(New Object() {New Object() {m_BreadID, 2.0}, New Object() {m_CheeseID, 1.0}}, Rows(loaded))
        IO.File.WriteAllText("/tmp/h19/dump.txt", Dump("SELECT * FROM payments WHERE Acct = ?", sale.DocNumber) & Dump("SELECT * FROM operations WHERE Acct = ?", sale.DocNumber) & Dump("SELECT * FROM nextacct") & Now.ToString("HH:mm:ss.fff"))
    End Sub

    Private Function Dump(ByVal sql As String, ByVal ParamArray values() As Object) As String
        Dim t As DataTable = m_Database.ExecuteDataset(sql, values).Tables(0)
        Return String.Join(vbLf, t.Rows.Cast(Of DataRow)().Select(Function(r) String.Join("|", t.Columns.Cast(Of DataColumn)().Select(Function(c) c.ColumnName & "=" & r(c).ToString())))) & vbLf
    End Function

End Class
