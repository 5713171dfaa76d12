' Fills one preview row per spreadsheet row when importing partners, taking column assignments
' from dtParameters and cell text from objWorksheet. FillPartnersData first tries to match the row
' to an existing partner through GetPartnerFromDatabase. On a match it loads that partner's stored
' values with GetRowDataForPartner. Each field then comes from its assigned column, or from the
' stored partner when no column is assigned, so unassigned fields keep their database values for
' matched rows. The returned ImportMode tells the caller whether the row adds a new partner or
' follows the mode chosen on the form. GetCellValueInteger and GetCellValueDouble turn empty cells
' into 0.
Imports xlsgen
Imports Telbebex.Common.Language
Imports Telbebex.Common.CommonModule
Imports Telbebex.Common.Message
Imports Telbebex.Common.Forms
Imports Telbebex.Common.FileOperations
Imports Telbebex.Common
Imports Telbebex.Controls
Imports Telbebex.Data
Imports Telbebex.Data.Interfaces
Imports Telbebex.Data.Nomenclature
Imports Telbebex.Reports
Imports Telbebex.ReportsCore
Imports System.Management
Imports Telbebex.Data.Helpers

Namespace WarehousePro
Partial Public Class ImportListsForm
    Inherits Telbebex.Controls.MIForm

#Region "Members"

#End Region

#Region "Partners Functions"

    ''' <summary>
    ''' Every field follows one pattern. The parameter row's Value names a column; if it is
    ''' non-empty, the cell at rowNumber in that column is copied. Otherwise the existing partner's
    ''' value is used when one was found, and otherwise the field is left as drPreview already had
    ''' it. Parameter rows are addressed relative to m_rowIndices.Name and m_rowIndices.LastRow, so
    ''' the order of rows in dtParameters must match these offsets. Returns Add when no partner was
    ''' found or when the form mode is not Add, Replace or Ignore.
    ''' </summary>
    Private Function FillPartnersData(ByVal rowNumber As Integer, ByRef drPreview As DataRow) As ImportMode
        Dim strColumnParameter As String = ""
        Dim rowOffset As Integer = 0
        Dim nativeLang As String = config.Language
        Dim partnerID As Integer = 0
        Dim partnerRowData As Hashtable = Nothing
        Dim currentImportMode As ImportMode = Me.GetImportMode
        Dim tempImportMode As ImportMode
        ' Reset to 0 so that a row with no matching partner, or one where no lookup runs, is
        ' marked as not tied to an existing record.
        drPreview.Item("NomenclatureID") = 0

        ' Stays Add unless a matching partner is found below; a match switches the result to the
        ' form's own mode.
        tempImportMode = ImportMode.Add

        ' The existing partner is looked up in every mode, so that Ignore can leave it as it is.
        If currentImportMode = ImportMode.Add OrElse currentImportMode = ImportMode.Replace OrElse currentImportMode = ImportMode.Ignore Then
            ' These key values are used only for the lookup; the same columns are read again
            ' further down to fill the preview.
            Dim BULSTAT As String = String.Empty
            Dim code As String = String.Empty
            Dim name As String = String.Empty

            'BULSTAT
            strColumnParameter = dtParameters.Rows(m_rowIndices.Name + 7).Item("Value").ToString().Trim()
            If strColumnParameter <> String.Empty Then
                ' BULSTAT is passed on as read, while Code and Name are trimmed;
                ' GetPartnerFromDatabase trims BULSTAT only for its emptiness test.
                BULSTAT = objWorksheet.Label(rowNumber, Me.GetColumnNumber(strColumnParameter))
            End If

            'Code
            strColumnParameter = dtParameters.Rows(m_rowIndices.LastRow + 2).Item("Value").ToString().Trim()
            If strColumnParameter <> String.Empty Then
                code = objWorksheet.Label(rowNumber, Me.GetColumnNumber(strColumnParameter)).Trim()
            End If

            'Name
            strColumnParameter = dtParameters.Rows(m_rowIndices.Name).Item("Value").ToString().Trim()
            name = objWorksheet.Label(rowNumber, Me.GetColumnNumber(strColumnParameter)).Trim()

            ' Each checkbox enables one key: 1 for BULSTAT, 2 for Code, 3 for Name. Every enabled
            ' key with a non-blank value must match. If no key qualifies, the result is 0 and the
            ' row is treated as new.
            partnerID = Me.GetPartnerFromDatabase(chbKeyField1.Checked, BULSTAT, Me.chbKeyField2.Checked, code, Me.chbKeyField3.Checked, name)
            drPreview.Item("NomenclatureID") = partnerID

            ' partnerRowData is filled only here, so each later ElseIf partnerID > 0 branch relies
            ' on this load having happened.
            If partnerID > 0 Then
                tempImportMode = currentImportMode
                partnerRowData = GetRowDataForPartner(partnerID)
            End If
        End If

        'Group
        strColumnParameter = dtParameters.Rows(m_rowIndices.LastRow + 1).Item("Value").ToString().Trim()
        If strColumnParameter <> String.Empty Then
            ' A group path from the sheet is resolved through GetGroupItem under the partners
            ' category. The preview keeps IsNewGroup and the raw GroupPath alongside the resolved
            ' ID and name.
            Dim groupPath As String = objWorksheet.Label(rowNumber, Me.GetColumnNumber(strColumnParameter))
            Dim importGroup As TGroupItem = Me.GetGroupItem("partners", groupPath)
            drPreview("GroupID") = importGroup.GroupID
            drPreview("Group") = importGroup.GroupName
            drPreview("IsNewGroup") = importGroup.IsNewGroup
            drPreview("GroupPath") = groupPath
        ElseIf partnerID > 0 Then
            ' Without a group column, an existing partner keeps its stored group. Its display name
            ' is fetched from partnersgroups only when the preview table has a Group column.
            drPreview("GroupID") = partnerRowData.Item("GroupID")
            If dtPreview.Columns.Contains("Group") Then
                drPreview("Group") = dbApplication.ExecuteScalar("SELECT Name FROM partnersgroups WHERE ID = " & CInt(drPreview.Item("GroupID")))
            End If
        End If

        'Code
        strColumnParameter = dtParameters.Rows(m_rowIndices.LastRow + 2).Item("Value").ToString().Trim()
        If strColumnParameter <> String.Empty Then
            ' Written untrimmed, unlike the trimmed copy used for the lookup above.
            drPreview.Item("Code") = objWorksheet.Label(rowNumber, Me.GetColumnNumber(strColumnParameter))
        ElseIf partnerID > 0 Then
            drPreview.Item("Code") = partnerRowData.Item("Code")
        End If

        'Name
        strColumnParameter = dtParameters.Rows(m_rowIndices.Name).Item("Value").ToString().Trim()
        If strColumnParameter <> String.Empty Then
            drPreview.Item("Name") = objWorksheet.Label(rowNumber, Me.GetColumnNumber(strColumnParameter))
        ElseIf partnerID > 0 Then
            ' The stored name lives in the Company column, and Name2 below falls back to Company2.
            drPreview.Item("Name") = partnerRowData.Item("Company")
        End If

        'MOL
        strColumnParameter = dtParameters.Rows(m_rowIndices.Name + 1).Item("Value").ToString().Trim()
        If strColumnParameter <> String.Empty Then
            drPreview.Item("MOL") = objWorksheet.Label(rowNumber, Me.GetColumnNumber(strColumnParameter))
        ElseIf partnerID > 0 Then
            drPreview.Item("MOL") = partnerRowData.Item("MOL")
        End If

        'Address
        '-------
        '- City
        strColumnParameter = dtParameters.Rows(m_rowIndices.Name + 2).Item("Value").ToString().Trim()
        If strColumnParameter <> String.Empty Then
            drPreview.Item("City") = objWorksheet.Label(rowNumber, Me.GetColumnNumber(strColumnParameter))
        ElseIf partnerID > 0 Then
            drPreview.Item("City") = partnerRowData.Item("City")
        End If

        '- Address
        strColumnParameter = dtParameters.Rows(m_rowIndices.Name + 3).Item("Value").ToString().Trim()
        If strColumnParameter <> String.Empty Then
            drPreview.Item("Address") = objWorksheet.Label(rowNumber, Me.GetColumnNumber(strColumnParameter))
        ElseIf partnerID > 0 Then
            drPreview.Item("Address") = partnerRowData.Item("Address")
        End If

        'Phone
        strColumnParameter = dtParameters.Rows(m_rowIndices.Name + 4).Item("Value").ToString().Trim()
        If strColumnParameter <> String.Empty Then
            drPreview.Item("Phone") = objWorksheet.Label(rowNumber, Me.GetColumnNumber(strColumnParameter))
        ElseIf partnerID > 0 Then
            drPreview.Item("Phone") = partnerRowData.Item("Phone")
        End If

        'Fax
        strColumnParameter = dtParameters.Rows(m_rowIndices.Name + 5).Item("Value").ToString().Trim()
        If strColumnParameter <> String.Empty Then
            drPreview.Item("Fax") = objWorksheet.Label(rowNumber, Me.GetColumnNumber(strColumnParameter))
        ElseIf partnerID > 0 Then
            drPreview.Item("Fax") = partnerRowData.Item("Fax")
        End If

        'Email
        strColumnParameter = dtParameters.Rows(m_rowIndices.Name + 6).Item("Value").ToString().Trim()
        If strColumnParameter <> String.Empty Then
            drPreview.Item("Email") = objWorksheet.Label(rowNumber, Me.GetColumnNumber(strColumnParameter))
        ElseIf partnerID > 0 Then
            drPreview.Item("Email") = partnerRowData.Item("Email")
        End If

        'Bulstat
        strColumnParameter = dtParameters.Rows(m_rowIndices.Name + 7).Item("Value").ToString().Trim()
        If strColumnParameter <> String.Empty Then
            drPreview.Item("Bulstat") = objWorksheet.Label(rowNumber, Me.GetColumnNumber(strColumnParameter))
        ElseIf partnerID > 0 Then
            drPreview.Item("Bulstat") = partnerRowData.Item("Bulstat")
        End If

        '/BulVat/
        '---------
        rowOffset = m_rowIndices.Name + 7
        ' BankVATName exists only for Kazakhstan (its BIN row) and uses parameter row Name + 8. That moves
        ' rowOffset one row further, so every later field shifts down by one row. Example: with
        ' Name at 10, VATNumber is read from row 18 for other countries and from row 19 for
        ' Kazakhstan.
        Select Case config.Country
            Case Telbebex.Common.CommonModule.TCountry.Kazakhstan
                'BankVATName
                strColumnParameter = dtParameters.Rows(m_rowIndices.Name + 8).Item("Value").ToString().Trim()
                If strColumnParameter <> String.Empty Then
                    drPreview.Item("BankVATName") = objWorksheet.Label(rowNumber, Me.GetColumnNumber(strColumnParameter))
                ElseIf partnerID > 0 Then
                    drPreview.Item("BankVATName") = partnerRowData.Item("BankVATName")
                End If
                rowOffset = m_rowIndices.Name + 8
        End Select

        'VATNumber
        strColumnParameter = dtParameters.Rows(rowOffset + 1).Item("Value").ToString().Trim()
        If strColumnParameter <> String.Empty Then
            drPreview.Item("VATNumber") = objWorksheet.Label(rowNumber, Me.GetColumnNumber(strColumnParameter))
        ElseIf partnerID > 0 Then
            ' The stored counterparts differ in name from the preview fields: VATNumber comes from
            ' TaxNo here, and BankIBAN from BankAcct below.
            drPreview.Item("VATNumber") = partnerRowData.Item("TaxNo")
        End If

        'BankName
        strColumnParameter = dtParameters.Rows(rowOffset + 2).Item("Value").ToString().Trim()
        If strColumnParameter <> String.Empty Then
            drPreview.Item("BankName") = objWorksheet.Label(rowNumber, Me.GetColumnNumber(strColumnParameter))
        ElseIf partnerID > 0 Then
            drPreview.Item("BankName") = partnerRowData.Item("BankName")
        End If

        'BankCode
        strColumnParameter = dtParameters.Rows(rowOffset + 3).Item("Value").ToString().Trim()
        If strColumnParameter <> String.Empty Then
            drPreview.Item("BankCode") = objWorksheet.Label(rowNumber, Me.GetColumnNumber(strColumnParameter))
        ElseIf partnerID > 0 Then
            drPreview.Item("BankCode") = partnerRowData.Item("BankCode")
        End If

        'BankIBAN
        strColumnParameter = dtParameters.Rows(rowOffset + 4).Item("Value").ToString().Trim()
        If strColumnParameter <> String.Empty Then
            drPreview.Item("BankIBAN") = objWorksheet.Label(rowNumber, Me.GetColumnNumber(strColumnParameter))
        ElseIf partnerID > 0 Then
            drPreview.Item("BankIBAN") = partnerRowData.Item("BankAcct")
        End If

        'PriceGroup
        strColumnParameter = dtParameters.Rows(rowOffset + 5).Item("Value").ToString().Trim()
        If strColumnParameter <> String.Empty Then
            ' Cell text goes through GetPriceGroupValue, while an existing partner's PriceGroup is
            ' copied without conversion.
            drPreview.Item("PriceGroup") = GetPriceGroupValue(objWorksheet.Label(rowNumber, Me.GetColumnNumber(strColumnParameter)))
        ElseIf partnerID > 0 Then
            drPreview.Item("PriceGroup") = partnerRowData.Item("PriceGroup")
        End If
        'Discount
        strColumnParameter = dtParameters.Rows(rowOffset + 6).Item("Value").ToString().Trim()
        If strColumnParameter <> String.Empty Then
            ' GetCellValueDouble returns 0 for an empty cell. An assigned but blank Discount
            ' column therefore sets 0 rather than keeping the stored discount.
            drPreview.Item("Discount") = Me.GetCellValueDouble(rowNumber, Me.GetColumnNumber(strColumnParameter))
        ElseIf partnerID > 0 Then
            drPreview.Item("Discount") = partnerRowData.Item("Discount")
        End If
        'IsVeryUsed
        strColumnParameter = dtParameters.Rows(rowOffset + 7).Item("Value").ToString().Trim()
        If strColumnParameter <> String.Empty Then
            drPreview.Item("IsVeryUsed") = GetIsVeryUsedValue(objWorksheet.Label(rowNumber, Me.GetColumnNumber(strColumnParameter)))
        ElseIf partnerID > 0 Then
            ' Both the sheet text and the stored value pass through GetIsVeryUsedValue, so either
            ' source yields the same converted form.
            drPreview.Item("IsVeryUsed") = GetIsVeryUsedValue(CStr(partnerRowData.Item("IsVeryUsed")))
        End If

        'PaymentDays
        strColumnParameter = dtParameters.Rows(rowOffset + 8).Item("Value").ToString().Trim()
        If strColumnParameter <> String.Empty Then
            ' As with Discount, a blank cell in an assigned PaymentDays column gives 0, not the
            ' stored value.
            drPreview.Item("PaymentDays") = Me.GetCellValueInteger(rowNumber, Me.GetColumnNumber(strColumnParameter))
        ElseIf partnerID > 0 Then
            drPreview.Item("PaymentDays") = CInt(partnerRowData.Item("PaymentDays"))
        End If

        'CardNumber
        strColumnParameter = dtParameters.Rows(rowOffset + 9).Item("Value").ToString().Trim()
        If strColumnParameter <> String.Empty Then
            drPreview.Item("CardNumber") = objWorksheet.Label(rowNumber, Me.GetColumnNumber(strColumnParameter))
        ElseIf partnerID > 0 Then
            drPreview.Item("CardNumber") = CStr(partnerRowData.Item("CardNumber"))
        End If

        'Partner Type
        strColumnParameter = dtParameters.Rows(rowOffset + 10).Item("Value").ToString().Trim()
        If strColumnParameter <> String.Empty Then
            ' The same cell text fills two fields. PartnerTypeDatabase gets it unchanged, and
            ' PartnerTypePreview gets the result of GetPartnerTypeValue; the stored Type is
            ' treated the same way.
            drPreview.Item("PartnerTypeDatabase") = objWorksheet.Label(rowNumber, Me.GetColumnNumber(strColumnParameter))
            drPreview.Item("PartnerTypePreview") = Me.GetPartnerTypeValue(objWorksheet.Label(rowNumber, Me.GetColumnNumber(strColumnParameter)))
        ElseIf partnerID > 0 Then
            drPreview.Item("PartnerTypeDatabase") = partnerRowData.Item("Type")
            drPreview.Item("PartnerTypePreview") = Me.GetPartnerTypeValue(CStr(partnerRowData.Item("Type")))
        End If

        '********** Name2 **********
        strColumnParameter = dtParameters.Rows(rowOffset + 11).Item("Value").ToString().Trim()
        If strColumnParameter <> String.Empty Then
            drPreview.Item("Name2") = objWorksheet.Label(rowNumber, Me.GetColumnNumber(strColumnParameter))

        ElseIf partnerID > 0 Then
            drPreview.Item("Name2") = CStr(partnerRowData.Item("Company2"))
        End If

        ' A blank Name2 falls back to Name, so Name must already be filled at this point. Example:
        ' with no Name2 column and no existing partner, a field still holding DBNull gives an
        ' empty string here, so Name2 becomes a copy of Name.
        If drPreview.Item("Name2").ToString().Trim() = String.Empty Then
            drPreview("Name2") = drPreview("Name")
        End If

        '********** MOL2 **********
        strColumnParameter = dtParameters.Rows(rowOffset + 12).Item("Value").ToString().Trim()
        If strColumnParameter <> String.Empty Then
            drPreview.Item("MOL2") = objWorksheet.Label(rowNumber, Me.GetColumnNumber(strColumnParameter))

        ElseIf partnerID > 0 Then
            drPreview.Item("MOL2") = CStr(partnerRowData.Item("MOL2"))
        End If

        ' Same fallback rule as Name2. MOL2, City2, Address2 and Phone2 each copy their primary
        ' field when they are blank after trimming, which relies on the primary fields being
        ' filled earlier.
        If drPreview.Item("MOL2").ToString().Trim() = String.Empty Then
            drPreview.Item("MOL2") = drPreview.Item("MOL")
        End If

        '********** City2 **********
        strColumnParameter = dtParameters.Rows(rowOffset + 13).Item("Value").ToString().Trim()
        If strColumnParameter <> String.Empty Then
            drPreview.Item("City2") = objWorksheet.Label(rowNumber, Me.GetColumnNumber(strColumnParameter))

        ElseIf partnerID > 0 Then
            drPreview.Item("City2") = CStr(partnerRowData.Item("City2"))
        End If

        If drPreview.Item("City2").ToString().Trim() = String.Empty Then
            drPreview.Item("City2") = drPreview.Item("City")
        End If

        '********** Address2 **********
        strColumnParameter = dtParameters.Rows(rowOffset + 14).Item("Value").ToString().Trim()
        If strColumnParameter <> String.Empty Then
            drPreview.Item("Address2") = objWorksheet.Label(rowNumber, Me.GetColumnNumber(strColumnParameter))

        ElseIf partnerID > 0 Then
            drPreview.Item("Address2") = CStr(partnerRowData.Item("Address2"))
        End If

        If drPreview.Item("Address2").ToString().Trim() = String.Empty Then
            drPreview.Item("Address2") = drPreview.Item("Address")
        End If

        '********** Phone2 **********
        strColumnParameter = dtParameters.Rows(rowOffset + 15).Item("Value").ToString().Trim()
        If strColumnParameter <> String.Empty Then
            drPreview.Item("Phone2") = objWorksheet.Label(rowNumber, Me.GetColumnNumber(strColumnParameter))

        ElseIf partnerID > 0 Then
            drPreview.Item("Phone2") = CStr(partnerRowData.Item("Phone2"))
        End If

        If drPreview.Item("Phone2").ToString().Trim() = String.Empty Then
            drPreview.Item("Phone2") = drPreview.Item("Phone")
        End If

        'IMPORT FOR OTHER COUNTRIES
        Select Case config.Country
            ' Country-specific extras continue from rowOffset + 16. Romania reads UserField1 and
            ' UserField2 first, so its BankVATCode column sits at rowOffset + 18. Bulgaria,
            ' Russia, Spain and Vietnam read BankVATCode at rowOffset + 16.
            Case Telbebex.Common.CommonModule.TCountry.Romania
                'UserField1
                strColumnParameter = dtParameters.Rows(rowOffset + 16).Item("Value").ToString().Trim()
                If strColumnParameter <> String.Empty Then
                    drPreview.Item("UserField1") = objWorksheet.Label(rowNumber, Me.GetColumnNumber(strColumnParameter))
                ElseIf partnerID > 0 Then
                    drPreview.Item("UserField1") = CStr(partnerRowData.Item("UserField1"))
                End If

                'UserField2
                strColumnParameter = dtParameters.Rows(rowOffset + 17).Item("Value").ToString().Trim()
                If strColumnParameter <> String.Empty Then
                    drPreview.Item("UserField2") = objWorksheet.Label(rowNumber, Me.GetColumnNumber(strColumnParameter))
                ElseIf partnerID > 0 Then
                    drPreview.Item("UserField2") = CStr(partnerRowData.Item("UserField2"))
                End If

                'BankVATCode
                strColumnParameter = dtParameters.Rows(rowOffset + 18).Item("Value").ToString().Trim()
                If strColumnParameter <> String.Empty Then
                    Dim cellType As enumDataType = objWorksheet.CellType(rowNumber, Me.GetColumnNumber(strColumnParameter))
                    ' A date-typed cell is stored as dd.MM.yyyy text. The serial is read as a
                    ' whole-day Integer through GetCellValueInteger, and DateTime.FromOADate turns
                    ' it into a date. Any other cell type is copied as its label text.
                    If cellType = enumDataType.DATETIME Then
                        drPreview.Item("UserField3") = DateTime.FromOADate(Me.GetCellValueInteger(rowNumber, Me.GetColumnNumber(strColumnParameter))).ToString("dd.MM.yyyy")
                    Else
                        drPreview.Item("UserField3") = objWorksheet.Label(rowNumber, Me.GetColumnNumber(strColumnParameter))
                    End If
                ElseIf partnerID > 0 Then
                    ' The stored BankVATCode fills UserField3, the same preview field that the
                    ' sheet value goes to.
                    drPreview.Item("UserField3") = CStr(partnerRowData.Item("BankVATCode"))
                End If

            Case Telbebex.Common.CommonModule.TCountry.Bulgaria, Telbebex.Common.CommonModule.TCountry.Russia, _
                Telbebex.Common.CommonModule.TCountry.Spain, Telbebex.Common.CommonModule.TCountry.Vietnam
                'BankVATCode
                strColumnParameter = dtParameters.Rows(rowOffset + 16).Item("Value").ToString().Trim()
                If strColumnParameter <> String.Empty Then
                    Dim cellType As enumDataType = objWorksheet.CellType(rowNumber, Me.GetColumnNumber(strColumnParameter))
                    If cellType = enumDataType.DATETIME Then
                        drPreview.Item("UserField3") = DateTime.FromOADate(Me.GetCellValueInteger(rowNumber, Me.GetColumnNumber(strColumnParameter))).ToString("dd.MM.yyyy")
                    Else
                        drPreview.Item("UserField3") = objWorksheet.Label(rowNumber, Me.GetColumnNumber(strColumnParameter))
                    End If
                ElseIf partnerID > 0 Then
                    drPreview.Item("UserField3") = CStr(partnerRowData.Item("BankVATCode"))
                End If

            ' These countries import only UserField1 and UserField2; BankVATCode is not read for
            ' them.
            Case Telbebex.Common.CommonModule.TCountry.UK, Telbebex.Common.CommonModule.TCountry.USA, _
               Telbebex.Common.CommonModule.TCountry.Lithuania, Telbebex.Common.CommonModule.TCountry.SaudiArabia
                'UserField1
                strColumnParameter = dtParameters.Rows(rowOffset + 16).Item("Value").ToString().Trim()
                If strColumnParameter <> String.Empty Then
                    drPreview.Item("UserField1") = objWorksheet.Label(rowNumber, Me.GetColumnNumber(strColumnParameter))
                ElseIf partnerID > 0 Then
                    drPreview.Item("UserField1") = CStr(partnerRowData.Item("UserField1"))
                End If

                'UserField2
                strColumnParameter = dtParameters.Rows(rowOffset + 17).Item("Value").ToString().Trim()
                If strColumnParameter <> String.Empty Then
                    drPreview.Item("UserField2") = objWorksheet.Label(rowNumber, Me.GetColumnNumber(strColumnParameter))
                ElseIf partnerID > 0 Then
                    drPreview.Item("UserField2") = CStr(partnerRowData.Item("UserField2"))
                End If
            ' China, Croatia, Cyprus and Hungary read nothing beyond Phone2, and neither does any
            ' country that is not listed in this Select.
            Case Telbebex.Common.CommonModule.TCountry.China
            Case Telbebex.Common.CommonModule.TCountry.Croatia
            Case Telbebex.Common.CommonModule.TCountry.Cyprus
            Case Telbebex.Common.CommonModule.TCountry.Hungary
        End Select


        Return tempImportMode
    End Function

    ''' <summary>
    ''' Reads a cell as an Integer. The label is checked first, so an empty cell yields 0 without
    ''' calling Number.
    ''' </summary>
    Private Function GetCellValueInteger(ByVal rowNumber As Integer, ByVal columnNumber As Integer) As Integer
        Dim integerValue As Integer = 0
        If Not String.IsNullOrEmpty(objWorksheet.Label(rowNumber, columnNumber)) Then
            integerValue = objWorksheet.Number(rowNumber, columnNumber)
        End If
        Return integerValue
    End Function

    ''' <summary>
    ''' Double counterpart of GetCellValueInteger: empty label text gives 0, otherwise the cell's
    ''' Float value is returned.
    ''' </summary>
    Private Function GetCellValueDouble(ByVal rowNumber As Integer, ByVal columnNumber As Integer) As Double
        Dim doubleValue As Double = 0
        If Not String.IsNullOrEmpty(Me.objWorksheet.Label(rowNumber, columnNumber)) Then
            doubleValue = objWorksheet.Float(rowNumber, columnNumber)
        End If
        Return doubleValue
    End Function

    ''' <summary>
    ''' Loads one partner's stored fields into a Hashtable keyed by the column names the reader
    ''' returns; FillPartnersData uses these as fallbacks. An unknown ID gives an empty table. A
    ''' second row for the same ID would make Hashtable.Add throw on a repeated key.
    ''' </summary>
    Private Function GetRowDataForPartner(ByVal partnerID As Integer) As Hashtable
        Dim selectCommand As String = ""
        Dim partnerReader As IDataReader = Nothing
        Dim returnHashtable As New Hashtable
        selectCommand = "SELECT GroupID, Code, Company, Company2, MOL, City, Address, Phone, Fax, Email, Bulstat, TaxNo, BankName, BankCode, BankAcct, Discount, IsVeryUsed," & _
        " PriceGroup, PaymentDays, CardNumber, [Type], BankVATCode, BankVATName FROM partners WHERE ID = ?"
        partnerReader = dbApplication.ExecuteReader(selectCommand, partnerID)
        While partnerReader.Read()
            For i As Integer = 0 To partnerReader.FieldCount - 1
                returnHashtable.Add(partnerReader.GetName(i), partnerReader.GetValue(i))
            Next
        End While
        partnerReader.Close()
        Return returnHashtable
    End Function

    ''' <summary>
    ''' Returns a single column from one partner's row. fieldName becomes part of the SELECT list,
    ''' so it must name a column of partners.
    ''' </summary>
    Private Function GetPartnerFieldValueByID(ByVal fieldName As String, ByVal partnerID As Integer) As Object
        Return dbApplication.ExecuteScalar("SELECT " & fieldName & " FROM partners WHERE ID = " & partnerID)
    End Function

    ''' <summary>
    ''' Builds an ID query from only the enabled keys that have non-blank values, joined with AND.
    ''' Example: with keys 1 and 3 enabled, BULSTAT "123" and name "Alpha", the query ends with "AND
    ''' Bulstat = ? AND Company = ?" and the parameters are {"123", "Alpha"}. The parameter order
    ''' must follow the order in which the conditions were appended.
    ''' </summary>
    Private Function GetPartnerFromDatabase(ByVal keyBULSTAT As Boolean, ByVal BULSTAT As String, ByVal keyCode As Boolean, ByVal code As String, ByVal keyName As Boolean, ByVal name As String) As Integer
        Dim paramList As New ArrayList
        ' WHERE 1 = 1 lets each condition be appended with a leading AND, whichever keys are
        ' active.
        Dim selectCommand As String = "SELECT ID FROM partners WHERE 1 = 1"
        If keyBULSTAT AndAlso BULSTAT.Trim <> String.Empty Then
            selectCommand &= " AND Bulstat = ?"
            paramList.Add(BULSTAT)
        End If
        If keyCode AndAlso code.Trim <> String.Empty Then
            selectCommand &= " AND Code = ?"
            paramList.Add(code)
        End If
        If keyName AndAlso name.Trim <> String.Empty Then
            selectCommand &= " AND Company = ?"
            paramList.Add(name)
        End If

        ' With no usable key the query is not run, so an unfiltered SELECT never returns an
        ' arbitrary partner's ID.
        If paramList.Count = 0 Then
            Return 0
        End If

        Dim queryResult As Object = dbApplication.ExecuteScalar(selectCommand, paramList.ToArray)
        ' No matching row gives Nothing, which maps to 0; FillPartnersData treats 0 as no existing
        ' partner.
        If queryResult IsNot Nothing Then
            Return CInt(queryResult)
        Else
            Return 0
        End If

    End Function

#End Region

End Class
End Namespace
