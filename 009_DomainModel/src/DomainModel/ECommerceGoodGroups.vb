' Reads the goods-group table and the hidden-group table through the ASP.NET cache, and queries
' the database when an entry is absent. It then answers lookups over the group hierarchy. A
' child's code is its parent's code plus exactly three more characters. The constructor needs a
' current web request. ShowGroup and HideGroup change the hidden list in the database, drop its
' cache entry and reload this instance's table, so the next constructor refills the cache.
Imports Telbebex.Data
Imports System.Text
Imports System.Configuration
Imports System.Web

Namespace DomainModel
Public Class ECommerceGoodGroups

    Private _dtGroups As DataTable
    ''' <summary>
    ''' Holds hidden group codes as strings; the constructor fills it once, and ShowGroup and
    ''' HideGroup do not update it.
    ''' </summary>
    Private _hiddenGroups As New ArrayList
    Private _dtHiddenGroups As DataTable

    Public ReadOnly Property GoodsGroups() As DataTable
        Get
            Return _dtGroups
        End Get
    End Property

    Public ReadOnly Property HiddenGoodsGroups() As DataTable
        Get
            Return _dtHiddenGroups
        End Get
    End Property

    Public ReadOnly Property HiddenGoodsGroupsList() As ArrayList
        Get
            Return _hiddenGroups
        End Get
    End Property

    Private Sub LoadHiddenGoodsGroups(ByVal db As Telbebex.Data.Database)
        _dtHiddenGroups = db.ExecuteDataset("SELECT GroupCode, * FROM StoreHiddenGoodGroups LEFT JOIN GoodsGroups ON StoreHiddenGoodGroups.GroupCode = GoodsGroups.ID").Tables(0)
    End Sub


    Public Sub New(ByVal db As Database)

        Dim timeInCacheInMinutes As Long = 0L

#Region "Loading Goods Groups"
        _dtGroups = TryCast(HttpContext.Current.Cache("GoodsGroupsRepository"), DataTable)
        If (_dtGroups Is Nothing) Then

            ' If the setting is missing or not a whole number, TryParse leaves zero, so the
            ' absolute expiry is the current moment and the next request loads the table again.
            Long.TryParse(ConfigurationManager.AppSettings("CacheExpiredInMinutes"), timeInCacheInMinutes)
            _dtGroups = db.ExecuteDataset("SELECT * FROM GoodsGroups").Tables(0)
            HttpContext.Current.Cache.Insert("GoodsGroupsRepository", _dtGroups, Nothing, DateTime.Now.AddMinutes(CDbl(timeInCacheInMinutes)), TimeSpan.Zero)

        End If
#End Region

#Region "Hidden Goods Groups Loading"
        _dtHiddenGroups = TryCast(HttpContext.Current.Cache("HiddenGroupsRepository"), DataTable)
        If (_dtHiddenGroups Is Nothing) Then
            LoadHiddenGoodsGroups(db)
            ' No expiry is given, so this entry stays until ShowGroup or HideGroup removes it or
            ' the cache evicts it.
            HttpContext.Current.Cache.Insert("HiddenGroupsRepository", _dtHiddenGroups)
        End If

        If (_dtHiddenGroups.Rows.Count > 0) Then
            For Each dataRow As DataRow In _dtHiddenGroups.Rows
                _hiddenGroups.Add(dataRow("GroupCode").ToString())
            Next
        End If
#End Region
    End Sub

    Public Function GetGroupName(ByVal selectedGroupID As Integer, Optional ByVal defaultGroupName As String = "") As String
        Dim rows() As DataRow
        rows = _dtGroups.Select("ID = " & selectedGroupID)
        If rows.Length > 0 Then
            Return CStr(rows(0)("Name"))
        End If
        Return defaultGroupName
    End Function

    Public Function GetGroupParentID(ByVal code As String) As Integer

        For Each dr As DataRow In _dtGroups.Rows
            ' The parent code is this code without its last three characters, so "001004" looks
            ' for "001". A code shorter than three characters makes Substring throw, and no match
            ' returns 0.
            If dr("Code") = code.Substring(0, code.Length - 3) Then
                Return CInt(dr("ID"))
            End If
        Next
        Return 0

    End Function

    Public Structure TGroup
        Dim ID As Integer
        Dim Name As String
    End Structure

    Public Function GetChildGoodGroupsById(ByVal db As Telbebex.Data.Database, ByVal groupid As Integer) As List(Of TGroup)

        Dim groups As New List(Of TGroup)
        Dim rows() As DataRow = _dtGroups.Select("ID = " & groupid)

        Dim code As String
        If rows.Length > 0 Then
            code = rows(0)("Code").ToString
        Else
            Return groups
        End If

        For Each row As DataRow In _dtGroups.Rows
            ' Only direct children match: the code must start with the parent's and be exactly
            ' three characters longer, so for parent "001" the code "001004" matches but
            ' "001004002" does not.
            If row("Code").ToString.StartsWith(code) And row("Code").ToString.Length = code.Length + 3 Then
                Dim g As New TGroup
                g.ID = CInt(row("ID"))
                g.Name = CType(row("Name"), String)
                groups.Add(g)
            End If
        Next
        groups.Sort(AddressOf CompareGroups)

        Return groups
    End Function

    ''' <summary>
    ''' Orders children by name with a culture-sensitive string comparison.
    ''' </summary>
    Private Function CompareGroups(ByVal x As TGroup, ByVal y As TGroup) As Integer
        Return String.Compare(x.Name, y.Name)
    End Function


    ''' <summary>
    ''' Renders the HTML for the child groups
    ''' </summary>
    Public Function RenderChildGoodGroupsById(ByVal listOfChildGroups As List(Of TGroup)) As String
        Dim childgroupsHtml As New StringBuilder
        childgroupsHtml.Append("<div class='childGoodGroupsContainer'><ul class='childGoodGroups'>")
        For Each childgroup As DomainModel.ECommerceGoodGroups.TGroup In listOfChildGroups
            ' Each child becomes a list item that links to the same page, with the child's ID in
            ' the groupid query parameter.
            childgroupsHtml.Append(String.Format("<li><a href='?groupid={0}'>{1}</a></li>", childgroup.ID, childgroup.Name))
        Next
        childgroupsHtml.Append("</ul></div>")
        Return childgroupsHtml.ToString
    End Function

    Public Function ShowGroup(ByVal db As Database, ByVal GroupCode As String) As Boolean
        ' Removes every hidden row for this code; the cache entry is then dropped so the next
        ' constructor rebuilds it.
        db.ExecuteNonQuery("DELETE FROM StoreHiddenGoodGroups WHERE GroupCode = ?", GroupCode)
        HttpContext.Current.Cache.Remove("HiddenGroupsRepository")
        LoadHiddenGoodsGroups(db)
        Return True
    End Function

    Public Function HideGroup(ByVal db As Database, ByVal GroupCode As String) As Boolean
        ' The code is inserted into the filter expression as given. A row is inserted only when
        ' the loaded table has no row for it, so repeated calls add no duplicate.
        Dim dr() As DataRow = _dtHiddenGroups.Select("GroupCode = " & GroupCode)

        If dr.Length = 0 Then
            db.ExecuteNonQuery("INSERT INTO StoreHiddenGoodGroups (GroupCode) VALUES (?)", GroupCode)
        End If

        HttpContext.Current.Cache.Remove("HiddenGroupsRepository")
        LoadHiddenGoodsGroups(db)
        Return True

    End Function

End Class
End Namespace
