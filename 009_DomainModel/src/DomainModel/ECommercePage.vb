' Maps rows of the StorePages table to page objects and keeps the whole table, ordered by
' Position, in the ASP.NET cache under one key. Reads go through that cache and call Load on a
' miss; Load queries the table and stores it back. Each write method updates the database and then
' removes the key, so the next read loads fresh data. Any member that touches the cache needs a
' current web request.
Imports System.Web
Imports Telbebex.Data

Namespace DomainModel
Public Class ECommercePage


    ''' <summary>
    ''' This is the cached table this instance was built from; other requests may share it, so it is
    ''' copied before filtering.
    ''' </summary>
    Private _repository As DataTable

    Public Property ID() As Integer
        Get
            Return _ID
        End Get
        Set(ByVal value As Integer)
            _ID = value
        End Set
    End Property
    Private _ID As Integer

    Public Property MenuText() As String
        Get
            Return _menuText
        End Get
        Set(ByVal value As String)
            _menuText = value
        End Set
    End Property
    Private _menuText As String

    Public Property PageHtml() As String
        Get
            Return _pageHtml
        End Get
        Set(ByVal value As String)
            _pageHtml = value
        End Set
    End Property
    Private _pageHtml As String

    Public Property Position() As Integer
        Get
            Return _position
        End Get
        Set(ByVal value As Integer)
            _position = value
        End Set
    End Property
    Private _position As Integer

    ''' <summary>
    ''' A static method that returns the pages list sorted by the position
    ''' </summary>
    ''' <param name="SkipNotUpdatableStaticPages">Shows if the system static pages should be skipped as result</param>
    ''' <returns>List(Of ECommercePage)</returns>
    Public Shared ReadOnly Property PagesRepository(ByVal db As Telbebex.Data.Database, Optional ByVal SkipNotUpdatableStaticPages As Boolean = False) As List(Of ECommercePage)
        Get
            Dim pages As New List(Of ECommercePage)
            Dim repository As DataTable

            repository = TryCast(HttpContext.Current.Cache("PagesRepository"), DataTable)
            If repository Is Nothing Then
                ' Load stores the table in the cache itself, so the next call finds it there.
                repository = ECommercePage.Load(db)
            End If

            For Each pageRow As DataRow In repository.Rows

                'If skipping is needed
                If SkipNotUpdatableStaticPages Then
                    Dim IsUpdatable As Boolean = CBool(pageRow("IsUpdateable"))
                    If Not IsUpdatable Then Continue For
                End If

                Dim page As New ECommercePage()
                page.ID = CInt(pageRow("ID").ToString())
                page.MenuText = pageRow("MenuText").ToString()
                page.PageHtml = pageRow("PageHtml").ToString()

                ' A NULL position becomes 0. The list keeps the table's row order, which Load
                ' sorts by Position.
                If IsDBNull(pageRow("Position")) Then
                    page.Position = 0
                Else
                    page.Position = CInt(pageRow("Position").ToString())
                End If
                pages.Add(page)
            Next
            Return pages
        End Get
    End Property

    Public Sub New()

    End Sub

    Public Sub New(ByVal db As Database, ByVal pageid As String)
        _repository = TryCast(HttpContext.Current.Cache("PagesRepository"), DataTable)

        If _repository Is Nothing Then
            _repository = ECommercePage.Load(db)
            HttpContext.Current.Cache("PagesRepository") = _repository
        End If

        ' Filtering a copy leaves the shared cached table's default view untouched by this
        ' request's RowFilter.
        Dim currentTableCopy As DataTable = _repository.Copy()
        ' pageid is placed into the filter expression as given; if no row matches, Item(0) below
        ' throws.
        currentTableCopy.DefaultView.RowFilter = "ID = " & pageid

        _ID = CInt(currentTableCopy.DefaultView.Item(0)("ID").ToString)
        _menuText = currentTableCopy.DefaultView.Item(0)("MenuText").ToString()
        _pageHtml = currentTableCopy.DefaultView.Item(0)("PageHtml").ToString()
        If IsDBNull(currentTableCopy.DefaultView.Item(0)("Position")) Then
            _position = 0
        Else
            _position = CInt(currentTableCopy.DefaultView.Item(0)("Position").ToString())
        End If

    End Sub

    Private Shared Function Load(ByVal db As Database) As DataTable
        ' Load both returns the table and caches it without expiry, so it stays until a write
        ' method removes it.
        Dim ds As DataSet = db.ExecuteDataset("SELECT * FROM StorePages ORDER BY Position")
        HttpContext.Current.Cache.Insert("PagesRepository", ds.Tables(0))

        Return ds.Tables(0)
    End Function

    Public Function SavePageLink(ByVal db As Database) As Boolean
        Dim result As Boolean = True

        Try
            ' Only SqlException is caught and turned into False; other exceptions propagate and
            ' skip the cache removal.
            db.ExecuteNonQuery("UPDATE StorePages SET MenuText = ?, Position = ? WHERE ID = ? ", MenuText, Position, ID)
        Catch ex As Data.SqlClient.SqlException
            result = False
            ErrorReport.LogErrorEx(ex, "ECommercePage:SavePageLink")
        End Try
        ' The cache entry is dropped even when the update failed.
        HttpContext.Current.Cache.Remove("PagesRepository")
        Return result
    End Function

    Public Function SavePageHtml(ByVal db As Database) As Boolean
        Dim result As Boolean = True

        Try
            db.ExecuteNonQuery("UPDATE StorePages SET PageHtml = ? WHERE ID = ? ", PageHtml, ID)
        Catch ex As Data.SqlClient.SqlException
            result = False
            ErrorReport.LogErrorEx(ex, "ECommercePage:SavePageHtml")
        End Try
        HttpContext.Current.Cache.Remove("PagesRepository")
        Return result
    End Function

    Public Function SubmitNewPage(ByVal db As Database) As Boolean
        Dim result As Boolean = True
        Try
            ' The new row's ID is not read back, so this instance's ID stays unchanged.
            db.ExecuteNonQuery("INSERT INTO StorePages (MenuText, PageHtml, Position) Values (?, ?, ?)", MenuText, PageHtml, Position)
        Catch ex As Exception
            result = False
            ErrorReport.LogErrorEx(ex, "ECommercePage:SubmitNewPage")
        End Try
        HttpContext.Current.Cache.Remove("PagesRepository")
        Return result
    End Function

    Public Function DeletePage(ByVal db As Database) As Boolean
        Dim result As Boolean = True
        Try
            db.ExecuteNonQuery("DELETE FROM StorePages WHERE ID = ?", ID)
        Catch ex As Exception
            result = False
            ErrorReport.LogErrorEx(ex, "ECommercePage:DeletePage")
        End Try
        HttpContext.Current.Cache.Remove("PagesRepository")
        Return result
    End Function

End Class
End Namespace
