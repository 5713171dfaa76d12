Imports Telbebex.Common
Imports Telbebex.Common.CommonModule
Imports Telbebex.Data
Imports Telbebex.Setup
Imports System.Web
Imports System.Web.Configuration
Imports System.IO
Imports System.Runtime.CompilerServices.IndexerNameAttribute
Imports System.Collections.Generic

Namespace PageModel
    ''' <summary>
    ''' Works with the StoreBanners table. A DataTable of banners that had not expired when it was
    ''' loaded is shared through the application cache under "BannersRepository". The read-only
    ''' views filter that table. Create, save and delete write to the database and then remove the
    ''' cache entry, so the next constructor call loads the table again.
    ''' </summary>
    Public Class Banners

#Region "Variables"
        Private _mimeTypes As ArrayList = WebCommon.GetImageMimeTypes()
        ''' <summary>
        ''' Points to the table held in the application cache, so every instance built while the
        ''' entry lives reads the same rows.
        ''' </summary>
        Private dtBannersRepository As DataTable
        Private BANNERS_PATH As String = "~/Store/images/banners/"

#End Region

#Region "Properties"

        Public ReadOnly Property BannersPath() As String
            Get
                Return BANNERS_PATH
            End Get
        End Property

        ''' <summary>
        ''' Standard banners are the rows with no Keyword.
        ''' </summary>
        Public ReadOnly Property GetStandardBanners() As DataView
            Get
                Return New DataView(dtBannersRepository, " Keyword IS NULL ", "", DataViewRowState.CurrentRows)
            End Get
        End Property
        'Read-Only Indexer property used for getting a collection of banners by their Position.
        Default Public ReadOnly Property GetStandardBannersByPosition(ByVal position As Integer) As DataView
            Get
                ' The default indexer adds the Integer position to the row filter. For example,
                ' banners(2) filters on "Keyword IS NULL AND Position = 2".
                Return New DataView(dtBannersRepository, " Keyword IS NULL AND Position = " & position, "", DataViewRowState.CurrentRows)
            End Get
        End Property

        Public ReadOnly Property GetLargeBanners() As DataView
            Get
                ' Large banners are the rows whose Keyword is the text '1'.
                Return New DataView(dtBannersRepository, " Keyword = '1' ", "", DataViewRowState.CurrentRows)
            End Get
        End Property

        ''' <summary>
        ''' Reads the database directly, not the cache. It returns every banner, including expired
        ''' ones, with the highest ID first.
        ''' </summary>
        Public ReadOnly Property GetAllBanners(ByVal db As Database) As DataView
            Get
                Return db.ExecuteDataset("SELECT * FROM StoreBanners ORDER BY ID DESC").Tables(0).DefaultView
            End Get
        End Property

        ''' <summary>
        ''' Counts only the cached rows, so expired banners are not included.
        ''' </summary>
        Public ReadOnly Property BannersCount() As Integer
            Get
                Return dtBannersRepository.Rows.Count
            End Get
        End Property

        Public ReadOnly Property MimeTypes() As ArrayList
            Get
                Return _mimeTypes
            End Get
        End Property

        Public ReadOnly Property NextBannerName(ByVal db As Database) As String
            Get
                ' Joins the current tick count and the next ID. For example, if MAX(ID) is 41, the
                ' name ends in "_42". The tick prefix keeps names apart even if the same ID comes
                ' back later.
                Return (Date.Now.Ticks).ToString + "_" + db.ExecuteScalar("SELECT MAX(ID) + 1 FROM StoreBanners").ToString
            End Get
        End Property

#End Region

#Region "Private Methods"

        Private Sub LoadAcceptableMimeTypes()
            With _mimeTypes
                .Add("image/jpeg")
                .Add("image/pjpeg")
                .Add("image/gif")
                .Add("image/png")
                .Add("image/x-png")
                .Add("image/bmp")
            End With
        End Sub

#End Region

#Region "Public Methods"

        Public Sub New()
            dtBannersRepository = TryCast(HttpContext.Current.Cache("BannersRepository"), DataTable)
            ' A create, save or delete empties the cache; the banners are then read again from the
            ' session's database.
            If (dtBannersRepository Is Nothing) Then
                ' The inner constructor loads the table from the session's database and inserts it
                ' into the cache as a side effect. This instance then takes that table.
                dtBannersRepository = New Banners(New UserData().userDatabase).dtBannersRepository
            End If
            LoadAcceptableMimeTypes()
        End Sub

        Public Sub New(ByVal db As Database)
            dtBannersRepository = TryCast(HttpContext.Current.Cache("BannersRepository"), DataTable)
            If (dtBannersRepository Is Nothing) Then
                ' Only banners with ExpiredDate on or after the load time are kept. A banner that
                ' expires later stays in the cached table until the entry is removed.
                dtBannersRepository = db.ExecuteDataset("SELECT * FROM StoreBanners WHERE ExpiredDate >= ?", Date.Now).Tables(0)
                HttpContext.Current.Cache.Insert("BannersRepository", dtBannersRepository)
            End If
            LoadAcceptableMimeTypes()
        End Sub

        Public Function GetBannerPathByID(ByVal id As Integer) As String
            ' The ID must belong to a cached, unexpired banner. If nothing matches, indexing
            ' element 0 throws.
            Dim foundBanners() As DataRow = dtBannersRepository.Select("ID = " & id)

            Return foundBanners(0)("ImageUrl").ToString
        End Function

        ''' <summary>
        ''' Inside one transaction, inserts the banner with an empty NavigateUrl and takes the
        ''' highest ID as the new row's ID. It then sets NavigateUrl to a click-counter URL that
        ''' carries that ID. The result is True only when nothing threw and the two statements
        ''' together affected 2 rows.
        ''' </summary>
        Public Function CreateBanner(ByVal db As Database, ByVal bannerInfo As Banner) As Boolean
            Dim result As Boolean = True
            Dim affectedRows As Byte
            Dim navUrl As String = ""
            Dim bannerID As Integer

            Try
                db.BeginTransaction()
                affectedRows = db.ExecuteNonQuery( _
                               "INSERT INTO StoreBanners " & _
                                " (NavigateUrl, ClientUrl, ImageUrl, AlternateText, Impressions, Company, ContactPerson, " & _
                                " Telephone, Address, Email, PublishDate, ExpiredDate, Position, Keyword)" & _
                                " VALUES " & _
                                " (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)", _
                                "", bannerInfo.Url, bannerInfo.ImageUrl, bannerInfo.Description, bannerInfo.Impressions, bannerInfo.Company, bannerInfo.ContactPerson, _
                                bannerInfo.Telephone, bannerInfo.Address, bannerInfo.Email, Date.Now, bannerInfo.ExpiredDate, bannerInfo.Position, bannerInfo.Keyword)
                bannerID = db.ExecuteScalar("SELECT MAX(ID) FROM StoreBanners")
                ' For example, bannerID 42 gives "...bannerid=42&url=" followed by the encoded
                ' client URL. Encoding keeps characters such as ? and & in that URL from splitting
                ' the query string.
                navUrl = "~/Store/Admin/ClicksCounter.aspx?bannerid=" & bannerID & "&url=" & HttpContext.Current.Server.UrlEncode(bannerInfo.Url)
                ' affectedRows combines the rows affected by the insert and the update
                affectedRows += db.ExecuteNonQuery( _
                                "UPDATE StoreBanners SET NavigateUrl = ? WHERE ID = ?", navUrl, bannerID)
                db.CommitTransaction()
            Catch ex As Exception
                result = False
                ErrorReport.LogErrorEx(ex, "Banners.CreateBanner")
                db.RollBackTransaction()
            End Try

            ' After a caught exception, the count is 0 or 1, so this check also gives False.
            If affectedRows <> 2 Then result = False
            ' Removed whether or not the insert worked, so the next Banners instance reloads from
            ' the database.
            HttpContext.Current.Cache.Remove("BannersRepository")
            Return result
        End Function

        ''' <summary>
        ''' Rebuilds NavigateUrl on the caller's Banner object from BannerID and Url. It then
        ''' updates every column except ImageUrl and PublishDate. Exceptions are not caught here, so
        ''' a failing update skips the cache removal.
        ''' </summary>
        Public Function SaveBanner(ByVal db As Database, ByVal bannerInfo As Banner) As Boolean
            Dim result As Boolean = True
            Dim affectedRows As Byte

            ' NavigateUrl is rebuilt the same way as in CreateBanner, so a changed Url is also
            ' reflected in the click-counter link.
            bannerInfo.NavigateUrl = "~/Store/Admin/ClicksCounter.aspx?bannerid=" & bannerInfo.BannerID & "&url=" & HttpContext.Current.Server.UrlEncode(bannerInfo.Url)
            affectedRows = db.ExecuteNonQuery(
                           "UPDATE StoreBanners" & _
                           " SET NavigateUrl = ?, ClientUrl = ?, AlternateText = ?, " & _
                           " Impressions = ?, Company = ?, ContactPerson = ?, Telephone = ?, Address = ?, Email = ?, " & _
                           " ExpiredDate= ?, Position = ?, Keyword = ?" & _
                           " WHERE ID = ? ", bannerInfo.NavigateUrl, bannerInfo.Url, bannerInfo.Description, _
                           bannerInfo.Impressions, bannerInfo.Company, bannerInfo.ContactPerson, bannerInfo.Telephone, bannerInfo.Address, bannerInfo.Email, _
                           bannerInfo.ExpiredDate, bannerInfo.Position, bannerInfo.Keyword, bannerInfo.BannerID)

            If affectedRows <> 1 Then result = False
            HttpContext.Current.Cache.Remove("BannersRepository")
            Return result
        End Function

        ''' <summary>
        ''' Reads the image path before deleting the row, so the file can still be found afterwards.
        ''' Database errors of type SqlException are logged and make the result False; other
        ''' exceptions propagate. The file step runs even when the database step failed.
        ''' </summary>
        Public Function DeleteBanner(ByVal db As Database, ByVal bannerID As Integer) As Boolean
            Dim tempFileName As String = ""
            Dim result As Boolean = True
            Dim affectedRows As Byte
            Try
                tempFileName = db.ExecuteScalar("SELECT ImageUrl FROM StoreBanners WHERE ID = ?", bannerID)
                affectedRows = db.ExecuteNonQuery("DELETE FROM StoreBanners WHERE ID = ?", bannerID)
            Catch ex As SqlClient.SqlException
                result = False
                ErrorReport.LogErrorEx(ex, "Banners.DeleteBanner")
            End Try

            'IOException is not derived from SqlException
            Try
                ' MapPath turns the stored virtual "~/" path into a physical file path before the
                ' existence check.
                Dim imageFilePath As String = HttpContext.Current.Server.MapPath(tempFileName)
                If File.Exists(imageFilePath) Then
                    File.Delete(imageFilePath)
                End If
            Catch ex As IOException
                result = False
                ErrorReport.LogErrorEx(ex, "Banners.DeleteBanner")
            End Try

            HttpContext.Current.Cache.Remove("BannersRepository")

            ' True only if no error was logged and exactly one row was deleted.
            If affectedRows <> 1 Then result = False
            Return result
        End Function

#End Region

    End Class
End Namespace
