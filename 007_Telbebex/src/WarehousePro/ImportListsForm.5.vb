' Sets up partner import for the import form: one routine lists the partner fields a user can map
' from the source file, and the other creates the matching data columns and preview columns.
' AddPartnersParameters appends labelled parameter rows in a fixed order, with identification and
' trailing fields varying by config.Country, and it relabels the three key-field check boxes.
' AddPartnersColumns then reads dtParameters back by position, relative to m_rowIndices.LastRow,
' m_rowIndices.Name and a VAT row index. Both routines must therefore see the same country and the
' same row order. Nearly every data column is created whether or not it is mapped, but a preview
' column appears only for a parameter whose Value is non-blank.
Imports Telbebex.Common.CommonModule
Imports Telbebex.Common.CommonFunctionsModule
Imports Telbebex.CommonDatabase.EnterpriseDB
Imports Telbebex.CommonDatabase.EnterpriseDBModule.Parameters
Imports Telbebex.CommonDatabase.EnterpriseDBModule.GenerateDatabase
Imports Telbebex.WarehouseDatabase.EnterprisePRODB

Namespace WarehousePro
Partial Public Class ImportListsForm
    Inherits Telbebex.Controls.MIForm

#Region " Private Fields "

#End Region

#Region " Parameters and Columns Assignment "

    ''' <summary>
    ''' Adds one parameter row per importable partner field, each labelled from the resource
    ''' dictionary and with no value yet. AddPartnersColumns relies on the position of each row, so
    ''' inserting, removing or reordering a row here shifts every later offset there.
    ''' </summary>
    Private Sub AddPartnersParameters()

        '************** Partners Parameters Name & Position ********************
        '
        AddParameterRow(Resources.Dictionary.GetResource("strCode"), Nothing)
        AddParameterRow(Resources.Dictionary.GetResource("strCompany"), Nothing)
        AddParameterRow(Resources.Dictionary.GetResource("strRPTMRP"), Nothing)
        AddParameterRow(Resources.Dictionary.GetResource("strCity"), Nothing)
        AddParameterRow(Resources.Dictionary.GetResource("strAddress"), Nothing)
        AddParameterRow(Resources.Dictionary.GetResource("strPhone"), Nothing)
        AddParameterRow(Resources.Dictionary.GetResource("strColumnFax"), Nothing)
        AddParameterRow(Resources.Dictionary.GetResource("strEmail"), Nothing)

        ' Kazakhstan gets three identification rows instead of two. This extra row is why
        ' AddPartnersColumns moves its VAT index one further for that country.
        Select Case config.Country
            Case Common.CommonModule.TCountry.Kazakhstan
                AddParameterRow(Resources.Dictionary.GetResource("strKazakhstanRNN"), Nothing)
                AddParameterRow(Resources.Dictionary.GetResource("strKazakhstanBIN"), Nothing)
                AddParameterRow(Resources.Dictionary.GetResource("strKazakhstanVATCertificate"), Nothing)
            Case Else
                AddParameterRow(Resources.Dictionary.GetResource("strIdentNumber"), Nothing)
                AddParameterRow(Resources.Dictionary.GetResource("strVATNumber"), Nothing)
        End Select

        ' From here on, AddPartnersColumns reads rows as offsets from its VAT index: bank name +2,
        ' bank code +3, account +4, price group +5, discount +6, very-used flag +7, days +8.
        AddParameterRow(Resources.Dictionary.GetResource("strBankName"), Nothing)
        AddParameterRow(Resources.Dictionary.GetResource("strRPTBankCode"), Nothing)
        AddParameterRow(Resources.Dictionary.GetResource("strRPTAccount"), Nothing)
        AddParameterRow(Resources.Dictionary.GetResource("strPriceGroup"), Nothing)
        AddParameterRow(Resources.Dictionary.GetResource("strColumnDiscount"), Nothing)
        AddParameterRow(Resources.Dictionary.GetResource("strIsPartnerVeryUsed"), Nothing)
        AddParameterRow(Resources.Dictionary.GetResource("lblDays.Text"), Nothing)

        ' Card number is read at +9, type at +10, and the five display fields at +11 to +15.
        AddParameterRow(Resources.Dictionary.GetResource("lblCardNo.Text"), Nothing)
        AddParameterRow(Resources.Dictionary.GetResource("strType"), Nothing)
        AddParameterRow(Resources.Dictionary.GetResource("strColumnDisplayCompany"), Nothing)
        AddParameterRow(Resources.Dictionary.GetResource("strColumnDisplayMOL"), Nothing)
        AddParameterRow(Resources.Dictionary.GetResource("strColumnDisplayCity"), Nothing)
        AddParameterRow(Resources.Dictionary.GetResource("strColumnDisplayAddress"), Nothing)
        AddParameterRow(Resources.Dictionary.GetResource("strColumnDisplayPhone"), Nothing)

        ' Trailing rows differ by country and feed the three user fields from offset +16 onward.
        ' Countries not listed here add none, so their user fields get no preview.
        Select Case config.Country
            Case Common.CommonModule.TCountry.Bulgaria
                'Да имаме проверка ако не са посочени не се смятат за импорт
                AddParameterRow(Resources.Dictionary.GetResource("lblNote1.Text"), Nothing)
                AddParameterRow(Resources.Dictionary.GetResource("lblNote2.Text"), Nothing)
                AddParameterRow(Resources.Dictionary.GetResource("lblBirthday.Text"), Nothing)

            ' A single birthday row lands at +16 and is shown as UserField3, not UserField1.
            Case Common.CommonModule.TCountry.Belarus, _
                Common.CommonModule.TCountry.Moldova, _
                Common.CommonModule.TCountry.Ukraine
                AddParameterRow(Resources.Dictionary.GetResource("lblBirthday.Text"), Nothing)
            ' Occupation is read at +16 as UserField1, and the second note is read at +17 as
            ' UserField2.
            Case Common.CommonModule.TCountry.Latvia
                AddParameterRow(Resources.Dictionary.GetResource("strOccupation"), Nothing)
                AddParameterRow(Resources.Dictionary.GetResource("lblNote2.Text"), Nothing)
                'Latvia - почти същите като за Книжния файл + Occupation 
            Case Common.CommonModule.TCountry.Kazakhstan
                'Да имаме проверка ако не са посочени не се смятат за импорт
                AddParameterRow(Resources.Dictionary.GetResource("lblBirthday.Text"), Nothing)

            ' The two note rows map to UserField1 and UserField2 at +16 and +17.
            Case Common.CommonModule.TCountry.Germany, _
                Common.CommonModule.TCountry.Austria, _
                Common.CommonModule.TCountry.Greece
                'Да имаме проверка ако не са посочени не се смятат за импорт
                AddParameterRow(Resources.Dictionary.GetResource("lblNote1.Text"), Nothing)
                AddParameterRow(Resources.Dictionary.GetResource("lblNote2.Text"), Nothing)

        End Select

        ' Relabels the key-field check boxes from the same resource keys as the identification,
        ' code and company rows. This happens even for Kazakhstan, where no strIdentNumber row is
        ' added.
        chbKeyField1.Text = Resources.Dictionary.GetResource("strIdentNumber")
        chbKeyField2.Text = Resources.Dictionary.GetResource("strCode")
        chbKeyField3.Text = Resources.Dictionary.GetResource("strCompany")
    End Sub

    ''' <summary>
    ''' Creates the partner import table's columns and, for each mapped field, a preview column
    ''' headed by that parameter's Param text. A parameter counts as mapped when its Value, trimmed,
    ''' is non-empty. A DBNull value gives an empty string through ToString, so it counts as
    ''' unmapped. Data columns carry defaults for unmapped fields, such as -1 for GroupID.
    ''' </summary>
    Private Sub AddPartnersColumns()
        'new columns
        AddDataColumn("GroupID", GetType(Integer), -1)
        AddDataColumn("IsNewGroup", GetType(Boolean), False)
        AddDataColumn("GroupPath", GetType(String), String.Empty)
        ' The group row sits just after m_rowIndices.LastRow, and the code row comes after that.
        ' Unlike the other fields, the Group data column exists only when the group is mapped, so
        ' code reading it cannot assume the column is there.
        If Not (dtParameters.Rows(m_rowIndices.LastRow + 1)("Value").ToString.Trim = String.Empty) Then
            AddDataColumn("Group", GetType(String), String.Empty)
            AddPreviewColumn("Group", dtParameters.Rows(m_rowIndices.LastRow + 1)("Param").ToString, 160)
        End If
        AddDataColumn("Code", GetType(String), String.Empty)
        If Not (dtParameters.Rows(m_rowIndices.LastRow + 2)("Value").ToString.Trim = String.Empty) Then
            AddPreviewColumn("Code", dtParameters.Rows(m_rowIndices.LastRow + 2)("Param").ToString, 50)
        End If
        AddDataColumn("Name", GetType(String), String.Empty)
        ' Name always gets a preview column, without a check of its Value. The next fields are
        ' read at Name+1 to Name+7, matching the order of the rows that follow strCompany in
        ' AddPartnersParameters. Name+7 is the first identification row, stored as Bulstat.
        AddPreviewColumn("Name", dtParameters.Rows(m_rowIndices.Name)("Param").ToString, 200)
        AddDataColumn("MOL", GetType(String), String.Empty)
        If Not (dtParameters.Rows(m_rowIndices.Name + 1)("Value").ToString.Trim = String.Empty) Then
            AddPreviewColumn("MOL", dtParameters.Rows(m_rowIndices.Name + 1)("Param").ToString, 80)
        End If
        AddDataColumn("City", GetType(String), String.Empty)
        If Not (dtParameters.Rows(m_rowIndices.Name + 2)("Value").ToString.Trim = String.Empty) Then
            AddPreviewColumn("City", dtParameters.Rows(m_rowIndices.Name + 2)("Param").ToString, 60)
        End If
        AddDataColumn("Address", GetType(String), String.Empty)
        If Not (dtParameters.Rows(m_rowIndices.Name + 3)("Value").ToString.Trim = String.Empty) Then
            AddPreviewColumn("Address", dtParameters.Rows(m_rowIndices.Name + 3)("Param").ToString, 80)
        End If
        AddDataColumn("Phone", GetType(String), String.Empty)
        If Not (dtParameters.Rows(m_rowIndices.Name + 4)("Value").ToString.Trim = String.Empty) Then
            AddPreviewColumn("Phone", dtParameters.Rows(m_rowIndices.Name + 4)("Param").ToString, 50)
        End If
        AddDataColumn("Fax", GetType(String), String.Empty)
        If Not (dtParameters.Rows(m_rowIndices.Name + 5)("Value").ToString.Trim = String.Empty) Then
            AddPreviewColumn("Fax", dtParameters.Rows(m_rowIndices.Name + 5)("Param").ToString, 50)
        End If
        AddDataColumn("Email", GetType(String), String.Empty)
        If Not (dtParameters.Rows(m_rowIndices.Name + 6)("Value").ToString.Trim = String.Empty) Then
            AddPreviewColumn("Email", dtParameters.Rows(m_rowIndices.Name + 6)("Param").ToString, 80)
        End If
        AddDataColumn("Bulstat", GetType(String), String.Empty)
        If Not (dtParameters.Rows(m_rowIndices.Name + 7)("Value").ToString.Trim = String.Empty) Then
            AddPreviewColumn("Bulstat", dtParameters.Rows(m_rowIndices.Name + 7)("Param").ToString, 50)
        End If

        ' VatRowIndex marks the identification row just before the VAT number. Outside Kazakhstan
        ' it stays at Name+7, so VATNumber is read at Name+8 and BankName at Name+9. In
        ' Kazakhstan, the BIN row at Name+8 fills BankVATName and the index becomes Name+8.
        ' VATNumber then comes from the VAT certificate row at Name+9, and BankName from Name+10.
        Dim VatRowIndex As Integer = m_rowIndices.Name + 7

        ' BankVATName is created for every country but can only be previewed in Kazakhstan.
        AddDataColumn("BankVATName", GetType(String), String.Empty)
        Select Case config.Country
            Case Common.CommonModule.TCountry.Kazakhstan
                If Not (dtParameters.Rows(m_rowIndices.Name + 8)("Value").ToString.Trim = String.Empty) Then
                    AddPreviewColumn("BankVATName", dtParameters.Rows(m_rowIndices.Name + 8)("Param").ToString, 50)
                End If
                VatRowIndex = m_rowIndices.Name + 8
            Case Else
        End Select
        AddDataColumn("VATNumber", GetType(String), String.Empty)
        If Not (dtParameters.Rows(VatRowIndex + 1)("Value").ToString.Trim = String.Empty) Then
            AddPreviewColumn("VATNumber", dtParameters.Rows(VatRowIndex + 1)("Param").ToString, 50)
        End If


        AddDataColumn("BankName", GetType(String), String.Empty)
        If Not (dtParameters.Rows(VatRowIndex + 2)("Value").ToString.Trim = String.Empty) Then
            AddPreviewColumn("BankName", dtParameters.Rows(VatRowIndex + 2)("Param").ToString, 60)
        End If
        AddDataColumn("BankCode", GetType(String), String.Empty)
        If Not (dtParameters.Rows(VatRowIndex + 3)("Value").ToString.Trim = String.Empty) Then
            AddPreviewColumn("BankCode", dtParameters.Rows(VatRowIndex + 3)("Param").ToString, 50)
        End If
        AddDataColumn("BankIBAN", GetType(String), String.Empty)
        If Not (dtParameters.Rows(VatRowIndex + 4)("Value").ToString.Trim = String.Empty) Then
            AddPreviewColumn("BankIBAN", dtParameters.Rows(VatRowIndex + 4)("Param").ToString, 60)
        End If
        ' PriceGroup defaults to 1, and Discount and PaymentDays default to 0, so unmapped numeric
        ' fields still hold a number rather than null.
        AddDataColumn("PriceGroup", GetType(Integer), 1)
        If Not (dtParameters.Rows(VatRowIndex + 5)("Value").ToString.Trim = String.Empty) Then
            AddPreviewColumn("PriceGroup", dtParameters.Rows(VatRowIndex + 5)("Param").ToString, 40)
        End If
        AddDataColumn("Discount", GetType(Double), 0)
        If Not (dtParameters.Rows(VatRowIndex + 6)("Value").ToString.Trim = String.Empty) Then
            AddPreviewColumn("Discount", dtParameters.Rows(VatRowIndex + 6)("Param").ToString, 40)
        End If
        AddDataColumn("IsVeryUsed", GetType(String), String.Empty)
        If Not (dtParameters.Rows(VatRowIndex + 7)("Value").ToString.Trim = String.Empty) Then
            AddPreviewColumn("IsVeryUsed", dtParameters.Rows(VatRowIndex + 7)("Param").ToString, 60)
        End If
        AddDataColumn("PaymentDays", GetType(Integer), 0)
        If Not (dtParameters.Rows(VatRowIndex + 8)("Value").ToString.Trim = String.Empty) Then
            AddPreviewColumn("PaymentDays", dtParameters.Rows(VatRowIndex + 8)("Param").ToString, 40)
        End If
        AddDataColumn("CardNumber", GetType(String), String.Empty)
        If Not (dtParameters.Rows(VatRowIndex + 9)("Value").ToString.Trim = String.Empty) Then
            AddPreviewColumn("CardNumber", dtParameters.Rows(VatRowIndex + 9)("Param").ToString, 60)
        End If
        ' Only PartnerTypePreview is tied to the type parameter and previewed. PartnerTypeDatabase
        ' is created with no preview column.
        AddDataColumn("PartnerTypeDatabase", GetType(String), String.Empty)
        AddDataColumn("PartnerTypePreview", GetType(String), String.Empty)
        If Not (dtParameters.Rows(VatRowIndex + 10)("Value").ToString.Trim = String.Empty) Then
            AddPreviewColumn("PartnerTypePreview", dtParameters.Rows(VatRowIndex + 10)("Param").ToString, 60)
        End If

        'Display Company, MOL, City, Address, Phone
        AddDataColumn("Name2", GetType(String), String.Empty)
        ' The display fields occupy offsets +11 to +15, in the same order as the Display rows
        ' added in AddPartnersParameters.
        If Not (dtParameters.Rows(VatRowIndex + 11)("Value").ToString.Trim = String.Empty) Then
            AddPreviewColumn("Name2", dtParameters.Rows(VatRowIndex + 11)("Param").ToString, 200)
        End If
        AddDataColumn("MOL2", GetType(String), String.Empty)
        If Not (dtParameters.Rows(VatRowIndex + 12)("Value").ToString.Trim = String.Empty) Then
            AddPreviewColumn("MOL2", dtParameters.Rows(VatRowIndex + 12)("Param").ToString, 80)
        End If
        AddDataColumn("City2", GetType(String), String.Empty)
        If Not (dtParameters.Rows(VatRowIndex + 13)("Value").ToString.Trim = String.Empty) Then
            AddPreviewColumn("City2", dtParameters.Rows(VatRowIndex + 13)("Param").ToString, 60)
        End If
        AddDataColumn("Address2", GetType(String), String.Empty)
        If Not (dtParameters.Rows(VatRowIndex + 14)("Value").ToString.Trim = String.Empty) Then
            AddPreviewColumn("Address2", dtParameters.Rows(VatRowIndex + 14)("Param").ToString, 80)
        End If
        AddDataColumn("Phone2", GetType(String), String.Empty)
        If Not (dtParameters.Rows(VatRowIndex + 15)("Value").ToString.Trim = String.Empty) Then
            AddPreviewColumn("Phone2", dtParameters.Rows(VatRowIndex + 15)("Param").ToString, 50)
        End If

        ' UserFields Name & Position
        AddDataColumn("UserField1", GetType(String), String.Empty)
        AddDataColumn("UserField2", GetType(String), String.Empty)
        AddDataColumn("UserField3", GetType(String), String.Empty)

        ' All three user fields are created for every country, but which field each trailing row
        ' previews depends on the country, mirroring the trailing rows AddPartnersParameters
        ' added. For Bulgaria, +16, +17 and +18 go to UserField1, UserField2 and UserField3.
        Select Case config.Country
            Case Common.CommonModule.TCountry.Bulgaria
                If Not (dtParameters.Rows(VatRowIndex + 16)("Value").ToString.Trim = String.Empty) Then
                    AddPreviewColumn("UserField1", dtParameters.Rows(VatRowIndex + 16)("Param").ToString, 60)
                End If
                If Not (dtParameters.Rows(VatRowIndex + 17)("Value").ToString.Trim = String.Empty) Then
                    AddPreviewColumn("UserField2", dtParameters.Rows(VatRowIndex + 17)("Param").ToString, 60)
                End If
                If Not (dtParameters.Rows(VatRowIndex + 18)("Value").ToString.Trim = String.Empty) Then
                    AddPreviewColumn("UserField3", dtParameters.Rows(VatRowIndex + 18)("Param").ToString, 60)
                End If


            ' These countries add only a birthday row, so the row at +16 previews UserField3 and
            ' the first two user fields get no preview.
            Case Common.CommonModule.TCountry.Kazakhstan, _
                Common.CommonModule.TCountry.Belarus, _
                Common.CommonModule.TCountry.Moldova, _
                Common.CommonModule.TCountry.Ukraine
                If Not (dtParameters.Rows(VatRowIndex + 16)("Value").ToString.Trim = String.Empty) Then
                    AddPreviewColumn("UserField3", dtParameters.Rows(VatRowIndex + 16)("Param").ToString, 60)
                End If


            ' The two note rows at +16 and +17 preview UserField1 and UserField2. UserField3 is
            ' not previewed.
            Case Common.CommonModule.TCountry.Germany, _
                Common.CommonModule.TCountry.Austria, _
                Common.CommonModule.TCountry.Greece

                If Not (dtParameters.Rows(VatRowIndex + 16)("Value").ToString.Trim = String.Empty) Then
                    AddPreviewColumn("UserField1", dtParameters.Rows(VatRowIndex + 16)("Param").ToString, 60)
                End If
                If Not (dtParameters.Rows(VatRowIndex + 17)("Value").ToString.Trim = String.Empty) Then
                    AddPreviewColumn("UserField2", dtParameters.Rows(VatRowIndex + 17)("Param").ToString, 60)
                End If

            ' Occupation at +16 previews UserField1, and the second note at +17 previews
            ' UserField2.
            Case Common.CommonModule.TCountry.Latvia

                If Not (dtParameters.Rows(VatRowIndex + 16)("Value").ToString.Trim = String.Empty) Then
                    AddPreviewColumn("UserField1", dtParameters.Rows(VatRowIndex + 16)("Param").ToString, 60)
                End If
                If Not (dtParameters.Rows(VatRowIndex + 17)("Value").ToString.Trim = String.Empty) Then
                    AddPreviewColumn("UserField2", dtParameters.Rows(VatRowIndex + 17)("Param").ToString, 60)
                End If

            ' Other countries added no trailing rows, so none of these rows is read and no user
            ' field is previewed.
            Case Else
        End Select
    End Sub

#End Region

End Class
End Namespace
