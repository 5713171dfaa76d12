Imports System.IO
Imports ExchangeServices

''' <summary>
''' The stand-in of the outside services (stubs/ExchangeServices) at the addresses the program's
''' settings name by default (127.0.0.1:8731), with two RS.GE service users and a Melsatix user.
''' </summary>
Public Class ExchangeServicesFixture
    Implements IDisposable

    Private ReadOnly m_server As ExchangeServer
    ''' <summary>
    ''' GetTempFileName makes an empty file at once; the constructor fills it and Dispose deletes
    ''' it.
    ''' </summary>
    Private ReadOnly m_dataFile As String = Path.GetTempFileName()

    Public Sub New()
        ' The JSON holds the server's data: two RS.GE users with their passwords and IDs, one
        ' taxpayer, and a Melsatix user whose email ties it to company 7. That company has two
        ' files, one day apart by upload date.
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
        ' The server is given the path of the data file, so the JSON is written before it is made.
        m_server = New ExchangeServer(8731, m_dataFile)
        m_server.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The server is disposed before the file it was given is deleted.
        m_server.Dispose()
        File.Delete(m_dataFile)
    End Sub
End Class
