' Writes the previewed partner rows from dtPreview into the partners table and fills the parameter
' list for item imports. For each row, InsertPartnersData first creates any new group the row
' needs. It then updates the partner if the row already has a NomenclatureID, or inserts it if
' not, and records the change in the nomenclature history when advanced logging is on. The three
' chbKeyField checkboxes are shared state: AddItemsParameters sets their captions, and
' InsertPartnersData reads them to decide which key columns an update may overwrite.
Imports Telbebex.Common
Imports Telbebex.Controls
Imports Telbebex.Data
Imports Telbebex.Nomenclatures
Imports Telbebex.Setup

Namespace WarehousePro
Partial Class ImportListsForm
    Inherits MIForm

#Region "Private declarations"

#End Region

#Region "Methods"

#Region "Insert data"

    ''' <summary>
    ''' Inserts partners data to database.
    ''' </summary>
    Private Sub InsertPartnersData()
        ' sqlText and Attributes are filled by whichever branch the row takes, then run by a
        ' single ExecuteNonQuery after the branch.
        Dim sqlText As String
        Dim Attributes As Object()

        Dim row As DataRow
        Dim isVeryUsed As Integer
        Dim partnerId As Integer
        Dim partnerType As Integer

        ' Set to True when at least one key checkbox is unchecked; only then is the separate
        ' key-column update run for existing partners.
        Dim hasKeyField As Boolean = False

        Dim action As TNomenclatureActionSource
        Dim actionApi As String = String.Empty
        Dim partnerBulstat As String = String.Empty
        Dim partnerCode As String = String.Empty
        Dim partnerName As String = String.Empty

        Dim nomenclatureLogData As New List(Of Object)
        ' Read once before the loop, so every row in one import is either logged or not.
        Dim mustLogData As Boolean = config.MustLogAdvancedData

        ' Used only to write history entries through LogNomenclatureData.
        Dim partnersInstance As New Partners(dbApplication, dbApplication, config)
        Dim reader As IDataReader
        Dim updateSqlText As String
        ' The key-column UPDATE is built once and reused for every existing partner. Each
        ' unchecked box adds its column, so with boxes 1 and 3 unchecked it becomes "UPDATE
        ' partners SET Bulstat = ?, Company = ? WHERE ID = ?".
        updateSqlText = "UPDATE partners SET "

        ' Assigned for partner groups before the loop, ahead of any InsertAndGetNewGroup call
        ' below.
        groupsInstance = New Groups(dbApplication, dbApplication, "partnersgroups", "partners")

        If Not chbKeyField1.Checked Then
            updateSqlText = updateSqlText & "Bulstat = ?, "
            hasKeyField = True
        End If
        If Not chbKeyField2.Checked Then
            updateSqlText = updateSqlText & "Code = ?, "
            hasKeyField = True
        End If
        If Not chbKeyField3.Checked Then
            updateSqlText = updateSqlText & "Company = ?"
            hasKeyField = True
        End If
        ' Trims the trailing comma when Company was not added. For example, with only box 2
        ' unchecked, "Code = ?, " becomes "Code = ?". With all three boxes checked the SET list is
        ' empty, but hasKeyField stays False, so the statement never runs.
        If updateSqlText.EndsWith(", ") Then
            updateSqlText = updateSqlText.Substring(0, updateSqlText.Length - 2)
        End If
        ' The ID placeholder comes last, matching the NomenclatureID that is appended last to
        ' updateAttributes.
        updateSqlText = updateSqlText & " WHERE ID = ?"


        For rowIndex As Integer = 0 To dtPreview.Rows.Count - 1
            row = dtPreview.Rows(rowIndex)
            ' The list is reused across rows, so it is cleared here to keep one partner's values
            ' out of the next partner's log.
            nomenclatureLogData.Clear()

            ' The group is created before either SQL statement is built, so GroupID holds a real
            ' ID in both the UPDATE and the INSERT.
            If CBool(row("IsNewGroup")) Then
                ' create the group and take its ID
                row("GroupID") = InsertAndGetNewGroup(CStr(row("GroupPath")))
            End If

            ' The cell holds localized display text, so it is compared with the "Yes" resource. A
            ' match is stored as -1, the integer form of True; anything else is stored as 0.
            If CStr(row("IsVeryUsed")) = Resources.Dictionary.GetResource("strYes") Then
                isVeryUsed = -1
            Else
                isVeryUsed = 0
            End If
            ' TryParse leaves 0 when the text is not a number, and any value outside 0..2 is also
            ' forced to 0. For example, "5" becomes 0 and "2" stays 2.
            Integer.TryParse(CStr(row("PartnerTypeDatabase")), partnerType)
            If partnerType < 0 OrElse partnerType > 2 Then partnerType = 0
            ' UserField1 to UserField3 may be DBNull and become empty strings; the other columns
            ' are passed straight through CStr.
            Dim note1 As String = String.Empty
            If Not IsDBNull(row("UserField1")) Then
                note1 = CStr(row("UserField1"))
            End If
            Dim note2 As String = String.Empty
            If Not IsDBNull(row("UserField2")) Then
                note2 = CStr(row("UserField2"))
            End If
            Dim bankVATCode As String = String.Empty
            If Not IsDBNull(row("UserField3")) Then
                bankVATCode = CStr(row("UserField3"))
            End If

            ' A positive NomenclatureID marks a partner that already exists; zero or less leads to
            ' an insert.
            If CInt(row("NomenclatureID")) > 0 Then
                ' update partner
                sqlText = "UPDATE partners SET MOL = ?, City = ?, " &
                    "Address = ?, Phone = ?, Fax = ?, Email =?, TaxNo = ?, " &
                    "BankName = ?, BankCode = ?, BankAcct = ?, PriceGroup = ?, " &
                    "[Discount] = ?, IsVeryUsed = ?, PaymentDays = ?, CardNumber = ?, " &
                    "[Type] = ?, GroupID = ?, Company2 = ?, " &
                    "MOL2 = ?, City2 = ?, Address2 = ?, Phone2 = ?, " &
                    "BankVATCode = ?, BankVATName = ?, Note1 = ?, Note2 = ? WHERE ID = ?"

                ' Values must follow the placeholder order in sqlText. Bulstat, Code and Company
                ' are not part of this update; they are only changed by the key-column update
                ' below.
                Attributes = New Object() {
                    CStr(row("MOL")), CStr(row("City")), CStr(row("Address")),
                    CStr(row("Phone")), CStr(row("Fax")), CStr(row("Email")),
                    CStr(row("VATNumber")), CStr(row("BankName")), CStr(row("BankCode")),
                    CStr(row("BankIBAN")), CInt(row("PriceGroup")), CDbl(row("Discount")),
                    isVeryUsed, CInt(row("PaymentDays")), CStr(row("CardNumber")),
                    partnerType, CInt(row("GroupID")),
                    CStr(row("Name2")),
                    CStr(row("MOL2")), CStr(row("City2")), CStr(row("Address2")),
                    CStr(row("Phone2")),
                    bankVATCode, CStr(row("BankVATName")), note1, note2,
                    CInt(row("NomenclatureID"))}

                ' Before updating, the current key values are read so that the log holds the
                ' stored values for any key column the user chose to keep.
                If mustLogData Then
                    action = TNomenclatureActionSource.Edit
                    actionApi = "E"
                    reader = dbApplication.ExecuteReader("SELECT Bulstat, Code, Company FROM partners WHERE ID = ?", CInt(row("NomenclatureID")))
                    Try
                        ' If several rows were returned, the values of the last one are kept; NULL
                        ' columns become empty strings.
                        While reader.Read()
                            partnerBulstat = If(reader("Bulstat") Is Nothing OrElse IsDBNull(reader("Bulstat")), String.Empty, CStr(reader("Bulstat")))
                            partnerCode = If(reader("Code") Is Nothing OrElse IsDBNull(reader("Code")), String.Empty, CStr(reader("Code")))
                            partnerName = If(reader("Company") Is Nothing OrElse IsDBNull(reader("Company")), String.Empty, CStr(reader("Company")))
                        End While
                    Finally
                        reader.Close()
                    End Try
                End If

                ' This key-column update runs immediately, before the main UPDATE at the end of
                ' the branch.
                If hasKeyField Then
                    ' update selected key masters data
                    Dim updateAttributes As New ArrayList
                    ' Values are added in the same order the columns were appended to
                    ' updateSqlText, so they line up with its placeholders. Each key that is
                    ' changed also replaces the value read for the log.
                    If Not chbKeyField1.Checked Then
                        updateAttributes.Add(row("Bulstat").ToString)
                        partnerBulstat = row("Bulstat").ToString
                    End If
                    If Not chbKeyField2.Checked Then
                        updateAttributes.Add(row("Code").ToString)
                        partnerCode = row("Code").ToString
                    End If
                    If Not chbKeyField3.Checked Then
                        updateAttributes.Add(CStr(row("Name")))
                        partnerName = CStr(row("Name"))
                    End If

                    ' Supplies the final WHERE ID placeholder.
                    updateAttributes.Add(CInt(row("NomenclatureID")))

                    dbApplication.ExecuteNonQuery(updateSqlText, updateAttributes.ToArray())
                End If
            Else
                ' add partner
                sqlText = "INSERT INTO partners (Code, Company, Company2, " &
                    "MOL, MOL2, City, City2, Address, Address2, Phone, Phone2, " &
                    "Fax, eMail, TaxNo, Bulstat, BankName, BankCode, BankAcct, " &
                    "BankVATName, BankVATCode, BankVATAcct, PriceGroup,Discount, Type, " &
                    "IsVeryUsed, UserID, UserRealTime, GroupID, [Deleted], " &
                    "CardNumber, Note1, Note2, PaymentDays) " &
                    "VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, " &
                    "?, ?, ?, ?, ?, ?, ?, ?, ?, ?, GETDATE(), ?, ?, ?, ?, ?, ?)"

                ' Values must follow the INSERT column order. BankVATAcct gets a single space,
                ' UserID is fixed at 1 and Deleted is 0, while UserRealTime comes from GETDATE()
                ' in the SQL itself.
                Attributes = New Object() {
                    CStr(row("Code")), CStr(row("Name")), CStr(row("Name2")),
                    CStr(row("MOL")), CStr(row("MOL2")), CStr(row("City")), CStr(row("City2")),
                    CStr(row("Address")), CStr(row("Address2")), CStr(row("Phone")), CStr(row("Phone2")),
                    CStr(row("Fax")), CStr(row("Email")),
                    CStr(row("VATNumber")), CStr(row("Bulstat")), CStr(row("BankName")),
                    CStr(row("BankCode")), CStr(row("BankIBAN")),
                    CStr(row("BankVATName")), bankVATCode, " ", CInt(row("PriceGroup")), CDbl(row("Discount")),
                    partnerType, isVeryUsed, 1, CInt(row("GroupID")), 0,
                    CStr(row("CardNumber")), note1, note2, CInt(row("PaymentDays"))}

                ' A new partner has nothing stored yet, so the log takes its key values straight
                ' from the imported row.
                If mustLogData Then
                    action = TNomenclatureActionSource.Add
                    actionApi = "A"
                    partnerBulstat = CStr(row("Bulstat"))
                    partnerCode = CStr(row("Code"))
                    partnerName = CStr(row("Name"))
                End If
            End If

            ' Runs the UPDATE or INSERT chosen above, one statement per preview row.
            dbApplication.ExecuteNonQuery(sqlText, Attributes)

            ' logger
            ' write in the history of operations
            If mustLogData Then
                ' A new partner's ID is read with Identity("partners") right after its INSERT, so
                ' no other insert may run between the two.
                partnerId = If(CInt(row("NomenclatureID")) > 0, CInt(row("NomenclatureID")), dbApplication.Identity("partners"))
                ' The fields are added in a fixed order, ending with a constant 0, and passed with
                ' the partner's ID and name to the history entry.
                nomenclatureLogData.AddRange(New Object() {partnerCode, partnerName, row("MOL"),
                                     row("City"), row("Address"), row("Phone"),
                                     row("Fax"), row("Email"), row("VATNumber"),
                                     partnerBulstat, row("BankName"), row("BankIBAN"),
                                     row("PriceGroup"), row("Discount"), partnerType,
                                     row("CardNumber"), note1, note2, row("PaymentDays"),
                                     isVeryUsed, row("GroupID"), 0})

                ' One history entry is written per imported row, under the partners toolbar
                ' caption.
                partnersInstance.LogNomenclatureData(Resources.Dictionary.GetResource("strPartnersToolbar"), action, actionApi, partnerId, partnerName, nomenclatureLogData)
            End If
        Next
    End Sub

#End Region

#Region "Set headers's tooltip"

    ''' <summary>
    ''' Adds description for items parameters.
    ''' </summary>
    Private Sub AddItemsParameters()
        ' Rows are added in call order, each with a localized column name and Nothing as the
        ' second argument.
        AddParameterRow(Resources.Dictionary.GetResource("strColumnNameItemCode"), Nothing)
        AddParameterRow(Resources.Dictionary.GetResource("strColumnNameItem"), Nothing)
        AddParameterRow(Resources.Dictionary.GetResource("strColumnBarcode1"), Nothing)
        AddParameterRow(Resources.Dictionary.GetResource("strColumnBarcode2"), Nothing)
        AddParameterRow(Resources.Dictionary.GetResource("strColumnBarcode3"), Nothing)
        AddParameterRow(Resources.Dictionary.GetResource("strCatalog1"), Nothing)
        AddParameterRow(Resources.Dictionary.GetResource("strColumnCatalog2"), Nothing)
        AddParameterRow(Resources.Dictionary.GetResource("strColumnCatalog3"), Nothing)
        AddParameterRow(Resources.Dictionary.GetResource("strDescription"), Nothing)
        AddParameterRow(Resources.Dictionary.GetResource("strColumnMeasure1"), Nothing)
        AddParameterRow(Resources.Dictionary.GetResource("strColumnMeasure2"), Nothing)
        AddParameterRow(Resources.Dictionary.GetResource("strColumnRatio"), Nothing)
        AddParameterRow(Resources.Dictionary.GetResource("strColumnPriceIn"), Nothing)
        AddParameterRow(Resources.Dictionary.GetResource("strWholesalePrice"), Nothing)
        AddParameterRow(Resources.Dictionary.GetResource("strRetailPrice"), Nothing)
        AddParameterRow(Resources.Dictionary.GetResource("strPriceGroup2"), Nothing)
        AddParameterRow(Resources.Dictionary.GetResource("strPriceGroup3"), Nothing)
        AddParameterRow(Resources.Dictionary.GetResource("strPriceGroup4"), Nothing)
        AddParameterRow(Resources.Dictionary.GetResource("strPriceGroup5"), Nothing)
        AddParameterRow(Resources.Dictionary.GetResource("strPriceGroup6"), Nothing)
        AddParameterRow(Resources.Dictionary.GetResource("strPriceGroup7"), Nothing)
        AddParameterRow(Resources.Dictionary.GetResource("strPriceGroup8"), Nothing)
        AddParameterRow(Resources.Dictionary.GetResource("strPriceGroup9"), Nothing)
        AddParameterRow(Resources.Dictionary.GetResource("strColumnMinQtty"), Nothing)
        AddParameterRow(Resources.Dictionary.GetResource("strColumnNormalQtty"), Nothing)
        AddParameterRow(Resources.Dictionary.GetResource("strVATGroupExtended"), Nothing)
        AddParameterRow(Resources.Dictionary.GetResource("strIsItemVeryUsed"), Nothing)
        AddParameterRow(Resources.Dictionary.GetResource("strColumnDisplayName"), Nothing)
        ' The remaining rows reuse label-text resource keys instead of str keys.
        AddParameterRow(Resources.Dictionary.GetResource("lbMetro.Text"), Nothing)
        AddParameterRow(Resources.Dictionary.GetResource("lbBilla.Text"), Nothing)
        AddParameterRow(Resources.Dictionary.GetResource("lbKaufland.Text"), Nothing)
        AddParameterRow(Resources.Dictionary.GetResource("lbKarfur.Text"), Nothing)
        AddParameterRow(Resources.Dictionary.GetResource("lbBaumaks.Text"), Nothing)
        AddParameterRow(Resources.Dictionary.GetResource("lbHit.Text"), Nothing)
        AddParameterRow(Resources.Dictionary.GetResource("lbPiccadilly.Text"), Nothing)
        AddParameterRow(Resources.Dictionary.GetResource("lbPlus.Text"), Nothing)
        AddParameterRow(Resources.Dictionary.GetResource("lbMaxima.Text"), Nothing)
        AddParameterRow(Resources.Dictionary.GetResource("lbMercator.Text"), Nothing)
        AddParameterRow(Resources.Dictionary.GetResource("lbBricolage.Text"), Nothing)
        AddParameterRow(Resources.Dictionary.GetResource("lbPraktiker.Text"), Nothing)

        ' These captions name item keys. In InsertPartnersData the same boxes control Bulstat,
        ' Code and Company, where a checked box leaves that column unchanged on existing partners.
        chbKeyField1.Text = Resources.Dictionary.GetResource("strColumnNameBarcode")
        chbKeyField2.Text = Resources.Dictionary.GetResource("strColumnNameItemCode")
        chbKeyField3.Text = Resources.Dictionary.GetResource("strColumnNameItem")
    End Sub

#End Region

#End Region

#Region "Controls"
#End Region
End Class
End Namespace
