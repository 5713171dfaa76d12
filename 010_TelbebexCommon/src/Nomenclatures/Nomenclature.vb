Imports System.Globalization
Imports System.Reflection
Imports Telbebex.Common
Imports Telbebex.Common.CommonModule
Imports Telbebex.Data
Imports Telbebex.Setup

Namespace Nomenclatures

    ''' <summary>
    ''' What the lists of the warehouse share: the rows of one table loaded into
    ''' NomenclatureDataSet, the current entry (a structure of Telbebex.Common) that Find moves,
    ''' the names for autocompletion, the groups of the list, and adding or changing an entry.
    ''' </summary>
    Public MustInherit Class Nomenclature
        Implements INomenclature, IDisposable

        Protected dbApplication As Database
        Protected dbReplication As Database
        Private m_config As Configuration
        Private ReadOnly m_tableName As String
        Private ReadOnly m_groupsTable As String
        Private m_dataSet As DataSet
        Private m_groups As Groups
        Private m_schema As DataTable
        Private ReadOnly m_autoComplete As New AutoCompleteStringCollection
        Private m_reloadAutoComplete As Boolean = True
        Private m_hasConstraintEx As Boolean
        Private m_nomenclatureID As Integer
        Private m_searchFilter As String = String.Empty
        Private m_groupFilter As String = String.Empty
        Private m_showGroups As Boolean

        ''' <param name="tableName">The table of the list (goods, partners...).</param>
        ''' <param name="groupsTable">Its groups table (goodsgroups...), or Nothing.</param>
        Protected Sub New(ByVal dbApp As Database, ByVal dbRepl As Database, ByVal config As Configuration,
                          ByVal tableName As String, ByVal groupsTable As String)
            dbApplication = dbApp
            dbReplication = If(dbRepl, dbApp)
            m_config = config
            m_tableName = tableName
            m_groupsTable = groupsTable
        End Sub

#Region "What each list tells"

        ''' <summary>Columns that a typed text must equal for Find (code, name, barcodes...).</summary>
        Protected MustOverride ReadOnly Property KeyColumns() As String()

        ''' <summary>The column that names an entry: autocompletion and the partial search.</summary>
        Protected MustOverride ReadOnly Property NameColumn() As String

        ''' <summary>The current entry, boxed: a TGood, TPartner...</summary>
        Protected MustOverride Property Current() As Object

        ''' <summary>Structure members that stand in the table under another name.</summary>
        Protected Overridable ReadOnly Property ColumnAliases() As IDictionary(Of String, String)
            Get
                Return New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            End Get
        End Property

        ''' <summary>Fills the current entry from a row of the list; Nothing empties it.</summary>
        Protected Overridable Sub SetCurrent(ByVal row As DataRow)
            ' Held as ValueType: VB copies a structure boxed in an Object whenever it is passed on.
            Dim item As ValueType = DirectCast(Activator.CreateInstance(Current.GetType()), ValueType)
            RowMapper.Fill(item, row, ColumnAliases)
            Current = item
        End Sub

        ''' <summary>The SELECT of Load().</summary>
        Protected Overridable Function SelectStatement() As String
            Return "SELECT * FROM " & m_tableName & " WHERE Deleted = 0"
        End Function

#End Region

#Region "Properties"

        Public Property Config() As Configuration
            Get
                Return m_config
            End Get
            Set(ByVal value As Configuration)
                m_config = value
            End Set
        End Property

        ''' <summary>The loaded list (Nothing until Load); its first table is named after the list.</summary>
        Public ReadOnly Property NomenclatureDataSet() As DataSet Implements INomenclature.NomenclatureDataSet
            Get
                Return m_dataSet
            End Get
        End Property

        ''' <summary>The names of the loaded entries, for text boxes that complete what is typed.</summary>
        Public ReadOnly Property AutoCompleteSource() As AutoCompleteStringCollection Implements INomenclature.AutoCompleteSource
            Get
                Return m_autoComplete
            End Get
        End Property

        ''' <summary>While False, Load leaves the names for autocompletion as they are.</summary>
        Public Property ReloadAutoCompleteSource() As Boolean
            Get
                Return m_reloadAutoComplete
            End Get
            Set(ByVal value As Boolean)
                m_reloadAutoComplete = value
            End Set
        End Property

        ''' <summary>The groups of the list, loaded with it.</summary>
        Public Property Nomenclature_Groups() As Groups
            Get
                If m_groups Is Nothing AndAlso m_groupsTable IsNot Nothing Then
                    m_groups = New Groups(dbApplication, dbReplication, m_groupsTable, m_tableName)
                    m_groups.Load()
                End If
                Return m_groups
            End Get
            Set(ByVal value As Groups)
                m_groups = value
            End Set
        End Property

        ''' <summary>The edit forms show the group of the entry while this is True.</summary>
        Public Property ShowNomenclatureGroups() As Boolean
            Get
                Return m_showGroups
            End Get
            Set(ByVal value As Boolean)
                m_showGroups = value
            End Set
        End Property

        ''' <summary>A row filter (DataView syntax) that Find and the pick forms keep to; empty for all.</summary>
        Public Property GroupFilter() As String
            Get
                Return m_groupFilter
            End Get
            Set(ByVal value As String)
                m_groupFilter = If(value, String.Empty)
            End Set
        End Property

        ''' <summary>The rows that the last Find or Search matched, when it matched more than one.</summary>
        Public ReadOnly Property SearchFilter() As String
            Get
                Return m_searchFilter
            End Get
        End Property

        ''' <summary>True when the last load found the same entry twice (the stock needs rebuilding).</summary>
        Public ReadOnly Property HasConstraintExOnLoad() As Boolean
            Get
                Return m_hasConstraintEx
            End Get
        End Property

        ''' <summary>The ID of the entry that Add wrote last.</summary>
        Public ReadOnly Property NomenclatureID() As Integer
            Get
                Return m_nomenclatureID
            End Get
        End Property

        ''' <summary>The database that changes are written to.</summary>
        Public ReadOnly Property DatabaseApplication() As Database
            Get
                Return dbApplication
            End Get
        End Property

        ''' <summary>The table of the database that the list reads.</summary>
        Public ReadOnly Property TableName() As String
            Get
                Return m_tableName
            End Get
        End Property

        ''' <summary>The ID of the current entry.</summary>
        Public ReadOnly Property CurrentID() As Integer
            Get
                Return RowMapper.GetID(Current)
            End Get
        End Property

        ''' <summary>The current entry, boxed (for the pick forms).</summary>
        Friend ReadOnly Property CurrentItem() As Object
            Get
                Return Current
            End Get
        End Property

        ''' <summary>The column that names an entry.</summary>
        Public ReadOnly Property DisplayColumn() As String
            Get
                Return NameColumn
            End Get
        End Property

#End Region

#Region "Load"

        ''' <summary>Loads the entries that are not deleted.</summary>
        Public Overridable Sub Load() Implements INomenclature.Load
            Fill(SelectStatement())
        End Sub

        ''' <summary>
        ''' Loads the rows of a SELECT as the list: its table takes the list's name and the ID as
        ''' key, the names go to autocompletion, and the groups are read again.
        ''' </summary>
        Protected Sub Fill(ByVal sql As String, ByVal ParamArray parameters() As Object)
            Dim ds As DataSet = dbReplication.ExecuteDataset(sql, parameters)
            Dim table As DataTable = ds.Tables(0)
            table.TableName = Char.ToUpperInvariant(m_tableName(0)) & m_tableName.Substring(1)
            ds.DataSetName = table.TableName & "DataSet"
            m_hasConstraintEx = False
            If table.Columns.Contains("ID") Then
                Try
                    table.PrimaryKey = New DataColumn() {table.Columns("ID")}
                Catch ex As ArgumentException
                    m_hasConstraintEx = True
                Catch ex As ConstraintException
                    m_hasConstraintEx = True
                End Try
            End If
            m_dataSet = ds
            m_searchFilter = String.Empty

            If m_reloadAutoComplete Then
                m_autoComplete.Clear()
                If table.Columns.Contains(NameColumn) Then
                    For Each row As DataRow In table.Rows
                        If Not IsDBNull(row(NameColumn)) Then m_autoComplete.Add(CStr(row(NameColumn)))
                    Next
                End If
            End If

            If m_groups IsNot Nothing Then m_groups.Load()
        End Sub

        Private Sub EnsureLoaded()
            If m_dataSet Is Nothing Then Load()
        End Sub

        ''' <summary>The loaded rows (loads the list first when it is not loaded).</summary>
        Public ReadOnly Property Table() As DataTable
            Get
                EnsureLoaded()
                Return m_dataSet.Tables(0)
            End Get
        End Property

#End Region

#Region "Find and Search"

        ''' <summary>
        ''' Makes the entry with this ID the current one. An entry that the load left out (a
        ''' deleted one) is read from the database. Nothing found empties the current entry.
        ''' </summary>
        Public Overridable Function Find(ByVal id As Long) As INomenclature.SearchResultsType Implements INomenclature.Find
            m_searchFilter = String.Empty
            Dim rows() As DataRow = Table.Select(CombineFilters("ID = " & id.ToString(CultureInfo.InvariantCulture), m_groupFilter))
            If rows.Length = 0 AndAlso m_groupFilter = String.Empty Then
                Dim ds As DataSet = dbReplication.ExecuteDataset("SELECT * FROM " & m_tableName & " WHERE ID = ?", id)
                rows = ds.Tables(0).Select()
            End If
            SetCurrent(If(rows.Length = 0, Nothing, rows(0)))
            Return If(rows.Length = 0, INomenclature.SearchResultsType.NoResults, INomenclature.SearchResultsType.SingleResult)
        End Function

        ''' <summary>
        ''' Looks for a typed text: first an entry whose code, name or other key equals it, then
        ''' (unless exactOnly) one whose name starts with it. One match becomes the current entry;
        ''' with several the first does, and SearchFilter keeps them for the pick form; with none the
        ''' current entry is emptied (ID 0).
        ''' </summary>
        Public Overridable Function Find(ByVal text As Object, ByVal exactOnly As Boolean) As INomenclature.SearchResultsType Implements INomenclature.Find
            Dim value As String = If(text Is Nothing OrElse IsDBNull(text), String.Empty, text.ToString().Trim())
            m_searchFilter = String.Empty
            Dim result As INomenclature.SearchResultsType = INomenclature.SearchResultsType.NoResults
            If value <> String.Empty Then result = Match(EqualsFilter(value))
            If result = INomenclature.SearchResultsType.NoResults AndAlso value <> String.Empty AndAlso Not exactOnly Then
                result = Match(LikeFilter(value, False))
            End If
            If result = INomenclature.SearchResultsType.NoResults Then SetCurrent(Nothing)
            Return result
        End Function

        ''' <summary>
        ''' The broader search: as Find, and then entries whose code or name holds the text
        ''' anywhere.
        ''' </summary>
        Public Overridable Function Search(ByVal text As String) As INomenclature.SearchResultsType Implements INomenclature.Search
            Dim result As INomenclature.SearchResultsType = Find(text, False)
            If result = INomenclature.SearchResultsType.NoResults AndAlso Not String.IsNullOrEmpty(If(text, String.Empty).Trim()) Then
                result = Match(LikeFilter(text.Trim(), True))
            End If
            Return result
        End Function

        ''' <summary>Finds the entry by its ID in every group (the group filter is dropped).</summary>
        Public Sub FindWithGroupChange(ByVal id As Integer)
            m_groupFilter = String.Empty
            Find(CLng(id))
        End Sub

        Private Function Match(ByVal filter As String) As INomenclature.SearchResultsType
            If filter = String.Empty Then Return INomenclature.SearchResultsType.NoResults
            Dim rows() As DataRow = Table.Select(CombineFilters(filter, m_groupFilter))
            If rows.Length = 0 Then Return INomenclature.SearchResultsType.NoResults
            SetCurrent(rows(0))
            If rows.Length = 1 Then Return INomenclature.SearchResultsType.SingleResult
            m_searchFilter = filter
            Return INomenclature.SearchResultsType.MultipleResults
        End Function

        Private Function EqualsFilter(ByVal value As String) As String
            Dim parts As New List(Of String)
            For Each column As String In KeyColumns
                If Table.Columns.Contains(column) Then
                    parts.Add(String.Format("CONVERT({0}, 'System.String') = '{1}'", column, value.Replace("'", "''")))
                End If
            Next
            Return String.Join(" OR ", parts.ToArray())
        End Function

        ''' <summary>A LIKE filter on the name (and with anywhere, on the keys as well).</summary>
        Protected Function LikeFilter(ByVal value As String, ByVal anywhere As Boolean) As String
            Dim pattern As String = LikePattern(value)
            Dim columns As New List(Of String) From {NameColumn}
            If anywhere Then columns.AddRange(KeyColumns)
            Dim parts As New List(Of String)
            For Each column As String In columns.Distinct(StringComparer.OrdinalIgnoreCase)
                If Table.Columns.Contains(column) Then
                    parts.Add(String.Format("CONVERT({0}, 'System.String') LIKE '{1}{2}*'", column, If(anywhere, "*", String.Empty), pattern))
                End If
            Next
            Return String.Join(" OR ", parts.ToArray())
        End Function

        ''' <summary>A text made literal inside a DataView LIKE pattern.</summary>
        Friend Shared Function LikePattern(ByVal value As String) As String
            Dim sb As New System.Text.StringBuilder
            For Each c As Char In value
                Select Case c
                    Case "*"c, "%"c, "["c, "]"c
                        sb.Append("[").Append(c).Append("]")
                    Case "'"c
                        sb.Append("''")
                    Case Else
                        sb.Append(c)
                End Select
            Next
            Return sb.ToString()
        End Function

        Friend Shared Function CombineFilters(ByVal ParamArray filters() As String) As String
            Dim parts As New List(Of String)
            For Each f As String In filters
                If Not String.IsNullOrEmpty(f) Then parts.Add("(" & f & ")")
            Next
            Return String.Join(" AND ", parts.ToArray())
        End Function

#End Region

#Region "Add, change, log"

        ''' <summary>The highest numeric code of the list (0 when there is none).</summary>
        Public Function GetMaxCode() As Long
            Dim maxCode As Long
            Using reader As IDataReader = dbReplication.ExecuteReader("SELECT Code FROM " & m_tableName)
                While reader.Read()
                    Dim code As Long
                    If Not reader.IsDBNull(0) AndAlso Long.TryParse(CStr(reader(0)).Trim(), code) AndAlso code > maxCode Then maxCode = code
                End While
            End Using
            Return maxCode
        End Function

        ''' <summary>Writes the current entry as a new one; NomenclatureID and the current ID take its ID.</summary>
        ''' <param name="logAction">Writes a line of the application log as well.</param>
        Public Function Add(ByVal logAction As Boolean) As Boolean
            Dim values As Dictionary(Of String, Object) = RowMapper.Values(Current, Schema, ColumnAliases)
            Dim id As Integer = Save(0, values)
            If logAction Then LogNomenclatureData(TNomenclatureActionSource.Add, "A")
            Return id > 0
        End Function

        ''' <summary>Writes the current entry over the stored one.</summary>
        Public Sub Edit()
            Save(CurrentID, RowMapper.Values(Current, Schema, ColumnAliases))
        End Sub

        ''' <summary>
        ''' Writes column values as a new entry (id 0) or over the entry with this ID, brings the
        ''' loaded list up to date and makes the entry the current one. Returns its ID.
        ''' </summary>
        Public Function Save(ByVal id As Integer, ByVal values As IDictionary(Of String, Object)) As Integer
            Dim columns As New List(Of String)
            Dim parameters As New List(Of Object)
            For Each pair As KeyValuePair(Of String, Object) In values
                If String.Compare(pair.Key, "ID", StringComparison.OrdinalIgnoreCase) <> 0 AndAlso Schema.Columns.Contains(pair.Key) Then
                    columns.Add(pair.Key)
                    parameters.Add(If(pair.Value, DBNull.Value))
                End If
            Next
            If id = 0 Then
                dbApplication.ExecuteNonQuery(String.Format("INSERT INTO {0} ({1}) VALUES ({2})", m_tableName,
                                              String.Join(", ", columns.ToArray()),
                                              String.Join(", ", columns.Select(Function(c) "?").ToArray())), parameters.ToArray())
                id = dbApplication.Identity(m_tableName)
                m_nomenclatureID = id
                AddStoreRows(id)
            Else
                parameters.Add(id)
                dbApplication.ExecuteNonQuery(String.Format("UPDATE {0} SET {1} WHERE ID = ?", m_tableName,
                                              String.Join(", ", columns.Select(Function(c) c & " = ?").ToArray())), parameters.ToArray())
            End If

            Dim stored As DataTable = dbApplication.ExecuteDataset("SELECT * FROM " & m_tableName & " WHERE ID = ?", id).Tables(0)
            If m_dataSet IsNot Nothing AndAlso stored.Rows.Count > 0 Then
                Dim table As DataTable = m_dataSet.Tables(0)
                Dim row As DataRow = If(table.PrimaryKey.Length > 0, table.Rows.Find(id), Nothing)
                If row Is Nothing Then row = table.NewRow()
                For Each column As DataColumn In stored.Columns
                    If table.Columns.Contains(column.ColumnName) Then
                        Try
                            row(column.ColumnName) = stored.Rows(0)(column)
                        Catch ex As ArgumentException
                        End Try
                    End If
                Next
                If row.RowState = DataRowState.Detached Then table.Rows.Add(row)
                table.AcceptChanges()
                Dim name As Object = row(NameColumn)
                If m_reloadAutoComplete AndAlso Not IsDBNull(name) AndAlso Not m_autoComplete.Contains(CStr(name)) Then m_autoComplete.Add(CStr(name))
                SetCurrent(row)
            ElseIf stored.Rows.Count > 0 Then
                SetCurrent(stored.Rows(0))
            End If
            Return id
        End Function

        ''' <summary>
        ''' Without lots the store holds a row for every good in every object (Operations_DBL.HardRebuildStore
        ''' rebuilds it so), which the documents change by quantity: a new good gets its row in each object, a new
        ''' object a row for each good. With lots the documents make the rows of each lot.
        ''' </summary>
        Private Sub AddStoreRows(ByVal id As Integer)
            If m_config IsNot Nothing AndAlso m_config.Lot Then Return
            Select Case m_tableName
                Case "goods"
                    dbApplication.ExecuteNonQuery("INSERT INTO store (ObjectID, GoodID, Qtty, Price, Lot, LotID) SELECT ID, ?, 0, 0, ' ', 1 FROM objects", id)
                Case "objects"
                    dbApplication.ExecuteNonQuery("INSERT INTO store (ObjectID, GoodID, Qtty, Price, Lot, LotID) SELECT ?, ID, 0, PriceIn, ' ', 1 FROM goods", id)
            End Select
        End Sub

        ''' <summary>Marks the entry deleted and takes it out of the loaded list.</summary>
        Public Sub Delete(ByVal id As Integer)
            dbApplication.ExecuteNonQuery("UPDATE " & m_tableName & " SET Deleted = 1 WHERE ID = ?", id)
            If m_dataSet IsNot Nothing Then
                For Each row As DataRow In m_dataSet.Tables(0).Select("ID = " & id)
                    m_dataSet.Tables(0).Rows.Remove(row)
                Next
            End If
        End Sub

        ''' <summary>The columns of the table in the database.</summary>
        Public ReadOnly Property Schema() As DataTable
            Get
                If m_schema Is Nothing Then
                    m_schema = dbReplication.ExecuteDataset("SELECT * FROM " & m_tableName & " WHERE 1 = 0").Tables(0)
                End If
                Return m_schema
            End Get
        End Property

        ''' <summary>Writes to the application log what was done to the current entry.</summary>
        Public Sub LogNomenclatureData(ByVal source As TNomenclatureActionSource, ByVal action As String)
            dbApplication.ApplicationLog(String.Format("{0} {1} {2}: {3} {4}", m_tableName, action, source,
                                                       CurrentID, RowMapper.Describe(Current, NameColumn)), ActiveUserID())
        End Sub

        ''' <summary>Writes to the application log an entry that an import added or changed.</summary>
        Public Sub LogNomenclatureData(ByVal title As String, ByVal source As TNomenclatureActionSource, ByVal action As String,
                                       ByVal id As Integer, ByVal name As String, ByVal values As IEnumerable(Of Object))
            Dim texts As New List(Of String)
            For Each value As Object In values
                texts.Add(If(value Is Nothing OrElse IsDBNull(value), String.Empty, value.ToString()))
            Next
            dbApplication.ApplicationLog(String.Format("{0} {1} {2}: {3} {4} [{5}]", title, action, source, id, name,
                                                       String.Join("; ", texts.ToArray())), ActiveUserID())
        End Sub

        Private Function ActiveUserID() As Long
            Return If(m_config Is Nothing, 0L, CLng(m_config.ActiveUserID))
        End Function

#End Region

        Public Overridable Sub Dispose() Implements IDisposable.Dispose
            If m_dataSet IsNot Nothing Then m_dataSet.Dispose()
            m_dataSet = Nothing
            m_autoComplete.Clear()
        End Sub

    End Class

    ''' <summary>
    ''' Copies between the rows of a list and the structures of Telbebex.Common by name: a member
    ''' takes the column of its name (or of its alias); DisplayX takes column X.
    ''' </summary>
    Friend Module RowMapper

        Private Function Members(ByVal type As Type) As IEnumerable(Of MemberInfo)
            Dim list As New List(Of MemberInfo)
            list.AddRange(type.GetFields(BindingFlags.Public Or BindingFlags.Instance))
            For Each p As PropertyInfo In type.GetProperties(BindingFlags.Public Or BindingFlags.Instance)
                If p.CanRead AndAlso p.CanWrite AndAlso p.GetIndexParameters().Length = 0 Then list.Add(p)
            Next
            Return list
        End Function

        Private Function MemberType(ByVal member As MemberInfo) As Type
            If TypeOf member Is FieldInfo Then Return DirectCast(member, FieldInfo).FieldType
            Return DirectCast(member, PropertyInfo).PropertyType
        End Function

        Private Function GetValue(ByVal item As Object, ByVal member As MemberInfo) As Object
            If TypeOf member Is FieldInfo Then Return DirectCast(member, FieldInfo).GetValue(item)
            Return DirectCast(member, PropertyInfo).GetValue(item, Nothing)
        End Function

        Private Sub SetValue(ByVal item As ValueType, ByVal member As MemberInfo, ByVal value As Object)
            If TypeOf member Is FieldInfo Then
                DirectCast(member, FieldInfo).SetValue(item, value)
            Else
                DirectCast(member, PropertyInfo).SetValue(item, value, Nothing)
            End If
        End Sub

        Private Function ColumnFor(ByVal name As String, ByVal columns As DataColumnCollection, ByVal aliases As IDictionary(Of String, String)) As String
            If aliases.ContainsKey(name) AndAlso columns.Contains(aliases(name)) Then Return aliases(name)
            If columns.Contains(name) Then Return name
            If name.StartsWith("Display", StringComparison.OrdinalIgnoreCase) AndAlso columns.Contains(name.Substring(7)) Then Return name.Substring(7)
            Return Nothing
        End Function

        ''' <summary>A value of a column converted to the type of a member (empty text for a null text).</summary>
        Friend Function ConvertTo(ByVal value As Object, ByVal target As Type) As Object
            If value Is Nothing OrElse IsDBNull(value) Then
                If target Is GetType(String) Then Return String.Empty
                Return If(target.IsValueType, Activator.CreateInstance(target), Nothing)
            End If
            If target.IsInstanceOfType(value) Then Return value
            Try
                If target.IsEnum Then Return [Enum].ToObject(target, Convert.ToInt64(value, CultureInfo.InvariantCulture))
                If target Is GetType(String) Then Return Convert.ToString(value, CultureInfo.InvariantCulture)
                If target Is GetType(Boolean) AndAlso TypeOf value Is String Then Return CBool(value)
                Return Convert.ChangeType(value, target, CultureInfo.InvariantCulture)
            Catch ex As Exception When TypeOf ex Is InvalidCastException OrElse TypeOf ex Is FormatException OrElse TypeOf ex Is OverflowException
                Return If(target.IsValueType, Activator.CreateInstance(target), Nothing)
            End Try
        End Function

        ''' <summary>Sets the members of a boxed structure from a row, or empties them (texts "") for none; the box itself changes.</summary>
        Friend Sub Fill(ByVal item As ValueType, ByVal row As DataRow, ByVal aliases As IDictionary(Of String, String))
            For Each member As MemberInfo In Members(item.GetType())
                Dim column As String = If(row Is Nothing, Nothing, ColumnFor(member.Name, row.Table.Columns, aliases))
                Dim target As Type = MemberType(member)
                If column IsNot Nothing Then
                    SetValue(item, member, ConvertTo(row(column), target))
                ElseIf target Is GetType(String) Then
                    SetValue(item, member, String.Empty)
                End If
            Next
        End Sub

        ''' <summary>The values of a structure for the columns of a table (enums as numbers).</summary>
        Friend Function Values(ByVal item As Object, ByVal schema As DataTable, ByVal aliases As IDictionary(Of String, String)) As Dictionary(Of String, Object)
            Dim result As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
            For Each member As MemberInfo In Members(item.GetType())
                If member.Name.StartsWith("Display", StringComparison.OrdinalIgnoreCase) Then Continue For
                Dim column As String = ColumnFor(member.Name, schema.Columns, aliases)
                If column Is Nothing OrElse result.ContainsKey(column) Then Continue For
                Dim value As Object = GetValue(item, member)
                If value IsNot Nothing AndAlso value.GetType().IsEnum Then value = Convert.ToInt32(value, CultureInfo.InvariantCulture)
                result(column) = ConvertTo(value, schema.Columns(column).DataType)
            Next
            Return result
        End Function

        ''' <summary>The ID member of a structure.</summary>
        Friend Function GetID(ByVal item As Object) As Integer
            If item Is Nothing Then Return 0
            For Each member As MemberInfo In Members(item.GetType())
                If String.Compare(member.Name, "ID", StringComparison.OrdinalIgnoreCase) = 0 Then
                    Return CInt(ConvertTo(GetValue(item, member), GetType(Integer)))
                End If
            Next
            Return 0
        End Function

        ''' <summary>The member of a structure named so, as text.</summary>
        Friend Function Describe(ByVal item As Object, ByVal name As String) As String
            If item Is Nothing Then Return String.Empty
            For Each member As MemberInfo In Members(item.GetType())
                If String.Compare(member.Name, name, StringComparison.OrdinalIgnoreCase) = 0 Then
                    Return CStr(ConvertTo(GetValue(item, member), GetType(String)))
                End If
            Next
            Return String.Empty
        End Function

    End Module

End Namespace
