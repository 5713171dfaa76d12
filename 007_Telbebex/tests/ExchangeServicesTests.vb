Imports System.IO
Imports System.Xml
Imports ExchangeServices
Imports Telbebex.Common.CommonModule
Imports Telbebex.Operations.ServiceRSGE.Models
Imports Xunit

''' <summary>
''' The stand-in of the outside services (stubs/ExchangeServices) at the addresses the program's
''' settings name by default (127.0.0.1:8731), with two RS.GE service users and a Melsatix user.
''' </summary>
Public Class ExchangeServicesFixture
    Implements IDisposable

    Private ReadOnly m_server As ExchangeServer
    Private ReadOnly m_dataFile As String = Path.GetTempFileName()

    Public Sub New()
        File.WriteAllText(m_dataFile, "{
  ""rsge"": {
    ""users"": [
      { ""su"": ""seller:206322102"", ""sp"": ""s-pass"", ""unId"": 731, ""sUserId"": 11, ""tin"": ""206322102"" },
      { ""su"": ""buyer:204378869"", ""sp"": ""b-pass"", ""unId"": 845, ""sUserId"": 12, ""tin"": ""204378869"" }
    ],
    ""taxpayers"": [ { ""tin"": ""206322102"", ""name"": ""Seller Ltd"" } ]
  },
  ""melsatix"": {
    ""users"": [ { ""email"": ""office@example.com"", ""password"": ""o-pass"", ""identificator"": ""U-1"", ""subscriptionPlan"": ""Standard"", ""remainingActions"": 10 } ],
    ""companies"": [ { ""id"": 7, ""eik"": ""100000002"", ""emails"": [ ""office@example.com"" ] } ],
    ""files"": [
      { ""id"": 1, ""companyId"": 7, ""fileName"": ""older"", ""uploadDate"": ""2024-03-01T10:00:00"", ""fileStatus"": 0 },
      { ""id"": 2, ""companyId"": 7, ""fileName"": ""newest"", ""uploadDate"": ""2024-03-02T10:00:00"", ""fileStatus"": 0 }
    ]
  }
}")
        m_server = New ExchangeServer(8731, m_dataFile)
        m_server.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_server.Dispose()
        File.Delete(m_dataFile)
    End Sub
End Class

Public Class ExchangeServicesTests
    Implements IClassFixture(Of ExchangeServicesFixture)

    Public Sub New(ByVal services As ExchangeServicesFixture)
    End Sub

    ' A seller uploads a waybill as UploadingPage does; its buyer finds it as DownloadingPage does and
    ' reads its goods by number.
    <Fact>
    Public Sub WaybillSentBySellerIsReadBackByItsBuyer()
        Dim seller As New ge.rs.services.WayBills()
        Dim unId, sUserId As Integer
        Assert.True(seller.chek_service_user("seller:206322102", "s-pass", unId, sUserId))
        Assert.Equal(731, unId)

        Dim waybill As New Waybill With {.Id = 0, .Type = "2", .BuyerTIN = "204378869", .CheckBuyerTIN = "1", .SellerUnId = unId.ToString(),
                                         .Status = "1", .BeginDate = "2024-03-05T09:30:00", .StartAddress = "Tbilisi", .EndAddress = "Batumi",
                                         .GoodsList = New GoodsList(New List(Of Good) From {New Good("0", "Flour", "2", "kg", "25", "1.5", "37.5", "4860001", "0", "0")})}
        Dim document As New XmlDocument()
        document.LoadXml(XMLSerialize(waybill).Replace("xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance""", "").Replace("xmlns:xsd=""http://www.w3.org/2001/XMLSchema""", ""))
        Dim saved As XmlNode = seller.save_waybill("seller:206322102", "s-pass", document("WAYBILL"))
        Assert.Equal("0", saved.Item("STATUS").InnerText)
        Assert.NotEmpty(saved.Item("ID").InnerText)

        Dim buyer As New ge.rs.services.WayBills()
        Dim found As String = buyer.get_buyer_waybills("buyer:204378869", "b-pass", Nothing, "206322102", Nothing, Nothing, #3/1/2024#, #3/31/2024#, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing).OuterXml
        Dim listed As Waybill = Assert.Single(XMLDeserialize(Of WaybillList)(found).Waybills)
        Assert.Equal("Seller Ltd", listed.SellerName)

        Dim read As Waybill = XMLDeserialize(Of Waybill)(buyer.get_waybill_by_number("buyer:204378869", "b-pass", listed.WaybillNumber).OuterXml)
        Dim good As Good = Assert.Single(read.GoodsList.Goods)
        Assert.Equal(New String() {"Flour", "25", "1.5", "4860001"}, New String() {good.Name, good.Quantity, good.Price, good.Barcode})
        Assert.Equal("Batumi", read.EndAddress)
    End Sub

    ' The newest new file is fetched and marked, so it comes only once; the actions used are counted down.
    <Fact>
    Public Sub MelsatixGivesTheNewestFileOnceAndCountsActions()
        Dim service As IMelsatixService = New MelsatixService("office@example.com", "o-pass", "100000002")
        Assert.True(service.IsUserValid())
        service.CompanyID = service.GetCompanyID()
        Assert.Equal("7", service.CompanyID)

        Assert.Equal("newest", service.GetLastFile().fileName)
        Assert.Equal("older", service.GetLastFile().fileName)
        Assert.Null(service.GetLastFile())

        service.ReduceRemainingActionCountOfUser(3)
        Assert.Equal(7, service.GetRemainingActionCountOfUser())
    End Sub

End Class
