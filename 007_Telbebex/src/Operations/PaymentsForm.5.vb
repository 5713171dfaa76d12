' Code-behind for the payments grid form: it sets which payment buttons are shown and enabled from
' user permissions and the current row selection, saves and restores filter, sort and status
' choices through _statePersistency, checks that a group payment covers a single partner, and
' builds the grid's columns. RefreshFormButtons is the entry point for button state and hands off
' to SetButtonsPermission only when the grid has rows. LoadControlsState reads the same section
' and key names that SaveControlsState writes, and it ends by calling LoadData, so the first load
' runs with the restored filters.
Imports Telbebex.Common
Imports Telbebex.Resources
Imports Telbebex.Controls
Imports Telbebex.Controls.MIMessageBox

Namespace Operations
Partial Public Class PaymentsForm
    Inherits Telbebex.Controls.MIForm

    ''' <summary>
    ''' Each button's visibility comes from the security setting named "mnuEditPays" plus the button
    ''' name. Enabled state then depends on how many rows are selected. Amounts within 0.0000001 of
    ''' zero count as zero throughout, so floating-point residue such as 0.00000004 does not enable
    ''' a payment.
    ''' </summary>
    Private Sub SetButtonsPermission()
        Dim totalRemainder As Double
        Dim controlName As String = "mnuEditPays"
        '' Група AD проверяваме дали имаме права за групово плащане
        btnGroupPayment.Visible = Telbebex.Security.UserSecurity.Security.GetControlSetting(controlName + btnGroupPayment.Name) = PermisionType.Available
        ' Enabled starts equal to Visible, so a hidden group-payment button is never enabled. The
        ' branches below can only switch it off.
        btnGroupPayment.Enabled = btnGroupPayment.Visible

        btnPay.Visible = Telbebex.Security.UserSecurity.Security.GetControlSetting(controlName + btnPay.Name) = PermisionType.Available
        btnNotice.Visible = Telbebex.Security.UserSecurity.Security.GetControlSetting(controlName + btnNotice.Name) = PermisionType.Available
        btnEdit.Visible = Telbebex.Security.UserSecurity.Security.GetControlSetting(controlName + btnEdit.Name) = PermisionType.Available

        ' With several rows selected, only the group payment can stay enabled.
        If dgView.Rows.GetRowCount(DataGridViewElementStates.Selected) > 1 Then
            btnPay.Enabled = False
            btnEdit.Enabled = False
            btnNotice.Enabled = False
            If btnGroupPayment.Enabled AndAlso btnGroupPayment.Visible Then

                ' The first pass collects each distinct PartnerID once, in selection order.
                Dim arrUnequalPartners As New List(Of Integer), totalRow As Integer
                For rowIndex As Integer = 0 To dgView.SelectedRows.Count - 1
                    totalRow = CInt(CType(dgView.SelectedRows(rowIndex).DataBoundItem, DataRowView)("PartnerID"))
                    If Not arrUnequalPartners.Contains(totalRow) Then
                        arrUnequalPartners.Add(totalRow)
                    End If
                Next

                ' For each partner, the non-negligible Remaining values are summed. The loop stops
                ' at the first partner whose sum is not near zero. For example, partner 7 with
                ' rows of 100 and -100 sums to 0, and the loop moves on. Partner 9 with 50 stops
                ' it with totalRemainder = 50.
                For Each key As Integer In arrUnequalPartners
                    totalRemainder = 0
                    For rowIndex As Integer = 0 To dgView.SelectedRows.Count - 1
                        If CInt(CType(dgView.SelectedRows(rowIndex).DataBoundItem, DataRowView)("PartnerID")) = key Then
                            If CDbl(CType(dgView.SelectedRows(rowIndex).DataBoundItem, DataRowView)("Remaining")) > 0.0000001 OrElse _
                              CDbl(CType(dgView.SelectedRows(rowIndex).DataBoundItem, DataRowView)("Remaining")) < -0.0000001 Then '' с това не взимаме предвид минимален остатък
                                ' Група AD сумираме остатъка от партньор по всички редове и преценяваме дали да оставим бутона активен
                                totalRemainder += CDbl(CType(dgView.SelectedRows(rowIndex).DataBoundItem, DataRowView)("Remaining"))
                            End If
                        End If
                    Next
                    ' If no partner stops the loop, totalRemainder keeps the last partner's
                    ' near-zero sum.
                    If totalRemainder > 0.0000001 OrElse totalRemainder < -0.0000001 Then ' Група AD ималаме остатък за партньор
                        Exit For
                    End If
                Next

                ' The button is enabled only when the loop stopped at a partner with an open
                ' balance.
                btnGroupPayment.Enabled = totalRemainder > 0.0000001 OrElse totalRemainder < -0.0000001
            End If

        ElseIf dgView.Rows.GetRowCount(DataGridViewElementStates.Selected) = 1 Then

            ' Group payment stays enabled only if it was already permitted and
            ' HasGroupPaymentSingleRow returns True.
            If btnGroupPayment.Enabled Then btnGroupPayment.Enabled = HasGroupPaymentSingleRow() '' Група AD проверяваме дали имаме групови плащания при селектиран един ред

            ' totalRemainder is still 0 in this branch, so this simply takes the selected row's
            ' Remaining. A value of 0.00000003 would leave Pay disabled.
            totalRemainder += CDbl(CType(dgView.SelectedRows(0).DataBoundItem, DataRowView)("Remaining"))
            btnPay.Enabled = totalRemainder > 0.0000001 OrElse totalRemainder < -0.0000001
            ' Edit is enabled exactly when the permission makes it visible, undoing the disable
            ' from the multi-selection branch.
            btnEdit.Enabled = Telbebex.Security.UserSecurity.Security.GetControlSetting(controlName + btnEdit.Name) = PermisionType.Available
            btnNotice.Enabled = True
        Else
            btnPay.Enabled = Telbebex.Security.UserSecurity.Security.GetControlSetting(controlName + btnPay.Name) = PermisionType.Available
            btnEdit.Enabled = Telbebex.Security.UserSecurity.Security.GetControlSetting(controlName + btnEdit.Name) = PermisionType.Available
            btnNotice.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' When the grid is empty, all four buttons are disabled but their visibility is left
    ''' unchanged. Otherwise the full permission and selection logic runs.
    ''' </summary>
    Private Sub RefreshFormButtons()
        If dgView.Rows.Count > 0 Then
            SetButtonsPermission()
        Else
            ' The checks only skip assignments that would not change anything. The result is the
            ' same as setting each button to False.
            If btnPay.Enabled Then btnPay.Enabled = False
            If btnGroupPayment.Enabled Then btnGroupPayment.Enabled = False
            If btnEdit.Enabled Then btnEdit.Enabled = False
            If btnNotice.Enabled Then btnNotice.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The state file must be loaded before any ReadState call. Each ReadState supplies a default
    ''' for keys that were never saved: date range index 1, unchecked boxes, and payment status
    ''' index 0.
    ''' </summary>
    Private Sub LoadControlsState()
        _statePersistency.Load(stateFileName)
        _statePersistency.ReadTypeProperties(GetType(PaymentsForm).Name, Me)
        ' isDownload is raised for the whole restore and lowered before LoadData. LoadData
        ' therefore runs only after every restored setting is in place.
        isDownload = True

        ucDateFilter.DateRangeSelectedIndex = CInt(_statePersistency.ReadState("DateFilter", "SelectedIndex", 1))
        ' Saved DateFrom and DateTo are applied only when the selected range value is 5. For other
        ' ranges they are read from nowhere and left to the filter control.
        If ucDateFilter.SelectedDateRange.Value = 5 Then
            ucDateFilter.DateFrom = CDate(_statePersistency.ReadState("FilterByDate", "DateFrom", Date.Now))
            ucDateFilter.DateTo = CDate(_statePersistency.ReadState("FilterByDate", "DateTo", Date.Now))
        End If

        chbFilter.Checked = CBool(_statePersistency.ReadState("chbFilter", "Checked", False))
        chbOrderDesc.Checked = CBool(_statePersistency.ReadState("SortType", "IsDesc", False))

        ' Only stored True values are applied, and none of these buttons is set to False. With no
        ' saved state, the designer's checked option stays. Because these run in order,
        ' rdbByObject is the last one applied if several are stored as True.
        If CBool(_statePersistency.ReadState("rdbByDocument", "Checked", False)) Then
            rdbByDocument.Checked = True
        End If

        If CBool(_statePersistency.ReadState("rdbByCompany", "Checked", False)) Then
            rdbByCompany.Checked = True
        End If
        If CBool(_statePersistency.ReadState("rdbByInvoiceNo", "Checked", False)) Then
            rdbByInvoiceNo.Checked = True
        End If
        If CBool(_statePersistency.ReadState("rdbByOperType", "Checked", False)) Then
            rdbByOperType.Checked = True
        End If
        If CBool(_statePersistency.ReadState("rdbByRemaining", "Checked", False)) Then
            rdbByRemaining.Checked = True
        End If
        If CBool(_statePersistency.ReadState("rdbByExternalInvoiceNo", "Checked", False)) Then
            rdbByExternalInvoiceNo.Checked = True
        End If
        If CBool(_statePersistency.ReadState("rdbByObject", "Checked", False)) Then
            rdbByObject.Checked = True
        End If
        cbPaymentStatus.SelectedIndex = CInt(_statePersistency.ReadState("cbPaymentStatus", "SelectedIndex", 0))

        isDownload = False
        LoadData()
    End Sub

    ''' <summary>
    ''' The check returns True when zero or one row is selected, because the loop then never runs.
    ''' Comparing each selected row only with the previous one is enough: all rows pass only if the
    ''' PartnerID never changes. On the first mismatch it shows a warning and returns False.
    ''' </summary>
    Private Function ValidateGroupPaymentDocuments() As Boolean

        For rowIndex As Integer = 1 To dgView.SelectedRows.Count - 1
            If CInt(CType(dgView.SelectedRows(rowIndex).DataBoundItem, DataRowView)("PartnerID")) <> CInt(CType(dgView.SelectedRows(rowIndex - 1).DataBoundItem, DataRowView)("PartnerID")) Then
                MIMessageBox.Show(Dictionary.GetResource("strDifferentPartnersError"), Dictionary.GetResource("strWarning"), _
                                  MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
                Return False
            End If
        Next

        Return True
    End Function

    ''' <summary>
    ''' Section and key names must match those read in LoadControlsState, or the setting falls back
    ''' to its default on the next load. The dates are written for every range, even though they are
    ''' only read back for range 5.
    ''' </summary>
    Private Sub SaveControlsState()
        _statePersistency.WriteTypeProperties(GetType(PaymentsForm).Name, Me)
        _statePersistency.WriteState("DateFilter", "SelectedIndex", ucDateFilter.DateRangeSelectedIndex)
        _statePersistency.WriteState("FilterByDate", "DateFrom", ucDateFilter.DateFrom)
        _statePersistency.WriteState("FilterByDate", "DateTo", ucDateFilter.DateTo)

        _statePersistency.WriteState("chbFilter", "Checked", chbFilter.Checked)
        _statePersistency.WriteState("SortType", "IsDesc", chbOrderDesc.Checked)

        _statePersistency.WriteState("rdbByDocument", "Checked", rdbByDocument.Checked)
        _statePersistency.WriteState("rdbByCompany", "Checked", rdbByCompany.Checked)
        _statePersistency.WriteState("rdbByInvoiceNo", "Checked", rdbByInvoiceNo.Checked)
        _statePersistency.WriteState("rdbByOperType", "Checked", rdbByOperType.Checked)
        _statePersistency.WriteState("rdbByRemaining", "Checked", rdbByRemaining.Checked)
        _statePersistency.WriteState("rdbByExternalInvoiceNo", "Checked", rdbByExternalInvoiceNo.Checked)
        _statePersistency.WriteState("rdbByObject", "Checked", rdbByObject.Checked)
        _statePersistency.WriteState("cbPaymentStatus", "SelectedIndex", cbPaymentStatus.SelectedIndex)

        ' Save comes last, so every WriteState above is included in the file.
        _statePersistency.Save(stateFileName)
    End Sub

    ''' <summary>
    ''' Columns appear in the order they are added. MinimumWidth is chosen per interface language so
    ''' the translated header still fits, with a default for languages not listed. FillWeight sets
    ''' each column's relative share of free width when the grid fills its width.
    ''' </summary>
    Private Sub CreateDataGridViewColumns()
        Dim newColumn As MIDataGridViewTextBoxColumn

        newColumn = New MIDataGridViewTextBoxColumn
        ' Programmatic sort mode means header clicks do not sort the grid by themselves, so any
        ' sorting must be started from code.
        newColumn.SortMode = DataGridViewColumnSortMode.Programmatic
        newColumn.HeaderText = Dictionary.GetResource("strHeaderTextDocument")
        ' The column Name differs from its data field ("Document"), so code that looks columns up
        ' by name must use "DocumentNo".
        newColumn.Name = "DocumentNo"
        newColumn.DataPropertyName = "Document"
        Select Case config.Language
            Case TLanguage.German
                newColumn.MinimumWidth = 105
            Case TLanguage.Greek
                newColumn.MinimumWidth = 90
            Case TLanguage.French, TLanguage.Serbian, TLanguage.Macedonian, _
                    TLanguage.Portuguese, TLanguage.Italian, TLanguage.Spanish, _
                    TLanguage.Czech
                newColumn.MinimumWidth = 85
            Case TLanguage.Slovak
                newColumn.MinimumWidth = 65
            Case TLanguage.Romanian, TLanguage.Turkish
                newColumn.MinimumWidth = 60
            Case Else
                newColumn.MinimumWidth = 80
        End Select
        ' The ten-zero format pads a numeric document number to ten digits, for example 42 is
        ' shown as 0000000042.
        newColumn.DefaultCellStyle.Format = "0000000000"
        newColumn.FillWeight = 30
        dgView.Columns.Add(newColumn)

        newColumn = New MIDataGridViewTextBoxColumn
        newColumn.SortMode = DataGridViewColumnSortMode.Programmatic
        newColumn.HeaderText = Dictionary.GetResource("strInvoiceNo")
        newColumn.Name = "InvoiceNo"
        newColumn.DataPropertyName = "InvoiceNo"
        Select Case config.Language
            Case TLanguage.German
                newColumn.MinimumWidth = 140
            Case TLanguage.Greek
                newColumn.MinimumWidth = 130
            Case TLanguage.Ukrainian, TLanguage.Latvian
                newColumn.MinimumWidth = 115
            Case TLanguage.Swedish, TLanguage.Czech
                newColumn.MinimumWidth = 95
            Case TLanguage.Bulgarian, TLanguage.Italian
                newColumn.MinimumWidth = 85
            Case TLanguage.Turkish, TLanguage.Hungarian
                newColumn.MinimumWidth = 80
            Case TLanguage.English
                newColumn.MinimumWidth = 75
            Case TLanguage.Polish, TLanguage.Portuguese, TLanguage.Russian
                newColumn.MinimumWidth = 65
            Case TLanguage.Romanian, TLanguage.Spanish
                newColumn.MinimumWidth = 60
            Case Else
                newColumn.MinimumWidth = 70
        End Select
        newColumn.FillWeight = 40
        dgView.Columns.Add(newColumn)

        newColumn = New MIDataGridViewTextBoxColumn
        newColumn.SortMode = DataGridViewColumnSortMode.Programmatic
        ' This header text is fixed rather than taken from Dictionary. The column is visible only
        ' when the configured country is Romania.
        newColumn.HeaderText = "Nr fact de baza"
        newColumn.Name = "ExternalInvoiceNo"
        newColumn.DataPropertyName = "ExternalInvoiceNo"
        newColumn.Visible = config.Country = TCountry.Romania
        newColumn.MinimumWidth = 90
        newColumn.FillWeight = 40
        dgView.Columns.Add(newColumn)

        newColumn = New MIDataGridViewTextBoxColumn
        newColumn.SortMode = DataGridViewColumnSortMode.Programmatic
        newColumn.HeaderText = Dictionary.GetResource("strSortOperation")
        newColumn.Name = "OperType"
        newColumn.DataPropertyName = "OperType"
        Select Case config.Language
            Case TLanguage.German, TLanguage.Latvian
                newColumn.MinimumWidth = 80
            Case TLanguage.Hungarian
                newColumn.MinimumWidth = 65
            Case TLanguage.English, TLanguage.Swedish, TLanguage.Polish, _
                TLanguage.Greek, TLanguage.Portuguese
                newColumn.MinimumWidth = 60
            Case TLanguage.Russian
                newColumn.MinimumWidth = 50
            Case TLanguage.Bulgarian, TLanguage.Turkish, TLanguage.Spanish
                newColumn.MinimumWidth = 45
            Case TLanguage.Slovak
                newColumn.MinimumWidth = 35
            Case TLanguage.Romanian, TLanguage.Czech
                newColumn.MinimumWidth = 30
            Case Else
                newColumn.MinimumWidth = 55
        End Select
        newColumn.FillWeight = 40
        dgView.Columns.Add(newColumn)

        newColumn = New MIDataGridViewTextBoxColumn
        newColumn.SortMode = DataGridViewColumnSortMode.Programmatic
        newColumn.HeaderText = Dictionary.GetResource("strHeaderTextPartner")
        ' The column is named "CompanyName" but bound to the "Company" field.
        newColumn.Name = "CompanyName"
        newColumn.DataPropertyName = "Company"
        Select Case config.Language
            Case TLanguage.Greek, TLanguage.Latvian
                newColumn.MinimumWidth = 70
            Case TLanguage.Hungarian, TLanguage.German
                newColumn.MinimumWidth = 65
            Case TLanguage.Czech
                newColumn.MinimumWidth = 60
            Case TLanguage.English
                newColumn.MinimumWidth = 55
            Case TLanguage.Swedish, TLanguage.Ukrainian, TLanguage.Italian
                newColumn.MinimumWidth = 50
            Case TLanguage.Turkish, TLanguage.Polish, TLanguage.Spanish
                newColumn.MinimumWidth = 45
            Case TLanguage.Romanian, TLanguage.Portuguese, TLanguage.Slovak
                newColumn.MinimumWidth = 35
            Case Else
                newColumn.MinimumWidth = 40
        End Select
        newColumn.FillWeight = 50
        dgView.Columns.Add(newColumn)

        newColumn = New MIDataGridViewTextBoxColumn
        newColumn.SortMode = DataGridViewColumnSortMode.Programmatic
        newColumn.HeaderText = Dictionary.GetResource("strObject")
        newColumn.Name = "ObjectName"
        newColumn.DataPropertyName = "ObjectName"
        Select Case config.Language
            Case TLanguage.Greek
                newColumn.MinimumWidth = 55
            Case TLanguage.French, TLanguage.Bulgarian, TLanguage.Swedish, _
                TLanguage.Serbian, TLanguage.Macedonian, TLanguage.Portuguese, _
                TLanguage.Italian
                newColumn.MinimumWidth = 50
            Case TLanguage.Romanian, TLanguage.Spanish
                newColumn.MinimumWidth = 40
            Case TLanguage.Slovak
                newColumn.MinimumWidth = 35
            Case Else
                newColumn.MinimumWidth = 45
        End Select
        newColumn.FillWeight = 50
        dgView.Columns.Add(newColumn)

        newColumn = New MIDataGridViewTextBoxColumn
        newColumn.SortMode = DataGridViewColumnSortMode.Programmatic
        newColumn.HeaderText = Dictionary.GetResource("strSortRemaining")
        newColumn.Name = "Remaining"
        newColumn.DataPropertyName = "Remaining"
        Select Case config.Language
            Case TLanguage.Bulgarian
                newColumn.MinimumWidth = 60
            Case TLanguage.Hungarian, TLanguage.German
                newColumn.MinimumWidth = 55
            Case TLanguage.English, TLanguage.Swedish, TLanguage.Ukrainian, TLanguage.Italian
                newColumn.MinimumWidth = 50
            Case TLanguage.French, TLanguage.Serbian, TLanguage.Macedonian, TLanguage.Czech
                newColumn.MinimumWidth = 45
            Case TLanguage.Greek
                newColumn.MinimumWidth = 40
            Case TLanguage.Romanian, TLanguage.Polish
                newColumn.MinimumWidth = 30
            Case Else
                newColumn.MinimumWidth = 35
        End Select
        newColumn.FillWeight = 30
        ' Remaining uses the country's sum format and is right-aligned so that amounts line up.
        ' SetButtonsPermission reads the same "Remaining" field from the bound rows.
        newColumn.DefaultCellStyle.Format = GetSumFormatByCountry(config.Country)
        newColumn.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        dgView.Columns.Add(newColumn)
    End Sub

End Class
End Namespace
