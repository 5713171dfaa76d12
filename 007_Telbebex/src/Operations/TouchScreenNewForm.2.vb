' Prepares the touch-screen operation form when it loads; this part of the partial
' TouchScreenNewForm class holds the Load handler and the grid setup it calls. Load sizes buttons
' and fonts from millimetre constants and switches off the save-changes warning. It fills operator
' and location data, rebuilds the lines grid through InitializeDgView, and adds caption rows to
' the goods, objects and partners groups. It then picks arrow glyphs by OS version and finally
' restores stored settings. InitializeDgView adds a column to the shared operation table and
' attaches grid handlers, so it must run only once per form.
Imports Telbebex.Common.CommonModule
Imports Telbebex.Common.Sales
Imports Telbebex.Common.Operations
Imports Telbebex.Data
Imports Telbebex.Setup
Imports Telbebex.Nomenclatures
Imports Telbebex.Controls
Imports Telbebex.Resources
Imports System.Data.SqlClient
Imports Telbebex.Common
Imports Spire.Pdf
Imports Spire.Pdf.Graphics
Imports System.IO
Imports System.Drawing.Printing
Imports Spire.Pdf.Print
Imports Telbebex.Common.Utils

Namespace Operations
Partial Public Class TouchScreenNewForm
    Inherits OperationsForm

    Private Sub TouchScreenForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ResizePanelButtons(pnlNumPad, MillimetresToPixels(NumPadButtonSize), MillimetresToPoints(11)) ' a line of 12 mm is taller than the button's text area: Mono drew no digit
        ResizePanelButtons(pnlTop, MillimetresToPixels(TopButtonsSize), MillimetresToPoints(PARTNER_FONT_SIZE))

        ' The payment buttons reuse the numpad button size but get a smaller 4.5 mm font.
        ResizePanelButtons(pnlPayments, MillimetresToPixels(NumPadButtonSize), MillimetresToPoints(4.5))
        inSettings = False

        ' The 4 mm border becomes both the icon buttons' padding and the amount cut from each
        ' button size for its image. For example, with a 60×60 px button and a 15 px border, the
        ' bitmap is 45×45.
        Dim pxlBorder As Integer = MillimetresToPixels(4)
        btnExit.Text = String.Empty
        btnExit.Padding = New Padding(pxlBorder)
        btnUser.Text = String.Empty
        btnUser.Padding = New Padding(pxlBorder)
        btnSettings.Text = String.Empty
        btnSettings.Padding = New Padding(pxlBorder)

        ' The user's prior WarningSaveChanges value is kept in originalWarningSaveChanges before
        ' the warning is switched off for this form.
        originalWarningSaveChanges = m_operation.Config.WarningSaveChanges
        m_operation.Config.WarningSaveChanges = False
        Dim borderSize As Size = New Size(pxlBorder, pxlBorder)

        If SkinManager.ApplySkin Then
            btnExit.Image = New Bitmap(SkinManager.GetLargeIcon("Exit"), btnExit.Size - borderSize)
            btnUser.Image = New Bitmap(SkinManager.GetLargeIcon("LogIn"), btnUser.Size - borderSize)
            btnSettings.Image = New Bitmap(SkinManager.GetLargeIcon("Settings"), btnSettings.Size - borderSize)
        Else
            ' Without a skin, the image already set on the button is rescaled into a new bitmap of
            ' the reduced size.
            btnExit.Image = New Bitmap(btnExit.Image, btnExit.Size - borderSize)
            btnUser.Image = New Bitmap(btnUser.Image, btnUser.Size - borderSize)
            btnSettings.Image = New Bitmap(btnSettings.Image, btnSettings.Size - borderSize)
        End If

        LoadControlsState(False)
        m_sale.OperatorID = m_sale.Config.ActiveUserID

        ' A positive object ID for this application means operator and location are both filled
        ' and the operator becomes read-only. Zero or less fills only the operator and leaves it
        ' settable.
        If m_operation.Config.GetObjectID(m_sale.DatabaseApplication, True) > 0 Then
            m_operation.FillOperatorAndLocation(m_operation.Config.GetObjectID(m_sale.DatabaseApplication, True), m_operation.Config.ActiveUserID)
            operatorLock = OperatorLockMode.OperatorLockReadOnly
        Else
            m_operation.FillOperator(m_operation.Config.ActiveUserID)
            operatorLock = OperatorLockMode.OperatorLockSet
        End If

        ' The partner and object already held by the operation and sale are shown before the grid
        ' is built.
        SetSelectedPartner(m_operation.PartnerID)
        SetSelectedObject(m_sale.ObjectID)

        SetDisplayPriceOut()

        InitializeDgView()

        ' The localized texts are assigned before the width check, so the comparison sees the
        ' widths the texts produce. For example, with OK at 90 px and Cancel at 70 px, Cancel
        ' stops auto-sizing and becomes 90 px. The fixed sizes set at the end of Load replace
        ' these widths.
        btnOKOperation.Text = m_operation.GetResourceString("btnOK.Text")
        btnCancelOperation.Text = m_operation.GetResourceString("btnCancel.Text")
        If btnOKOperation.Width > btnCancelOperation.Width Then
            btnCancelOperation.AutoSize = False
            btnCancelOperation.Width = btnOKOperation.Width
        Else
            btnOKOperation.AutoSize = False
            btnOKOperation.Width = btnCancelOperation.Width
        End If

        lblMode.Font = New System.Drawing.Font(lblMode.Font.FontFamily, MillimetresToPoints(8), FontStyle.Bold)
        ' The total label uses the small size when the interface language is Russian and the large
        ' size otherwise.
        lblTSTotal.Font = New System.Drawing.Font(lblTSTotal.Font.FontFamily, MillimetresToPoints(If(m_operation.Config.Language = TLanguage.Russian, TSTotalFontSize.Small, TSTotalFontSize.Large)), FontStyle.Bold)
        lblPasswordChange.Text = m_operation.GetResourceString("strInputPassword")
        lblPasswordChange.Font = New System.Drawing.Font(lblTSTotal.Font.FontFamily, MillimetresToPoints(TSTotalFontSize.Small), FontStyle.Bold)
        tbPassword.Font = New System.Drawing.Font(tbPassword.Font.FontFamily, MillimetresToPoints(6), FontStyle.Bold)

        tbPassword.Height = MillimetresToPixels(NUMPAD_FONT_SIZE)
        ' The OK button's font size comes from the grid row-template height constant in
        ' millimetres; Cancel and Note then share that same Font object.
        btnOKOperation.Font = New System.Drawing.Font(btnOKOperation.Font.FontFamily, MillimetresToPoints(DGVIEW_LOTS_ROWTEMPLATE_HEIGHT), btnOKOperation.Font.Style)
        btnCancelOperation.Font = btnOKOperation.Font
        btnNote.Font = btnOKOperation.Font
        ' All the note, e-mail, phone and VAT labels and text boxes share the password box's font.
        lblNote.Font = tbPassword.Font
        lblEmail.Font = tbPassword.Font
        lblPhone.Font = tbPassword.Font
        lblVATNumber.Font = tbPassword.Font
        tbNote.Font = tbPassword.Font
        tbEmail.Font = tbPassword.Font
        tbPhone.Font = tbPassword.Font
        tbVATNumber.Font = tbPassword.Font
        chbVATNumber.Visible = False
        chbVATNumber.Checked = True

        ' Countries not listed keep the designer's visibility for these fields. For Chile, the
        ' hidden label is replaced by the checkbox, which copies its font and text and was already
        ' checked above.
        Select Case m_operation.Config.Country
            Case TCountry.Russia
                lblEmail.Visible = True
                lblPhone.Visible = True
                tbEmail.Visible = True
                tbPhone.Visible = True
            Case TCountry.Chile
                lblVATNumber.Visible = False
                chbVATNumber.Visible = True
                chbVATNumber.Font = lblVATNumber.Font
                chbVATNumber.Text = lblVATNumber.Text
                tbVATNumber.Visible = True
            Case TCountry.Kazakhstan
                lblVATNumber.Visible = True
                lblVATNumber.Text = "ИИН/БИН"
                tbVATNumber.Visible = True
        End Select

        tbNomenclaturesFilter.Font = New System.Drawing.Font(tbNomenclaturesFilter.Font.FontFamily, MillimetresToPoints(TEXTBOX_FONT_SIZE), FontStyle.Bold)
        tbNavigation.Font = New System.Drawing.Font(tbNavigation.Font.FontFamily, MillimetresToPoints(TEXTBOX_FONT_SIZE), FontStyle.Bold)
        LoadGoods(False)

        m_goods.Nomenclature_Groups.SkipDefaultGroup = True ' в группе "Основная" (-1) не должны быть товарные позиции

        m_objects.Load()

        ' Each nomenclature gets a row of 1, -1 and a localized caption appended to its first
        ' groups table after its data is loaded.
        m_objects.Nomenclature_Groups.Groups.Tables(0).Rows.Add(1, -1, Dictionary.GetResource("strObjects"))
        m_goods.Nomenclature_Groups.Groups.Tables(0).Rows.Add(1, -1, Dictionary.GetResource("strGoods"))
        m_partners.Nomenclature_Groups.Groups.Tables(0).Rows.Add(1, -1, Dictionary.GetResource("btnPartners.Text"))

        ' The goods context becomes active with name sorting and group index 1.
        SetNomenclaturesDV(Nothing, Nothing)
        contextGoods.Sort = btnNameSort
        context = contextGoods
        context.Groups.Index = 1

        btnPrevious.Text = "<"
        btnNext.Text = ">"

        ' Below major version 6, the arrow-like buttons switch to Arial and the Enter and
        ' Backspace keys use Symbol-font code points. Otherwise Unicode code points are drawn in
        ' the default font.
        If Environment.OSVersion.Version.Major < 6 Then
            btnCodeSort.Font = New System.Drawing.Font("Arial", btnCodeSort.Font.Size, btnCodeSort.Font.Style)
            btnNameSort.Font = New System.Drawing.Font("Arial", btnNameSort.Font.Size, btnNameSort.Font.Style)
            btnPriceSort.Font = New System.Drawing.Font("Arial", btnPriceSort.Font.Size, btnPriceSort.Font.Style)
            btnGroupsUp.Font = New System.Drawing.Font("Arial", btnGroupsUp.Font.Size, btnGroupsUp.Font.Style)
            btnGroupsDown.Font = New System.Drawing.Font("Arial", btnGroupsDown.Font.Size, btnGroupsDown.Font.Style)
            btnGroupsPageUp.Font = New System.Drawing.Font("Arial", btnGroupsPageUp.Font.Size, btnGroupsPageUp.Font.Style)
            btnGroupsPageDown.Font = New System.Drawing.Font("Arial", btnGroupsPageDown.Font.Size, btnGroupsPageDown.Font.Style)
            btnCollapse.Font = New System.Drawing.Font("Arial", btnCollapse.Font.Size, btnCollapse.Font.Style)

            btnEnter.Font = New System.Drawing.Font("Symbol", btnEnter.Font.Size, btnEnter.Font.Style)
            btnBackspace.Font = New System.Drawing.Font("Symbol", btnBackspace.Font.Size, btnBackspace.Font.Style)

            btnEnter.Text = Convert.ToChar(&HBF) ' &HBF = 191
            btnBackspace.Text = Convert.ToChar(&HAC)  ' &HAC = 172
        Else
            btnEnter.Text = Convert.ToChar(&H21B5)    ' &H21B5 = 8629
            btnBackspace.Text = Convert.ToChar(&H2190)
        End If

        btnGroupsUp.Text = Convert.ToChar(&H25B2) ' &H25B2 = 9650
        btnGroupsDown.Text = Convert.ToChar(&H25BC)    ' &H25BC = 9660
        ' The page-up and page-down buttons show their single-step arrow twice through the
        ' "{0}{0}" format.
        btnGroupsPageUp.Text = String.Format("{0}{0}", Convert.ToChar(&H25B2))
        btnGroupsPageDown.Text = String.Format("{0}{0}", Convert.ToChar(&H25BC))

        btnClear.Text = "C"
        btnDigit0.Text = "0"
        btnDigit1.Text = "1"
        btnDigit2.Text = "2"
        btnDigit3.Text = "3"
        btnDigit4.Text = "4"
        btnDigit5.Text = "5"
        btnDigit6.Text = "6"
        btnDigit7.Text = "7"
        btnDigit8.Text = "8"
        btnDigit9.Text = "9"
        btnDigitDot.Text = "."
        btnCollapse.Text = Convert.ToChar(&H25BC)
        btnCollapse.Font = New System.Drawing.Font(btnCollapse.Font.FontFamily, MillimetresToPoints(6), FontStyle.Bold)
        ShowTotals()
        ' Pictures are looked up in a "Pictures" folder under the application path.
        pathImages = Path.Combine(m_sale.Config.ApplicationPath, "Pictures")

        DisableFocus(pnlNumPad)
        DisableFocus(btnPartner)
        DisableFocus(pnlOKCancel)

        ' A positive btnHeight is kept; otherwise it is derived from the groups button height in
        ' millimetres.
        btnHeight = If(btnHeight > 0, btnHeight, MillimetresToPixels(GroupsButtonSize.Height))
        ' Settings are initialized and the grid columns built before RestoreSettings applies the
        ' stored values.
        InitializeSettings()
        InitGridViewColumns()

        RestoreSettings()
        ' The parent window's minimum size is saved in mdiParentMinimumSize before being raised to
        ' 1024×768.
        mdiParentMinimumSize = Me.MdiParent.MinimumSize
        Me.MdiParent.MinimumSize = New Size(1024, 768)
        btnNoteOperation.Font = New System.Drawing.Font("Webdings", btnNoteOperation.Font.Size, btnNoteOperation.Font.Style)
        btnNoteOperation.Text = Convert.ToChar(&H9D)
        tbNomenclaturesFilter.Cue = Dictionary.GetResource("strSearching")
        lblUSNTS.Text = ""

        'операции в сенсорном режиме отображаются на сумму больше 3кк - 12 символов
        btnNoteOperation.Size = New Size(87, 60)
        btnOKOperation.Size = New Size(160, 60)
        btnCancelOperation.Size = New Size(160, 60)
    End Sub

    ''' <summary>
    ''' Moves the grid into the left panel and adds the row-number, delete-button and store-quantity
    ''' columns. It then sets visibility, weights and fonts, and hooks the cell events.
    ''' </summary>
    Private Sub InitializeDgView()
        Me.Controls.Remove(dgView)
        ' The grid is placed at column 0, row 3 of the left panel.
        pnlLeft.Controls.Add(dgView, 0, 3)

        DisableInvalidRow()
        ' The read-only Int32 column is added to the operation table itself. A second call would
        ' try to add a column with the same name.
        Dim RowNumberDisplay As DataColumn = New DataColumn(m_operation.RowNumberDisplay, GetType(System.Int32))

        RowNumberDisplay.ReadOnly = True
        m_operation.OperationTable.Columns.Add(RowNumberDisplay)

        ' The button column shows "X" on every row through UseColumnTextForButtonValue. Its width
        ' equals the row-template height in millimetres, and auto-size is turned off so it stays
        ' fixed while other columns share the remaining width.
        Dim buttonColumn As New DataGridViewButtonColumn()
        buttonColumn.HeaderText = ""
        buttonColumn.Text = "X"
        buttonColumn.Name = "DeleteRow"
        buttonColumn.UseColumnTextForButtonValue = True
        buttonColumn.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        buttonColumn.Resizable = DataGridViewTriState.False
        buttonColumn.Width = MillimetresToPixels(DGVIEW_LOTS_ROWTEMPLATE_HEIGHT)
        buttonColumn.FillWeight = buttonColumn.Width
        buttonColumn.AutoSizeMode = DataGridViewAutoSizeColumnMode.None
        buttonColumn.ReadOnly = True
        buttonColumn.SortMode = DataGridViewColumnSortMode.NotSortable

        ' Inserting at Columns.Count puts the delete button last, while the row number goes first
        ' at index 0.
        dgView.Columns.Insert(dgView.Columns.Count, buttonColumn)

        Dim RowNumberColumn As DataGridViewColumn = New MIDataGridViewTextBoxColumn()
        RowNumberColumn.DataPropertyName = m_operation.RowNumberDisplay
        RowNumberColumn.Name = m_operation.RowNumberDisplay
        RowNumberColumn.HeaderText = m_operation.GetResourceString("strNo")
        RowNumberColumn.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        RowNumberColumn.FillWeight = GetColumnWeight(m_operation.RowNumberDisplay, 7)
        RowNumberColumn.SortMode = DataGridViewColumnSortMode.Programmatic

        dgView.Columns.Insert(0, RowNumberColumn)

        ' The Contains checks let these columns be absent without error. "Discount" and "Quantity"
        ' are indexed without a check and must exist.
        If dgView.Columns.Contains(m_operation.RowNumber) Then dgView.Columns(m_operation.RowNumber).Visible = False
        If dgView.Columns.Contains(m_operation.Measure) Then dgView.Columns(m_operation.Measure).Visible = False
        If dgView.Columns.Contains(m_operation.Currency) Then dgView.Columns(m_operation.Currency).Visible = False

        If dgView.Columns.Contains(m_operation.Code) Then dgView.Columns(m_operation.Code).Visible = False
        If dgView.Columns.Contains(m_operation.Barcode1) Then dgView.Columns(m_operation.Barcode1).Visible = False
        If dgView.Columns.Contains(m_operation.Catalog1) Then dgView.Columns(m_operation.Catalog1).Visible = False
        If dgView.Columns.Contains(m_operation.LotName) Then dgView.Columns(m_operation.LotName).Visible = False
        If dgView.Columns.Contains(m_operation.Note) Then dgView.Columns(m_operation.Note).Visible = False

        If dgView.Columns.Contains(m_operation.Name) Then dgView.Columns(m_operation.Name).Visible = True
        If dgView.Columns.Contains("Quantity") Then dgView.Columns("Quantity").Visible = True
        If dgView.Columns.Contains(m_operation.PriceOut) Then dgView.Columns(m_operation.PriceOut).Visible = True
        If dgView.Columns.Contains(m_operation.DisplaySum) Then dgView.Columns(m_operation.DisplaySum).Visible = True
        dgView.Columns("Discount").Visible = tempSettings.IsDiscount
        ' An existing store-quantity column only gets its visibility set. A missing one is created
        ' and inserted right after Quantity.
        If dgView.Columns.Contains(m_operation.StoreQuantity) Then
            dgView.Columns(m_operation.StoreQuantity).Visible = tempSettings.IsStoreQuantity
        Else
            dgView.Columns.Insert(dgView.Columns("Quantity").Index + 1, InitDataGridViewColumns(New String() {m_operation.StoreQuantity})(0))
            dgView.Columns(m_operation.StoreQuantity).Visible = tempSettings.IsStoreQuantity
        End If
        ' DisplayIndex is set in both cases because an existing column's Index need not match its
        ' display position. For example, Quantity at display 4 puts store quantity at 5.
        dgView.Columns(m_operation.StoreQuantity).DisplayIndex = dgView.Columns("Quantity").DisplayIndex + 1
        dgView.Columns(m_operation.StoreQuantity).HeaderText = m_operation.GetResourceString("strHeaderStoreQtty")
        dgView.Columns(m_operation.StoreQuantity).FillWeight = GetColumnWeight(m_operation.StoreQuantity, 25)
        dgView.Columns(m_operation.StoreQuantity).DefaultCellStyle.Format = qttyStringFormat
        dgView.Columns(m_operation.StoreQuantity).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        dgView.Columns(m_operation.StoreQuantity).SortMode = DataGridViewColumnSortMode.Programmatic

        'дадим больше пространства
        dgView.Columns(m_operation.Name).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft
        '\дадим больше пространства
        dgView.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells
        dgView.BorderStyle = BorderStyle.None
        dgView.CellBorderStyle = DataGridViewCellBorderStyle.SingleHorizontal
        dgView.Font = New System.Drawing.Font(dgView.Font.FontFamily, MillimetresToPoints(5), FontStyle.Bold)
        dgView.MinimumSize = New System.Drawing.Size(dgView.MinimumSize.Width, MillimetresToPixels(40))
        dgView.RowHeadersVisible = False
        dgView.RowTemplate.Height = MillimetresToPixels(7)
        dgView.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        ' The header height is a fixed 28 pixels, not a millimetre value.
        dgView.ColumnHeadersHeight = 28
        dgView.Visible = True

        dgView.Columns("Quantity").FillWeight = GetColumnWeight("Quantity", 21)
        dgView.Columns(m_operation.PriceOut).FillWeight = GetColumnWeight(m_operation.PriceOut, 18)
        dgView.Columns(m_operation.PriceOut).HeaderText = m_operation.GetResourceString("strPrice")
        dgView.Columns("Discount").FillWeight = GetColumnWeight("Discount", 12)
        dgView.Columns("Discount").HeaderText = m_operation.GetResourceString("strRPTDiscountShort")
        dgView.Columns(m_operation.DisplaySum).FillWeight = GetColumnWeight(m_operation.DisplaySum, 21)
        dgView.Columns(m_operation.DisplaySum).HeaderText = m_operation.GetResourceString("strRPTValueShort")

        ' Xor toggles Bold. A bold default header font becomes regular, and a regular one becomes
        ' bold.
        Dim HeaderFont As New System.Drawing.Font(dgView.ColumnHeadersDefaultCellStyle.Font, dgView.ColumnHeadersDefaultCellStyle.Font.Style Xor FontStyle.Bold)
        For Each Column As DataGridViewColumn In dgView.Columns
            Column.DefaultCellStyle.WrapMode = DataGridViewTriState.True
            ' Middle and bottom alignments move to the top with the same horizontal position; top
            ' alignments are left as they are.
            Select Case Column.DefaultCellStyle.Alignment
                Case DataGridViewContentAlignment.MiddleCenter, DataGridViewContentAlignment.BottomCenter
                    Column.DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopCenter
                Case DataGridViewContentAlignment.MiddleLeft, DataGridViewContentAlignment.BottomLeft
                    Column.DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft
                Case DataGridViewContentAlignment.MiddleRight, DataGridViewContentAlignment.BottomRight
                    Column.DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
            End Select
            Column.HeaderCell.Style.Font = HeaderFont
        Next

        ' AddHandler attaches these handlers each time the method runs, so repeated calls would
        ' fire them more than once.
        AddHandler dgView.CellEnter, AddressOf dgView_CellEnter
        AddHandler dgView.CellLeave, AddressOf dgView_CellLeave
        AddHandler dgView.CellMouseEnter, AddressOf dgView_CellMouseEnter
    End Sub
End Class
End Namespace
