Imports System.IO
Imports System.Web
Imports System.Web.SessionState
Imports Telbebex.Data

' The tests share one database, the log file of the store's code and the request of their thread.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The warehouse database of the tests (TELBEBEX_DB_HOST/_USER/_PASSWORD/_NAME, defaults 127.0.0.1
''' and telbebex), with the store's own tables made by its install code (DataContextManager), and a
''' web request around each test: the store's classes keep their state in the request's cache and
''' session and write their log under the site's Config folder.
''' </summary>
Public Class StoreDatabase
    Implements IDisposable

    Public ReadOnly Db As Database
    Public ReadOnly SiteFolder As String
    ''' <summary>Unique in every run, so the rows a test adds never meet another run's.</summary>
    Public ReadOnly RunTag As String = Guid.NewGuid().ToString("N").Substring(0, 8)

    Public Shared Function Setting(ByVal name As String, ByVal defaultValue As String) As String
        Dim value As String = Environment.GetEnvironmentVariable(name)
        Return If(String.IsNullOrEmpty(value), defaultValue, value)
    End Function

    Public Sub New()
        SiteFolder = Path.Combine(Path.GetTempPath(), "telbebex-store-tests")
        Directory.CreateDirectory(Path.Combine(SiteFolder, "Config"))
        ' The application paths that Server.MapPath reads, as a host would set them.
        AppDomain.CurrentDomain.SetData(".appPath", SiteFolder & Path.DirectorySeparatorChar)
        AppDomain.CurrentDomain.SetData(".appVPath", "/")
        NewRequest()

        Db = New Database(Setting("TELBEBEX_DB_HOST", "127.0.0.1"), Setting("TELBEBEX_DB_USER", "telbebex"),
                          Setting("TELBEBEX_DB_PASSWORD", "telbebex"), Setting("TELBEBEX_DB_NAME", "telbebex"),
                          Database.DatabaseTypes.MySQL)

        Dim user As New UserData() ' finds no settings file outside the site and stays empty
        user.userDatabase = Db
        user.userConfiguration = New Telbebex.Setup.Configuration()
        user.userConfiguration.DatabaseType = Telbebex.Common.TDBAccessType.MySQL
        Dim manager As New DataContext.DataContextManager(user)
        If Not manager.CheckDBExtension() Then Throw New InvalidOperationException("the store's tables could not be made")
        HttpContext.Current.Cache.Remove("CheckDatabase")
    End Sub

    ''' <summary>A new request with an empty session; the application cache is emptied too.</summary>
    Public Sub NewRequest()
        Dim context As New HttpContext(New Hosting.SimpleWorkerRequest("Store/Default.aspx", "", TextWriter.Null))
        SessionStateUtility.AddHttpSessionStateToContext(context,
            New HttpSessionStateContainer("test", New SessionStateItemCollection(), New HttpStaticObjectsCollection(),
                                          20, True, HttpCookieMode.UseCookies, SessionStateMode.InProc, False))
        HttpContext.Current = context
        Dim keys As New List(Of String)
        For Each entry As DictionaryEntry In context.Cache
            keys.Add(CStr(entry.Key))
        Next
        For Each key As String In keys
            context.Cache.Remove(key)
        Next
    End Sub

    ''' <summary>A goods group with a code of its own (three characters a level under parentCode).</summary>
    Public Function AddGroup(ByVal name As String, Optional ByVal parentCode As String = "") As Integer
        Dim code As String = parentCode & (CInt(Db.ExecuteScalar("SELECT COUNT(*) FROM goodsgroups")) + 100).ToString("000")
        Db.ExecuteNonQuery("INSERT INTO goodsgroups (Code, Name) VALUES (?, ?)", code, name & " " & RunTag)
        Return CInt(Db.ExecuteScalar("SELECT MAX(ID) FROM goodsgroups"))
    End Function

    Public Function GroupCode(ByVal groupID As Integer) As String
        Return CStr(Db.ExecuteScalar("SELECT Code FROM goodsgroups WHERE ID = ?", groupID))
    End Function

    ''' <summary>A good in groupID with retail price PriceOut2 and 20% VAT, and qtty in stock at object 1.</summary>
    Public Function AddGood(ByVal name As String, ByVal groupID As Integer, ByVal priceOut2 As Double, ByVal qtty As Double) As Integer
        Dim vatGroup As Object = Db.ExecuteScalar("SELECT ID FROM vatgroups WHERE VATValue = 20")
        If vatGroup Is Nothing Then
            Db.ExecuteNonQuery("INSERT INTO vatgroups (Code, Name, VATValue) VALUES ('20', 'VAT 20%', 20)")
            vatGroup = Db.ExecuteScalar("SELECT ID FROM vatgroups WHERE VATValue = 20")
        End If
        Db.ExecuteNonQuery("INSERT INTO goods (Code, Name, Measure1, Ratio, PriceIn, PriceOut1, PriceOut2, TaxGroup, GroupID, Deleted, Description) " &
                           "VALUES (?, ?, 'pcs', 0.5, 1, ?, ?, ?, ?, 0, '')",
                           "C" & RunTag & name.Length & name(0), name & " " & RunTag, priceOut2 + 1, priceOut2, CInt(vatGroup), groupID)
        Dim id As Integer = CInt(Db.ExecuteScalar("SELECT MAX(ID) FROM goods"))
        Db.ExecuteNonQuery("INSERT INTO store (ObjectID, GoodID, Qtty, Price) VALUES (1, ?, ?, 1)", id, qtty)
        Return id
    End Function

    Public Overridable Sub Dispose() Implements IDisposable.Dispose
        Db.Dispose()
    End Sub

End Class
