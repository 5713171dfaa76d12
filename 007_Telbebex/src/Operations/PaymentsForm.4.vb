' Sets up the payments list form: layout adjustments by language and country, the payment-status
' and sort choices, keyboard shortcuts, and reloading or re-sorting the grid when a filter or sort
' control changes. The handlers share form fields: strSortColumn holds the current sort column,
' isChanged links each radio's CheckedChanged event to its Click event, isDownload stops reloads
' while it is set, and m_char keeps the last typed character. Reload handlers run LoadData first
' and then Find with the search text or the remembered row, so the user keeps their place.
Imports Telbebex.CommonModule
Imports Telbebex.common.CommonModule
Imports Telbebex.Common
Imports Telbebex.Controls
Imports Telbebex.ExternalDataModule
Imports Telbebex.DBModule
Imports Telbebex.NetModule
Imports Telbebex.Reports
Imports Telbebex.Resources

Namespace Operations


Partial Public Class PaymentsForm
    Inherits MIForm


#Region "Events"
    ''' <summary>
    ''' Runs the setup in a fixed order: language layout first, then the country tweak on the
    ''' already resized controls, then the combo items, grid type and columns, and last the saved
    ''' control state. Any exception is reported under the load name and ends setup early.
    ''' </summary>
    Private Sub PaymentsForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

        Try

            LocalizeControlsByLanguage()

            ' Only Romania shows the external-invoice radio. Everywhere else it is hidden and the
            ' group box is trimmed by the radio's height while moving down by the same amount, so
            ' the bottom edge stays put. For example, a 17 px radio on a box at Y 200 with height
            ' 120 gives Y 217 and height 103, so the bottom stays at 320.
            If config.Country = TCountry.Romania Then
                rdbByExternalInvoiceNo.Text = "Nr fact de baza"
            Else
                Dim ctrlHeight As Integer = rdbByExternalInvoiceNo.Size.Height
                rdbByExternalInvoiceNo.Visible = False
                grpSortOrder.Size = New Drawing.Size(grpSortOrder.Width, grpSortOrder.Height - ctrlHeight)
                grpSortOrder.Location = New Drawing.Point(grpSortOrder.Location.X, grpSortOrder.Location.Y + ctrlHeight)
                ' The radios listed after the hidden one move up by its height, so they close the
                ' gap inside the shortened box.
                rdbByOperType.Location = New Drawing.Point(rdbByOperType.Location.X, rdbByOperType.Location.Y - ctrlHeight)
                rdbByCompany.Location = New Drawing.Point(rdbByCompany.Location.X, rdbByCompany.Location.Y - ctrlHeight)
                rdbByObject.Location = New Drawing.Point(rdbByObject.Location.X, rdbByObject.Location.Y - ctrlHeight)
                rdbByRemaining.Location = New Drawing.Point(rdbByRemaining.Location.X, rdbByRemaining.Location.Y - ctrlHeight)
            End If

            CommonModule.SetHelpKeyword(Me, Dictionary.GetResource("strPaymentToolbar"))

            cbPaymentStatus.Items.Clear()
            cbPaymentStatus.Items.Add(Dictionary.GetResource("strAll"))
            cbPaymentStatus.Items.Add(Dictionary.GetResource("strUnPaidDocsShort"))
            cbPaymentStatus.Items.Add(Dictionary.GetResource("strPaid"))

            priceFormat = "0.00"

            dgView.Type = MIDataGridView.DataGridViewType.Operations
            dgView.MultiSelect = True

            stateFileName = "PaymentsForm_XML.dat"

            CreateDataGridViewColumns()

            ' With descending order checked, this re-runs the sort handler for the radio whose Tag
            ' matches strSortColumn, so the grid's sort string is applied again. Both sides are
            ' upper-cased, which makes the match case-insensitive. An unknown column matches no
            ' case and nothing happens.
            If chbOrderDesc.Checked Then
                ChangeSorting(strSortColumn, strSortColumn, "")
                Select Case strSortColumn.ToUpperInvariant
                    Case "Document".ToUpperInvariant : rdButtons_CheckedChanged(rdbByDocument, New EventArgs())
                    Case "InvoiceNo".ToUpperInvariant : rdButtons_CheckedChanged(rdbByInvoiceNo, New EventArgs())
                    Case "ExternalInvoiceNo".ToUpperInvariant : rdButtons_CheckedChanged(rdbByExternalInvoiceNo, New EventArgs())
                    Case "OperType".ToUpperInvariant : rdButtons_CheckedChanged(rdbByOperType, New EventArgs())
                    Case "Company".ToUpperInvariant : rdButtons_CheckedChanged(rdbByCompany, New EventArgs())
                    Case "ObjectName".ToUpperInvariant : rdButtons_CheckedChanged(rdbByObject, New EventArgs())
                    Case "Remaining".ToUpperInvariant : rdButtons_CheckedChanged(rdbByRemaining, New EventArgs())
                End Select
            End If

            ' Lets pending window messages finish before the saved state is restored.
            Application.DoEvents()

            LoadControlsState()

            ' Moves the currency manager to the first row when one is bound.
            If (Not Cm Is Nothing) Then Cm.Position = 0

            RefreshFormButtons()

            If cbPaymentStatus.SelectedIndex < 0 Then cbPaymentStatus.SelectedIndex = 0

        Catch ex As Exception
            ErrorReport.ShowError(ex, "PaymentForm_Load", "")
            ' The Return skips the final DoEvents when setup has failed.
            Return
        End Try

        DoEvents()
    End Sub

    Private Sub PaymentsForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyData
            Case Keys.Enter
                ' If a card scan found a partner, Enter starts a group payment. Otherwise it acts
                ' like OK.
                If foundPartnerByCard Then
                    'case when user scan card
                    btnGroupPayment_Click(sender, e)
                Else
                    btnOK_Click(sender, e)
                End If
                Exit Sub
            Case Keys.F2
                ' F2 and F3 do something only while the matching button is enabled, so a shortcut
                ' can never run an action the form has disabled.
                If btnPay.Enabled Then
                    ButtonsEditOrPay_Click(btnPay, e)
                End If
                Exit Sub
            Case Keys.F3
                If btnEdit.Enabled Then
                    ButtonsEditOrPay_Click(btnEdit, e)
                End If
                Exit Sub
            Case Keys.F4
                ' F4 is caught here and does nothing.
                Exit Sub
            Case Keys.F5
                ' Before reloading, F5 saves the current row's account and operation type so Find
                ' can reselect that row afterwards. With no current row, both keep their default
                ' values.
                Dim acct As Long
                Dim operType As Common.CommonModule.TOperType
                If m_Dataview.Table.Rows.Count > 0 AndAlso dgView.CurrentRow IsNot Nothing Then
                    acct = GetAcct(dgView.CurrentRow.Index)
                    operType = CType(CType(dgView.Rows(dgView.CurrentRow.Index).DataBoundItem, DataRowView)("OperationType"), Integer)
                End If

                LoadData()

                If m_Dataview.Table.Rows.Count > 0 Then
                    Find(acct, operType)
                End If
                Exit Sub
        End Select
    End Sub

    Private Sub cbPaymentStatus_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbPaymentStatus.SelectedIndexChanged
        ' Rebuilds filterString from its current value. The grid is not reloaded while isDownload
        ' is set.
        filterString = GetFilter(filterString)

        If Not isDownload Then
            LoadData()

            ' After the reload, the search text is applied again so the found position is not
            ' lost.
            If Not lbSearch.Text = "" Then
                Find(lbSearch.Text)
            End If

            dgView.Focus()
        End If
    End Sub

    Private Sub chbFilter_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chbFilter.CheckedChanged
        ' Unlike the status combo, this handler does not reload data. It only applies the search
        ' text again.
        If Not isDownload Then
            If Not lbSearch.Text = "" Then
                Find(lbSearch.Text)
            End If

            dgView.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Handles every sort radio. strSortColumn takes the sender's Tag even when the sender is being
    ''' unchecked. The sort string and the reselect by account and operation type run only for the
    ''' radio that is now checked, and only when the grid is bound and has a current row.
    ''' </summary>
    Private Sub rdButtons_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles rdbByDocument.CheckedChanged, rdbByCompany.CheckedChanged, rdbByOperType.CheckedChanged, _
    rdbByRemaining.CheckedChanged, rdbByInvoiceNo.CheckedChanged, rdbByExternalInvoiceNo.CheckedChanged, rdbByObject.CheckedChanged


        If CType(sender, MIRadioButton).Tag IsNot Nothing Then
            strSortColumn = CType(sender, MIRadioButton).Tag.ToString()
        Else
            strSortColumn = String.Empty
        End If

        If Not IsNothing(dgView.DataSource) Then
            If Not dgView.CurrentRow Is Nothing Then
                If m_Dataview.Table.Rows.Count > 0 Then
                    Dim acct As Long = GetAcct(dgView.CurrentRow.Index)
                    Dim operType As Common.CommonModule.TOperType = CType(CType(dgView.Rows(dgView.CurrentRow.Index).DataBoundItem, DataRowView)("OperationType"), Integer)
                    If CType(sender, MIRadioButton).Checked Then
                        m_Dataview.Sort = GetSortString()
                        Find(acct, operType)
                    End If
                End If
            End If
        End If

        ' Setting this flag tells the Click handler that this click already changed the selection.
        isChanged = True
        dgView.Focus()
    End Sub

    ''' <summary>
    ''' Clicking a radio that is already checked raises no CheckedChanged event, so isChanged stays
    ''' False and ChangeSorting runs with the current column and the clicked Tag. A click that
    ''' changed the selection only clears the flag.
    ''' </summary>
    Private Sub rdbByCompany_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdbByDocument.Click, _
        rdbByCompany.Click, rdbByOperType.Click, _
        rdbByRemaining.Click, rdbByInvoiceNo.Click, rdbByExternalInvoiceNo.Click, rdbByObject.Click

        If Not isChanged Then _
        ChangeSorting(strSortColumn, CType(sender, MIRadioButton).Tag.ToString(), sender)

        isChanged = False
    End Sub

    ''' <summary>
    ''' Busy wraps only the reload. The search text is applied afterwards, as in the status-combo
    ''' handler.
    ''' </summary>
    Private Sub ucDateFilter_DateFilterChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ucDateFilter.DateFilterChanged
        If Not isDownload Then
            Busy(True)
            LoadData()
            Busy(False)

            If Not lbSearch.Text = "" Then
                Find(lbSearch.Text)
            End If

            dgView.Focus()
        End If
    End Sub

#End Region
  

#Region "Methods"

    ''' <summary>
    ''' &amp;H102 is the window message for a typed character. On Windows 2000 and XP the WParam
    ''' goes through Chr, which uses the ANSI code page. On other systems it goes through ChrW as a
    ''' Unicode code unit. The message is always passed on to the base class, so normal key handling
    ''' is unchanged.
    ''' </summary>
    Protected Overrides Function ProcessKeyPreview(ByRef m As System.Windows.Forms.Message) As Boolean
        If m.Msg = &H102 Then
            If GetOSVersion() = CommonModule.OSVersion.Windows2000 Or GetOSVersion() = CommonModule.OSVersion.WindowsXP Then
                m_char = Chr(m.WParam.ToInt32)
            Else
                m_char = Microsoft.VisualBasic.ChrW(m.WParam.ToInt32)
            End If
        End If
        Return MyBase.ProcessKeyPreview(m)
    End Function
   

    ''' <summary>
    ''' Languages whose case is empty keep the designer layout. The English-like cases share one
    ''' pattern with different numbers: the form grows by N pixels while the date filter and grid
    ''' shrink by N, and the buttons and side controls get fixed widths. N is 18 for US English
    ''' (width 105), 28 for English (114), 13 for Bulgarian Latin (100) and 5 for Georgian,
    ''' Hungarian and Serbian Latin (92).
    ''' </summary>
    Private Sub LocalizeControlsByLanguage()
        Select Case config.Language
            Case CommonModule.TLanguage.Albanian

            Case CommonModule.TLanguage.Bulgarian

            Case CommonModule.TLanguage.Croatian

            Case CommonModule.TLanguage.Czech

            Case CommonModule.TLanguage.Macedonian

            Case CommonModule.TLanguage.Romanian
                ' Romanian only widens the sort group and the invoice-number radio. Positions are
                ' left unchanged.
                grpSortOrder.Width = 90
                rdbByInvoiceNo.Width = 85
            Case CommonModule.TLanguage.lEnglish_US
                ' Both anchors are read before any resize. Buttons move 3 px left of OK's old X,
                ' and the search, status and filter controls line up with the group box's X.
                Dim btnLeft As Integer = btnOK.Location.X - 3
                Dim chbLeft As Integer = grpSortOrder.Location.X
                MyBase.Width = MyBase.Width + 18
                ucDateFilter.Width = ucDateFilter.Width - 18
                dgView.Width = dgView.Width - 18
                btnOK.Width = 105
                btnPay.Width = 105
                btnGroupPayment.Width = 105
                btnEdit.Width = 105
                btnNotice.Width = 105
                grpSortOrder.Width = 106
                ' The external-invoice and object radios are not resized in any of these cases.
                rdbByDocument.Width = 98
                rdbByInvoiceNo.Width = 98
                rdbByOperType.Width = 98
                rdbByCompany.Width = 98
                rdbByRemaining.Width = 98

                lbSearchText.Width = 106
                lbSearch.Width = 106
                cbPaymentStatus.Width = 106
                chbFilter.Width = 106

                btnOK.Location = New Drawing.Point(btnLeft, btnOK.Location.Y)
                btnPay.Location = New Drawing.Point(btnLeft, btnPay.Location.Y)
                btnGroupPayment.Location = New Drawing.Point(btnLeft, btnGroupPayment.Location.Y)
                btnEdit.Location = New Drawing.Point(btnLeft, btnEdit.Location.Y)
                btnNotice.Location = New Drawing.Point(btnLeft, btnNotice.Location.Y)
                grpSortOrder.Location = New Drawing.Point(chbLeft, grpSortOrder.Location.Y)
                lbSearchText.Location = New Drawing.Point(chbLeft, lbSearchText.Location.Y)
                lbSearch.Location = New Drawing.Point(chbLeft, lbSearch.Location.Y)
                cbPaymentStatus.Location = New Drawing.Point(chbLeft, cbPaymentStatus.Location.Y)
                chbFilter.Location = New Drawing.Point(chbLeft, chbFilter.Location.Y)
            Case CommonModule.TLanguage.English
                Dim btnLeft As Integer = btnOK.Location.X - 3
                Dim chbLeft As Integer = grpSortOrder.Location.X
                MyBase.Width = MyBase.Width + 28
                ucDateFilter.Width = ucDateFilter.Width - 28
                dgView.Width = dgView.Width - 28
                btnOK.Width = 114
                btnPay.Width = 114
                btnGroupPayment.Width = 114
                btnEdit.Width = 114
                btnNotice.Width = 114
                grpSortOrder.Width = 116
                rdbByDocument.Width = 108
                rdbByInvoiceNo.Width = 108
                rdbByOperType.Width = 108
                rdbByCompany.Width = 108
                rdbByRemaining.Width = 108

                lbSearchText.Width = 116
                lbSearch.Width = 116
                cbPaymentStatus.Width = 116
                chbFilter.Width = 116

                btnOK.Location = New Drawing.Point(btnLeft, btnOK.Location.Y)
                btnPay.Location = New Drawing.Point(btnLeft, btnPay.Location.Y)
                btnGroupPayment.Location = New Drawing.Point(btnLeft, btnGroupPayment.Location.Y)
                btnEdit.Location = New Drawing.Point(btnLeft, btnEdit.Location.Y)
                btnNotice.Location = New Drawing.Point(btnLeft, btnNotice.Location.Y)
                grpSortOrder.Location = New Drawing.Point(chbLeft, grpSortOrder.Location.Y)
                lbSearchText.Location = New Drawing.Point(chbLeft, lbSearchText.Location.Y)
                lbSearch.Location = New Drawing.Point(chbLeft, lbSearch.Location.Y)
                cbPaymentStatus.Location = New Drawing.Point(chbLeft, cbPaymentStatus.Location.Y)
                chbFilter.Location = New Drawing.Point(chbLeft, chbFilter.Location.Y)
            Case CommonModule.TLanguage.lBulgarianLatin
                Dim btnLeft As Integer = btnOK.Location.X - 3
                Dim chbLeft As Integer = grpSortOrder.Location.X
                MyBase.Width = MyBase.Width + 13
                ucDateFilter.Width = ucDateFilter.Width - 13
                dgView.Width = dgView.Width - 13
                btnOK.Width = 100
                btnPay.Width = 100
                btnGroupPayment.Width = 100
                btnEdit.Width = 100
                btnNotice.Width = 100
                grpSortOrder.Width = 103
                rdbByDocument.Width = 98
                rdbByInvoiceNo.Width = 98
                rdbByOperType.Width = 98
                rdbByCompany.Width = 98
                rdbByRemaining.Width = 98

                lbSearchText.Width = 101
                lbSearch.Width = 101
                cbPaymentStatus.Width = 101
                chbFilter.Width = 101

                btnOK.Location = New Drawing.Point(btnLeft, btnOK.Location.Y)
                btnPay.Location = New Drawing.Point(btnLeft, btnPay.Location.Y)
                btnGroupPayment.Location = New Drawing.Point(btnLeft, btnGroupPayment.Location.Y)
                btnEdit.Location = New Drawing.Point(btnLeft, btnEdit.Location.Y)
                btnNotice.Location = New Drawing.Point(btnLeft, btnNotice.Location.Y)
                grpSortOrder.Location = New Drawing.Point(chbLeft, grpSortOrder.Location.Y)
                lbSearchText.Location = New Drawing.Point(chbLeft, lbSearchText.Location.Y)
                lbSearch.Location = New Drawing.Point(chbLeft, lbSearch.Location.Y)
                cbPaymentStatus.Location = New Drawing.Point(chbLeft, cbPaymentStatus.Location.Y)
                chbFilter.Location = New Drawing.Point(chbLeft, chbFilter.Location.Y)
            Case CommonModule.TLanguage.Georgian, CommonModule.TLanguage.Hungarian, CommonModule.TLanguage.lSerbianLatin
                Dim btnLeft As Integer = btnOK.Location.X - 3
                Dim chbLeft As Integer = grpSortOrder.Location.X
                MyBase.Width = MyBase.Width + 5
                ucDateFilter.Width = ucDateFilter.Width - 5
                dgView.Width = dgView.Width - 5
                btnOK.Width = 92
                btnPay.Width = 92
                btnGroupPayment.Width = 92
                btnEdit.Width = 92
                btnNotice.Width = 92
                grpSortOrder.Width = 95
                rdbByDocument.Width = 90
                rdbByInvoiceNo.Width = 90
                rdbByOperType.Width = 90
                rdbByCompany.Width = 90
                rdbByRemaining.Width = 90

                lbSearchText.Width = 93
                lbSearch.Width = 93
                cbPaymentStatus.Width = 93
                chbFilter.Width = 93

                btnOK.Location = New Drawing.Point(btnLeft, btnOK.Location.Y)
                btnPay.Location = New Drawing.Point(btnLeft, btnPay.Location.Y)
                btnGroupPayment.Location = New Drawing.Point(btnLeft, btnGroupPayment.Location.Y)
                btnEdit.Location = New Drawing.Point(btnLeft, btnEdit.Location.Y)
                btnNotice.Location = New Drawing.Point(btnLeft, btnNotice.Location.Y)
                grpSortOrder.Location = New Drawing.Point(chbLeft, grpSortOrder.Location.Y)
                lbSearchText.Location = New Drawing.Point(chbLeft, lbSearchText.Location.Y)
                lbSearch.Location = New Drawing.Point(chbLeft, lbSearch.Location.Y)
                cbPaymentStatus.Location = New Drawing.Point(chbLeft, cbPaymentStatus.Location.Y)
                chbFilter.Location = New Drawing.Point(chbLeft, chbFilter.Location.Y)
            Case CommonModule.TLanguage.Russian
                ' Russian makes the search caption taller and moves it up 10 px, and moves the
                ' sort group up 8 px, to fit longer captions.
                lbSearchText.Height = 26
                grpSortOrder.Location = New Drawing.Point(grpSortOrder.Location.X, grpSortOrder.Location.Y - 8)
                lbSearchText.Location = New Drawing.Point(lbSearchText.Location.X, lbSearchText.Location.Y - 10)
            Case CommonModule.TLanguage.Serbian

            Case CommonModule.TLanguage.Slovak

            Case CommonModule.TLanguage.Vietnamese
                ' Vietnamese only widens the filter checkbox.
                chbFilter.Width = 92
        End Select
    End Sub

#End Region

End Class
End Namespace
