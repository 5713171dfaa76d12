' Lets the user pick a document from a grid (dgView) bound to the view viewData, using keyboard
' commands, incremental search, date and option filters, and a choice of sort column. Enter
' confirms through btnOK_Click, and F5 reloads the data and moves back to the row that was
' selected before. ProcessKeyPreview stores each typed character in m_Char before the KeyPress
' handler uses it to extend the search text shown in lbSearch. The sort radio buttons set
' strSortColumn, which GetSortString turns into viewData.Sort. IsChanged passes state from the
' CheckedChanged handler to the Click handler so that a click that does not change the checked
' button can call ChangeSorting.
Imports Telbebex.Common.CommonModule
Imports Telbebex.DBConfig
Imports Telbebex.Controls
Imports Telbebex.Controls.ErrorReport
Imports Telbebex.Resources
Imports Telbebex.Setup
Imports Telbebex.Common
Imports Telbebex.Setup.FiscalConfig

Namespace Operations
Partial Public Class ChooseDocumentForm
    Inherits Telbebex.Controls.MIForm

    Private Sub ChooseDocumentForm_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        ' Stays 0 when the grid is empty or has no current row, so Find is then given 0.
        Dim currentAcct As Long
        Select Case e.KeyData
            Case Keys.Return
                btnOK_Click(sender, EventArgs.Empty)
                Return
            Case Keys.F5
                Try
                    If viewData.Table.Rows.Count > 0 AndAlso dgView.CurrentRow IsNot Nothing Then
                        ' Saves the current row's key before LoadData replaces the rows, so the
                        ' same document can be selected again afterwards.
                        currentAcct = GetAcct(dgView.CurrentRow.Index)
                    End If
                    LoadData()
                    If viewData.Table.Rows.Count > 0 Then
                        Find("Document", currentAcct)
                    End If
                Catch ex As DatabaseWrongLanguageException
                    WriteError(ex, "ChooseDocumentForm.ChooseDocumentForm_KeyDown")
                    MIMessageBox.Show(Dictionary.GetResource("strWrongServerLocalization"), Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                Catch ex As DatabaseConnectionException
                    WriteError(ex, "ChooseDocumentForm.ChooseDocumentForm_KeyDown")
                    MIMessageBox.Show(Dictionary.GetResource("strNoConnection"), Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                Catch ex As DatabaseNoSpaceException
                    WriteError(ex, "ChooseDocumentForm.ChooseDocumentForm_KeyDown")
                    MIMessageBox.Show(Dictionary.GetResource("strDatabaseSpaceIsFull"), Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                Catch ex As DatabaseCorruptedException
                    WriteError(ex, "ChooseDocumentForm.ChooseDocumentForm_KeyDown")
                    MIMessageBox.Show(Dictionary.GetResource("strDatabaseIsCorrupted"), Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                Catch ex As Exception
                    ShowError(ex, "ChooseDocumentForm.ChooseDocumentForm_KeyDown", Dictionary.GetResource("strDocumentLoadError"))
                End Try
                Return
        End Select
    End Sub

    Private Sub ChooseDocumentForm_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles Me.KeyPress
        ' Search typing is ignored while a TextBox has focus, so typing into that box does not
        ' also change the grid search.
        If Not TypeOf Me.ActiveControl Is TextBox Then
            ' Enter and line feed are marked handled here; KeyDown has already treated Enter as
            ' OK.
            If e.KeyChar = ControlChars.Lf Or e.KeyChar = ControlChars.Cr Then
                e.Handled = True
                Return
            End If
            Dim searchText As String = lbSearch.Text
            ' Uses m_Char, which ProcessKeyPreview set from the raw WM_CHAR message, not
            ' e.KeyChar. Code 8 (backspace) removes the last character, and other control codes
            ' below 32 are ignored.
            If m_Char IsNot Nothing Then
                If Asc(m_Char) = 8 And searchText.Length > 0 Then
                    searchText = searchText.Substring(0, searchText.Length - 1)
                ElseIf Asc(m_Char) >= 32 Then
                    searchText &= m_Char
                End If
            End If
            ' Leading spaces are dropped. For example, typing a space into an empty search leaves
            ' the text as "", so Find searches for nothing.
            searchText = searchText.TrimStart()
            Find(searchText)
            RefreshFormButtons()
            lbSearch.Text = searchText
        End If
    End Sub

    Protected Overrides Function ProcessKeyPreview(ByRef m As Message) As Boolean
        ' 258 is WM_CHAR. On Windows 95/98, WParam holds an ANSI code, so Chr converts it through
        ' the code page; on other systems ChrW reads it as a Unicode code point.
        If m.Msg = 258 Then
            If GetOSVersion() = OSVersion.Win95 Or GetOSVersion() = OSVersion.Win98 Then
                m_Char = CStr(Chr(m.WParam.ToInt32()))
            Else
                m_Char = CStr(ChrW(m.WParam.ToInt32()))
            End If
        End If
        ' 256 is WM_KEYDOWN and 257 is WM_KEYUP; 16 is the Shift virtual key. Together they keep
        ' m_ShiftPressed true while Shift is held down.
        If m.Msg = 256 Then
            If m.WParam.ToInt32() = 16 AndAlso Not m_ShiftPressed Then
                m_ShiftPressed = True
            End If
        End If
        If m.Msg = 257 Then
            If m.WParam.ToInt32() = 16 Then
                m_ShiftPressed = False
            End If
        End If
        ' Every message is still passed to the base class, so the form's normal key handling
        ' continues.
        Return MyBase.ProcessKeyPreview(m)
    End Function

    Private Sub ucDateFilter_DateFilterChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ucDateFilter.DateFilterChanged
        Busy(True)
        Try
            ' Reloads the rows for the new date range, applies the filter again through GetFilter
            ' on the current RowFilter, and then runs the existing search text again.
            LoadData()
            viewData.RowFilter = GetFilter(viewData.RowFilter)
            If lbSearch.Text <> "" Then
                Find(lbSearch.Text)
            End If
        Catch ex As DatabaseWrongLanguageException
            WriteError(ex, "ChooseDocumentForm.ucDateFilter_DateFilterChanged")
            MIMessageBox.Show(Dictionary.GetResource("strWrongServerLocalization"), Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
        Catch ex As DatabaseConnectionException
            WriteError(ex, "ChooseDocumentForm.ucDateFilter_DateFilterChanged")
            MIMessageBox.Show(Dictionary.GetResource("strNoConnection"), Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
        Catch ex As DatabaseNoSpaceException
            WriteError(ex, "ChooseDocumentForm.ucDateFilter_DateFilterChanged")
            MIMessageBox.Show(Dictionary.GetResource("strDatabaseSpaceIsFull"), Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
        Catch ex As DatabaseCorruptedException
            WriteError(ex, "ChooseDocumentForm.ucDateFilter_DateFilterChanged")
            MIMessageBox.Show(Dictionary.GetResource("strDatabaseIsCorrupted"), Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
        Catch ex As Exception
            ShowError(ex, "ChooseDocumentForm.ucDateFilter_DateFilterChanged", Dictionary.GetResource("strDocumentLoadError"))
        End Try
        ' This sits after the Try instead of in a Finally. It is still reached after a failure
        ' because the last Catch takes any Exception.
        Busy(False)
        dgView.Focus()
    End Sub

    Private Sub chbOption_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chbOption.CheckedChanged
        ' Only the two union consignation document types apply the filter again when the option
        ' changes; the buttons are refreshed for every type.
        Select Case m_ChosenDocumentType
            Case DocumentType.UnionConsignations, DocumentType.UnionConsignationsBySupplier
                viewData.RowFilter = GetFilter(viewData.RowFilter)
        End Select
        dgView.Focus()
        RefreshFormButtons()
    End Sub

    Private Sub OnListChanged(ByVal sender As Object, ByVal args As System.ComponentModel.ListChangedEventArgs) Handles viewData.ListChanged
        ' Applies the chosen sort again each time the view reports a list change, such as after a
        ' reload or filter.
        viewData.Sort = GetSortString()
    End Sub

    Private Sub chbFilter_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chbFilter.CheckedChanged
        ApplyFilter()
    End Sub

    Private Sub rdButtons_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles rdbByDocument.CheckedChanged, rdbByCompany.CheckedChanged, rdbByObject.CheckedChanged, rdbByDate.CheckedChanged, rdbByOperator.CheckedChanged, rdbByInvoiceNumber.CheckedChanged, rdbByExternalInvoiceNumber.CheckedChanged
        If viewData IsNot Nothing Then
            ' CheckedChanged fires both for the button that becomes unchecked and for the one that
            ' becomes checked. Only the checked one updates the sort, but both set IsChanged.
            If Not IsNothing(dgView.DataSource) AndAlso dgView.CurrentRow IsNot Nothing Then
                If viewData.Table.Rows.Count > 0 Then
                    Dim currentAcct As Long = GetAcct(dgView.CurrentRow.Index)
                    If CType(sender, MIRadioButton).Checked Then
                        strSortColumn = CType(sender, MIRadioButton).Tag.ToString()
                        ' For DeliveryForInputControl, the shared button tags point to other
                        ' columns. For example, the "Company" button sorts by DocumentDate and the
                        ' "DocDate" button sorts by InvoiceDate.
                        If m_ChosenDocumentType = DocumentType.DeliveryForInputControl Then
                            Select Case strSortColumn
                                Case "Company"
                                    strSortColumn = "DocumentDate"
                                Case "ObjectName"
                                    strSortColumn = "InvoiceNumber"
                                Case "DocDate"
                                    strSortColumn = "InvoiceDate"
                                Case "OperatorName"
                                    strSortColumn = "Partner"
                            End Select
                        End If
                        viewData.Sort = GetSortString()
                    End If
                    ' After sorting, moves the selection back to the document that was current
                    ' before the sort.
                    Find("Document", currentAcct)
                End If
            Else
                ' With no bound data or no current row, the tag is used directly: no column
                ' remapping is done and no row is selected again.
                Dim tagValue As Object = CType(sender, MIRadioButton).Tag
                If tagValue IsNot Nothing Then
                    strSortColumn = tagValue.ToString()
                    viewData.Sort = GetSortString()
                End If
            End If
            IsChanged = True
            dgView.Focus()
        End If
    End Sub

    Private Sub rdbByCompany_Click(ByVal sender As Object, ByVal e As EventArgs) Handles rdbByDocument.Click, rdbByCompany.Click, rdbByObject.Click, rdbByDate.Click
        ' CheckedChanged runs before Click, so IsChanged is still False only when the click did
        ' not change the checked button (it was already checked). Only then is ChangeSorting
        ' called. The flag is cleared after every click. Only four of the sort buttons are wired
        ' to this handler.
        If Not IsChanged Then
            ChangeSorting(strSortColumn, CType(sender, MIRadioButton).Tag.ToString(), sender)
        End If
        IsChanged = False
    End Sub

    Private Sub SetDesignForRomania()
        ' Sets the size of the two added invoice-number buttons from the interface language;
        ' Romanian also widens the group by 4 and moves it 2 pixels left.
        Dim radioWidth As Integer = grpSortOrder.Width - 8
        Dim radioHeight, shift As Integer
        Select Case m_Config.Language
            Case TLanguage.Romanian
                grpSortOrder.Location = New Point(grpSortOrder.Location.X - 2, grpSortOrder.Location.Y)
                grpSortOrder.Width += 4
                radioWidth = grpSortOrder.Width - 8
                radioHeight = 16
            Case TLanguage.English, TLanguage.Bulgarian, TLanguage.Polish, TLanguage.Serbian, TLanguage.Macedonian
                radioHeight = 26
            Case TLanguage.Russian, TLanguage.Ukrainian
                radioWidth = grpSortOrder.Width - 14
                radioHeight = 26
            Case TLanguage.Greek
                radioHeight = 40
            Case Else
                radioHeight = 16
        End Select

        rdbByInvoiceNumber = New MIRadioButton()
        grpSortOrder.Controls.Add(rdbByInvoiceNumber)
        rdbByInvoiceNumber.FlatStyle = FlatStyle.System
        rdbByInvoiceNumber.ImeMode = ImeMode.NoControl
        ' The new invoice-number button takes rdbByCompany's current slot, and the external-number
        ' button goes directly below it. The existing buttons are moved down afterwards to make
        ' room.
        rdbByInvoiceNumber.Location = rdbByCompany.Location
        rdbByInvoiceNumber.Name = "rdbByInvoiceNumber"
        rdbByInvoiceNumber.Size = New Size(radioWidth, radioHeight)
        rdbByInvoiceNumber.TabIndex = 7
        rdbByInvoiceNumber.Tag = "InvoiceNumber"
        rdbByInvoiceNumber.Text = Dictionary.GetResource("strInvoiceNumber")
        TelbebexToolTip.SetToolTip(rdbByInvoiceNumber, Dictionary.GetResource("sortByInvoiceNumber"))

        rdbByExternalInvoiceNumber = New MIRadioButton()
        grpSortOrder.Controls.Add(rdbByExternalInvoiceNumber)
        rdbByExternalInvoiceNumber.FlatStyle = FlatStyle.System
        rdbByExternalInvoiceNumber.ImeMode = ImeMode.NoControl
        rdbByExternalInvoiceNumber.Location = New Point(rdbByInvoiceNumber.Location.X, rdbByInvoiceNumber.Location.Y + rdbByInvoiceNumber.Height)
        rdbByExternalInvoiceNumber.Name = "rdbByExternalInvoiceNumber"
        rdbByExternalInvoiceNumber.Size = New Size(80, 26)
        rdbByExternalInvoiceNumber.TabIndex = 10
        rdbByExternalInvoiceNumber.Tag = "ExternalInvoiceNumber"
        rdbByExternalInvoiceNumber.Text = "Nr fact de baza"

        ' For example, with English the shift is 26 + 26 = 52, and with Romanian it is 16 + 26 =
        ' 42. The group grows by that amount, rdbByCompany, rdbByObject, rdbByDate and
        ' rdbByOperator move down by it, and rdbByDocument stays where it is.
        shift = radioHeight + rdbByExternalInvoiceNumber.Size.Height
        grpSortOrder.Height += shift
        rdbByCompany.Location = New Point(rdbByCompany.Location.X, rdbByCompany.Location.Y + shift)
        rdbByObject.Location = New Point(rdbByObject.Location.X, rdbByObject.Location.Y + shift)
        rdbByDate.Location = New Point(rdbByDate.Location.X, rdbByDate.Location.Y + shift)
        rdbByOperator.Location = New Point(rdbByOperator.Location.X, rdbByOperator.Location.Y + shift)
        ' Moves the group up by the same shift, so its bottom edge stays where it was.
        grpSortOrder.Location = New Point(grpSortOrder.Location.X, grpSortOrder.Location.Y - shift)
    End Sub

End Class
End Namespace
