Imports Telbebex.Data

Namespace Nomenclatures

    ''' <summary>The lists that have groups (GroupsForm shows the groups of one).</summary>
    Public Enum enNomencGroups
        Goods
        Partners
        Objects
        Users
    End Enum

    ''' <summary>
    ''' The groups of a list (goodsgroups, partnersgroups, objectsgroups, usersgroups: ID, Code,
    ''' Name). A group's code is its parent's code and three digits of its own ("001", "001002");
    ''' group 1 is the default group ("-1" to the callers). An entry's GroupID is the ID of its group, or
    ''' its negative (-1: the default group).
    ''' </summary>
    Public Class Groups

        Public Const DefaultGroupID As Integer = 1
        Public Const DefaultGroupCode As String = "-1"
        Private Const SegmentLength As Integer = 3

        Private ReadOnly dbApplication As Database
        Private ReadOnly dbReplication As Database
        Private ReadOnly m_groupsTable As String
        Private ReadOnly m_nomenclatureTable As String
        Private m_groups As DataSet
        Private m_skipDefaultGroup As Boolean

        ''' <param name="groupsTable">The groups table (goodsgroups...).</param>
        ''' <param name="nomenclatureTable">The table of the list whose GroupID points at it (goods...).</param>
        Public Sub New(ByVal dbApp As Database, ByVal dbRepl As Database, ByVal groupsTable As String, ByVal nomenclatureTable As String)
            dbApplication = dbApp
            dbReplication = If(dbRepl, dbApp)
            m_groupsTable = groupsTable
            m_nomenclatureTable = nomenclatureTable
        End Sub

        Public Sub New(ByVal dbApp As Database, ByVal dbRepl As Database, ByVal kind As enNomencGroups)
            Me.New(dbApp, dbRepl, kind.ToString().ToLowerInvariant() & "groups", kind.ToString().ToLowerInvariant())
        End Sub

        ''' <summary>The loaded groups: one table of ID, Code, Name, ordered by code.</summary>
        Public ReadOnly Property Groups() As DataSet
            Get
                If m_groups Is Nothing Then Load()
                Return m_groups
            End Get
        End Property

        ''' <summary>Leaves the default group out of the loaded groups.</summary>
        Public Property SkipDefaultGroup() As Boolean
            Get
                Return m_skipDefaultGroup
            End Get
            Set(ByVal value As Boolean)
                m_skipDefaultGroup = value
                If value AndAlso m_groups IsNot Nothing Then
                    For Each row As DataRow In m_groups.Tables(0).Select("ID = " & DefaultGroupID)
                        m_groups.Tables(0).Rows.Remove(row)
                    Next
                End If
            End Set
        End Property

        Public ReadOnly Property TableName() As String
            Get
                Return m_groupsTable
            End Get
        End Property

        Public Sub Load()
            Dim ds As DataSet = dbReplication.ExecuteDataset("SELECT ID, Code, Name FROM " & m_groupsTable &
                                                             If(m_skipDefaultGroup, " WHERE ID <> " & DefaultGroupID, String.Empty) &
                                                             " ORDER BY Code")
            ds.Tables(0).TableName = m_groupsTable
            m_groups = ds
        End Sub

        ''' <summary>The group with this code, or Nothing.</summary>
        Public Function FindByCode(ByVal code As String) As DataRow
            Dim rows() As DataRow = Groups.Tables(0).Select(String.Format("Code = '{0}'", If(code, String.Empty).Replace("'", "''")))
            Return If(rows.Length > 0, rows(0), Nothing)
        End Function

        ''' <summary>The group of a GroupID (negative or not), or Nothing.</summary>
        Public Function FindByID(ByVal groupID As Integer) As DataRow
            Dim rows() As DataRow = Groups.Tables(0).Select("ID = " & Math.Abs(groupID))
            Return If(rows.Length > 0, rows(0), Nothing)
        End Function

        ''' <summary>True for the code of the default group (group 1, whatever its code, or "-1").</summary>
        Public Function IsDefaultCode(ByVal code As String) As Boolean
            If String.IsNullOrEmpty(code) OrElse code = DefaultGroupCode Then Return True
            Dim row As DataRow = FindByCode(code)
            Return row IsNot Nothing AndAlso CInt(row("ID")) = DefaultGroupID
        End Function

        ''' <summary>The names of a group and its parents, as "Parent/Child".</summary>
        Public Function FullPath(ByVal code As String) As String
            code = If(code, String.Empty)
            If IsDefaultCode(code) Then
                Dim row As DataRow = FindByID(DefaultGroupID)
                Return If(row Is Nothing, String.Empty, CStr(row("Name")))
            End If
            Dim names As New List(Of String)
            For length As Integer = SegmentLength To code.Length Step SegmentLength
                Dim row As DataRow = FindByCode(code.Substring(0, length))
                If row IsNot Nothing Then names.Add(CStr(row("Name")))
            Next
            Return String.Join("/", names.ToArray())
        End Function

        ''' <summary>A row filter on GroupID for the entries of a group and its subgroups.</summary>
        Public Function EntriesFilter(ByVal code As String) As String
            If IsDefaultCode(code) Then Return String.Format("GroupID IN ({0}, -{0})", DefaultGroupID)
            Dim ids As New List(Of String)
            For Each row As DataRow In Groups.Tables(0).Rows
                If CInt(row("ID")) <> DefaultGroupID AndAlso CStr(row("Code")).StartsWith(code) Then
                    ids.Add(CStr(row("ID")))
                    ids.Add("-" & CStr(row("ID")))
                End If
            Next
            If ids.Count = 0 Then Return "1 = 0"
            Return "GroupID IN (" & String.Join(", ", ids.ToArray()) & ")"
        End Function

        ''' <summary>Adds a group under a parent (Nothing, empty or the default group: at the top); returns its ID.</summary>
        Public Function AddGroup(ByVal parentCode As String, ByVal name As String) As Integer
            If IsDefaultCode(parentCode) Then parentCode = String.Empty
            Dim last As Integer
            For Each row As DataRow In Groups.Tables(0).Rows
                Dim code As String = CStr(row("Code"))
                Dim number As Integer
                If CInt(row("ID")) <> DefaultGroupID AndAlso code.Length = parentCode.Length + SegmentLength AndAlso
                   code.StartsWith(parentCode) AndAlso Integer.TryParse(code.Substring(parentCode.Length), number) AndAlso number > last Then last = number
            Next
            Dim newCode As String = parentCode & (last + 1).ToString(New String("0"c, SegmentLength))
            dbApplication.ExecuteNonQuery("INSERT INTO " & m_groupsTable & " (Code, Name) VALUES (?, ?)", newCode, name)
            Dim id As Integer = dbApplication.Identity(m_groupsTable)
            If m_groups IsNot Nothing Then m_groups.Tables(0).Rows.Add(id, newCode, name)
            Return id
        End Function

        ''' <summary>
        ''' The group that a path of names ("Drinks/Juices", "/" or "\" between them) stands for,
        ''' with the groups it lacks added; returns its ID. An empty path is the default group.
        ''' </summary>
        Public Function AddGroupPath(ByVal path As String) As Integer
            Dim names() As String = If(path, String.Empty).Split(New String() {"/", "\"}, StringSplitOptions.RemoveEmptyEntries)
            Dim id As Integer = -DefaultGroupID
            Dim code As String = String.Empty
            For Each part As String In names
                Dim name As String = part.Trim()
                Dim found As DataRow = Nothing
                For Each row As DataRow In Groups.Tables(0).Rows
                    Dim rowCode As String = CStr(row("Code"))
                    If CInt(row("ID")) <> DefaultGroupID AndAlso rowCode.Length = code.Length + SegmentLength AndAlso rowCode.StartsWith(code) AndAlso
                       String.Compare(CStr(row("Name")).Trim(), name, StringComparison.CurrentCultureIgnoreCase) = 0 Then
                        found = row
                        Exit For
                    End If
                Next
                If found Is Nothing Then
                    id = AddGroup(code, name)
                    code = CStr(FindByID(id)("Code"))
                Else
                    id = CInt(found("ID"))
                    code = CStr(found("Code"))
                End If
            Next
            Return id
        End Function

        ''' <summary>Asks for a new name of a group and stores it.</summary>
        Public Function EditGroup(ByVal id As Integer, ByVal name As String) As DialogResult
            Dim newName As String = InputForm.Ask(name, name)
            If newName Is Nothing OrElse newName.Trim() = String.Empty Then Return DialogResult.Cancel
            dbApplication.ExecuteNonQuery("UPDATE " & m_groupsTable & " SET Name = ? WHERE ID = ?", newName.Trim(), id)
            For Each row As DataRow In Groups.Tables(0).Select("ID = " & id)
                row("Name") = newName.Trim()
            Next
            Return DialogResult.OK
        End Function

    End Class

End Namespace
