Imports System.IO
Imports Telbebex.Common.CommonModule
Imports Telbebex.Controls
Imports Telbebex.Nomenclatures
Imports Dictionary = Telbebex.Resources.Dictionary

Namespace WarehousePro
Partial Public Class ImportExportOperations

#Region "Pages"

    ''' <summary>
    ''' The tab headers are hidden; the tree on the left chooses the page. Each node's image index
    ''' names its page in the designer's order (import, export, Melsatix, invoices, MWP Light,
    ''' auditor), so a page taken off the form for the country is never chosen.
    ''' </summary>
    Private Sub TabItemsTree_AfterSelect(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles TabItemsTree.AfterSelect
        Dim pages As TabPage() = {tbpImport1, tbpExport1, tbpMelsatix1, tbpExportInvoices1, tbpMWPLightExchange1, tbpAuditor}
        Dim page As TabPage = pages(e.Node.ImageIndex)
        If tabImportExport.TabPages.Contains(page) Then tabImportExport.SelectedTab = page
    End Sub

    ''' <summary>
    ''' Enter confirms the page that is shown: each page has its own OK button (the auditor page its
    ''' export, Melsatix none). The tree follows the page, also when the page was restored at load.
    ''' </summary>
    Private Sub tabImportExport_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles tabImportExport.SelectedIndexChanged
        Dim page As TabPage = tabImportExport.SelectedTab
        If page Is tbpImport1 Then
            AcceptButton = btnOKtbpImport1
        ElseIf page Is tbpExport1 Then
            AcceptButton = btnOKtbpExport1
        ElseIf page Is tbpExportInvoices1 Then
            AcceptButton = btnOKtbpExportInvoices1
        ElseIf page Is tbpMWPLightExchange1 Then
            AcceptButton = btnOKtbpMWPLightExchange1
        ElseIf page Is tbpAuditor Then
            AcceptButton = btnAuditorExport
        Else
            AcceptButton = Nothing
        End If

        Dim pages As TabPage() = {tbpImport1, tbpExport1, tbpMelsatix1, tbpExportInvoices1, tbpMWPLightExchange1, tbpAuditor}
        For Each node As TreeNode In TabItemsTree.Nodes
            If pages(node.ImageIndex) Is page AndAlso TabItemsTree.SelectedNode IsNot node Then TabItemsTree.SelectedNode = node
        Next
    End Sub

#End Region

#Region "Import and export between sites"

    ''' <summary>
    ''' Reads in the operations file and then the invoices file (each when it is there); the form
    ''' closes when both went in.
    ''' </summary>
    Private Sub btnOKtbpImport1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOKtbpImport1.Click
        If Not operationsLogExists AndAlso Not invoicesLogExists Then
            MIMessageBox.Show(Dictionary.GetResource("strLogFileNotFound"), Dictionary.GetResource("strImportCaption"),
                              MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Information)
            Return
        End If
        If Not LogValid Then
            MIMessageBox.Show(Dictionary.GetResource("strInvalidLogFile"), Dictionary.GetResource("strImportCaption"),
                              MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Exclamation)
            Return
        End If
        If ImportData() AndAlso ImportInvoiceData() Then
            Telbebex.Common.Delegates.SetMDIStatus.Invoke(String.Empty)
            Telbebex.Common.Delegates.SetMDIPercent.Invoke(-1)
            MIMessageBox.Show(Dictionary.GetResource("strSuccessfulImport"), Dictionary.GetResource("strImportCaption"),
                              MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Information)
            DialogResult = DialogResult.OK
            Close()
        End If
    End Sub

    ''' <summary>The file to read is looked for again where the box now says: the removable disk or the application data folder.</summary>
    Private Sub chbCopyFromRemovable_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chbCopyFromRemovable.CheckedChanged
        If Not Visible Then Return
        operationsLogExists = False
        invoicesLogExists = False
        LogValid = True
        tbDescription.Text = String.Empty
        CheckForLogFile()
    End Sub

    ''' <summary>Writes the operations file of the ranges on the page (transfer.log).</summary>
    Private Sub btnOKtbpExport1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOKtbpExport1.Click
        ' The description is the export's own: lines left by an earlier export of this or another
        ' window go.
        dtDescription.Clear()
        If ExportData() Then
            MIMessageBox.Show(Dictionary.GetResource("strDeltaExpOK") & " " & Path.Combine(GetApplicationDataPath(), operationsFile),
                              Dictionary.GetResource("strExport"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Information)
            DialogResult = DialogResult.OK
            Close()
        End If
    End Sub

    ''' <summary>Writes the invoices file of the ranges on the invoices page (transferInvoices.log).</summary>
    Private Sub btnOKtbpExportInvoices1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOKtbpExportInvoices1.Click
        dtDescription.Clear()
        If ExportTaxDocuments() Then
            MIMessageBox.Show(Dictionary.GetResource("strDeltaExpOK") & " " & Path.Combine(GetApplicationDataPath(), invoicesFile),
                              Dictionary.GetResource("strExport"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Information)
            DialogResult = DialogResult.OK
            Close()
        End If
    End Sub

    ''' <summary>The day's export: every range of the page is set to today's date, then the page is exported.</summary>
    Private Sub btnDailyExport_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDailyExport.Click
        SetRangesToToday(tbpExport1)
        btnOKtbpExport1_Click(sender, e)
    End Sub

    ''' <summary>The day's export of the invoices page: every range is set to today's date, then the page is exported.</summary>
    Private Sub btnDailyExportInvoices_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDailyExportInvoices.Click
        SetRangesToToday(tbpExportInvoices1)
        btnOKtbpExportInvoices1_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Switches each range of the page to dates (its combo's date entry, which puts its boxes in
    ''' date mode) and gives both boxes today, as the calendar would.
    ''' </summary>
    Private Sub SetRangesToToday(ByVal page As TabPage)
        For Each control As Control In page.Controls
            Dim combo As MIComboBox = TryCast(control, MIComboBox)
            If combo IsNot Nothing AndAlso combo.Items.Count > 0 Then combo.SelectedIndex = combo.Items.Count - 1
        Next
        For Each control As Control In page.Controls
            Dim box As MITextBox = TryCast(control, MITextBox)
            If box IsNot Nothing AndAlso box.BrowseButton Then
                box.Text = Today.ToString("d", SystemDTFI)
                box.Tag = Today.ToShortDateString()
            End If
        Next
    End Sub

#End Region

#Region "MWP Light"

    Private Sub btnImportFromMWPLight_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnImportFromMWPLight.Click
        InitAndStartBackgroundWorkerWHPL("import")
    End Sub

    Private Sub btnOKtbpMWPLightExchange1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOKtbpMWPLightExchange1.Click
        InitAndStartBackgroundWorkerWHPL("export")
    End Sub

#End Region

#Region "Auditor page keys"

    ''' <summary>Up goes back to the last box of the export group, so the group can be walked with the arrows.</summary>
    Private Sub btnAuditorExport_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles btnAuditorExport.KeyDown
        If e.KeyCode = Keys.Up Then
            tbAuditorExportDateTo.Focus()
            e.Handled = True
        End If
    End Sub

    ''' <summary>Enter in a list of the auditor page goes on to the next field instead of confirming the form.</summary>
    Private Sub AuditorComboBoxes_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles cmbAuditorExportFirm.KeyDown, cmbAuditorExportTypeSite.KeyDown, cmbAuditorImportTypeOperation.KeyDown
        If e.KeyCode = Keys.Enter Then
            SelectNextControl(DirectCast(sender, Control), True, True, True, True)
            e.Handled = True
        End If
    End Sub

    ''' <summary>The Enter of the lists has been used by KeyDown; it is not passed on (no beep).</summary>
    Private Sub AuditorComboBoxes_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles cmbAuditorExportFirm.KeyPress, cmbAuditorExportTypeSite.KeyPress, cmbAuditorImportTypeOperation.KeyPress
        If e.KeyChar = ChrW(Keys.Enter) Then e.Handled = True
    End Sub

    ''' <summary>
    ''' Enter in a date box of the audit export goes to the next field; it is taken as the box's own
    ''' key so that it does not confirm the form. F4 and the calendar are TextBoxes_KeyDown's.
    ''' </summary>
    Private Sub tbAuditorExportDates_PreviewKeyDown(ByVal sender As Object, ByVal e As PreviewKeyDownEventArgs) Handles tbAuditorExportDateFrom.PreviewKeyDown, tbAuditorExportDateTo.PreviewKeyDown
        If e.KeyCode = Keys.Enter Then
            e.IsInputKey = True
            SelectNextControl(DirectCast(sender, Control), True, True, True, True)
        End If
    End Sub

    ''' <summary>
    ''' The object, partner and operator boxes of the auditor page: Enter or Tab takes the one entry
    ''' the text names, or opens the list to choose from when it names none or several; F4 always
    ''' opens the list. The box then shows the chosen entry's name.
    ''' </summary>
    Private Sub tbAuditorNomenclatures_PreviewKeyDown(ByVal sender As Object, ByVal e As PreviewKeyDownEventArgs) _
        Handles tbAuditorExportObject.PreviewKeyDown, tbAuditorImportObject.PreviewKeyDown, tbAuditorImportOperator.PreviewKeyDown, tbAuditorImportPartner.PreviewKeyDown

        If e.KeyCode <> Keys.Enter AndAlso e.KeyCode <> Keys.Tab AndAlso e.KeyCode <> Keys.F4 Then Return
        e.IsInputKey = True
        Dim box As MITextBox = DirectCast(sender, MITextBox)
        Dim chosen As Boolean = True
        Busy(True)
        If box Is tbAuditorImportPartner Then
            If e.KeyCode = Keys.F4 OrElse m_partners.Find(box.Text.Trim(), False) <> INomenclature.SearchResultsType.SingleResult Then
                chosen = ShowChoice(New PartnersForm(m_partners, False, True))
            End If
            If chosen Then box.Text = m_partners.Partner.Company
        ElseIf box Is tbAuditorImportOperator Then
            If e.KeyCode = Keys.F4 OrElse m_users.Find(box.Text.Trim(), False) <> INomenclature.SearchResultsType.SingleResult Then
                chosen = ShowChoice(New UsersForm(m_users, False, True))
            End If
            If chosen Then box.Text = m_users.User.Name
        Else
            If e.KeyCode = Keys.F4 OrElse m_objects.Find(box.Text.Trim(), False) <> INomenclature.SearchResultsType.SingleResult Then
                chosen = ShowChoice(New ObjectsForm(m_objects, False, True))
            End If
            If chosen Then box.Text = m_objects.Object.Name
        End If
        If chosen AndAlso e.KeyCode <> Keys.F4 Then SelectNextControl(box, True, True, True, True)
        Busy(False)
    End Sub

    Private Shared Function ShowChoice(ByVal form As Form) As Boolean
        Using form
            Return form.ShowDialog() = DialogResult.OK
        End Using
    End Function

#End Region

End Class
End Namespace
