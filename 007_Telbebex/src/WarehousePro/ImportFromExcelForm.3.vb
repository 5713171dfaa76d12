' Runs the import wizard that turns an Excel workbook into an operation: it handles the wizard's
' buttons and inputs, switches its pages and can create missing goods at the end. On the first
' page the user picks a file and an operation type, and ValidateImportFile and ValidatePartner
' keep Next enabled only while the file exists, an operation is chosen and, when the partner box
' is visible, its text matches exactly one partner. ShowPanel shows page panelIndex from 0 to 3
' and keeps currentPanelIndex in step. Page 1 checks menu permissions for the operation and loads
' the workbook once through InitExcel. Page 2 validates parameters, picks the worksheet and fills
' dtPreview, and page 3 reports whether data was found. btnFinish_Click can then create goods for
' preview rows with no ID and write their new IDs back into dtPreview, and InitControls builds the
' dtOperationDetails and dtPreview tables that these steps read and write.
Imports Telbebex.Common
Imports Telbebex.Controls
Imports Telbebex.Nomenclatures
Imports Telbebex.Resources
Imports Telbebex.Security
Imports System.IO
Imports System.Runtime.InteropServices
Imports xlsgen

Namespace WarehousePro

    Partial Public Class ImportFromExcelForm
        Inherits MIForm

#Region " Event Handlers "

        ''' <summary>
        ''' Adds the new goods from the preview table if requested and closes the form.
        ''' </summary>
        ''' <param name="sender">Event Sender.</param>
        ''' <param name="e">Event Args.</param>
        Private Sub btnFinish_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnFinish.Click
            ' goodsInstance exists only while new items are being added and is disposed in the
            ' Finally below; goodID carries each inserted good's ID back into its row.
            Dim goodsInstance As Goods
            Dim newGood As TGood
            Dim goodID As Integer

            ' With the box unchecked no goods are created and rows without an ID stay empty, but
            ' the form still closes with OK.
            If chbAddNewItems.Checked Then
                goodsInstance = New Goods(dbApplication, dbApplication, m_Config)
                ' A single TGood instance is refilled on every pass and handed to
                ' goodsInstance.Good again, so each pass sets every field before Add.
                newGood = New TGood
                Try

                ' Every preview row is visited, and rows that already carry an ID are passed over
                ' by the check below.
                For Each row As DataRow In dtPreview.Rows
                    ' only rows without an existing good
                    If row("ID").GetType() Is GetType(DBNull) OrElse String.IsNullOrEmpty(CStr(row("ID"))) Then
                        ' CStr throws on a DBNull cell, so Code, Barcode, Catalog, Name and
                        ' Measure must hold values in any row that gets added.
                        newGood.Code = CStr(row("Code"))
                        newGood.BarCode1 = CStr(row("Barcode"))
                        ' The second and third barcodes and catalogs get a single space rather
                        ' than an empty string.
                        newGood.BarCode2 = " "
                        newGood.BarCode3 = " "
                        newGood.Catalog1 = CStr(row("Catalog"))
                        newGood.Catalog2 = " "
                        newGood.Catalog3 = " "
                        ' The sheet's name serves as both Name and DisplayName.
                        newGood.Name = CStr(row("Name"))
                        newGood.DisplayName = CStr(row("Name"))
                        ' Both measures come from the same Measure column, and Ratio is set to 1
                        ' with them.
                        newGood.Measure1 = CStr(row("Measure"))
                        newGood.Measure2 = CStr(row("Measure"))
                        newGood.Ratio = 1
                        ' CDbl also throws on DBNull, so PriceIn, PriceOut and VATValue must be
                        ' filled. The sheet's output price goes into PriceOut2, while PriceOut1
                        ' and PriceOut3 to PriceOut10 are zeroed.
                        newGood.PriceIn = CDbl(row("PriceIn"))
                        newGood.PriceOut1 = 0
                        newGood.PriceOut2 = CDbl(row("PriceOut"))
                        newGood.PriceOut3 = 0
                        newGood.PriceOut4 = 0
                        newGood.PriceOut5 = 0
                        newGood.PriceOut6 = 0
                        newGood.PriceOut7 = 0
                        newGood.PriceOut8 = 0
                        newGood.PriceOut9 = 0
                        newGood.PriceOut10 = 0
                        newGood.MinQtty = 0
                        newGood.NominalQtty = 0
                        newGood.Description = " "
                        ' The remaining fields take fixed defaults: standard type, not a recipe,
                        ' VAT group 1, GroupID -1, and marked as very used.
                        newGood.Type = GoodType.Standard
                        newGood.IsRecipe = False
                        newGood.VATGroupID = 1
                        newGood.IsVeryUsed = True
                        newGood.GroupID = -1
                        newGood.VATValue = CDbl(row("VATValue"))

                        ' A blank measure falls back to the localized strMeasureName. For example,
                        ' a cell holding two spaces trims to length 0 and is replaced.
                        If newGood.Measure1.Trim().Length = 0 Then
                            newGood.Measure1 = Dictionary.GetResource("strMeasureName")
                        End If
                        If newGood.Measure2.Trim().Length = 0 Then
                            newGood.Measure2 = Dictionary.GetResource("strMeasureName")
                        End If

                        ' Validate runs before Add for each good. An exception from either leaves
                        ' the loop through the Finally and skips the close, so rows processed
                        ' earlier keep the IDs already written to them.
                        goodsInstance.Good = newGood
                        goodsInstance.Validate()
                        goodsInstance.Add(False)
                        ' The new ID is read back after Add and stored in the row, so the DBNull
                        ' check above would skip that row on a second pass.
                        goodID = goodsInstance.NomenclatureID
                        row("ID") = goodID
                    End If
                Next
                Finally
                    goodsInstance.Dispose()
                End Try
            End If

            ' Setting DialogResult to OK tells the code that showed this form that the import
            ' finished.
            Me.DialogResult = DialogResult.OK
            Me.Close()
        End Sub

        ''' <summary>
        ''' Closes the form without importing.
        ''' </summary>
        ''' <param name="sender">Event Sender.</param>
        ''' <param name="e">Event Args.</param>
        Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
            ' Cancel leaves dtPreview and the database untouched.
            Me.DialogResult = DialogResult.Cancel
            Me.Close()
        End Sub

        ''' <summary>
        ''' Shows the Open Excel Dialog.
        ''' </summary>
        ''' <param name="sender">Event Sender.</param>
        ''' <param name="e">Event Args.</param>
        Private Sub btnBrowse_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnBrowse.Click
            ' Busy brackets the modal file dialog so the form shows it is waiting.
            Busy(True)

            ' Show open dialog
            Dim openDialog As MIFileDialog = New MIFileDialog(MIFileDialog.WindowType.OpenFile, _
                                                              Dictionary.GetResource("strImportOpen"), GetApplicationDataPath())
            ' A single filter entry covers both the .xls and .xlsx extensions.
            openDialog.FileTypes = New String() {"*.xls;*.xlsx"}
            openDialog.ShowDialog()
            If openDialog.DialogResult() = System.Windows.Forms.DialogResult.OK Then
                ' Assigning the text raises TextChanged, which revalidates the Open and Next
                ' buttons.
                tbImportFile.Text = openDialog.FileName
            End If
            Busy(False)
        End Sub

        ''' <summary>
        ''' Handles import file path textbox changes.
        ''' </summary>
        ''' <param name="sender">Sender.</param>
        ''' <param name="e">EventArgs.</param>
        ''' <remarks>
        ''' Depending on file path can be controled next button state and open excel button state.
        ''' </remarks>
        Private Sub tbImportFile_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles tbImportFile.TextChanged
            ' if file is executable  - enable open button
            ValidateImportFile()

            ' validate Partner
            ValidatePartner()
        End Sub

        ''' <summary>
        ''' Handles open and view button event.
        ''' </summary>
        ''' <param name="sender">Sender of the Event.</param>
        ''' <param name="e">EventArgs parameter.</param>
        Private Sub btnOpen_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOpen.Click
            ' The shell opens the file with whatever program is associated with it. A
            ' Win32Exception is reported as an Excel error and any other failure as an invalid
            ' file.
            If File.Exists(Trim(tbImportFile.Text)) Then
                Try
                    System.Diagnostics.Process.Start(tbImportFile.Text)
                Catch ex As System.ComponentModel.Win32Exception
                    MIMessageBox.Show(Dictionary.GetResource("strExcelError"), _
                                      Dictionary.GetResource("strErrorCaption"), _
                                      MIMessageBox.MIMessageBoxButtons.OK, _
                                      MIMessageBox.MIMessageBoxIcon.Exclamation)
                Catch ex As Exception
                    MIMessageBox.Show(Dictionary.GetResource("strInvalidExcelFile"), _
                                      Dictionary.GetResource("strErrorCaption"), _
                                      MIMessageBox.MIMessageBoxButtons.OK, _
                                      MIMessageBox.MIMessageBoxIcon.Exclamation)
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Handles operation type changes.
        ''' </summary>
        ''' <param name="sender">Sender.</param>
        ''' <param name="e">EventArgs.</param>
        Private Sub cmbOperation_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbOperation.SelectedIndexChanged
            ' A positive object ID from the configuration preselects cmbObject and locks it; zero
            ' or less leaves the choice to the user.
            Dim objectID As Integer = m_Config.GetObjectID(dbApplication, True)
            If objectID > 0 Then
                cmbObject.SelectedValue = objectID
                cmbObject.Enabled = False
            End If

            ' For Revision and Transfer, partner 1 is loaded into the hidden tbPartners.
            ' ValidateImportFile is then called because ValidatePartner ignores a hidden box, so
            ' Next depends only on the file and the operation.
            Select Case CType(cmbOperation.SelectedValue, TOperType)
                Case TOperType.Revision
                    lblObjectFrom.Visible = False
                    cmbObjectFrom.Visible = False
                    tbPartners.Visible = False
                    lblPartner.Visible = False
                    partnersInstance.Find(1)
                    tbPartners.Text = partnersInstance.Partner.Company
                    ValidateImportFile()
                Case TOperType.Transfer
                    tbPartners.Visible = False
                    lblPartner.Visible = False
                    ' The source-object label and combo move into the partner controls' positions,
                    ' so Transfer reuses that slot.
                    lblObjectFrom.Location = lblPartner.Location
                    cmbObjectFrom.Location = tbPartners.Location
                    cmbObjectFrom.Visible = True
                    lblObjectFrom.Visible = True
                    partnersInstance.Find(1)
                    tbPartners.Text = partnersInstance.Partner.Company
                    ValidateImportFile()
                    ' In Transfer the configured object becomes the locked source, and the
                    ' destination cmbObject, which was locked above, is unlocked again.
                    If objectID > 0 Then
                        cmbObjectFrom.SelectedValue = objectID
                        cmbObjectFrom.Enabled = False
                        cmbObject.Enabled = True
                    End If

                ' For every other type the partner box is shown, and Next keeps its state until
                ' ValidatePartner runs, for example on leaving the box or editing the file path.
                Case Else
                    lblObjectFrom.Visible = False
                    cmbObjectFrom.Visible = False
                    tbPartners.Visible = True
                    lblPartner.Visible = True
            End Select
        End Sub

        ''' <summary>
        ''' Handles preview key down logic for select Partner.
        ''' </summary>
        ''' <param name="sender">Sender.</param>
        ''' <param name="e">Key Event Arguments.</param>
        Private Sub tbPartners_PreviewKeyDown(ByVal sender As Object, _
                                                   ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) _
                                                   Handles tbPartners.PreviewKeyDown

            ' Enter accepts a unique search hit directly and otherwise opens the picker. F4 always
            ' opens the picker after narrowing the search with the typed text. Both end by
            ' revalidating the partner.
            Select Case e.KeyCode
                Case Keys.Enter
                    Busy(True)
                    ' select the text
                    If partnersInstance.Find(tbPartners.Text.Trim, False) = INomenclature.SearchResultsType.SingleResult Then
                        ' searching found only one result so output the params
                        tbPartners.Text = partnersInstance.Partner.Company
                    Else
                        ' With zero or several hits the picker works on the same partnersInstance,
                        ' so after OK the chosen partner is read from it.
                        Dim partnerForm As New PartnersForm(partnersInstance, False, True)

                        If partnerForm.ShowDialog() = DialogResult.OK Then
                            tbPartners.Text = partnersInstance.Partner.Company
                        End If
                        ' A form shown with ShowDialog is not disposed when it closes, so it is
                        ' disposed here.
                        partnerForm.Dispose()
                    End If
                    ' ValidatePartner searches the final text again, so Next turns on only if the
                    ' chosen company name is unique.
                    ValidatePartner()
                    Busy(False)

                ' F4 ignores the search result count and always lets the user pick.
                Case Keys.F4
                    Busy(True)
                    partnersInstance.Find(tbPartners.Text.Trim, False)
                    Dim partnerForm As New PartnersForm(partnersInstance, False, True)

                    If partnerForm.ShowDialog() = DialogResult.OK Then
                        tbPartners.Text = partnersInstance.Partner.Company
                    End If
                    partnerForm.Dispose()
                    ValidatePartner()
                    Busy(False)
            End Select
        End Sub

        ''' <summary>
        ''' Handles double click as F4 click.
        ''' </summary>
        ''' <param name="sender">Sender.</param>
        ''' <param name="e">Event Arguments.</param>
        Private Sub tbPartners_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles tbPartners.DoubleClick
            ' A double click goes through the F4 branch by passing synthetic key arguments.
            tbPartners_PreviewKeyDown(sender, New PreviewKeyDownEventArgs(Keys.F4))
        End Sub

        ''' <summary>
        ''' Validates the new Partner.
        ''' </summary>
        ''' <param name="sender">Sender.</param>
        ''' <param name="e">Event Arguments.</param>
        Private Sub tbPartners_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles tbPartners.Leave
            ' Leaving the box rechecks the partner, which covers text typed without pressing
            ' Enter.
            ValidatePartner()
        End Sub

        ''' <summary>
        ''' Handles SelectedPageChanged event.
        ''' </summary>
        ''' <param name="pageType">
        ''' The current selected page.
        ''' </param>
        Private Sub ImportWizard_SelectedPageChanged(ByVal pageType As Controls.WizardControl.SelectedPageType) _
            Handles ImportWizard.SelectedPageChanged

            ' Button states after a page change are left to ProcessNavigationControls.
            ProcessNavigationControls()
        End Sub

#End Region ' Event Handlers

#Region " Private Subs"

        ''' <summary>
        ''' The Bulgarian layout widens Browse to 85, and the English and Russian layouts make the
        ''' title 32 high; other languages keep the designer sizes.
        ''' </summary>
        Private Sub LocalizeControlsByLanguage()
            Select Case m_Config.Language
                Case TLanguage.Bulgarian
                    btnBrowse.Width = 85

                Case TLanguage.English, TLanguage.Russian
                    lblTitleImport.Height = 32
            End Select
        End Sub

        ''' <summary>
        ''' Handles import file path textbox changes.
        ''' </summary>
        ''' <remarks>
        ''' Depending on file path can be controled next button state and open excel button state.
        ''' </remarks>
        Private Sub ValidateImportFile()
            ' if file is executable  - enable open button
            If File.Exists(tbImportFile.Text.Trim) Then
                ' Open needs only an existing file, while Next also needs an operation selected in
                ' cmbOperation.
                btnOpen.Enabled = True
                btnNext.Enabled = cmbOperation.SelectedIndex <> -1
                Return
            End If

            ' A missing or empty path disables both buttons.
            btnOpen.Enabled = False
            btnNext.Enabled = False
        End Sub

        ''' <summary>
        ''' Handles textChanged event of partner textbox.
        ''' </summary>
        Private Sub ValidatePartner()
            ' Only a visible partner box is checked; when it is hidden, Next keeps the state that
            ' ValidateImportFile gave it.
            If tbPartners.Visible Then
                ' Search must give exactly one result, so a text matching two partners keeps Next
                ' off. The file and operation conditions repeat ValidateImportFile's checks, so
                ' this line decides Next alone.
                btnNext.Enabled = (tbPartners.Text.Trim() <> String.Empty AndAlso partnersInstance.Search(tbPartners.Text.Trim) = INomenclature.SearchResultsType.SingleResult _
                                  AndAlso File.Exists(tbImportFile.Text.Trim) AndAlso cmbOperation.SelectedIndex <> -1)
            End If

        End Sub

        ''' <summary>
        ''' Initialize excel.
        ''' </summary>
        ''' <returns>True if the excel is ready to use. False - otherwise.</returns>
        Private Function InitExcel() As Boolean
            ' The path used for loading is kept in fileToImport.
            fileToImport = tbImportFile.Text
            Try
                ' The workbook is opened in memory through the xlsgen engine. isExcelLoaded
                ' records success, so page 1 loads it only once and ReleaseExcel knows there is
                ' something to close.
                xlsApp = New CoXlsEngineClass
                objWorkbook = xlsApp.OpenInMemory(fileToImport, xlsApp.helpers.ILockBytes_New, CType(3, enumExcelTargetVersion))
                isExcelLoaded = True
                Return True

            Catch ex As COMException
                ' A COMException shows a warning and then reaches the final Return False; any
                ' other exception returns False without a message.
                MIMessageBox.Show(Dictionary.GetResource("strInvalidExcelFile"), _
                                Dictionary.GetResource("strWarning"), _
                                MIMessageBox.MIMessageBoxButtons.OK, _
                                MIMessageBox.MIMessageBoxIcon.Warning)
            Catch
                isExcelLoaded = False
                Return False
            End Try

            Return False
        End Function

        ''' <summary>
        ''' Release the excel.
        ''' </summary>
        ''' <returns>True if succed or false otherwise.</returns>
        Private Function ReleaseExcel() As Boolean
            ' Returns True only when a loaded workbook closes without error. It returns False when
            ' nothing was loaded or the close throws.
            Try
                If isExcelLoaded Then
                    objWorkbook.Close()
                    xlsApp = Nothing
                    Return True
                End If
            Catch
                Return False
            End Try

            Return False
        End Function

        ''' <summary>
        ''' Show Panel with index panelIndex.
        ''' </summary>
        ''' <param name="panelIndex">Index of the panel to be shown.</param>
        Private Sub ShowPanel(ByVal panelIndex As Integer, Optional ByVal isGoBack As Boolean = False)

            ' Entering page 1 first checks every menu command tied to the operation type. Any
            ' Disabled command shows a denial, moves currentPanelIndex back one and leaves without
            ' changing panels.
            If panelIndex = 1 Then
                ' check user rights for create nomenclature
                Dim operType As TOperType = cmbOperation.SelectedValue
                Dim permissionControlList() As String
                ' For example, Revision needs mnuEdit, mnuEditAdministrate and
                ' mnuEditAdminRevision to be allowed, while types not listed get an empty list and
                ' always pass.
                Select Case operType
                    Case TOperType.Delivery
                        permissionControlList = New String() {"mnuOperations", "mnuOperDeliveries"}

                    Case TOperType.Sale
                        permissionControlList = New String() {"mnuOperations", "mnuOperSales"}

                    Case TOperType.Waste
                        permissionControlList = New String() {"mnuOperations", "mnuOperWaste"}

                    Case TOperType.Revision
                        permissionControlList = New String() {"mnuEdit", "mnuEditAdministrate", "mnuEditAdminRevision"}

                    Case TOperType.Transfer
                        permissionControlList = New String() {"mnuOperations", "mnuOperTransfer"}

                    Case TOperType.WriteOut
                        permissionControlList = New String() {"mnuOperations", "mnuOperWriteOut"}

                    Case TOperType.Request
                        permissionControlList = New String() {"mnuOperations", "mnuOperManagement", "mnuOperManagementRequests"}

                    Case TOperType.Offer
                        permissionControlList = New String() {"mnuOperations", "mnuOperManagement", "mnuOperManagementOffers"}

                    Case TOperType.ProformaInvoice
                        permissionControlList = New String() {"mnuOperations", "mnuOperManagement", "mnuOperManagementProforms"}

                    Case TOperType.ConsignationGiving
                        permissionControlList = New String() {"mnuOperations", "mnuOperConsignation", "mnuOperIssueConsign", "mnuOperConsignationGive"}

                    Case TOperType.ReceiveConsignationGiving
                        permissionControlList = New String() {"mnuOperations", "mnuOperConsignation", "mnuOperReceiveConsign", "mnuOperReceiveConsignationGive"}

                    Case TOperType.Order
                        permissionControlList = New String() {"mnuOperations", "mnuOperManagement", "mnuOperManagementOrders"}

                    Case TOperType.ReceivedCreditNote
                        permissionControlList = New String() {"mnuOperations", "mnuOperNotes", "mnuOperReceiveNotes", "mnuOperReceiveCreditNote"}

                    Case Else
                        permissionControlList = New String() {}
                End Select
                For Each commandName As String In permissionControlList
                    If UserSecurity.Security.GetControlSetting(commandName) = PermisionType.Disabled Then
                        MIMessageBox.Show(Dictionary.GetResource("strCreateOperationDenied"), _
                                            Dictionary.GetResource("strWarning"), _
                                            MIMessageBox.MIMessageBoxButtons.OK, _
                                            MIMessageBox.MIMessageBoxIcon.Warning)
                        currentPanelIndex -= 1

                        Exit Sub
                    End If
                Next
            End If

            ' Every page except 2 starts with all navigation buttons disabled and re-enables what
            ' it needs. Page 2 leaves them as they are, so a failed validation changes nothing on
            ' screen.
            If panelIndex <> 2 Then
                ' disable all buttons
                btnBack.Enabled = False
                btnNext.Enabled = False

                btnFinish.Enabled = False
            End If

            Select Case panelIndex
                ' Returning to page 0 clears isInit.
                Case 0
                    isInit = False
                    btnNext.Enabled = cmbOperation.SelectedIndex <> -1
                    pnlImportFile.Location = New Point(0, 0)
                    pnlImportFile.Visible = True

                Case 1
                    ' A workbook that is already loaded is reused when the user returns to page 1.
                    ' If loading fails, the page is not shown and all buttons stay disabled.
                    If isExcelLoaded OrElse InitExcel() Then
                        ' enable Back and Next button
                        btnBack.Enabled = True

                        btnNext.Enabled = cmbOperation.SelectedIndex <> -1

                        ' init objects
                        InitOperation()
                        ' The operation objects are set up before their parameters are filled into
                        ' dtOperationDetails.
                        FillOperationParameters()

                        ' enable Back and Next button
                        btnBack.Enabled = True

                        btnNext.Enabled = cmbOperation.SelectedIndex <> -1

                        pnlParams.Location = New Point(0, 0)
                        pnlParams.Visible = True
                    End If

                Case 2
                    ' Going back skips ValidateParameters. The worksheet is taken by the name in
                    ' the first row of dtOperationDetails, so that row's Value must name a sheet
                    ' in the workbook.
                    If isGoBack OrElse ValidateParameters() Then
                        ' select the worksheet
                        objWorksheet = objWorkbook.WorksheetByName(dtOperationDetails.Rows(0).Item("Value"))

                        ' enable Back and Next button
                        btnBack.Enabled = True

                        btnNext.Enabled = cmbOperation.SelectedIndex <> -1

                        btnFinish.Enabled = False


                        ' With preview on, this page shows the header labels and the grid. With it
                        ' off, dtPreview is still filled and the wizard recurses straight to page
                        ' 3 going forward, or to page 1 going back.
                        If chbPreview.Checked Then

                            ' The partner caption is hidden for Revision and relabelled as the
                            ' source object for Transfer.
                            Select Case m_OperType
                                Case TOperType.Revision
                                    lblPartnerCaption.Visible = False
                                    lblPartnerPreview.Visible = False

                                Case TOperType.Transfer
                                    lblPartnerCaption.Visible = True
                                    lblPartnerPreview.Visible = True
                                    lblPartnerCaption.Text = Dictionary.GetResource("strFromObject")

                                Case Else
                                    lblPartnerCaption.Visible = True
                                    lblPartnerPreview.Visible = True
                            End Select

                            ' set Partner
                            If m_OperType <> TOperType.Revision AndAlso m_OperType <> TOperType.Transfer Then
                                ' The partner line shows tbPartners for ordinary types and the
                                ' source object's name for Transfer; Revision leaves it hidden.
                                lblPartnerPreview.Text = tbPartners.Text
                            ElseIf m_OperType = TOperType.Transfer Then
                                lblPartnerPreview.Text = CType(cmbObjectFrom.SelectedItem, DataRowView).Item("Name").ToString()
                            End If

                            ' set Object
                            lblObjectPreview.Text = CType(cmbObject.SelectedItem, DataRowView).Item("Name").ToString()
                            ' set User
                            lblUserPreview.Text = CType(cmbUser.SelectedItem, DataRowView).Item("Name").ToString()

                            ' dtPreview is filled before it is bound, and the totals are
                            ' calculated from the bound data.
                            FillPreviewTable()
                            dgPreview.DataSource = dtPreview

                            CalculateTotal()

                            pnlParams.Visible = False
                            ' pnlParams is hidden and moved away from the origin so that
                            ' pnlPreview takes its place.
                            pnlParams.Location = New Point(Me.Width \ 2, 100)

                            ' Back and Next are centred as a pair with a 6-pixel gap. With a form
                            ' width of 600 and buttons 75 wide, Back lands at (600-156)\2 = 222
                            ' and Next at 222+75+6 = 303.
                            btnBack.Location = New Point((Me.Width - (btnBack.Width + btnNext.Width + 6)) \ 2, btnBack.Location.Y)
                            btnNext.Location = New Point(btnBack.Left + btnBack.Width + 6, btnNext.Location.Y)

                            pnlPreview.Location = New Point(0, 0)
                            pnlPreview.Visible = True
                        Else
                            If Not isGoBack Then
                                FillPreviewTable()
                                ' Without a preview, the index is advanced first so that the
                                ' recursive call shows page 3 and stays in step.
                                currentPanelIndex += 1
                                ShowPanel(currentPanelIndex)
                            Else
                                ' Going back without a preview skips this page entirely. The call
                                ' to page 1 runs its permission check again.
                                currentPanelIndex -= 1
                                ShowPanel(currentPanelIndex, isGoBack)
                            End If
                        End If

                    End If

                ' The finish page disables Next and enables Back and Finish.
                Case 3
                    btnBack.Enabled = True
                    btnNext.Enabled = False

                    btnFinish.Enabled = True

                    ' The pair is recentred only when moving forward with a preview.
                    If Not isGoBack AndAlso chbPreview.Checked Then
                        btnBack.Location = New Point((Me.Width - (btnBack.Width + btnNext.Width + 6)) \ 2, btnBack.Location.Y)
                        btnNext.Location = New Point(btnBack.Left + btnBack.Width + 6, btnNext.Location.Y)
                    End If

                    ' set message
                    If hasData Then
                        ' hasData decides both the message and whether Finish stays enabled,
                        ' overriding the enable set above.
                        lblFinishInfo.Text = Dictionary.GetResource("strFinishSuccess")
                        btnFinish.Enabled = True
                    Else
                        lblFinishInfo.Text = Dictionary.GetResource("strFinishFailed")
                        btnFinish.Enabled = False

                    End If

                    ' Every page is placed at the origin, so whichever panel is visible fills the
                    ' same area.
                    pnlFinish.Location = New Point(0, 0)
                    pnlFinish.Visible = True
            End Select
        End Sub

        ''' <summary>
        ''' Handle control visibling to resize form control  without hidden controls.
        ''' </summary>
        Private Sub ResizeForm()
            ' The expanded layout adds 200 pixels of width; otherwise the size saved in
            ' initialFormSize is restored. Both cases centre the form on its parent afterwards.
            If isFormExpanded Then
                Me.Width += 200
                CenterToParent()
            Else
                Size = initialFormSize
            End If

            CenterToParent()
        End Sub

        ''' <summary>
        ''' Set DataGrid properties.
        ''' </summary>
        Private Sub InitControls()
            ' Builds the parameter grid's two columns and the two tables that hold parameters and
            ' preview rows.
            Dim firstColumn As New MIDataGridViewTextBoxColumn
            Dim secondColumn As New MIDataGridViewTextBoxColumn

            ' The parameter grid cannot gain new rows, so dtOperationDetails holds only the rows
            ' that code adds.
            dgParams.AllowNewRow = False
            ' The preview shows the rows of the workbook alone (the colours below go row by row with the table).
            dgPreview.AllowUserToAddRows = False

            dgParams.MultiSelect = False

            ' The grid is editable with edit-on-enter, but the Param column is read-only, so only
            ' Value can be changed.
            dgParams.ReadOnly = False
            dgParams.EditMode = DataGridViewEditMode.EditOnEnter
            dgParams.SelectionMode = DataGridViewSelectionMode.CellSelect

            firstColumn.HeaderText = Dictionary.GetResource("strParameters")
            firstColumn.DataPropertyName = "Param"
            firstColumn.FillWeight = 30
            firstColumn.ReadOnly = True
            ' The preview grid's type is set here, alongside the parameter grid setup.
            dgPreview.Type = MIDataGridView.DataGridViewType.OperPos
            dgParams.Columns.Add(firstColumn)

            secondColumn.HeaderText = Dictionary.GetResource("strColumnNameValue")
            secondColumn.Name = "Value"
            secondColumn.DataPropertyName = "Value"
            ' The Value column's minimum width comes from expandY.
            secondColumn.MinimumWidth = expandY
            secondColumn.FillWeight = 20

            dgParams.Columns.Add(secondColumn)

            ' create a table to keep operation detalis 
            dtOperationDetails = New DataTable("OperationDetails")
            dtOperationDetails.Columns.Add("Param")
            ' Value rejects DBNull, so every parameter row must have a value before it can be
            ' stored.
            dtOperationDetails.Columns.Add("Value").AllowDBNull = False

            dgParams.DataSource = dtOperationDetails

            ' create a table to show operation preview table
            dtPreview = New DataTable("OperationPreview")

            ' An ID left as DBNull marks a row with no existing good, which is exactly what
            ' btnFinish_Click looks for.
            dtPreview.Columns.Add("ID", GetType(Integer))
            dtPreview.Columns.Add("Name", GetType(String))
            dtPreview.Columns.Add("Code", GetType(String))
            dtPreview.Columns.Add("Barcode", GetType(String))
            dtPreview.Columns.Add("Catalog", GetType(String))
            dtPreview.Columns.Add("Measure", GetType(String))
            ' Typed numeric and date columns mean sheet values must convert on the way into the
            ' table.
            dtPreview.Columns.Add("Quantity", GetType(Double))
            dtPreview.Columns.Add("PriceIn", GetType(Double))
            dtPreview.Columns.Add("VATIn", GetType(Double))
            dtPreview.Columns.Add("PriceOut", GetType(Double))
            dtPreview.Columns.Add("VATOut", GetType(Double))
            dtPreview.Columns.Add("VATValue", GetType(Double))
            dtPreview.Columns.Add("Discount", GetType(Double))
            dtPreview.Columns.Add("Currency", GetType(String))
            dtPreview.Columns.Add("Lot", GetType(String))
            dtPreview.Columns.Add("SerialNo", GetType(String))
            dtPreview.Columns.Add("EndDate", GetType(Date))
            dtPreview.Columns.Add("ProductionDate", GetType(Date))
            dtPreview.Columns.Add("Location", GetType(String))
            dtPreview.Columns.Add("PartnerID", GetType(Integer))
            dtPreview.Columns.Add("PartnerCompany", GetType(String))
            dtPreview.Columns.Add("ObjectID", GetType(Integer))
            dtPreview.Columns.Add("ObjectName", GetType(String))
            dtPreview.Columns.Add("UserName", GetType(String))
            ' RowSum and RowVATSum hold per-row amounts next to the inputs they come from.
            dtPreview.Columns.Add("RowSum", GetType(Double))
            dtPreview.Columns.Add("RowVATSum", GetType(Double))
        End Sub

#End Region ' Private Subs

    End Class

End Namespace
