' Builds an automatic stock-request list: for the chosen object it finds goods whose summed store
' quantity is below their minimum or normal level and fills an import table with one priced row
' per good. Loading runs InitOperationTable, then FillOperationControls to bind the combo boxes,
' then restores saved selections, so the combos must hold data before Restore runs. Picking
' operation 7 turns on transfer mode: the partner text box gives way to a source-object combo, and
' partner lookup is skipped. On OK, FillImportTable assembles SQL from the Generate* pieces,
' copies the result into dtOperation, and leaves it in ImportTable, PartnerPriceGroup and OperType
' for the caller.
Imports Telbebex.Common.CommonModule
Imports Telbebex.Common
Imports Telbebex.Nomenclatures
Imports Telbebex.Controls

Namespace WarehousePro
''' <summary>
''' Callers use the DialogResult: OK means ImportTable holds at least one row; Cancel covers both
''' user cancel and an empty or failed query.
''' </summary>
Public Class AutoRequestForm

#Region "Fields"

    ''' <summary>
    ''' Operation type chosen in cmbOperation, copied in InitOperation when OK is pressed.
    ''' </summary>
    Private m_OperType As TOperType
    ''' <summary>
    ''' Partner ID set by the partner lookup handlers and overwritten by InitOperation from
    ''' m_partners.Partner, where an ID of 0 becomes 1.
    ''' </summary>
    Private m_partnerID As Integer
    Private m_objectID As Integer
    Private m_userID As Integer
    ''' <summary>
    ''' Result table handed to the caller through ImportTable; the same instance is cleared and
    ''' refilled on each OK.
    ''' </summary>
    Private dtOperation As DataTable
    Private dbApplication As Telbebex.Data.Database
    Private config As Telbebex.Setup.Configuration
    Private m_partnerPriceGroup As GoodPriceGroup

    ''' <summary>
    ''' Set to True as each result row is added, so FillImportTable can tell an empty result from a
    ''' filled one.
    ''' </summary>
    Private m_hasDataToImport As Boolean
    ''' <summary>
    ''' True while operation 7 is selected; it zeroes the discount and turns on the source-store
    ''' quantity lookup in FillImportTable.
    ''' </summary>
    Private m_operIsTransport As Boolean
    ''' <summary>
    ''' номенклатура Партньори
    ''' </summary>
    ''' <remarks></remarks>
    Protected m_partners As Partners
    ''' <summary>
    ''' Blocks re-entry into tbPartners_KeyDown while a lookup or the partner dialog is running.
    ''' </summary>
    Private disableKeys As Boolean
    Protected m_operation As Telbebex.Operations.operations
    ''' <summary>
    ''' Trimmed tax number of the partner current after the last partner key press; it is left
    ''' unchanged when the partner has no TaxNo.
    ''' </summary>
    Protected m_VATNumber As String

#End Region

#Region "Constructor"

    ''' <summary>
    ''' Partners are loaded here, before the form's Load event, because InitAutoComplete reads their
    ''' autocomplete source.
    ''' </summary>
    Public Sub New(ByVal dbApp As Telbebex.Data.Database, ByVal currentConfig As Telbebex.Setup.Configuration)
        InitializeComponent()
        dbApplication = dbApp
        config = currentConfig
        m_partners = New Partners(dbApp, dbApp, currentConfig)
        m_partners.Load()
    End Sub

#End Region


    Private Sub AutoRequestForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Telbebex.Common.CommonModule.SetHelpKeyword(Me, Resources.Dictionary.GetResource("strHelpAutoRequest"))
        InitOperationTable()
        FillOperationControls()
        InitAutoComplete()
        ' Restore runs after the combos are bound, so the saved selections land on rows that
        ' exist. The same control list is passed to Save in FormClosing.
        Common.Serialization.Restore("AutoRequestForm.dat", Me, cmbOperation, cmbCriteria, chbSupplierItemsOnly, chbRoundQttyByMeasure2, cmbSourceObject, cmbObject, cmbUser)

        ' CInt of a Nothing SelectedValue gives 0, so an empty operation list falls into
        ' non-transfer mode.
        If CInt(cmbOperation.SelectedValue) = 7 Then
            m_operIsTransport = True
            cmbSourceObject.Visible = True
        Else
            m_operIsTransport = False
            cmbSourceObject.Visible = False
        End If
        ' Only one of the two partner-source controls is ever shown: the partner text box or the
        ' source-object combo.
        tbPartners.Visible = Not cmbSourceObject.Visible

    End Sub


    Private Sub AutoRequestForm_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        Common.Serialization.Save("AutoRequestForm.dat", Me, cmbOperation, cmbCriteria, chbSupplierItemsOnly, chbRoundQttyByMeasure2, cmbSourceObject, cmbObject, cmbUser)
    End Sub

    ''' <summary>
    ''' FillImportTable shows its own message for an empty or failed result, so this handler only
    ''' maps its Boolean to a DialogResult and closes.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        If FillImportTable() Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
        Else
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
        End If
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Any other key is suppressed, so the group text can only be set through the F4 picker. The
    ''' Tag keeps the group code that GenerateFROMStatement and GenerateWHEREStatement test for.
    ''' </summary>
    Private Sub tbItemGroup_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbItemGroup.KeyDown
        Select Case e.KeyCode
            Case Keys.F4
                Dim form As New GroupsForm(dbApplication, dbApplication, enNomencGroups.Goods, Nothing, False)
                If form.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    tbItemGroup.Text = form.SelectedGroup.FullPath
                    tbItemGroup.Tag = form.SelectedGroup.Code
                End If
                form.Dispose()
            Case Keys.Delete
                ' Only the Tag changes; the displayed path text stays as it was.
                tbItemGroup.Tag = String.Empty
            Case Else
                e.SuppressKeyPress = True
        End Select
    End Sub

    ''' <summary>
    ''' A double-click is turned into a synthetic F4 key event so both paths share the picker logic.
    ''' </summary>
    Private Sub tbItemGroup_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbItemGroup.DoubleClick
        Dim ex As New System.Windows.Forms.KeyEventArgs(Keys.F4)
        If sender Is tbItemGroup Then
            tbItemGroup_KeyDown(sender, ex)
        End If
    End Sub

    ''' <summary>
    ''' The Nothing check skips the changes that fire while the DataSource is being bound. Each
    ''' switch to operation 7 reloads the source-object list from the database and selects its first
    ''' entry.
    ''' </summary>
    Private Sub cmbOperation_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbOperation.SelectedValueChanged
        If cmbOperation.SelectedValue IsNot Nothing Then
            If CInt(cmbOperation.SelectedValue) = 7 Then
                Dim dtSourceObjects As New DataTable
                dtSourceObjects = FillDatatableObjects()
                cmbSourceObject.DisplayMember = "Name"
                cmbSourceObject.ValueMember = "ID"
                cmbSourceObject.DataSource = dtSourceObjects
                If cmbSourceObject.Items.Count > 0 Then
                    cmbSourceObject.SelectedIndex = 0
                End If
                ' In transfer mode the partner label is reused as the source-object caption, and
                ' the object label names the destination.
                lblPartner.Text = Resources.Dictionary.GetResource("strObjectFrom")
                lblObject.Text = Resources.Dictionary.GetResource("lblToObject.Text")
                m_operIsTransport = True
                cmbSourceObject.Visible = True
            Else
                lblPartner.Text = Resources.Dictionary.GetResource("strPartner")
                lblObject.Text = Resources.Dictionary.GetResource("strObject")
                m_operIsTransport = False
                cmbSourceObject.Visible = False
            End If
            tbPartners.Visible = Not cmbSourceObject.Visible
        End If
    End Sub

    Private Sub tbPartners_DoubleClick(sender As Object, e As EventArgs) Handles tbPartners.DoubleClick
        Dim ex As New System.Windows.Forms.KeyEventArgs(Keys.F4)
        If sender Is tbPartners Then
            tbPartners_KeyDown(sender, ex)
        End If
    End Sub

    ''' <summary>
    ''' Down moves focus on to the object combo. F4 always opens the partner browser pre-filtered by
    ''' the typed text. Enter takes a club-card hit or a single search match without a dialog. Each
    ''' path sets both the displayed company and m_partnerID.
    ''' </summary>
    Private Sub tbPartners_KeyDown(sender As Object, e As KeyEventArgs) Handles tbPartners.KeyDown

        If Not disableKeys Then
            Select Case e.KeyCode
                Case Keys.Down
                    cmbObject.Focus()
                Case Keys.F4
                    ' Busy and disableKeys are set around the modal dialog and cleared after it
                    ' closes, so repeated key presses do not stack lookups.
                    disableKeys = True
                    Busy(True)
                    m_partners.Find(tbPartners.Text.Trim, False)
                    Dim form As New PartnersForm(m_partners, False, True)
                    If form.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        tbPartners.Text = m_partners.Partner.Company
                        m_partnerID = m_partners.Partner.ID
                    End If
                    form.Dispose()
                    Busy(False)
                    disableKeys = False

                Case Keys.Enter

                    disableKeys = True
                    Busy(True)

                    ' currentPartner is read here but not used again in this handler.
                    Dim currentPartner As TPartner = m_partners.Partner

                    ' A club card or a single match is taken directly. Anything else opens the partner browser.
                    If m_partners.ClubCardDetected(tbPartners.Text.Trim) Then
                        tbPartners.Text = m_partners.Partner.Company
                        m_partnerID = m_partners.Partner.ID
                    ElseIf m_partners.Find(tbPartners.Text.Trim, False) = INomenclature.SearchResultsType.SingleSelection Then
                        tbPartners.Text = m_partners.Partner.Company
                        m_partnerID = m_partners.Partner.ID
                    Else
                        Dim form As New PartnersForm(m_partners, False, True)
                        If form.ShowDialog() = Windows.Forms.DialogResult.OK Then
                            tbPartners.Text = m_partners.Partner.Company
                            m_partnerID = m_partners.Partner.ID
                        End If
                        form.Dispose()
                    End If

                    Busy(False)
                    disableKeys = False

            End Select
            ' This runs after every key the guard lets through, not only after a lookup, and
            ' copies the tax number of whatever partner m_partners currently holds.
            If m_partners IsNot Nothing AndAlso m_partners.Partner.TaxNo IsNot Nothing Then
                m_VATNumber = m_partners.Partner.TaxNo.Trim
            End If
        End If
    End Sub

#Region "Utilities"

    ''' <summary>
    ''' Initializes the fields of the Import datatable by adding them with all needed columns and datatypes.
    ''' </summary>
    Private Sub InitOperationTable()
        ' Column names and types are the contract with the caller of ImportTable. FillImportTable
        ' writes every column except RowSum and RowVATSum, and writes StoreQuantity only in
        ' transfer mode.
        dtOperation = New DataTable("ImportOperation")
        dtOperation.Columns.Add("ID", GetType(Integer))
        dtOperation.Columns.Add("Name", GetType(String))
        dtOperation.Columns.Add("Code", GetType(String))
        dtOperation.Columns.Add("Barcode", GetType(String))          ' баркод
        dtOperation.Columns.Add("Catalog", GetType(String))           ' каталожен номер
        dtOperation.Columns.Add("Measure", GetType(String))
        dtOperation.Columns.Add("Quantity", GetType(Double))
        dtOperation.Columns.Add("StoreQuantity", GetType(Double))
        dtOperation.Columns.Add("PriceIn", GetType(Double))
        dtOperation.Columns.Add("VATIn", GetType(Double))
        dtOperation.Columns.Add("PriceOut", GetType(Double))
        dtOperation.Columns.Add("VATOut", GetType(Double))
        dtOperation.Columns.Add("VATValue", GetType(Double))
        dtOperation.Columns.Add("Discount", GetType(Double))
        dtOperation.Columns.Add("Currency", GetType(String))
        dtOperation.Columns.Add("Lot", GetType(String))
        dtOperation.Columns.Add("SerialNo", GetType(String))
        dtOperation.Columns.Add("EndDate", GetType(Date))
        dtOperation.Columns.Add("ProductionDate", GetType(Date))
        dtOperation.Columns.Add("Location", GetType(String))
        dtOperation.Columns.Add("PartnerID", GetType(Integer))
        dtOperation.Columns.Add("PartnerCompany", GetType(String))
        dtOperation.Columns.Add("ObjectID", GetType(Integer))
        dtOperation.Columns.Add("ObjectName", GetType(String))
        dtOperation.Columns.Add("UserName", GetType(String))
        dtOperation.Columns.Add("RowSum", GetType(Double))
        dtOperation.Columns.Add("RowVATSum", GetType(Double))
    End Sub

    ''' <summary>
    ''' The suggestions come from the partner list loaded in the constructor. They are not refreshed
    ''' while the form is open.
    ''' </summary>
    Private Sub InitAutoComplete()

        tbPartners.AutoCompleteSource = AutoCompleteSource.CustomSource
        tbPartners.AutoCompleteMode = AutoCompleteMode.SuggestAppend

        'Fill the Autocomplete source
        tbPartners.AutoCompleteCustomSource = m_partners.AutoCompleteSource

    End Sub


    ''' <summary>
    ''' PriceGroup is kept next to ID and Name because FillImportTable reads it from the selected
    ''' row to pick the PriceOut column. Ordering is by IsVeryUsed first, then by name.
    ''' </summary>
    Private Function FillDatatableObjects() As DataTable
        Dim dt As New DataTable()
        Dim dr As DataRow
        Dim sql As String
        Dim dbr As IDataReader

        dt = New DataTable("Objects")
        dt.Columns.Add("ID", GetType(Integer))
        dt.Columns.Add("Name", GetType(String))
        dt.Columns.Add("PriceGroup", GetType(String))
        sql = "SELECT ID, Name, PriceGroup FROM objects WHERE [Deleted] = 0 ORDER BY IsVeryUsed, Name"
        dbr = dbApplication.ExecuteReader(sql)
        While dbr.Read()
            dr = dt.NewRow()
            dr("ID") = dbr.Item("ID")
            dr("Name") = dbr.Item("Name")
            dr("PriceGroup") = dbr.Item("PriceGroup")
            dt.Rows.Add(dr)
        End While
        dbr.Close()
        Return dt
    End Function

    ''' <summary>
    ''' Partner Company is copied into a column named Name so the table binds like the objects
    ''' table. Calling this also resets m_operIsTransport to False.
    ''' </summary>
    Private Function FillDatatablePartners() As DataTable
        Dim dt As New DataTable()
        Dim dr As DataRow
        Dim sql As String
        Dim dbr As IDataReader

        m_operIsTransport = False
        dt = New DataTable("Partners")
        dt.Columns.Add("ID", GetType(Integer))
        dt.Columns.Add("Name", GetType(String))
        dt.Columns.Add("Discount", GetType(String))
        dt.Columns.Add("PriceGroup", GetType(String))
        sql = "SELECT ID, Company, Discount, PriceGroup FROM partners WHERE [Deleted] = 0 ORDER BY IsVeryUsed, Company"
        dbr = dbApplication.ExecuteReader(sql)
        While dbr.Read()
            dr = dt.NewRow()
            dr("ID") = dbr.Item("ID")
            dr("Name") = dbr.Item("Company")
            dr("Discount") = dbr.Item("Discount")
            dr("PriceGroup") = dbr.Item("PriceGroup")
            dt.Rows.Add(dr)
        End While
        dbr.Close()
        Return dt
    End Function

    ''' <summary>
    ''' Fills the Operation Combobox with all operations that are suitable for importation.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub FillOperationControls()
        Dim dtOperations As New DataTable("Operations")
        Dim dtObjects As DataTable
        Dim dtUsers As New DataTable("Users")
        Dim dr As DataRow
        Dim dbr As IDataReader
        Dim sql As String
        Dim currentID As TOperType
        Dim vatRegistered As Boolean

        ' vatRegistered is read but not used later in this method.
        vatRegistered = config.VATRegistration

        ' подготвяне на таблиците, пълнещи контролите
        dtOperations.Columns.Add("OperType", GetType(Integer))
        dtOperations.Columns.Add("Name", GetType(String))
        dtUsers.Columns.Add("ID", GetType(Integer))
        dtUsers.Columns.Add("Name", GetType(String))

        ' попълване на таблицата на операциите
        If config.DatabaseType = TDBAccessType.Access Then
            ' Both dialects list the same seven operation IDs in the same fixed order (1, 7, 11,
            ' 19, 13, 14, 12). The nested IIF chain is the Access form of the CASE expression
            ' below. The name column comes from config.CultureAbbreviation.
            sql = "SELECT ID, " & config.CultureAbbreviation(False) & " FROM OperationType WHERE ID IN (7,1,11,19,13,14,12) ORDER BY IIF([ID] = 1,1,IIF([ID] = 7,2,IIF([ID] = 11,3,IIF([ID] = 19,4,IIF([ID] = 13,5,IIF([ID] = 14,6,IIF([ID] = 12,7,8)))))))"
        Else
            sql = "SELECT ID, " & config.CultureAbbreviation(False) & " FROM OperationType WHERE ID IN (7,1,11,19,13,14,12) ORDER BY CASE WHEN ID = 1 THEN 1 WHEN ID = 7 THEN 2 WHEN ID = 11 THEN 3 WHEN ID = 19 THEN 4 WHEN ID = 13 THEN 5 WHEN ID = 14 THEN 6 WHEN ID = 12 THEN 7 END ASC"
        End If


        dbr = dbApplication.ExecuteReader(sql)
        While dbr.Read()
            currentID = CType(dbr("ID"), TOperType)

            dr = dtOperations.NewRow
            dr("OperType") = currentID
            ' For these three languages the display name comes from GetOperationName. For any
            ' other language it comes from the culture column the query selected.
            If config.Language = TLanguage.Bulgarian Or config.Language = TLanguage.English Or config.Language = TLanguage.Russian Then
                dr("Name") = GetOperationName(currentID)
            Else
                dr("Name") = dbr.Item(1)
            End If
            dtOperations.Rows.Add(dr)
        End While
        dbr.Close()

        dtObjects = FillDatatableObjects()


        ' определяне на списъка с потребители
        sql = "SELECT ID, Name FROM users WHERE [Deleted] = 0 ORDER BY IsVeryUsed, Name"
        dbr = dbApplication.ExecuteReader(sql)

        While dbr.Read()
            dr = dtUsers.NewRow()
            dr("ID") = dbr.Item("ID")
            dr("Name") = dbr.Item("Name")
            dtUsers.Rows.Add(dr)
        End While
        dbr.Close()


        cmbOperation.DisplayMember = "Name"
        cmbOperation.ValueMember = "OperType"
        cmbOperation.DataSource = dtOperations


        cmbObject.DisplayMember = "Name"
        cmbObject.ValueMember = "ID"
        cmbObject.DataSource = dtObjects

        ' DataSource is set before Display/ValueMember here, unlike the other combos. The member
        ' properties still apply after binding.
        cmbUser.DataSource = dtUsers
        cmbUser.DisplayMember = "Name"
        cmbUser.ValueMember = "ID"

        ' The item order matters: GenerateSELECTStatement and GenerateHAVINGStatement switch on
        ' SelectedIndex 0, 1 and 2.
        cmbCriteria.Items.Add(Resources.Dictionary.GetResource("strByMinQtty"))
        cmbCriteria.Items.Add(Resources.Dictionary.GetResource("strByMinUpToNormalQtty"))
        cmbCriteria.Items.Add(Resources.Dictionary.GetResource("strByNormalQtty"))
        cmbCriteria.SelectedIndex = 0

        ' селектиране на подразбиращия се обект
        Dim activeObjectID As Integer = config.GetObjectID(dbApplication, True)
        ' With a positive configured object, both the object and the user are locked to the active
        ' session. Otherwise only a plain UserLevel.User is locked to themselves, and higher roles
        ' may pick any user.
        If activeObjectID > 0 Then
            cmbObject.SelectedValue = activeObjectID
            cmbUser.SelectedValue = config.ActiveUserID
            cmbObject.Enabled = False
            cmbUser.Enabled = False
        Else
            If GetOperatorRole(config.ActiveUserID) = UserLevel.User Then
                cmbUser.SelectedValue = config.ActiveUserID
                cmbUser.Enabled = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' Връща статута на потребителя от базата. В случай на грешка се връща UserLevel.User .
    ''' </summary>
    ''' <param name="userID">Идентификационен номер на потребителя, чието ниво се търси.</param>
    ''' <returns>Ниво на потребителя през вход.</returns>
    ''' <remarks></remarks>
    Protected Function GetOperatorRole(ByVal userID As Integer) As UserLevel
        ' Any exception from the lookup, including a missing row or a null that CInt rejects,
        ' falls back to UserLevel.User, the most restricted role this form checks.
        Dim result As UserLevel
        Dim sql As String

        sql = "SELECT UserLevel FROM users WHERE ID = ?"
        Try
            result = CType(CInt(Me.dbApplication.ExecuteScalar(sql, userID)), UserLevel)
        Catch ex As Exception
            result = UserLevel.User
        End Try
        Return result

    End Function

    ''' <summary>
    ''' Fills the import table with the goods whose quantity is below the selected criterion.
    ''' </summary>
    ''' <returns>True when there are rows to import.</returns>
    Private Function FillImportTable() As Boolean

        Dim sql As String
        Dim dtsImport As New DataSet()
        Dim drImport As DataRow
        Dim ownerCurrency As Currency
        Dim lastParam As Object()
        Dim priceOutField As String
        Dim sourcePriceGroup As GoodPriceGroup
        Dim targetPriceGroup As GoodPriceGroup
        Dim vatValue As Double

        ownerCurrency = New Currency(dbApplication, dbApplication, config)
        ownerCurrency.Load()

        ' This default is always replaced below by the price-group choice.
        priceOutField = "PriceOut2"
        m_hasDataToImport = False

        ' InitOperation must run first because the supplier filter in GenerateWHEREStatement and
        ' the PartnerID column both read m_partnerID.
        InitOperation()

        If cmbSourceObject.Visible Then     'Retrieve Partner price group
            ' In transfer mode the source object's own PriceGroup column is used. Otherwise the
            ' partner's group is read from the database, and the result is kept for the
            ' PartnerPriceGroup property.
            sourcePriceGroup = CType(DirectCast(cmbSourceObject.SelectedItem, DataRowView)("PriceGroup"), GoodPriceGroup)
        Else
            sourcePriceGroup = CType(dbApplication.ExecuteScalar("SELECT PriceGroup FROM partners WHERE ID = ?", m_partners.Partner.ID), GoodPriceGroup)
        End If
        m_partnerPriceGroup = sourcePriceGroup

        targetPriceGroup = CType(DirectCast(cmbObject.SelectedItem, DataRowView)("PriceGroup"), GoodPriceGroup)

        ' A Store source defers to the destination object's group. The column name is the enum's
        ' numeric value plus one: a group valued 2 reads PriceOut3, and one valued 0 reads
        ' PriceOut1.
        If sourcePriceGroup = GoodPriceGroup.Store Then
            priceOutField = "PriceOut" & (CInt(targetPriceGroup) + 1).ToString
        Else
            priceOutField = "PriceOut" & (CInt(sourcePriceGroup) + 1).ToString
        End If
        ' Retrieve SQL string
        sql = GetSQL()

        Try
            Busy(True)
            ' The single parameter fills the ObjectID placeholder in GenerateWHEREStatement. The
            ' supplier filter embeds m_partnerID directly in the SQL text.
            lastParam = New Object() {cmbObject.SelectedValue}
            dtsImport = dbApplication.ExecuteDataset(sql, lastParam)

            ' Cleans the Operation datatable
            dtOperation.Rows.Clear()

            Dim sourcePartnerCompany As String = String.Empty
            If cmbSourceObject.Visible Then
                sourcePartnerCompany = CStr(DirectCast(cmbSourceObject.SelectedItem, DataRowView)("Name"))
            Else
                ' Find is called so m_partners.Partner matches m_partnerID before its company
                ' name, and later its Discount, are read.
                m_partners.Find(m_partnerID)
                sourcePartnerCompany = m_partners.Partner.Company
            End If

            ' Fills the datatable
            For Each dr As DataRow In dtsImport.Tables(0).Rows

                drImport = dtOperation.NewRow()
                vatValue = CDbl(dr("VATValue"))

                ' The ID written here is the source object in transfer mode, or the partner
                ' otherwise. PartnerCompany follows the same choice.
                drImport("PartnerID") = IIf(cmbSourceObject.Visible, cmbSourceObject.SelectedValue, m_partnerID)
                drImport("PartnerCompany") = sourcePartnerCompany
                drImport("ObjectID") = cmbObject.SelectedValue
                drImport("ObjectName") = DirectCast(cmbObject.SelectedItem, DataRowView)("Name")
                drImport("UserName") = DirectCast(cmbUser.SelectedItem, DataRowView)("Name")
                drImport("ID") = dr("GoodID")
                drImport("Code") = dr("GoodCode")
                drImport("Barcode") = dr("Barcode1")
                drImport("Catalog") = dr("Catalog1")
                drImport("Name") = dr("GoodName")
                drImport("Measure") = dr("Measure")

                ' При вдигнат флаг количеството се закръгля нагоре до цял брой втори мерни единици
                If chbRoundQttyByMeasure2.Checked Then
                    ' A zero ratio is treated as 1 so the division cannot fail. For example, with
                    ' qty 7 and ratio 3, 7 Mod 3 = 1, so (7 + 2) / 3 = 3 whole second-measure
                    ' units. With qty 6 the remainder is 0 and 6 / 3 * 3 / 3 = 2.
                    Dim ratio As Double = CDbl(dr("Ratio"))
                    Dim qty As Double = CDbl(dr("QttyToRequest"))
                    drImport("Measure") = dr("Measure2")
                    If ratio = 0 Then
                        ratio = 1
                    End If
                    If qty Mod ratio > 0 Then
                        drImport("Quantity") = (qty + (ratio - qty Mod ratio)) / ratio
                    Else
                        drImport("Quantity") = qty / ratio * ratio / ratio
                    End If
                Else
                    ' При непроилежащ флаг от настройките, стойността в полето, което съдържа количеството се оставя без промяна
                    drImport("Quantity") = dr("QttyToRequest")
                End If

                drImport("PriceIn") = dr("PriceIn")
                ' priceOutField names one of the PriceOut1 to PriceOut10 aliases that
                ' GenerateSELECTStatement always selects.
                drImport("PriceOut") = dr(priceOutField)

                If m_operIsTransport Then
                    drImport("Discount") = 0
                Else
                    drImport("Discount") = m_partners.Partner.Discount
                End If
                drImport("Currency") = Currency.DefaultCurrency.Currency

                ' With lots enabled every row is put on lot "NA" with empty serial and location
                ' and no dates. The transfer store lookup below filters on that same "NA" lot.
                ' Without lots, Lot is a single space.
                If config.Lot Then
                    drImport("Lot") = "NA"
                    drImport("SerialNo") = String.Empty
                    drImport("EndDate") = DBNull.Value
                    drImport("ProductionDate") = DBNull.Value
                    drImport("Location") = String.Empty
                Else
                    drImport("Lot") = " "
                End If

                ' VATValue arrives already divided by 100. VAT-inclusive prices have the VAT
                ' extracted: 120 at 0.2 gives 120 - 120 / 1.2 = 20. Net prices are multiplied: 100
                ' at 0.2 gives 20.
                If config.VATPrice Then
                    drImport("VATIn") = CDbl(drImport("PriceIn")) - CDbl(drImport("PriceIn")) / (1 + vatValue)
                    drImport("VATOut") = CDbl(drImport("PriceOut")) - CDbl(drImport("PriceOut")) / (1 + vatValue)
                Else
                    drImport("VATIn") = CDbl(drImport("PriceIn")) * vatValue
                    drImport("VATOut") = CDbl(drImport("PriceOut")) * vatValue
                End If
                drImport("VATValue") = vatValue

                ' Only transfers record how much the source object holds, since the source is a
                ' store rather than a partner. A SUM over no rows returns DBNull, which is turned
                ' into 0.
                If m_operIsTransport Then
                    Dim storeQuantity As Object

                    If config.Lot Then
                        sql = "SELECT SUM(Qtty) AS StoreQtty FROM store WHERE GoodID = ? AND ObjectID = ? AND Lot = ? AND LotID = ?"
                        lastParam = New Object() {dr("GoodID"), CInt(cmbSourceObject.SelectedValue), "NA", 1}
                    Else
                        sql = "SELECT SUM(Qtty) AS StoreQtty FROM store WHERE GoodID = ? AND ObjectID = ?"
                        lastParam = New Object() {dr("GoodID"), CInt(cmbSourceObject.SelectedValue)}
                    End If

                    storeQuantity = dbApplication.ExecuteScalar(sql, lastParam)
                    If IsDBNull(storeQuantity) Then
                        storeQuantity = 0
                    End If
                    drImport("StoreQuantity") = Val(storeQuantity)
                End If

                dtOperation.Rows.Add(drImport)

                m_hasDataToImport = True
            Next

            ' An empty result is reported here and returns False, so btnOK closes the form with
            ' Cancel.
            If Not m_hasDataToImport Then
                MIMessageBox.Show(Resources.Dictionary.GetResource("strNoDataToImport"), Resources.Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Information)
                Return False
            End If

            Return True
        Catch ex As Exception
            ErrorReport.ShowError(ex, "AutoRequestFrom.FillImportTable", "")
            MIMessageBox.Show(Resources.Dictionary.GetResource("strErrorGeneratingPreview"), Resources.Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Exclamation)
            Return False
        Finally
            If dtsImport IsNot Nothing Then dtsImport.Dispose()
            If ownerCurrency IsNot Nothing Then ownerCurrency.Dispose()
            Busy(False)
        End Try
    End Function

#Region "Data Generation"

    ''' <summary>
    ''' The pieces only work together: HAVING filters on the SUM and objgoods columns that SELECT
    ''' and GROUP BY define, and WHERE needs the goodsgroups join that FROM adds when the same Tag
    ''' test holds.
    ''' </summary>
    Private Function GetSQL() As String
        Return GenerateSELECTStatement() & _
               GenerateFROMStatement() & _
               GenerateWHEREStatement() & _
               GenerateGROUPBYStatement() & _
               GenerateHAVINGStatement()
    End Function

    ''' <summary>
    ''' This chooses the target level the shortfall is measured against. For example, with MinQtty
    ''' 10, NormalQtty 25 and stock 4, index 0 requests 10 - 4 = 6, while indexes 1 and 2 request 25
    ''' - 4 = 21.
    ''' </summary>
    Private Function GenerateSELECTStatement() As String
        Dim sourceQtty As String

        ' Criteria selection
        Select Case cmbCriteria.SelectedIndex
            Case 0
                sourceQtty = "MinQtty"
            Case 1
                sourceQtty = "NormalQtty"
            Case 2
                sourceQtty = "NormalQtty"
            Case Else
                sourceQtty = "MinQtty"
        End Select

        Return String.Format("SELECT objgoods.ID AS GoodID, " & _
                            "objgoods.Code AS GoodCode, " & _
                            "objgoods.Name AS GoodName, " & _
                            "objgoods.Barcode1, " & _
                            "objgoods.Catalog1 AS Catalog1, " & _
                            "objgoods.Measure1 AS Measure, " & _
                            "objgoods.Measure2 AS Measure2, " & _
                            "objgoods.Ratio AS Ratio, " & _
                            "objgoods.PriceIn AS PriceIn, " & _
                            "objgoods.PriceOut1 AS PriceOut1, " & _
                            "objgoods.PriceOut2 AS PriceOut2, " & _
                            "objgoods.PriceOut3 AS PriceOut3, " & _
                            "objgoods.PriceOut4 AS PriceOut4, " & _
                            "objgoods.PriceOut5 AS PriceOut5, " & _
                            "objgoods.PriceOut6 AS PriceOut6, " & _
                            "objgoods.PriceOut7 AS PriceOut7, " & _
                            "objgoods.PriceOut8 AS PriceOut8, " & _
                            "objgoods.PriceOut9 AS PriceOut9, " & _
                            "objgoods.PriceOut10 AS PriceOut10, " & _
                            "vatgroups.VATValue / 100 AS VATValue, " & _
                            "objgoods.{0} - SUM(ISNULL(s.Qtty,0)) AS QttyToRequest", sourceQtty)
    End Function

    ''' <summary>
    ''' Goods are cross-joined with objects so each good has a row for every object even without
    ''' store records. The left join to store then gives a missing stock sum of 0 through ISNULL.
    ''' The group join is added whenever the item-group Tag holds a string.
    ''' </summary>
    Private Function GenerateFROMStatement() As String
        Dim groupsJoin As String = String.Empty
        If TypeOf tbItemGroup.Tag Is String Then
            groupsJoin = " LEFT JOIN goodsgroups ON ABS(objgoods.GroupID) = goodsgroups.ID"
        End If
        Return String.Format(" FROM (((SELECT g.ID AS ID, " & _
                            "g.Code AS Code, " & _
                            "g.Name AS Name, " & _
                            "g.Barcode1 AS Barcode1, " & _
                            "g.Catalog1 AS Catalog1, " & _
                            "g.Measure1 AS Measure1, " & _
                            "g.Measure2 AS Measure2, " & _
                            "g.Ratio AS Ratio, " & _
                            "g.PriceIn AS PriceIn, " & _
                            "g.PriceOut1 AS PriceOut1, " & _
                            "g.PriceOut2 AS PriceOut2, " & _
                            "g.PriceOut3 AS PriceOut3, " & _
                            "g.PriceOut4 AS PriceOut4, " & _
                            "g.PriceOut5 AS PriceOut5, " & _
                            "g.PriceOut6 AS PriceOut6, " & _
                            "g.PriceOut7 AS PriceOut7, " & _
                            "g.PriceOut8 AS PriceOut8, " & _
                            "g.PriceOut9 AS PriceOut9, " & _
                            "g.PriceOut10 AS PriceOut10, " & _
                            "g.GroupID AS GroupID, " & _
                            "g.TaxGroup AS TaxGroup, " & _
                            "g.MinQtty, " & _
                            "g.NormalQtty, " & _
                            "g.Deleted, " & _
                           "obj.ID AS ObjectID FROM goods g, objects obj) objgoods LEFT JOIN store s ON objgoods.ObjectID = s.ObjectID AND objgoods.ID = s.GoodID) " & _
                            "LEFT JOIN vatgroups " & _
                            "ON objgoods.TaxGroup = vatgroups.ID){0}", groupsJoin)
    End Function

    ''' <summary>
    ''' The group filter is a prefix match on the group code, so the chosen group's subgroups match
    ''' too. Quotes are doubled to keep the code inside the SQL literal. With the supplier box
    ''' checked, only goods that appear in operations of type 1 or 42 for the current m_partnerID
    ''' are kept.
    ''' </summary>
    Private Function GenerateWHEREStatement() As String
        Dim result As String
        Dim groupCondition As String = String.Empty

        Dim groupCode As String = TryCast(tbItemGroup.Tag, String)
        If groupCode IsNot Nothing Then
            groupCondition = " AND ABS(objgoods.GroupID) = goodsgroups.ID AND goodsgroups.Code LIKE '" & groupCode.Replace("'", "''") & "%'"
        End If

        result = String.Format(" WHERE objgoods.Deleted = 0 AND objgoods.ObjectID = ?{0}", groupCondition)

        If chbSupplierItemsOnly.Checked Then
            result &= String.Format(" AND (SELECT COUNT(operations.PartnerID) FROM operations WHERE operations.OperType IN (1,42) AND operations.PartnerID = {0} AND operations.GoodID = objgoods.ID) > 0",
                                m_partnerID)
        End If

        Return result
    End Function

    ''' <summary>
    ''' Every non-aggregated column that SELECT returns must appear here for the SUM over store rows
    ''' to be valid.
    ''' </summary>
    Private Function GenerateGROUPBYStatement() As String
        Return " GROUP BY objgoods.ID, " & _
                            "objgoods.Code, " & _
                            "objgoods.Name, " & _
                            "objgoods.Barcode1, " & _
                            "objgoods.Catalog1, " & _
                            "objgoods.Measure1, " & _
                            " objgoods.Measure2, " & _
                            "objgoods.Ratio, " & _
                            "objgoods.PriceIn, " & _
                            "objgoods.PriceOut1, " & _
                            "objgoods.PriceOut2, " & _
                            "objgoods.PriceOut3, " & _
                            "objgoods.PriceOut4, " & _
                            "objgoods.PriceOut5, " & _
                            "objgoods.PriceOut6, " & _
                            "objgoods.PriceOut7, " & _
                            "objgoods.PriceOut8, " & _
                            "objgoods.PriceOut9, " & _
                            "objgoods.PriceOut10, " & _
                            "vatgroups.VATValue, " & _
                            "objgoods.MinQtty, " & _
                            "objgoods.NormalQtty"
    End Function

    ''' <summary>
    ''' This decides which goods are listed at all. Indexes 0 and 1 list goods below MinQtty, and
    ''' index 2 lists goods below NormalQtty. For example, with MinQtty 10, NormalQtty 25 and stock
    ''' 12, only index 2 lists the good, requesting 13.
    ''' </summary>
    Private Function GenerateHAVINGStatement() As String
        Dim sourceQtty As String

        ' Criteria selection
        Select Case cmbCriteria.SelectedIndex
            Case 0
                sourceQtty = "MinQtty"
            Case 1
                sourceQtty = "MinQtty"
            Case 2
                sourceQtty = "NormalQtty"
            Case Else
                sourceQtty = "MinQtty"
        End Select

        Return String.Format(" HAVING SUM(ISNULL(s.Qtty,0)) < objgoods.{0}", sourceQtty)
    End Function

#End Region

    ''' <summary>
    ''' This reads the combos and the current partner just before the query is built. A partner ID
    ''' of 0 is replaced by 1 before it reaches the SQL and the rows.
    ''' </summary>
    Private Sub InitOperation()
        m_OperType = CType(cmbOperation.SelectedValue, TOperType)
        m_partnerID = m_partners.Partner.ID
        If m_partnerID = 0 Then
            m_partnerID = 1
        End If
        m_objectID = CInt(cmbObject.SelectedValue)
        m_userID = CInt(cmbUser.SelectedValue)
    End Sub

#End Region

#Region "Properties"

    ''' <summary>
    ''' This returns the live table, not a copy, so a later OK refill changes what an earlier caller
    ''' holds.
    ''' </summary>
    Public ReadOnly Property ImportTable() As DataTable
        Get
            Return dtOperation
        End Get
    End Property

    ''' <summary>
    ''' Valid only after FillImportTable has run. It holds the source object's group in transfer
    ''' mode and the partner's group otherwise.
    ''' </summary>
    Public ReadOnly Property PartnerPriceGroup() As GoodPriceGroup
        Get
            Return m_partnerPriceGroup
        End Get
    End Property

    Public ReadOnly Property OperType() As TOperType
        Get
            Return m_OperType
        End Get
    End Property

#End Region

End Class
End Namespace
