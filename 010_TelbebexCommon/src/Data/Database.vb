Imports System.Data.Common
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports MySqlConnector

Namespace Data

    ''' <summary>
    ''' The warehouse database of the program. Commands take their values as positional `?`
    ''' parameters, in the order they stand in the text. The SQL of the program is written for
    ''' Access and SQL Server; for MySQL (MariaDB) it is made to fit in one place, ToMySql.
    ''' One connection is kept open per Database, so a transaction and the Identity of an insert
    ''' stay on the connection that made them; calls from several threads are taken one at a time.
    ''' </summary>
    Public Class Database
        Implements IDisposable

        ''' <summary>
        ''' The engines the program can work with. Only MySQL runs here; the others are joined
        ''' through their ADO.NET providers.
        ''' </summary>
        Public Enum DatabaseTypes
            MSAccess
            SQLServer
            SqlServerCompact
            MySQL
            OracleSQL
        End Enum

        ''' <summary>
        ''' Seconds a command may run before it is cancelled; for every Database of the program.
        ''' </summary>
        Public Shared CommandTimeOut As Integer = 60

        Private ReadOnly m_sync As New Object
        Private m_databaseType As DatabaseTypes
        Private m_serverName As String = String.Empty
        Private m_userName As String = String.Empty
        Private m_password As String = String.Empty
        Private m_databaseName As String = String.Empty
        Private m_databasePath As String = String.Empty
        Private m_oracleSID As String = String.Empty
        Private m_allowUserVariables As Boolean
        Private m_useThreading As Boolean
        Private m_useTransactions As Boolean = True
        Private m_connection As DbConnection
        Private m_transaction As DbTransaction
        Private m_transactionLevel As Integer
        Private m_transactionLost As Boolean

#Region "Constructors and settings"

        ''' <summary>
        ''' An Access database file (.mdb, or .accdb for Access 2007 and later).
        ''' </summary>
        Public Sub New(ByVal databasePath As String)
            m_databaseType = DatabaseTypes.MSAccess
            m_databasePath = databasePath
        End Sub

        ''' <summary>
        ''' A database on a server. The server may carry its port as "host:port".
        ''' </summary>
        Public Sub New(ByVal serverName As String, ByVal userName As String, ByVal password As String,
                       ByVal databaseName As String, ByVal type As DatabaseTypes, Optional ByVal oracleSID As String = "")
            m_serverName = If(serverName, String.Empty)
            m_userName = If(userName, String.Empty)
            m_password = If(password, String.Empty)
            m_databaseName = If(databaseName, String.Empty)
            m_databaseType = type
            m_oracleSID = If(oracleSID, String.Empty)
        End Sub

        Public Property DatabaseType() As DatabaseTypes
            Get
                Return m_databaseType
            End Get
            Set(ByVal value As DatabaseTypes)
                m_databaseType = value
                CloseConnection()
            End Set
        End Property

        Public Property OracleSID() As String
            Get
                Return m_oracleSID
            End Get
            Set(ByVal value As String)
                m_oracleSID = If(value, String.Empty)
            End Set
        End Property

        ''' <summary>
        ''' The setting UseThreading of the configuration. Calls from several threads (the program's
        ''' background workers share the Database of their window) are taken one at a time either way.
        ''' </summary>
        Public Property UseThreading() As Boolean
            Get
                Return m_useThreading
            End Get
            Set(ByVal value As Boolean)
                m_useThreading = value
            End Set
        End Property

        ''' <summary>
        ''' When False, BeginTransaction, CommitTransaction and RollBackTransaction do nothing and
        ''' every command stands alone.
        ''' </summary>
        Public Property UseTransactions() As Boolean
            Get
                Return m_useTransactions
            End Get
            Set(ByVal value As Boolean)
                m_useTransactions = value
            End Set
        End Property

        ''' <summary>
        ''' MySQL: lets scripts use @user variables. Takes effect on the next connection, which
        ''' is opened at once when no transaction is running.
        ''' </summary>
        Public Property AllowUserVariables() As Boolean
            Get
                Return m_allowUserVariables
            End Get
            Set(ByVal value As Boolean)
                If value = m_allowUserVariables Then Return
                m_allowUserVariables = value
                SyncLock m_sync
                    If m_transaction Is Nothing Then CloseConnection()
                End SyncLock
            End Set
        End Property

#End Region

#Region "Commands"

        ''' <summary>
        ''' True when the database answers; never throws.
        ''' </summary>
        Public Function TestConnection() As Boolean
            Try
                ExecuteScalar("SELECT 1" & If(m_databaseType = DatabaseTypes.OracleSQL, " FROM DUAL", ""))
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' The first column of the first row; Nothing when there is no row.
        ''' </summary>
        Public Function ExecuteScalar(ByVal commandText As String, ByVal ParamArray parameters() As Object) As Object
            Return Run(commandText, parameters, False, Function(cmd) cmd.ExecuteScalar())
        End Function

        ''' <summary>
        ''' Runs an INSERT, UPDATE, DELETE or other statement; returns the rows it changed.
        ''' </summary>
        Public Function ExecuteNonQuery(ByVal commandText As String, ByVal ParamArray parameters() As Object) As Integer
            Return Run(commandText, parameters, False, Function(cmd) cmd.ExecuteNonQuery())
        End Function

        ''' <summary>
        ''' For long and bulk statements: runs without a time limit. A text that starts with
        ''' "direct " is a script for this engine (a SQL Server script in batches split at its GO
        ''' lines): it is sent as it stands, without the MySQL rewrite.
        ''' </summary>
        Public Function ExecuteNonQuerySpecial(ByVal commandText As String, ByVal ParamArray parameters() As Object) As Integer
            Const directPrefix As String = "direct "
            Dim withoutLimit As Func(Of DbCommand, Integer) = Function(cmd)
                                                                  cmd.CommandTimeout = 0
                                                                  Return cmd.ExecuteNonQuery()
                                                              End Function
            If Not commandText.StartsWith(directPrefix, StringComparison.OrdinalIgnoreCase) Then
                Return Run(commandText, parameters, False, withoutLimit)
            End If

            Dim script As String = commandText.Substring(directPrefix.Length)
            If m_databaseType <> DatabaseTypes.SQLServer Then Return Run(script, New Object() {}, True, withoutLimit)
            Dim total As Integer
            For Each batch As String In Regex.Split(script, "^\s*GO\s*$", RegexOptions.Multiline Or RegexOptions.IgnoreCase)
                If batch.Trim().Length > 0 Then total += Run(batch, New Object() {}, True, withoutLimit)
            Next
            Return total
        End Function

        ''' <summary>
        ''' The rows of a SELECT. The reader holds its rows itself, so the connection is free for
        ''' further commands while the caller reads.
        ''' </summary>
        Public Function ExecuteReader(ByVal commandText As String, ByVal ParamArray parameters() As Object) As IDataReader
            Dim table As DataTable = ExecuteDataset(commandText, parameters).Tables(0)
            Return table.CreateDataReader()
        End Function

        ''' <summary>
        ''' The result of a SELECT as the first table of a new DataSet (further result sets follow).
        ''' </summary>
        Public Function ExecuteDataset(ByVal commandText As String, ByVal ParamArray parameters() As Object) As DataSet
            Dim ds As New DataSet
            Run(commandText, parameters, False, Function(cmd)
                                                    Dim adapter As DbDataAdapter = Factory.CreateDataAdapter()
                                                    adapter.SelectCommand = cmd
                                                    Return adapter.Fill(ds)
                                                End Function)
            If ds.Tables.Count = 0 Then ds.Tables.Add()
            Return ds
        End Function

        ''' <summary>
        ''' The result of a SELECT in a new DataSet, as its table tableName. When the text has one
        ''' `?` mark more than the values given, the string is the first value instead (a caller's
        ''' single string value comes here too), and the table keeps its usual name.
        ''' </summary>
        Public Function ExecuteDataset(ByVal commandText As String, ByVal tableName As String,
                                       ByVal ParamArray parameters() As Object) As DataSet
            Dim values As Object() = FlattenParameters(parameters)
            If CountPlaceholders(commandText) > values.Length Then
                Dim all As New List(Of Object) From {tableName}
                all.AddRange(values)
                Return ExecuteDataset(commandText, all.ToArray())
            End If
            Dim ds As New DataSet
            FillDataset(commandText, ds, New String() {tableName}, values)
            If ds.Tables.Count = 0 Then ds.Tables.Add(tableName)
            Return ds
        End Function

        ''' <summary>
        ''' Fills the result sets of a SELECT into the tables of dataSet named by tableNames, in
        ''' order; a table the DataSet lacks is added, a typed table keeps its columns.
        ''' </summary>
        Public Sub FillDataset(ByVal commandText As String, ByVal dataSet As DataSet, ByVal tableNames() As String,
                               ByVal ParamArray parameters() As Object)
            Run(commandText, parameters, False, Function(cmd)
                                                    Dim adapter As DbDataAdapter = Factory.CreateDataAdapter()
                                                    adapter.SelectCommand = cmd
                                                    If tableNames IsNot Nothing Then
                                                        For i As Integer = 0 To tableNames.Length - 1
                                                            adapter.TableMappings.Add(If(i = 0, "Table", "Table" & i), tableNames(i))
                                                        Next
                                                    End If
                                                    Return adapter.Fill(dataSet)
                                                End Function)
        End Sub

        ''' <summary>
        ''' The last identity value given to a row of the table. Right after an insert on this
        ''' Database it is the new row's ID.
        ''' </summary>
        Public Function Identity(ByVal tableName As String) As Integer
            Dim value As Object
            Select Case m_databaseType
                Case DatabaseTypes.SQLServer
                    value = ExecuteScalar("SELECT IDENT_CURRENT(?)", tableName)
                Case DatabaseTypes.MSAccess, DatabaseTypes.SqlServerCompact
                    value = ExecuteScalar("SELECT @@IDENTITY")
                Case Else
                    ' The table name is written into the text: names cannot be parameters.
                    value = ExecuteScalar("SELECT MAX(ID) FROM " & QuoteName(tableName))
            End Select
            If value Is Nothing OrElse IsDBNull(value) Then Return 0
            Return CInt(value)
        End Function

        ''' <summary>
        ''' Writes a line of the application log (who did what, and when).
        ''' </summary>
        Public Sub ApplicationLog(ByVal message As String, ByVal userID As Long)
            ExecuteNonQuery("INSERT INTO applicationlog (Message, UserID, UserRealTime) VALUES (?, ?, ?)",
                            message, userID, DateTime.Now)
        End Sub

        ''' <summary>
        ''' A value made fit to stand between quotes in a SQL text: quotes doubled, and for MySQL
        ''' backslashes doubled. With addQuotes the quotes are put around it.
        ''' </summary>
        Public Function ParseInputParameter(ByVal value As String, ByVal addQuotes As Boolean) As String
            Dim text As String = If(value, String.Empty).Replace("'", "''")
            If m_databaseType = DatabaseTypes.MySQL Then text = text.Replace("\", "\\")
            If addQuotes Then text = "'" & text & "'"
            Return text
        End Function

#End Region

#Region "Transactions"

        ''' <summary>
        ''' Starts a transaction; the commands of this Database run in it until CommitTransaction or
        ''' RollBackTransaction. A call inside a running transaction joins it.
        ''' </summary>
        Public Sub BeginTransaction()
            If Not m_useTransactions Then Return
            SyncLock m_sync
                If m_transaction IsNot Nothing Then
                    m_transactionLevel += 1
                    Return
                End If
                m_transactionLost = False
                Try
                    m_transaction = OpenConnection().BeginTransaction()
                    m_transactionLevel = 1
                Catch ex As Exception When IsDatabaseError(ex)
                    Throw Translate(ex)
                End Try
            End SyncLock
        End Sub

        ''' <summary>
        ''' Commits the transaction when the outermost BeginTransaction is answered.
        ''' </summary>
        Public Sub CommitTransaction()
            SyncLock m_sync
                If m_transactionLost Then
                    ' The connection, and with it the transaction, was lost: nothing was committed.
                    m_transactionLost = False
                    Throw New DatabaseConnectionException("The transaction was lost with the connection.")
                End If
                If m_transaction Is Nothing Then Return
                m_transactionLevel -= 1
                If m_transactionLevel > 0 Then Return
                Dim transaction As DbTransaction = m_transaction
                m_transaction = Nothing
                Try
                    transaction.Commit()
                Catch ex As Exception When IsDatabaseError(ex)
                    Throw Translate(ex)
                Finally
                    transaction.Dispose()
                End Try
            End SyncLock
        End Sub

        ''' <summary>
        ''' Undoes the whole running transaction; does nothing when none runs.
        ''' </summary>
        Public Sub RollBackTransaction()
            SyncLock m_sync
                m_transactionLost = False
                If m_transaction Is Nothing Then Return
                Dim transaction As DbTransaction = m_transaction
                m_transaction = Nothing
                m_transactionLevel = 0
                Try
                    transaction.Rollback()
                Catch ex As Exception When IsDatabaseError(ex)
                    ' A lost connection has already undone the transaction on the server.
                    CloseConnection()
                Finally
                    transaction.Dispose()
                End Try
            End SyncLock
        End Sub

#End Region

#Region "Connection"

        Private ReadOnly Property Factory() As DbProviderFactory
            Get
                Select Case m_databaseType
                    Case DatabaseTypes.MySQL
                        Return MySqlConnectorFactory.Instance
                    Case DatabaseTypes.SQLServer
                        Return SqlClientFactory.Instance
                    Case DatabaseTypes.MSAccess
                        Return OleDbFactory.Instance
                    Case DatabaseTypes.OracleSQL
                        Return DbProviderFactories.GetFactory("System.Data.OracleClient")
                    Case Else
                        Throw New NotSupportedException("No provider for " & m_databaseType.ToString())
                End Select
            End Get
        End Property

        Private Function ConnectionString() As String
            Select Case m_databaseType
                Case DatabaseTypes.MySQL
                    Dim builder As New MySqlConnectionStringBuilder
                    Dim server As String = m_serverName
                    Dim colon As Integer = server.LastIndexOf(":"c)
                    If colon > 0 Then
                        builder.Port = CUInt(server.Substring(colon + 1))
                        server = server.Substring(0, colon)
                    End If
                    builder.Server = server
                    builder.UserID = m_userName
                    builder.Password = m_password
                    builder.Database = m_databaseName
                    builder.AllowUserVariables = m_allowUserVariables
                    builder.ConvertZeroDateTime = True
                    builder.CharacterSet = "utf8mb4"
                    Return builder.ConnectionString
                Case DatabaseTypes.SQLServer
                    Dim builder As New SqlConnectionStringBuilder
                    builder.DataSource = m_serverName
                    builder.InitialCatalog = m_databaseName
                    If m_userName.Length = 0 Then
                        builder.IntegratedSecurity = True
                    Else
                        builder.UserID = m_userName
                        builder.Password = m_password
                    End If
                    Return builder.ConnectionString
                Case DatabaseTypes.MSAccess
                    Dim builder As New OleDbConnectionStringBuilder
                    builder.Provider = If(m_databasePath.EndsWith(".accdb", StringComparison.OrdinalIgnoreCase),
                                          "Microsoft.ACE.OLEDB.12.0", "Microsoft.Jet.OLEDB.4.0")
                    builder.DataSource = m_databasePath
                    Return builder.ConnectionString
                Case Else
                    Return String.Format("Data Source={0}/{1};User Id={2};Password={3}",
                                         m_serverName, If(m_oracleSID.Length > 0, m_oracleSID, m_databaseName), m_userName, m_password)
            End Select
        End Function

        Private Function OpenConnection() As DbConnection
            If m_connection IsNot Nothing AndAlso m_connection.State = ConnectionState.Open Then Return m_connection
            CloseConnection()
            Dim connection As DbConnection = Factory.CreateConnection()
            connection.ConnectionString = ConnectionString()
            Try
                connection.Open()
            Catch ex As Exception When IsDatabaseError(ex)
                connection.Dispose()
                Throw New DatabaseConnectionException(ex.Message, ex)
            End Try
            m_connection = connection
            Return connection
        End Function

        Private Sub CloseConnection()
            If m_connection Is Nothing Then Return
            Try
                m_connection.Dispose()
            Catch
            End Try
            m_connection = Nothing
            If m_transaction IsNot Nothing Then m_transactionLost = True
            m_transaction = Nothing
            m_transactionLevel = 0
        End Sub

        ''' <summary>
        ''' Runs one command on the kept connection, in the running transaction, and turns the
        ''' engine's errors into the program's exceptions.
        ''' </summary>
        Private Function Run(Of T)(ByVal commandText As String, ByVal parameters() As Object, ByVal direct As Boolean,
                                   ByVal work As Func(Of DbCommand, T)) As T
            ' "direct " before any command: written for this engine, it is sent as it stands.
            If commandText.StartsWith("direct ", StringComparison.OrdinalIgnoreCase) Then
                commandText = commandText.Substring("direct ".Length)
                direct = True
            End If
            Dim values As Object() = FlattenParameters(parameters)
            SyncLock m_sync
                Try
                    Dim connection As DbConnection = OpenConnection()
                    Using cmd As DbCommand = connection.CreateCommand()
                        cmd.Transaction = m_transaction
                        cmd.CommandTimeout = CommandTimeOut
                        cmd.CommandText = If(direct, commandText, ToEngine(commandText))
                        For i As Integer = 0 To values.Length - 1
                            Dim parameter As DbParameter = cmd.CreateParameter()
                            Select Case m_databaseType
                                Case DatabaseTypes.SQLServer
                                    parameter.ParameterName = "@p" & i
                                Case DatabaseTypes.OracleSQL
                                    parameter.ParameterName = "p" & i
                            End Select
                            parameter.Value = ParameterValue(values(i))
                            cmd.Parameters.Add(parameter)
                        Next
                        Return work(cmd)
                    End Using
                Catch ex As Exception When IsDatabaseError(ex)
                    Throw Translate(ex)
                End Try
            End SyncLock
        End Function

        ''' <summary>
        ''' Values may come as a ParamArray, as one Object() or as one list (ArrayList, List(Of Object)).
        ''' </summary>
        Private Shared Function FlattenParameters(ByVal parameters() As Object) As Object()
            If parameters Is Nothing Then Return New Object() {}
            If parameters.Length = 1 AndAlso TypeOf parameters(0) Is IList AndAlso Not TypeOf parameters(0) Is Byte() Then
                Dim list As IList = CType(parameters(0), IList)
                Dim values(list.Count - 1) As Object
                list.CopyTo(values, 0)
                Return values
            End If
            Return parameters
        End Function

        Private Shared Function ParameterValue(ByVal value As Object) As Object
            If value Is Nothing Then Return DBNull.Value
            If TypeOf value Is [Enum] Then Return Convert.ChangeType(value, [Enum].GetUnderlyingType(value.GetType()))
            Return value
        End Function

        Private Shared Function IsDatabaseError(ByVal ex As Exception) As Boolean
            Return TypeOf ex Is DbException OrElse TypeOf ex Is InvalidOperationException OrElse
                   TypeOf ex Is IOException OrElse TypeOf ex Is System.Net.Sockets.SocketException OrElse
                   TypeOf ex Is TimeoutException
        End Function

        ''' <summary>
        ''' The program's exception for an engine's error. A broken connection is dropped, so that the
        ''' next call opens a new one.
        ''' </summary>
        Private Function Translate(ByVal ex As Exception) As Exception
            If TypeOf ex Is DatabaseConnectionException Then Return ex

            Dim number As Integer = 0
            If TypeOf ex Is MySqlException Then
                number = CInt(CType(ex, MySqlException).ErrorCode)
            ElseIf TypeOf ex Is SqlException Then
                number = CType(ex, SqlException).Number
            End If

            Dim lost As Boolean = m_connection Is Nothing OrElse m_connection.State <> ConnectionState.Open
            If lost Then
                CloseConnection()
                Return New DatabaseConnectionException(ex.Message, ex)
            End If

            Select Case m_databaseType
                Case DatabaseTypes.MySQL
                    Select Case number
                        Case 1040, 1042, 1043, 1045, 1053, 1152, 1158, 1159, 1160, 1161, 1927, 2006, 2013
                            CloseConnection()
                            Return New DatabaseConnectionException(ex.Message, ex)
                        Case 1021, 1114
                            Return New DatabaseNoSpaceException(ex.Message, ex)
                        Case 126, 127, 134, 145, 1034, 1194, 1195, 1712
                            Return New DatabaseCorruptedException(ex.Message, ex)
                        Case 1644
                            Return New DatabaseTriggerMessageException(ex.Message, ex)
                        Case 1205, 1213
                            Return New ConcurrencyException(ex.Message, ex)
                        Case 1292
                            If ex.Message.IndexOf("date", StringComparison.OrdinalIgnoreCase) >= 0 Then
                                Return New DatabaseWrongLanguageException(ex.Message, ex)
                            End If
                    End Select
                Case DatabaseTypes.SQLServer
                    Select Case number
                        Case -2, 53, 233, 10053, 10054, 10060, 4060, 18456
                            CloseConnection()
                            Return New DatabaseConnectionException(ex.Message, ex)
                        Case 1101, 1105, 9002
                            Return New DatabaseNoSpaceException(ex.Message, ex)
                        Case 823, 824, 8966, 8967
                            Return New DatabaseCorruptedException(ex.Message, ex)
                        Case 548, 20651
                            Return New ReplicationIdentityRangeException(ex.Message, ex)
                        Case 50000
                            Return New DatabaseTriggerMessageException(ex.Message, ex)
                        Case 1205
                            Return New ConcurrencyException(ex.Message, ex)
                        Case 241, 242, 296
                            Return New DatabaseWrongLanguageException(ex.Message, ex)
                    End Select
            End Select
            Return ex
        End Function

        Private Function QuoteName(ByVal name As String) As String
            If m_databaseType = DatabaseTypes.MySQL Then Return "`" & name.Replace("`", "``") & "`"
            Return "[" & name.Replace("]", "]]") & "]"
        End Function

#End Region

#Region "Dialect"

        ''' <summary>
        ''' The command text for this engine: `?` marks named where the provider needs names, and for
        ''' MySQL the Access/SQL Server forms of the program's SQL rewritten (ToMySql).
        ''' </summary>
        Private Function ToEngine(ByVal commandText As String) As String
            Select Case m_databaseType
                Case DatabaseTypes.MySQL
                    Return ToMySql(commandText)
                Case DatabaseTypes.SQLServer
                    Return NamePlaceholders(commandText, "@p")
                Case DatabaseTypes.OracleSQL
                    Return NamePlaceholders(commandText, ":p")
                Case Else
                    Return commandText
            End Select
        End Function

        ''' <summary>
        ''' Length of the quoted part (string literal or quoted name) that starts at index, else 0.
        ''' </summary>
        Private Shared Function QuotedLength(ByVal sql As String, ByVal index As Integer) As Integer
            Dim quote As Char = sql(index)
            If quote <> "'"c AndAlso quote <> """"c AndAlso quote <> "`"c Then Return 0
            Dim i As Integer = index + 1
            While i < sql.Length
                If sql(i) = quote Then
                    If i + 1 < sql.Length AndAlso sql(i + 1) = quote Then
                        i += 2
                        Continue While
                    End If
                    Return i - index + 1
                End If
                i += 1
            End While
            Return sql.Length - index
        End Function

        Private Shared Function CountPlaceholders(ByVal sql As String) As Integer
            Dim count As Integer
            Dim i As Integer
            While i < sql.Length
                Dim quoted As Integer = QuotedLength(sql, i)
                If quoted > 0 Then
                    i += quoted
                    Continue While
                End If
                If sql(i) = "?"c Then count += 1
                i += 1
            End While
            Return count
        End Function

        Private Shared Function NamePlaceholders(ByVal sql As String, ByVal prefix As String) As String
            Dim result As New StringBuilder(sql.Length + 16)
            Dim count As Integer
            Dim i As Integer
            While i < sql.Length
                Dim quoted As Integer = QuotedLength(sql, i)
                If quoted > 0 Then
                    result.Append(sql, i, quoted)
                    i += quoted
                    Continue While
                End If
                If sql(i) = "?"c Then
                    result.Append(prefix).Append(count)
                    count += 1
                Else
                    result.Append(sql(i))
                End If
                i += 1
            End While
            Return result.ToString()
        End Function

        Private Shared Function IsWordChar(ByVal c As Char) As Boolean
            Return Char.IsLetterOrDigit(c) OrElse c = "_"c OrElse c = "@"c OrElse c = "$"c
        End Function

        ''' <summary>
        ''' The top-level arguments of the call whose name ends at nameEnd, as they stand in the
        ''' text; Nothing when no parenthesis follows. callEnd is the index after the closing one.
        ''' </summary>
        Private Shared Function CallArguments(ByVal sql As String, ByVal nameEnd As Integer, ByRef callEnd As Integer) As List(Of String)
            Dim open As Integer = nameEnd
            While open < sql.Length AndAlso Char.IsWhiteSpace(sql(open))
                open += 1
            End While
            If open >= sql.Length OrElse sql(open) <> "("c Then Return Nothing
            Dim arguments As New List(Of String)
            Dim depth As Integer
            Dim start As Integer = open + 1
            Dim i As Integer = open
            While i < sql.Length
                Dim quoted As Integer = QuotedLength(sql, i)
                If quoted > 0 Then
                    i += quoted
                    Continue While
                End If
                Select Case sql(i)
                    Case "("c
                        depth += 1
                    Case ")"c
                        depth -= 1
                        If depth = 0 Then
                            arguments.Add(sql.Substring(start, i - start))
                            callEnd = i + 1
                            Return arguments
                        End If
                    Case ","c
                        If depth = 1 Then
                            arguments.Add(sql.Substring(start, i - start))
                            start = i + 1
                        End If
                End Select
                i += 1
            End While
            Return Nothing
        End Function

        ''' <summary>
        ''' The MySQL form of a call of an Access/SQL Server function, or Nothing to keep it.
        ''' </summary>
        Private Shared Function MySqlCall(ByVal name As String, ByVal arguments As List(Of String)) As String
            Select Case name
                Case "GETDATE"
                    If arguments.Count = 1 AndAlso arguments(0).Trim().Length = 0 Then Return "NOW()"
                Case "ISNULL"
                    If arguments.Count = 2 Then Return "IFNULL(" & ToMySql(arguments(0)) & "," & ToMySql(arguments(1)) & ")"
                Case "CONVERT"
                    ' CONVERT(char, date, 104) writes a date as dd.mm.yyyy.
                    If arguments.Count = 3 AndAlso arguments(0).Trim().Equals("char", StringComparison.OrdinalIgnoreCase) AndAlso
                       arguments(2).Trim() = "104" Then
                        Return "DATE_FORMAT(" & ToMySql(arguments(1)) & ", '%d.%m.%Y')"
                    End If
                Case "CAST"
                    ' The types of SQL Server that MySQL names otherwise.
                    Dim cast As Match = Regex.Match(arguments(0), "^(.*\S)\s+AS\s+(\w+)\s*(\(\s*\d+\s*\))?\s*$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
                    If arguments.Count = 1 AndAlso cast.Success Then
                        Dim type As String = Nothing
                        Select Case cast.Groups(2).Value.ToLowerInvariant()
                            Case "varchar", "nvarchar" : type = "CHAR" & cast.Groups(3).Value
                            Case "bigint" : type = "SIGNED"
                            ' SQL Server's float has 8 bytes; MySQL's FLOAT only 4 (a 9-digit number loses digits).
                            Case "float" : type = "DOUBLE"
                        End Select
                        If type IsNot Nothing Then Return "CAST(" & ToMySql(cast.Groups(1).Value) & " AS " & type & ")"
                    End If
                Case "ISNUMERIC"
                    ' 1 for a text that is a number, else 0 (as ISNUMERIC gives it).
                    If arguments.Count = 1 Then Return "(" & ToMySql(arguments(0)) & " REGEXP '^[-+]?[0-9]+([.][0-9]+)?$')"
                Case "DATEPART"
                    ' The week of the year: weeks start on Monday, week 1 holds 1 January.
                    If arguments.Count = 2 AndAlso arguments(0).Trim().Trim(""""c, "'"c).Equals("ww", StringComparison.OrdinalIgnoreCase) Then
                        Dim value As String = ToMySql(arguments(1))
                        Return "(FLOOR((DAYOFYEAR(" & value & ") + WEEKDAY(MAKEDATE(YEAR(" & value & "), 1)) - 1) / 7) + 1)"
                    End If
            End Select
            Return Nothing
        End Function

        ''' <summary>
        ''' The program's SQL for MySQL, the one place where it is made to fit: [name] becomes
        ''' `name`; SELECT TOP n ... becomes SELECT ... LIMIT n (at the end of its own query or
        ''' subquery); GETDATE() becomes NOW(), ISNULL(a, b) IFNULL(a, b), CONVERT(char, date, 104)
        ''' DATE_FORMAT(date, '%d.%m.%Y'), DATEPART("ww", date) the week's number, ISNUMERIC(text) a
        ''' REGEXP test; CAST takes
        ''' MySQL's names of the types. Text in quotes stays as it is; so does SQL already written
        ''' for MySQL.
        ''' </summary>
        Private Shared Function ToMySql(ByVal sql As String) As String
            ' T-SQL takes columns before a *; MySQL only after it.
            sql = Regex.Replace(sql, "(?i)\bSELECT(\s+)((?:(?!\bSELECT\b|\bFROM\b)[^*;])+?),\s*\*(\s+FROM\b)", "SELECT$1*, $2$3")
            Dim result As New StringBuilder(sql.Length + 16)
            ' The LIMIT of a TOP waits here until its query ends: at the parenthesis that closes
            ' the subquery (depth), at a semicolon, or at the end of the text.
            Dim limits As New Stack(Of KeyValuePair(Of Integer, String))
            Dim depth As Integer
            Dim i As Integer

            While i < sql.Length
                Dim c As Char = sql(i)
                Dim quoted As Integer = QuotedLength(sql, i)
                If quoted > 0 Then
                    result.Append(sql, i, quoted)
                    i += quoted
                    Continue While
                End If

                Select Case c
                    Case "["c
                        Dim close As Integer = sql.IndexOf("]"c, i + 1)
                        If close < 0 Then
                            result.Append(c)
                            i += 1
                        Else
                            result.Append("`"c).Append(sql, i + 1, close - i - 1).Append("`"c)
                            i = close + 1
                        End If
                        Continue While
                    Case "("c
                        depth += 1
                    Case ")"c
                        While limits.Count > 0 AndAlso limits.Peek().Key = depth
                            result.Append(" LIMIT ").Append(limits.Pop().Value)
                        End While
                        depth -= 1
                    Case ";"c
                        While limits.Count > 0
                            result.Append(" LIMIT ").Append(limits.Pop().Value)
                        End While
                End Select

                If IsWordChar(c) AndAlso (i = 0 OrElse Not IsWordChar(sql(i - 1))) Then
                    Dim wordEnd As Integer = i
                    While wordEnd < sql.Length AndAlso IsWordChar(sql(wordEnd))
                        wordEnd += 1
                    End While
                    Dim word As String = sql.Substring(i, wordEnd - i)
                    Dim name As String = word.ToUpperInvariant()

                    If name = "TOP" Then
                        Dim count As Match = Regex.Match(sql.Substring(wordEnd), "^\s*(?:\(\s*(\d+)\s*\)|(\d+))(?=[\s*])")
                        If count.Success AndAlso
                           Regex.IsMatch(result.ToString(), "\b(SELECT|DISTINCT|ALL)\s+$", RegexOptions.IgnoreCase) Then
                            Dim n As String = If(count.Groups(1).Success, count.Groups(1).Value, count.Groups(2).Value)
                            limits.Push(New KeyValuePair(Of Integer, String)(depth, n))
                            i = wordEnd + count.Length
                            Continue While
                        End If
                    Else
                        Dim callEnd As Integer
                        Dim arguments As List(Of String) = CallArguments(sql, wordEnd, callEnd)
                        If arguments IsNot Nothing Then
                            Dim replacement As String = MySqlCall(name, arguments)
                            If replacement IsNot Nothing Then
                                result.Append(replacement)
                                i = callEnd
                                Continue While
                            End If
                        End If
                    End If

                    result.Append(word)
                    i = wordEnd
                    Continue While
                End If

                result.Append(c)
                i += 1
            End While

            While limits.Count > 0
                result.Append(" LIMIT ").Append(limits.Pop().Value)
            End While
            Return result.ToString()
        End Function

#End Region

        Public Sub Dispose() Implements IDisposable.Dispose
            SyncLock m_sync
                RollBackTransaction()
                CloseConnection()
            End SyncLock
        End Sub

    End Class

End Namespace
