' Reads, checks and writes rows of the paymenttypes table, where PaymentMethod holds a
' TPaymentType value plus one. Listing queries turn that stored number back into a localized label
' with a SQL CASE, and GetAvailablePaymentTypes also drops the methods that the current user's
' control settings do not make available. Most reads go to the replication database, while
' GetPaymentTypeByID and the insert, update and delete calls go to the application database. The
' plus-one offset is applied on every write and removed on every read, so both sides must change
' together.
Imports System.Text
Imports Telbebex.Data

Namespace Operations

    Public Class PaymentTypes

        ''' <summary>
        ''' Used by GetPaymentTypeByID, Save, Update and Delete.
        ''' </summary>
        Private dbApplication As Database
        ''' <summary>
        ''' Used by every other query in the class.
        ''' </summary>
        Private dbReplication As Database

        Public Sub New(ByVal dbApp As Database, ByVal dbRepl As Database)
            Me.dbApplication = dbApp
            Me.dbReplication = dbRepl
        End Sub

        ''' <summary>
        ''' Returns all rows with an extra TypeName column holding the label of each row's method; a
        ''' PaymentMethod outside the nine CASE branches gets a NULL TypeName.
        ''' </summary>
        Public Function GetPaymentTypes() As DataTable
            Dim query As String
            Dim castPrefix As String = String.Empty

            ' Hotfix: UNICODE prefix for SQL Server
            If (dbReplication.DatabaseType = Database.DatabaseTypes.SQLServer) Then
                ' The N prefix marks the literal and the cast target as Unicode on SQL Server, so
                ' non-ASCII labels are not lost; other database types get no prefix.
                castPrefix = "N"
            End If

            ' Each WHEN compares against the enum value plus one, matching how Save and Update
            ' store PaymentMethod. Single quotes inside a label are doubled so the label stays one
            ' SQL string literal.
            query = "SELECT ID, Name, PaymentMethod, " & _
                        "CASE PaymentMethod" & _
                        String.Format(" WHEN {0} THEN CAST(", CInt(Common.CommonModule.TPaymentType.Cash) + 1) & _
                        castPrefix & _
                        "'" & Replace(Resources.Dictionary.GetResource("strPaidCash"), "'", "''") & "' AS " & _
                        castPrefix & "varchar)" & _
                        String.Format(" WHEN {0} THEN CAST(", CInt(Common.CommonModule.TPaymentType.Bank) + 1) & _
                        castPrefix & _
                         "'" & Replace(Resources.Dictionary.GetResource("strPaidBank"), "'", "''") & "' AS " & _
                         castPrefix & "varchar)" & _
                        String.Format(" WHEN {0} THEN CAST(", CInt(Common.CommonModule.TPaymentType.Card) + 1) & _
                         castPrefix & _
                     "'" & Replace(Resources.Dictionary.GetResource("strPaidPOS"), "'", "''") & "' AS " & _
                     castPrefix & "varchar)" & _
                    String.Format(" WHEN {0} THEN CAST(", CInt(Common.CommonModule.TPaymentType.Voucher) + 1) & _
                         castPrefix & _
                  "'" & Replace(Resources.Dictionary.GetResource("strPaidVoucher"), "'", "''") & "' AS " & _
                  castPrefix & "varchar)" & _
                   String.Format(" WHEN {0} THEN CAST(", CInt(Common.CommonModule.TPaymentType.ElectronicPoints) + 1) & _
                         castPrefix & _
               "'" & Replace(Resources.Dictionary.GetResource("strPaidElectronicPoints"), "'", "''") & "' AS " & _
               castPrefix & "varchar)" & _
               String.Format(" WHEN {0} THEN CAST(", CInt(Common.CommonModule.TPaymentType.Other1) + 1) & _
                         castPrefix & _
                  "'" & Replace(Resources.Dictionary.GetResource("strPaidOther1"), "'", "''") & "' AS " & _
                  castPrefix & "varchar)" & _
               String.Format(" WHEN {0} THEN CAST(", CInt(Common.CommonModule.TPaymentType.Other2) + 1) & _
                         castPrefix & _
                  "'" & Replace(Resources.Dictionary.GetResource("strPaidOther2"), "'", "''") & "' AS " & _
                  castPrefix & "varchar)" & _
               String.Format(" WHEN {0} THEN CAST(", CInt(Common.CommonModule.TPaymentType.Other3) + 1) & _
                         castPrefix & _
                  "'" & Replace(Resources.Dictionary.GetResource("strPaidOther3"), "'", "''") & "' AS " & _
                  castPrefix & "varchar)" & _
               String.Format(" WHEN {0} THEN CAST(", CInt(Common.CommonModule.TPaymentType.Other4) + 1) & _
                         castPrefix & _
                  "'" & Replace(Resources.Dictionary.GetResource("strPaidOther4"), "'", "''") & "' AS " & _
                  castPrefix & "varchar) END AS TypeName" & _
                " FROM paymenttypes"

            Return dbReplication.ExecuteDataset(query).Tables(0)
        End Function
        ''' <summary>
        ''' Same result shape as GetPaymentTypes, limited to the methods the user may use; operType
        ''' and isRegulation18 are not read in the body.
        ''' </summary>
        Public Function GetAvailablePaymentTypes(Optional ByVal isPaymentCashAllowed As Boolean = True, Optional ByVal operType As Common.CommonModule.TOperType = 0 _
                                               , Optional ByVal isRegulation18 As Boolean = False) As DataTable
            Dim query As String
            Dim paymentTypelist As New List(Of Integer)
            Dim strWhere As String = String.Empty
            Dim castPrefix As String = String.Empty

            ' Cash is excluded when its control setting is anything other than Available, or when
            ' the caller passes isPaymentCashAllowed = False.
            If Security.UserSecurity.Security.GetControlSetting("mnuEditPaymentTypesCash") <> Common.PermisionType.Available OrElse _
             Not isPaymentCashAllowed Then
                paymentTypelist.Add(CInt(Common.CommonModule.TPaymentType.Cash))
            End If
            If Security.UserSecurity.Security.GetControlSetting("mnuEditPaymentTypesBank") <> Common.PermisionType.Available Then
                paymentTypelist.Add(CInt(Common.CommonModule.TPaymentType.Bank))
            End If
            If Security.UserSecurity.Security.GetControlSetting("mnuEditPaymentTypesCard") <> Common.PermisionType.Available Then
                paymentTypelist.Add(CInt(Common.CommonModule.TPaymentType.Card))
            End If
            If Security.UserSecurity.Security.GetControlSetting("mnuEditPaymentTypesVoucher") <> Common.PermisionType.Available Then
                paymentTypelist.Add(CInt(Common.CommonModule.TPaymentType.Voucher))
            End If
            ' One control setting covers ElectronicPoints and Other1 to Other4, so these five are
            ' excluded or kept together.
            If Security.UserSecurity.Security.GetControlSetting("mnuEditPaymentTypesOther") <> Common.PermisionType.Available Then
                paymentTypelist.Add(CInt(Common.CommonModule.TPaymentType.ElectronicPoints))
                paymentTypelist.Add(CInt(Common.CommonModule.TPaymentType.Other1))
                paymentTypelist.Add(CInt(Common.CommonModule.TPaymentType.Other2))
                paymentTypelist.Add(CInt(Common.CommonModule.TPaymentType.Other3))
                paymentTypelist.Add(CInt(Common.CommonModule.TPaymentType.Other4))
            End If
            ' Nine entries means every method was excluded; Cash is taken back out of the list so
            ' the query still returns the cash types rather than nothing.
            If paymentTypelist.Count = 9 Then
                paymentTypelist.Remove(CInt(Common.CommonModule.TPaymentType.Cash))
            End If
            ' With an empty list no WHERE clause is added and every row is returned.
            If paymentTypelist.Count > 0 Then
                ' The list holds plain enum values; GetParamsStatement adds the stored offset of
                ' one.
                strWhere = String.Format(" WHERE PaymentMethod NOT IN ({0})", GetParamsStatement(paymentTypelist))
            End If

            ' Hotfix: UNICODE prefix for SQL Server
            If (dbReplication.DatabaseType = Database.DatabaseTypes.SQLServer) Then
                castPrefix = "N"
            End If

            query = "SELECT ID, Name, PaymentMethod, " & _
                        "CASE PaymentMethod" & _
                        String.Format(" WHEN {0} THEN CAST(", CInt(Common.CommonModule.TPaymentType.Cash) + 1) & _
                        castPrefix & _
                        "'" & Replace(Resources.Dictionary.GetResource("strPaidCash"), "'", "''") & "' AS " & _
                        castPrefix & "varchar)" & _
                        String.Format(" WHEN {0} THEN CAST(", CInt(Common.CommonModule.TPaymentType.Bank) + 1) & _
                        castPrefix & _
                         "'" & Replace(Resources.Dictionary.GetResource("strPaidBank"), "'", "''") & "' AS " & _
                         castPrefix & "varchar)" & _
                        String.Format(" WHEN {0} THEN CAST(", CInt(Common.CommonModule.TPaymentType.Card) + 1) & _
                         castPrefix & _
                     "'" & Replace(Resources.Dictionary.GetResource("strPaidPOS"), "'", "''") & "' AS " & _
                     castPrefix & "varchar)" & _
                    String.Format(" WHEN {0} THEN CAST(", CInt(Common.CommonModule.TPaymentType.Voucher) + 1) & _
                         castPrefix & _
                  "'" & Replace(Resources.Dictionary.GetResource("strPaidVoucher"), "'", "''") & "' AS " & _
                  castPrefix & "varchar)" & _
                   String.Format(" WHEN {0} THEN CAST(", CInt(Common.CommonModule.TPaymentType.ElectronicPoints) + 1) & _
                         castPrefix & _
               "'" & Replace(Resources.Dictionary.GetResource("strPaidElectronicPoints"), "'", "''") & "' AS " & _
               castPrefix & "varchar)" & _
               String.Format(" WHEN {0} THEN CAST(", CInt(Common.CommonModule.TPaymentType.Other1) + 1) & _
                         castPrefix & _
                  "'" & Replace(Resources.Dictionary.GetResource("strPaidOther1"), "'", "''") & "' AS " & _
                  castPrefix & "varchar)" & _
               String.Format(" WHEN {0} THEN CAST(", CInt(Common.CommonModule.TPaymentType.Other2) + 1) & _
                         castPrefix & _
                  "'" & Replace(Resources.Dictionary.GetResource("strPaidOther2"), "'", "''") & "' AS " & _
                  castPrefix & "varchar)" & _
               String.Format(" WHEN {0} THEN CAST(", CInt(Common.CommonModule.TPaymentType.Other3) + 1) & _
                         castPrefix & _
                  "'" & Replace(Resources.Dictionary.GetResource("strPaidOther3"), "'", "''") & "' AS " & _
                  castPrefix & "varchar)" & _
               String.Format(" WHEN {0} THEN CAST(", CInt(Common.CommonModule.TPaymentType.Other4) + 1) & _
                         castPrefix & _
                  "'" & Replace(Resources.Dictionary.GetResource("strPaidOther4"), "'", "''") & "' AS " & _
                  castPrefix & "varchar) END AS TypeName" & _
                " FROM paymenttypes" & strWhere

            Return dbReplication.ExecuteDataset(query).Tables(0)
        End Function
        ''' <summary>
        ''' Builds a comma-separated list of each value plus one, with no trailing comma: for values
        ''' 0 and 2 it returns "1,3"; an empty list gives an empty string.
        ''' </summary>
        Private Function GetParamsStatement(ByVal params As List(Of Integer)) As String
            Dim StBuilder As New StringBuilder
            Dim iterator As Integer = 0
            For Each param As Integer In params
                If iterator = params.Count - 1 Then
                    StBuilder.Append((param + 1).ToString)
                Else
                    StBuilder.Append((param + 1).ToString & ",")
                End If
                iterator += 1
            Next

            Return StBuilder.ToString
        End Function
        ''' <summary>
        ''' Maps ID to Name in PaymentMethod then ID order; Dictionary.Add throws if an ID repeats.
        ''' </summary>
        Public Function GetPaymentTypesList() As Dictionary(Of Integer, String)
            Dim query As String
            Dim dataList As New Dictionary(Of Integer, String)
            Dim reader As IDataReader

            query = "SELECT ID, Name FROM paymenttypes ORDER BY PaymentMethod, ID"
            reader = dbReplication.ExecuteReader(query)

            While reader.Read
                dataList.Add(CInt(reader.GetInt32(0)), reader.GetString(1))
            End While
            reader.Close()

            Return dataList
        End Function

        ''' <summary>
        ''' Returns a new PaymentTypeStruct with its fields left at their defaults when no row
        ''' matches; if several rows matched, the last one read would win.
        ''' </summary>
        Public Function GetPaymentTypeByID(ByVal typeID As Integer) As PaymentTypeStruct
            Dim query As String
            Dim ds As DataSet
            Dim paymentType As PaymentTypeStruct

            paymentType = New PaymentTypeStruct
            query = "SELECT ID, Name, PaymentMethod FROM paymenttypes WHERE ID = ?"

            ds = dbApplication.ExecuteDataset(query, New Object(0) {typeID})
            For Each dRow As DataRow In ds.Tables(0).Rows
                paymentType.ID = CInt(dRow("ID"))
                paymentType.Name = CType(dRow("Name"), String)
                ' Subtracting one turns the stored value back into a TPaymentType number, which
                ' the edit form uses directly as a combo index.
                paymentType.PaymentMethod = (CInt(dRow("PaymentMethod")) - 1)
            Next

            Return paymentType
        End Function

        ''' <summary>
        ''' Returns the enum member numbered 0 when the ID is missing or its PaymentMethod is NULL,
        ''' so a caller cannot tell that case from a real method numbered 0.
        ''' </summary>
        Public Function GetPaymentMethodByID(ByVal typeID As Integer) As Common.CommonModule.TPaymentType
            Dim query As String
            Dim res As Object
            Dim result As Common.CommonModule.TPaymentType = 0

            query = "SELECT PaymentMethod FROM paymenttypes WHERE ID = ?"
            res = dbReplication.ExecuteScalar(query, New Object(0) {typeID})
            If (res IsNot Nothing) AndAlso (Not IsDBNull(res)) Then
                result = CInt(res) - 1
            End If

            Return result
        End Function

        ''' <summary>
        ''' Checks name uniqueness; a typeID above zero leaves out that row, so renaming a type to
        ''' its own current name is not reported as a clash, while the -1 used for a new type checks
        ''' every row.
        ''' </summary>
        Public Function PaymentTypeExists(ByVal typeID As Integer, ByVal typeName As String) As Boolean
            Dim query As String
            Dim res As Object
            Dim result As Boolean = False

            query = "SELECT ID FROM paymenttypes WHERE Name = ?"
            If typeID > 0 Then
                ' typeID is an Integer, so concatenating it adds only digits to the SQL.
                query = query & " AND ID <> " & typeID
            End If

            res = dbReplication.ExecuteScalar(query, New Object(0) {typeName})
            If (res IsNot Nothing) AndAlso (Not IsDBNull(res)) Then
                result = True
            End If

            Return result
        End Function

        ''' <summary>
        ''' True when at least one payments row has this ID in its Type column, meaning the type has
        ''' been used.
        ''' </summary>
        Public Function PaymentTypeUsedInOperation(ByVal typeID As Integer) As Boolean
            Dim query As String
            Dim res As Object
            Dim result As Boolean = False

            query = "SELECT [Type] FROM payments WHERE [Type] = ?"

            res = dbReplication.ExecuteScalar(query, New Object(0) {typeID})
            If (res IsNot Nothing) AndAlso (Not IsDBNull(res)) Then
                result = True
            End If

            Return result
        End Function

        ''' <summary>
        ''' Inserts a new type and returns False without inserting when the table's identity value
        ''' is above 32768; otherwise True when the insert affected a row.
        ''' </summary>
        Public Function Save(ByVal name As String, ByVal pType As Common.CommonModule.TPaymentType) As Boolean
            Dim query As String
            Dim recsAffected As Integer

            If dbApplication.Identity("paymenttypes") > 32768 Then
                Return False
            End If

            query = "INSERT INTO paymenttypes (Name, PaymentMethod) VALUES (?, ?)"

            ' The enum value is stored plus one, for example 2 is stored as 3.
            recsAffected = dbApplication.ExecuteNonQuery(query, New Object(1) {name, CInt(pType) + 1})

            Return recsAffected > 0
        End Function

        ''' <summary>
        ''' True when at least one row with this ID was changed; the method uses the same plus-one
        ''' storage as Save.
        ''' </summary>
        Public Function Update(ByVal ID As Integer, ByVal name As String, ByVal pType As Common.CommonModule.TPaymentType) As Boolean
            Dim query As String
            Dim recsAffected As Integer

            query = "UPDATE paymenttypes SET Name = ?, PaymentMethod = ? WHERE ID = ?"

            recsAffected = dbApplication.ExecuteNonQuery(query, New Object(2) {name, CInt(pType) + 1, ID})

            Return recsAffected > 0
        End Function

        ''' <summary>
        ''' True when a row with this ID was removed; whether the type is still referenced by
        ''' payments is checked separately by PaymentTypeUsedInOperation.
        ''' </summary>
        Public Function Delete(ByVal ID As Integer) As Boolean
            Dim query As String
            Dim recsAffected As Integer

            query = "DELETE FROM paymenttypes WHERE ID = ?"

            recsAffected = dbApplication.ExecuteNonQuery(query, New Object(0) {ID})

            Return recsAffected > 0
        End Function

    End Class

End Namespace
