' Fills the import wizard's selection lists from the database: target and source objects,
' operation types and users. It also loads the partners list and a goods view for later steps.
' Operation types are filtered by the active user's menu permissions, and some types add a second
' row flagged IsAdvanced. FillOperationControls sets each combo's data source before setting its
' SelectedValue, because a selection can only match a row that is already bound.
' LocalizeWizardControls sets the captions and the page list, and GetOperatorRole supplies the
' user level that decides whether the user combo stays editable.
Imports Telbebex.Common.CommonModule
Imports Telbebex.Common
Imports Telbebex.Data
Imports Telbebex.Setup
Imports Telbebex.Controls
Imports Telbebex.Nomenclatures
Imports Telbebex.Resources
Imports Telbebex.Security

Namespace WarehousePro
Partial Public Class ImportFromExcelForm
    Inherits Telbebex.Controls.MIForm

#Region "Operation controls"

    ''' <summary>
    ''' Binds the object, source-object, operation and user combos, then locks object and user where
    ''' configuration or role requires it. The source-object combo gets a Copy of the objects table
    ''' rather than the same instance, so choosing in one combo does not move the selection in the
    ''' other.
    ''' </summary>
    Private Sub FillOperationControls()
        ' The loaded partners are kept in the form-level field partnersInstance, not bound to a
        ' control here.
        partnersInstance = New Partners(dbApplication, dbApplication, m_Config)
        partnersInstance.Load()

        Dim dtObjects As DataTable = CreateAndFillObjectsTable()

        ' DisplayMember and ValueMember are set before DataSource, so the combo binds to the Name
        ' and ID columns as soon as data arrives.
        cmbObject.DisplayMember = "Name"
        cmbObject.ValueMember = "ID"
        cmbObject.DataSource = dtObjects

        cmbObjectFrom.DisplayMember = "Name"
        cmbObjectFrom.ValueMember = "ID"
        cmbObjectFrom.DataSource = dtObjects.Copy

        cmbOperation.DisplayMember = "Name"
        cmbOperation.ValueMember = "OperType"
        cmbOperation.DataSource = CreateAndFillOperationTable()

        cmbUser.DisplayMember = "Name"
        cmbUser.ValueMember = "ID"
        cmbUser.DataSource = CreateAndFillUsersTable()

        ' The goods view is only stored in dvGoods here; no control is bound to it in this method.
        dvGoods = CreateAndFillGoodsTable()

        ' A positive object ID from configuration fixes the wizard to that object and to the
        ' active user, and both combos are disabled. For example, if it returns 3, cmbObject
        ' selects object 3 and cannot be changed. With 0 or less, only a plain User role is locked
        ' to their own account, and other roles may pick any user and object.
        Dim intObjectID As Integer = m_Config.GetObjectID(dbApplication, True)
        If (intObjectID > 0) Then
            cmbObject.SelectedValue = intObjectID
            cmbUser.SelectedValue = m_Config.ActiveUserID
            cmbObject.Enabled = False
            cmbUser.Enabled = False
        Else
            If GetOperatorRole(m_Config.ActiveUserID) = UserLevel.User Then
                cmbUser.SelectedValue = m_Config.ActiveUserID
                cmbUser.Enabled = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds an in-memory table of every good that has a VAT group, with all prices held as
    ''' strings. It returns the table's default view without sort or filter.
    ''' </summary>
    Private Function CreateAndFillGoodsTable() As DataView

        Dim dtGoods As New DataTable("Goods")
        dtGoods.Columns.Add("ID", GetType(Int32))
        dtGoods.Columns.Add("Code", GetType(String))
        dtGoods.Columns.Add("Name", GetType(String))
        dtGoods.Columns.Add("Barcode1", GetType(String))
        dtGoods.Columns.Add("Catalog1", GetType(String))
        dtGoods.Columns.Add("Measure", GetType(String))
        dtGoods.Columns.Add("PriceIn", GetType(String))
        dtGoods.Columns.Add("PriceOut1", GetType(String))
        dtGoods.Columns.Add("PriceOut2", GetType(String))
        dtGoods.Columns.Add("PriceOut3", GetType(String))
        dtGoods.Columns.Add("PriceOut4", GetType(String))
        dtGoods.Columns.Add("PriceOut5", GetType(String))
        dtGoods.Columns.Add("PriceOut6", GetType(String))
        dtGoods.Columns.Add("PriceOut7", GetType(String))
        dtGoods.Columns.Add("PriceOut8", GetType(String))
        dtGoods.Columns.Add("PriceOut9", GetType(String))
        dtGoods.Columns.Add("PriceOut10", GetType(String))
        dtGoods.Columns.Add("VATValue", GetType(String))

        ' The goods-to-vatgroups join is written in the WHERE clause, so a good whose TaxGroup
        ' matches no VAT group is left out of the result. The VAT column is the group's stored
        ' value divided by 100.
        Dim strGoodQuery As String = "SELECT " + _
                                     "goods.ID, goods.Code, goods.Name, " + _
                                     "goods.Barcode1,  goods.Catalog1, " + _
                                     "goods.Measure1, goods.PriceIn,  " + _
                                     "goods.PriceOut1, goods.PriceOut2, " + _
                                     "goods.PriceOut3, goods.PriceOut4, " + _
                                     "goods.PriceOut5, goods.PriceOut6, " + _
                                     "goods.PriceOut7, goods.PriceOut8, " + _
                                     "goods.PriceOut9, goods.PriceOut10,  " + _
                                     "vatgroups.VATvalue/100 as VAT  " + _
                                     "FROM goods, vatgroups  " + _
                                     "WHERE goods.TaxGroup = vatgroups.ID "

        Dim rd As IDataReader = dbApplication.ExecuteReader(strGoodQuery)
        While rd.Read
            Dim drGood As DataRow = dtGoods.NewRow
            drGood("ID") = rd("ID")
            drGood("Code") = rd("Code")
            drGood("Name") = rd("Name")
            drGood("Barcode1") = rd("Barcode1")
            drGood("Catalog1") = rd("Catalog1")
            ' The source column Measure1 is stored under the table's column name Measure.
            drGood("Measure") = rd("Measure1")
            drGood("PriceIn") = rd("PriceIn")
            drGood("PriceOut1") = rd("PriceOut1")
            drGood("PriceOut2") = rd("PriceOut2")
            drGood("PriceOut3") = rd("PriceOut3")
            drGood("PriceOut4") = rd("PriceOut4")
            drGood("PriceOut5") = rd("PriceOut5")
            drGood("PriceOut6") = rd("PriceOut6")
            drGood("PriceOut7") = rd("PriceOut7")
            drGood("PriceOut8") = rd("PriceOut8")
            drGood("PriceOut9") = rd("PriceOut9")
            drGood("PriceOut10") = rd("PriceOut10")
            ' When VAT registration is off, every good gets 0 regardless of its group, even though
            ' the query still reads the VAT column.
            If m_Config.VATRegistration Then
                drGood("VATValue") = rd("VAT")
            Else
                ' The column is typed String, so the integer 0 is stored as the text "0".
                drGood("VATValue") = 0
            End If

            dtGoods.Rows.Add(drGood)
        End While
        rd.Close()
        rd.Dispose()

        Return dtGoods.DefaultView

    End Function


    ''' <summary>
    ''' Returns users not marked deleted, ordered first by IsVeryUsed ascending and then by name.
    ''' This is the order shown in cmbUser.
    ''' </summary>
    Private Function CreateAndFillUsersTable() As DataTable
        Dim dtUsers As New DataTable("Users")
        dtUsers.Columns.Add("ID", GetType(Int32))
        dtUsers.Columns.Add("Name", GetType(String))

        Dim strUserQuery As String = "SELECT ID, Name FROM users WHERE [Deleted] = 0 ORDER BY IsVeryUsed, Name"
        Dim rd As IDataReader = dbApplication.ExecuteReader(strUserQuery)
        While rd.Read
            Dim drUser As DataRow = dtUsers.NewRow
            drUser("ID") = rd("ID")
            drUser("Name") = rd("Name")

            dtUsers.Rows.Add(drUser)
        End While
        rd.Close()
        rd.Dispose()

        Return dtUsers
    End Function

    ''' <summary>
    ''' Same pattern as the users table, plus each object's PriceGroup, which is kept as a string
    ''' column.
    ''' </summary>
    Private Function CreateAndFillObjectsTable() As DataTable
        Dim dtObjects As New DataTable("Objects")
        dtObjects.Columns.Add("ID", GetType(Int32))
        dtObjects.Columns.Add("Name", GetType(String))
        dtObjects.Columns.Add("PriceGroup", GetType(String))

        Dim strObjectQuery As String = "SELECT ID, Name, PriceGroup FROM objects WHERE [Deleted] = 0 ORDER BY IsVeryUsed, Name"
        Dim rd As IDataReader = dbApplication.ExecuteReader(strObjectQuery)
        While rd.Read
            Dim drObject As DataRow = dtObjects.NewRow
            drObject("ID") = rd("ID")
            drObject("Name") = rd("Name")
            drObject("PriceGroup") = rd("PriceGroup")

            dtObjects.Rows.Add(drObject)
        End While
        rd.Close()
        rd.Dispose()

        Return dtObjects
    End Function

    ''' <summary>
    ''' Builds the list of operation types the active user may pick. Only IDs up to 99 are
    ''' considered. Each type is added only when every menu permission checked for it is granted,
    ''' and any type with no Case below is never listed.
    ''' </summary>
    Private Function CreateAndFillOperationTable() As DataTable
        Dim dtOperations As New DataTable("Operations")
        dtOperations.Columns.Add("OperType", GetType(Int32))
        dtOperations.Columns.Add("Name", GetType(String))
        Dim col As DataColumn
        col = New DataColumn("IsAdvanced", GetType(Boolean))
        col.DefaultValue = False
        dtOperations.Columns.Add(col)

        ' The name column is chosen by culture abbreviation, so its name varies. For that reason
        ' the loop reads it by position with rd(1) instead of by name.
        Dim strOperationsQuery As String = "SELECT ID, " + m_Config.CultureAbbreviation(False) + " FROM OperationType"
        Dim rd As IDataReader = dbApplication.ExecuteReader(strOperationsQuery)
        While rd.Read
            If CInt(rd("ID")) <= 99 Then
                Dim drOperation As DataRow
                Dim operType As TOperType = CType(rd("ID"), TOperType)
                Dim as_item, as_edit, as_edit_gm, as_edit_rev As Boolean
                drOperation = dtOperations.NewRow
                drOperation("OperType") = operType

                ' In English the name comes from GetOperationName; in every other language it is
                ' the localized column from the query.
                If m_Config.Language = TLanguage.English Then
                    drOperation("Name") = GetOperationName(operType)
                Else
                    drOperation("Name") = rd(1)
                End If
                Select Case operType
                    ' Inventory control and begin-input match a Case but do nothing, so they are
                    ' deliberately never added to the list.
                    Case TOperType.otInventoryControl
                    Case TOperType.otBeginInput

                    Case TOperType.Revision

                        ' In lot mode, revision is skipped entirely. Otherwise it needs all three
                        ' edit permissions.
                        If m_Config.Lot Then Continue While
                        as_edit = UserSecurity.Security.GetControlSetting("mnuEdit") = PermisionType.Available
                        as_edit_gm = UserSecurity.Security.GetControlSetting("mnuEditAdministrate") = PermisionType.Available
                        as_edit_rev = UserSecurity.Security.GetControlSetting("mnuEditAdminRevision") = PermisionType.Available
                        If as_edit AndAlso as_edit_gm AndAlso as_edit_rev Then
                            dtOperations.Rows.Add(drOperation)
                        End If

                    ' Delivery can produce two rows with the same OperType. The plain row keeps
                    ' IsAdvanced at its default False, and the advanced-purchase row sets it True.
                    ' Code reading the selection must check IsAdvanced, because OperType alone
                    ' does not tell the two apart.
                    Case TOperType.Delivery
                        as_item = UserSecurity.Security.GetControlSetting("mnuOperations") = PermisionType.Available
                        as_edit = UserSecurity.Security.GetControlSetting("mnuOperDeliveries") = PermisionType.Available
                        If as_item AndAlso as_edit Then
                            dtOperations.Rows.Add(drOperation)
                        End If
                        as_edit = UserSecurity.Security.GetControlSetting("mnuOperManagement") = PermisionType.Available
                        as_edit_rev = UserSecurity.Security.GetControlSetting("mnuOperManagementAdvancedPurchase") = PermisionType.Available
                        If as_item AndAlso as_edit AndAlso as_edit_rev Then
                            ' The object array fills columns by position: OperType, Name,
                            ' IsAdvanced.
                            dtOperations.Rows.Add(New Object() {operType, Dictionary.GetResource("mnuEditDocsAdvancedPurchase.Text"), True})
                        End If

                    Case TOperType.Sale
                        as_item = UserSecurity.Security.GetControlSetting("mnuOperations") = PermisionType.Available
                        as_edit = UserSecurity.Security.GetControlSetting("mnuOperSales") = PermisionType.Available
                        If as_item AndAlso as_edit Then
                            dtOperations.Rows.Add(drOperation)
                        End If

                    ' Both transfer directions are gated by the same mnuOperTransfer permission,
                    ' so a user sees both or neither.
                    Case TOperType.otTransferComing
                        as_item = UserSecurity.Security.GetControlSetting("mnuOperations") = PermisionType.Available
                        as_edit = UserSecurity.Security.GetControlSetting("mnuOperTransfer") = PermisionType.Available
                        If as_item AndAlso as_edit Then
                            dtOperations.Rows.Add(drOperation)
                        End If

                    Case TOperType.otTransferExpense
                        as_item = UserSecurity.Security.GetControlSetting("mnuOperations") = PermisionType.Available
                        as_edit = UserSecurity.Security.GetControlSetting("mnuOperTransfer") = PermisionType.Available
                        If as_item AndAlso as_edit Then
                            dtOperations.Rows.Add(drOperation)
                        End If

                    Case TOperType.Waste
                        as_item = UserSecurity.Security.GetControlSetting("mnuOperations") = PermisionType.Available
                        as_edit = UserSecurity.Security.GetControlSetting("mnuOperWaste") = PermisionType.Available
                        If as_item AndAlso as_edit Then
                            dtOperations.Rows.Add(drOperation)
                        End If

                    ' Orders, requests, offers and proforma invoices each require the operations
                    ' menu, the management menu and their own sub-menu permission.
                    Case TOperType.Order
                        as_item = UserSecurity.Security.GetControlSetting("mnuOperations") = PermisionType.Available
                        as_edit = UserSecurity.Security.GetControlSetting("mnuOperManagement") = PermisionType.Available
                        as_edit_gm = UserSecurity.Security.GetControlSetting("mnuOperManagementOrders") = PermisionType.Available
                        If as_item AndAlso as_edit AndAlso as_edit_gm Then
                            dtOperations.Rows.Add(drOperation)
                        End If

                    Case TOperType.Request
                        as_item = UserSecurity.Security.GetControlSetting("mnuOperations") = PermisionType.Available
                        as_edit = UserSecurity.Security.GetControlSetting("mnuOperManagement") = PermisionType.Available
                        as_edit_gm = UserSecurity.Security.GetControlSetting("mnuOperManagementRequests") = PermisionType.Available
                        If as_item AndAlso as_edit AndAlso as_edit_gm Then
                            dtOperations.Rows.Add(drOperation)
                        End If

                    Case TOperType.Offer
                        as_item = UserSecurity.Security.GetControlSetting("mnuOperations") = PermisionType.Available
                        as_edit = UserSecurity.Security.GetControlSetting("mnuOperManagement") = PermisionType.Available
                        as_edit_gm = UserSecurity.Security.GetControlSetting("mnuOperManagementOffers") = PermisionType.Available
                        If as_item AndAlso as_edit AndAlso as_edit_gm Then
                            dtOperations.Rows.Add(drOperation)
                        End If

                    Case TOperType.ProformaInvoice
                        as_item = UserSecurity.Security.GetControlSetting("mnuOperations") = PermisionType.Available
                        as_edit = UserSecurity.Security.GetControlSetting("mnuOperManagement") = PermisionType.Available
                        as_edit_gm = UserSecurity.Security.GetControlSetting("mnuOperManagementProforms") = PermisionType.Available
                        If as_item AndAlso as_edit AndAlso as_edit_gm Then
                            dtOperations.Rows.Add(drOperation)
                        End If

                    ' Giving on consignation requires four permissions in total.
                    Case TOperType.ConsignationGiving
                        as_item = UserSecurity.Security.GetControlSetting("mnuOperations") = PermisionType.Available
                        as_edit = UserSecurity.Security.GetControlSetting("mnuOperConsignation") = PermisionType.Available
                        as_edit_gm = UserSecurity.Security.GetControlSetting("mnuOperIssueConsign") = PermisionType.Available
                        as_edit_rev = UserSecurity.Security.GetControlSetting("mnuOperConsignationGive") = PermisionType.Available
                        If as_item AndAlso as_edit AndAlso as_edit_gm AndAlso as_edit_rev Then
                            dtOperations.Rows.Add(drOperation)
                        End If

                    ' When permitted, receiving on consignation is placed directly after the
                    ' giving-on-consignation row, whatever order the query returned. If giving
                    ' sits at index 4, this row is inserted at index 5. If giving was not added,
                    ' the row is appended at the end.
                    Case TOperType.ReceiveConsignationGiving
                        as_item = UserSecurity.Security.GetControlSetting("mnuOperations") = PermisionType.Available
                        as_edit = UserSecurity.Security.GetControlSetting("mnuOperConsignation") = PermisionType.Available
                        as_edit_gm = UserSecurity.Security.GetControlSetting("mnuOperReceiveConsign") = PermisionType.Available
                        as_edit_rev = UserSecurity.Security.GetControlSetting("mnuOperReceiveConsignationGive") = PermisionType.Available
                        If as_item AndAlso as_edit AndAlso as_edit_gm AndAlso as_edit_rev Then
                            Dim row As DataRow() = dtOperations.Select("OperType = " + CStr(TOperType.ConsignationGiving))
                            If row.Length > 0 Then
                                Dim number As Int32 = dtOperations.Rows.IndexOf(row(0))
                                dtOperations.Rows.InsertAt(drOperation, number + 1)
                            Else
                                dtOperations.Rows.Add(drOperation)
                            End If
                        End If

                    ' The logic here is inverted compared with the other cases: the three parent
                    ' settings pass when they are anything other than Disabled. Only then are the
                    ' two credit-note permissions checked.
                    Case TOperType.ReceivedCreditNote
                        as_item = UserSecurity.Security.GetControlSetting("mnuOperations") = PermisionType.Disabled
                        as_edit = UserSecurity.Security.GetControlSetting("mnuOperNotes") = PermisionType.Disabled
                        as_edit_gm = UserSecurity.Security.GetControlSetting("mnuOperReceiveNotes") = PermisionType.Disabled
                        If Not as_item AndAlso Not as_edit AndAlso Not as_edit_gm Then
                            If UserSecurity.Security.GetControlSetting("mnuOperReceiveCreditNote") = PermisionType.Available Then
                                dtOperations.Rows.Add(drOperation)
                            End If

                            ' The extra "by sum" row, flagged IsAdvanced, appears only when the
                            ' country is Romania and its own permission is Available. Its name
                            ' joins two resource strings.
                            Dim as_adv_pay As Boolean = (m_Config.Country = TCountry.Romania)
                            as_edit = UserSecurity.Security.GetControlSetting("mnuOperReceiveCreditNoteBySum") = PermisionType.Available

                            If (as_adv_pay AndAlso as_edit) Then
                                dtOperations.Rows.Add(New Object() {operType, Dictionary.GetResource("strReceivedCreditNote") + Dictionary.GetResource("strNotesBySum"), True})
                            End If

                        End If
                End Select
            End If
        End While
        rd.Close()
        rd.Dispose()

        Return dtOperations
    End Function

    ''' <summary>
    ''' Sets every wizard caption from the resource dictionary and finally gives the wizard its page
    ''' list.
    ''' </summary>
    Private Sub LocalizeWizardControls()
        ' ---------- Starting page
        lblObjectFrom.Text = Dictionary.GetResource("lblObjectFrom.Text")
        lblOperation.Text = Dictionary.GetResource("lblOperation.Text")
        lblOperator.Text = Dictionary.GetResource("lblOperator.Text")
        lblObject.Text = Dictionary.GetResource("lblObject.Text")
        lblPartner.Text = Dictionary.GetResource("lblPartner.Text")

        btnBrowse.Text = Dictionary.GetResource("btnBrowse.Text")
        btnOpen.Text = Dictionary.GetResource("btnOpen.Text")
        lblTitleImport.Text = Dictionary.GetResource("lblTitleImport.Text")
        lblImportFile.Text = Dictionary.GetResource("lblImportFile.Text")


        lblImportFile.Text = Dictionary.GetResource("lblImportFile.Text")

        ' ---------- Parameters page
        chbPreview.Text = Dictionary.GetResource("chbPreview.Text")
        chbAddNewItems.Text = Dictionary.GetResource("chbAddNewItems.Text")
        lblParamsInfo.Text = Dictionary.GetResource("lblParamsInfo.Text")
        lblTotal.Text = Dictionary.GetResource("lblTotal.Text")

        ' ---------- Preview page
        lblUserPreview.Text = Dictionary.GetResource("lblUserPreview.Text")
        lblObjectPreview.Text = Dictionary.GetResource("lblObjectPreview.Text")
        lblPartnerPreview.Text = Dictionary.GetResource("lblPartnerPreview.Text")
        lblUserCaption.Text = Dictionary.GetResource("lblUserCaption.Text")
        lblObjectCaption.Text = Dictionary.GetResource("lblObjectCaption.Text")
        lblPartnerCaption.Text = Dictionary.GetResource("lblPartnerCaption.Text")

        ' ---------- Finish page
        lblFinishInfo.Text = Dictionary.GetResource("lblFinishInfo.Text")

        pnlImportFile.Caption = Dictionary.GetResource("strImportFileCaption")
        pnlParams.Caption = Dictionary.GetResource("strParamsCaption")
        pnlPreview.Caption = Dictionary.GetResource("strPreviewCaption")
        pnlFinish.Caption = Dictionary.GetResource("strFinishCaption")

        ' The array lists the pages from file selection, through parameters and preview, to
        ' finish.
        ImportWizard.Pages = New Telbebex.Controls.WizardPage() {pnlImportFile, pnlParams, pnlPreview, pnlFinish}
    End Sub

    ''' <summary>
    ''' Looks up a user's level with a parameterized query. Any exception, such as a database error
    ''' or a value that cannot be cast to UserLevel, yields UserLevel.User. In FillOperationControls
    ''' that result locks the user combo to the active user.
    ''' </summary>
    Protected Function GetOperatorRole(ByVal userID As Int32) As UserLevel

        Dim strQuery As String = "SELECT UserLevel FROM users WHERE ID = ?"
        Dim level As UserLevel
        Try
            level = CType(dbApplication.ExecuteScalar(strQuery, userID), UserLevel)
        Catch ex As System.Exception
            level = UserLevel.User
        End Try
        Return level
    End Function

#End Region

End Class
End Namespace
