' Runs a sale in a touch-screen layout. An on-screen key panel is scaled to the form, and its key
' presses are turned into keystrokes for the grid's edit cell through SendKeys. The constructor
' hides all controls. Load then sizes the panel, restores the saved partner and object IDs, sets
' the operator, captions, prices and goods, picks the key alphabet, and finally shows the grid and
' panel. dgView_CellValidating saves the caret selection and any trailing-dot text, and the next
' panel key uses them. Closing the form writes the partner and object IDs back to the state file.
Imports Telbebex.Common
Imports Telbebex.Data
Imports Telbebex.Controls
Imports Telbebex.Setup
Imports Telbebex.Nomenclatures
Imports Telbebex.Security

Namespace Operations
''' <summary>
''' Представя начина на работа Touch Screen.
''' </summary>
Public Class TouchScreenForm
    Inherits OperationsForm

    ''' <summary>
    ''' Операцията продажба
    ''' </summary>
    Private m_sale As Sale
    ''' <summary>
    ''' Стил за DataGridTableStyle за зареждане на цифрите в
    ''' DataGridView-то
    ''' </summary>
    Private myTableStyle As DataGridTableStyle

    ''' <summary>
    ''' Съдържа езика на TouchScreen ("BG","EN" ..)
    ''' </summary>
    Private touchLanguage As String

    ''' <summary>
    ''' Текущата позиция - начална стойност на избраната част от текст
    ''' </summary>
    Private currentSelectionStart As Integer
    ''' <summary>
    ''' Текущ размер на избраната част от текст
    ''' </summary>
    Private currentSelectionLength As Integer
    ''' <summary>
    ''' Текущ активен текст блок
    ''' </summary>
    Private currentTextBox As MITextBox = Nothing

    ''' <summary>
    ''' Помни състоянието на контролите във формата.
    ''' </summary>
    Private _statePersistency As ElementStatePersistency

    ''' <summary>
    ''' Името на файла, в който се съхранява състоянието на формата
    ''' </summary>
    Private stateFileName As String = "TouchScreen_XML.dat"

    ''' <summary>
    ''' Определя дали състоянието на контролите в операцията е запаметено успешно
    ''' </summary>
    Private stateSaved As Boolean

    ''' <summary>
    ''' Set by dgView_CellValidating when the edit text ends with "." and read by the next digit or
    ''' letter key. That key then replaces the whole cell with dotText plus its own text. For
    ''' example, "1." plus key 5 sends "1.5".
    ''' </summary>
    Private dotMode As Boolean
    Private dotText As String

    ''' <summary>
    ''' Конструктор с параметър
    ''' </summary>
    ''' <param name="op">Основната операция</param>
    Public Sub New(ByVal op As Sale)
        ' The base class keeps the operation as m_operation; m_sale keeps the same object typed as
        ' Sale for members such as OperatorID, ObjectName and Config.
        MyBase.New(op)

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        m_sale = op

        ' Only created here; its contents are read from stateFileName in Load, before
        ' LoadControlsState reads them.
        _statePersistency = New ElementStatePersistency()

        dgView.TabIndex = 0

        ' Всички контроли да станат невидими
        Dim ctrl As Control
        ' Load makes dgView and pnlTouchScreen visible again after sizing them, and ShowTotals
        ' shows lblTSTotal; other top-level controls stay hidden by this loop.
        For Each ctrl In Me.Controls
            ctrl.Visible = False
        Next
    End Sub

    ''' <summary>
    ''' Конструктор за дизайнера.
    ''' </summary>
    Public Sub New()
        ' Leaves m_sale and _statePersistency unset, so only the Sale constructor prepares the
        ' form for the Load handler.
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' After the base clears the operation, the total label is emptied and input returns to the
    ''' Name column of the first row.
    ''' </summary>
    Protected Overrides Sub ClearControls()
        MyBase.ClearControls()
        lblTSTotal.Text = String.Empty
        FocusOnCell(0, "Name")
    End Sub

    ''' <summary>
    ''' No field checks in this mode: the result is True whatever validateOnly is.
    ''' </summary>
    Protected Overrides Function ValidateOperationFields(Optional ByVal validateOnly As Boolean = False) As Boolean
        Return True
    End Function

    Protected Overrides Sub ShowTotals()
        ' The total is formatted with two decimals before it goes into the resource caption, so
        ' 12.5 shows as "12.50"; the second placeholder gets an empty string.
        lblTSTotal.Text = String.Format(m_operation.GetResourceString("strTotalSumCaption"), Format(m_operation.TotalSum, "#0.00"), String.Empty)
        lblTSTotal.Visible = True
    End Sub

    ''' <summary>
    ''' Always asks for a receipt; RequestPrintCashReceipt still prints only when Config.PrintToFP
    ''' is on, and the mixed-payment dialog may overwrite the flag.
    ''' </summary>
    Protected Overrides Sub SetPrintReceiptFlag()
        mustPrintReceipt = True
    End Sub

    Protected Overrides Sub RequestPrintCashReceipt()
        If Me.m_operation.Config.PrintToFP Then
            If mustPrintReceipt Then
                PrintCashReceipt()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The base handles the key first. F9 then refreshes the displayed prices and reloads the
    ''' goods, with ReloadAutoCompleteSource off only during that load. The panel's Finish key
    ''' reaches this same path.
    ''' </summary>
    Protected Overrides Sub OnOperationsFormKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        MyBase.OnOperationsFormKeyDown(e)

        Select Case e.KeyCode
            Case Keys.F9
                SetDisplayPriceOut()
                'Зареждане :: Override-нато в TouchScreen да работи
                'Memory leak::При зареждане елементи добавени в Dic да не прегърмят
                m_goods.ReloadAutoCompleteSource = False
                LoadGoods(False)
                m_goods.ReloadAutoCompleteSource = True

        End Select
    End Sub

    ''' <summary>
    ''' Override-ва метода, който се грижи за
    ''' показване на форма за начина на плащане
    ''' </summary>
    Public Overrides Function ShowPaymentDialog(ByRef paymentPrintDoc As Boolean, ByRef printReceipt As Boolean?) As DialogResult
        ' Only the listed countries use MixedPaymentForm; all others fall back to the base dialog.
        ' In this branch the ByRef arguments are left unchanged.
        Select Case m_operation.Config.Country
            Case CommonModule.TCountry.cntRussia, CommonModule.TCountry.cntGreece, CommonModule.TCountry.cntKazakhstan, _
             CommonModule.TCountry.cntMacedonia, CommonModule.TCountry.cntMoldova, CommonModule.TCountry.cntGeorgia, _
             CommonModule.TCountry.cntArmenia, CommonModule.TCountry.cntTajikistan
                Dim payForm As MixedPaymentForm
                payForm = New MixedPaymentForm(m_operation.DatabaseApplication, m_operation.DatabaseReplication, m_operation.Config)
                Busy(True)
                payForm.InitPaymentData(m_operation.TotalSum, m_operation.PartnerID)
                ShowPaymentDialog = payForm.ShowDialog()

                ' Only on OK is the payment table rebuilt for the current total and the dialog's
                ' receipt choice copied into mustPrintReceipt; on cancel neither is touched.
                If ShowPaymentDialog = Windows.Forms.DialogResult.OK Then
                    m_operation.PatchPaymentTable(m_operation.TotalSum, payForm.PaymentsTable)
                    mustPrintReceipt = payForm.PrintReceipt
                End If


                payForm.Dispose()
            Case Else
                ShowPaymentDialog = MyBase.ShowPaymentDialog(paymentPrintDoc, printReceipt)
        End Select
    End Function

    ''' <summary>
    ''' The order matters. Persisted state is loaded before LoadControlsState reads it, and partner
    ''' and object IDs are set before their captions and the goods list are built. Layout is fixed
    ''' before the grid and panel become visible.
    ''' </summary>
    Private Sub TouchScreenForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        Delegates.ShowTouchScreen.Invoke(True)

        dgView.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Bottom
        Me.WindowState = Windows.Forms.FormWindowState.Maximized

        _statePersistency.Load(stateFileName)

        ' Да се намали големината на шрифта
        Dim rectOrig As Rectangle = New Rectangle(pnlTouchScreen.Left, pnlTouchScreen.Top, pnlTouchScreen.Width, pnlTouchScreen.Height)
        ' Съдържанието да е по горния край
        pnlTouchScreen.Location = New System.Drawing.Point(0, 0)
        ' The panel is designed for 1024x768 and is scaled to the form, then divided by the DPI
        ' ratio. For example, width 1024 on a 1280-wide form with ratio 1 gives 1280. The Double
        ' result is converted back to Integer on assignment.
        pnlTouchScreen.Width = pnlTouchScreen.Width / 1024 * Me.Width / DpiXRatio
        pnlTouchScreen.Height = pnlTouchScreen.Height / 768 * Me.Height / DpiYRatio

        ' Only Buttons are rescaled, by the ratio of the new panel size to rectOrig. Size and font
        ' are also divided by the DPI ratio, but positions are not. For example, Left 100 in a
        ' 1024-wide panel grown to 1280 becomes 125. Every button font becomes Bold.
        For Each ctrl As Control In pnlTouchScreen.Controls
            If TypeOf ctrl Is Button Then
                ctrl.Width = ctrl.Width / rectOrig.Width * pnlTouchScreen.Width / DpiXRatio
                ctrl.Height = ctrl.Height / rectOrig.Height * pnlTouchScreen.Height / DpiYRatio
                ctrl.Left = ctrl.Left / rectOrig.Width * pnlTouchScreen.Width
                ctrl.Top = ctrl.Top / rectOrig.Height * pnlTouchScreen.Height
                ctrl.Font = New Font(ctrl.Font.FontFamily, ctrl.Font.Size / rectOrig.Width * pnlTouchScreen.Width / DpiYRatio, FontStyle.Bold)
            End If
        Next

        ' Uses the already scaled Enter and left-arrow buttons, so it must follow the loop. The
        ' label sits 5 px right of Enter, near its vertical middle, and spans to 8 px short of the
        ' left arrow.
        lblTSTotal.Location = New System.Drawing.Point(btnSpecialEnter.Right + 5, btnSpecialEnter.Top + CInt(btnSpecialEnter.Height / 2) - 5)
        lblTSTotal.Size = New System.Drawing.Size(btnSpecialArrowLeft.Left - btnSpecialEnter.Right - 8, lblTSTotal.Height)

        ' Fills PartnerID and ObjectID from saved state, with defaults, before the operator and
        ' captions below use them.
        LoadControlsState()

        m_sale.OperatorID = m_sale.Config.ActiveUserID

        ' With the Operators lock only the operator is filled; with the Objects lock the operator
        ' and location come from the configured object. Any other mode leaves both as they are.
        Dim MyOperatorLock As CommonModule.OperatorLockMode = operatorLock
        Select Case MyOperatorLock
            Case CommonModule.OperatorLockMode.Operators
                m_operation.FillOperator(m_operation.Config.ActiveUserID)
            Case CommonModule.OperatorLockMode.Objects
                m_operation.FillOperatorAndLocation(m_operation.Config.GetObjectID(m_sale.DatabaseApplication, True), m_operation.Config.ActiveUserID)
            Case Else
                ' Нищо, дошло е с различна стойност. OK.
        End Select



        SetSelectedPartner(m_sale.PartnerID)
        SetSelectedObject(m_sale.ObjectID)


        ' Prices must be set before LoadGoods so that the goods list shows the right price column.
        Me.SetDisplayPriceOut()

        Me.LoadGoods()

        restoreInvalidName = False

        ' Cleared first, so countries not matched below leave the language button blank.
        touchLanguage = String.Empty
        btnLanguage.Text = String.Empty
        ' Настройване езика на бутоните
        touchLanguage = m_sale.Config.CultureAbbreviation(False)
        ' Какъв да е текста на дисплей бутона (той има само ролята на бутон,
        ' и дава възможност за друг език)
        Select Case m_operation.Config.Country
            Case CommonModule.TCountry.cntBulgaria
                ' In Bulgaria the keys start in BG even when the culture is EN, and the button
                ' then offers EN. Any other culture keeps its value, and the button stays blank.
                If touchLanguage = "BG" Then
                    btnLanguage.Text = "EN"
                ElseIf touchLanguage = "EN" Then
                    touchLanguage = "BG"
                    btnLanguage.Text = "EN"
                End If
            Case CommonModule.TCountry.cntRussia
                If touchLanguage = "RU" Then
                    btnLanguage.Text = "EN"
                ElseIf touchLanguage = "EN" Then
                    touchLanguage = "RU"
                    btnLanguage.Text = "EN"
                End If
            ' These countries only get an "EN" caption; touchLanguage keeps the culture value, and
            ' SwitchLanguage has no case for them.
            Case CommonModule.TCountry.cntBelarus, CommonModule.TCountry.cntKyrgyzstan, _
             CommonModule.TCountry.cntUkraine, _
             CommonModule.TCountry.cntEstonia, CommonModule.TCountry.cntRomania, _
             CommonModule.TCountry.cntSerbia, CommonModule.TCountry.cntAzerbaijan, _
             CommonModule.TCountry.cntUSA, CommonModule.TCountry.cntUzbekistan, _
             CommonModule.TCountry.cntMongolia, CommonModule.TCountry.cntPhilippines, _
             CommonModule.TCountry.cntIndonesia
                btnLanguage.Text = "EN"
        End Select

        ChangeAlphabet(touchLanguage)

        SetControlsPermissions()

        FocusOnDataGridView()
        ' The grid is placed directly under the scaled panel, and the Resize handler is called by
        ' hand to fill the rest of the form before it is shown.
        dgView.Location = New System.Drawing.Point(dgView.Location.X, pnlTouchScreen.Bottom)
        TouchScreenForm_Resize(sender, e)
        dgView.Visible = True
        pnlTouchScreen.Visible = True
        btnNote2.Text = m_sale.GetResourceString("btnNote.Text")

        ' Attached at the end of Load rather than with Handles, so the selection and dot state are
        ' recorded only for validation after setup.
        AddHandler dgView.CellValidating, AddressOf Me.dgView_CellValidating
    End Sub

    ''' <summary>
    ''' Управлява OnClick-а на алфабет бутоните
    ''' </summary>
    Private Sub btnAlphabet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDigit7.Click, btnDigit6.Click, btnDigit5.Click, btnDigit4.Click, btnDigit9.Click, btnDigit8.Click, btnDigit1.Click, btnDigit0.Click, btnDigit3.Click, btnDigit2.Click, btnDigitDot.Click, btnDigit00.Click, btnSpecialClear.Click, btnSpecialDelete.Click, btnSpecialFinish.Click, btnSpecialReturn.Click, btnSpecialEnter.Click, btnSpecialSpace.Click, btnSpecialArrowDown.Click, btnSpecialArrowLeft.Click, btnSpecialArrowRight.Click, btnSpecialArrowUP.Click, btnAlphabet14.Click, btnAlphabet13.Click, btnAlphabet12.Click, btnAlphabet11.Click, btnAlphabet9.Click, btnAlphabet5.Click, btnAlphabet8.Click, btnAlphabet7.Click, btnAlphabet6.Click, btnAlphabet4.Click, btnAlphabet32.Click, btnAlphabet31.Click, btnAlphabet30.Click, btnAlphabet29.Click, btnAlphabet28.Click, btnAlphabet27.Click, btnAlphabet26.Click, btnAlphabet25.Click, btnAlphabet24.Click, btnAlphabet23.Click, btnAlphabet22.Click, btnAlphabet21.Click, btnAlphabet20.Click, btnAlphabet19.Click, btnAlphabet18.Click, btnAlphabet17.Click, btnAlphabet16.Click, btnAlphabet15.Click, btnAlphabet3.Click, btnAlphabet2.Click, btnAlphabet1.Click, btnAlphabet10.Click
        ' Shared by every panel key. Any exception, for example when there is no current row, ends
        ' the click with nothing sent.
        Try
            Dim b As Boolean
            Dim btn As Button = CType(sender, Button)
            Dim strText As String = String.Empty
            Dim ItemsCount As Double = 1
            Dim str As String = String.Empty

            If Not dgView.CurrentCell Is Nothing Then
                strText = CType(dgView.CurrentCell.Value, String)
            End If

            If btn.Text.Trim <> String.Empty Then
                b = BarCodeDetect(Asc(btn.Text), str)
            End If

            Dim originalName As String = CType(CType(Me.dgView.CurrentRow.DataBoundItem, System.Data.DataRowView)("OriginalName"), String)

            If (b = True) AndAlso (strText.Length >= str.Length) Then
                MINumericParse(strText.Substring(0, strText.Length - str.Length), ItemsCount)
                If ItemsCount = 0 Then
                    ItemsCount = 1
                End If

                If ItemsCount > 100 Then
                    ItemsCount = 100
                End If
            End If

            ' Dispatch uses the first 8 characters of the button name: "btnAlpha" and "btnDigit"
            ' type their caption, and "btnSpeci" goes to the special keys.
            Dim strPrefix As String = btn.Name.Substring(0, 8)

            Select Case strPrefix
                Case "btnAlpha", "btnDigit"
                    ' The grid gets focus first so SendKeys reaches it. The selection saved at the
                    ' last validation is then restored, so the typed text replaces what was
                    ' selected then.
                    dgView.Focus()
                    ' Изчистване на това което е написано в клетката
                    If Not dgView.EditingControl Is Nothing Then
                        If TypeOf dgView.EditingControl Is TextBox Then
                            CType(dgView.EditingControl, TextBox).SelectionStart = currentSelectionStart
                            CType(dgView.EditingControl, TextBox).SelectionLength = currentSelectionLength
                        End If
                    End If

                    Dim textToBeAdded As String = btn.Text

                    ' The saved text ending in "." is re-sent with the new key over the whole cell
                    ' text. This rebuilds the value even if the edit text changed after
                    ' validation.
                    If dotMode Then
                        CType(dgView.EditingControl, TextBox).SelectionStart = 0
                        CType(dgView.EditingControl, TextBox).SelectionLength = CType(dgView.EditingControl, TextBox).Text.Length
                        textToBeAdded = dotText + btn.Text
                    End If

                    ' Прехвърляне на текста в клетката
                    SendKeys.SendWait(textToBeAdded)
                Case "btnSpeci"

                    Select Case btn.Name.ToUpperInvariant
                        Case btnSpecialClear.Name.ToUpperInvariant
                            dgView.Focus()
                            ' Изчистване на това което е написано в клетката
                            If Not dgView.EditingControl Is Nothing Then
                                If TypeOf dgView.EditingControl Is TextBox Then
                                    ' Clear empties the edit control directly, and no keystroke is
                                    ' sent.
                                    CType(dgView.EditingControl, TextBox).Clear()
                                End If
                            End If
                        Case btnSpecialDelete.Name.ToUpperInvariant
                            dgView.Focus()
                            ' Изчистване на това което е написано в клетката
                            If Not dgView.EditingControl Is Nothing Then
                                If TypeOf dgView.EditingControl Is TextBox Then
                                    ' The saved selection is restored before {DEL}, so DEL removes
                                    ' that selection, or the character after the caret when the
                                    ' length is 0.
                                    CType(dgView.EditingControl, TextBox).SelectionStart = currentSelectionStart
                                    CType(dgView.EditingControl, TextBox).SelectionLength = currentSelectionLength
                                End If
                            End If
                            ' Прехвърляне на текста в клетката
                            SendKeys.SendWait("{DEL}")
                        Case btnSpecialFinish.Name.ToUpperInvariant
                            ' Acts like pressing F9 (price refresh and goods reload), with the
                            ' busy state set around it.
                            Busy(True)
                            Me.OnOperationsFormKeyDown(New KeyEventArgs(Keys.F9))
                            Busy(False)
                        Case btnSpecialEnter.Name.ToUpperInvariant, btnSpecialReturn.Name.ToUpperInvariant
                            dgView.Focus()
                            ' Прехвърляне на текста в клетката
                            SendKeys.SendWait("{ENTER}")
                        ' The caret is moved to the end first, so the space is appended instead of
                        ' replacing a selection.
                        Case btnSpecialSpace.Name.ToUpperInvariant
                            dgView.Focus()
                            If Not dgView.EditingControl Is Nothing Then
                                If TypeOf dgView.EditingControl Is TextBox Then
                                    CType(dgView.EditingControl, TextBox).SelectionStart = CType(dgView.EditingControl, TextBox).Text.Length
                                End If
                            End If
                            ' Прехвърляне на текста в клетката
                            SendKeys.SendWait(" ")
                        Case btnSpecialArrowUP.Name.ToUpperInvariant, btnSpecialArrowDown.Name.ToUpperInvariant, btnSpecialArrowLeft.Name.ToUpperInvariant, btnSpecialArrowRight.Name.ToUpperInvariant
                            dgView.Focus()
                            ' Прехвърляне на текста в клетката
                            SendKeys.SendWait("{" + btn.Name.ToUpperInvariant.Substring(btn.Name.ToUpperInvariant.IndexOf("ARROW") + "ARROW".Length) + "}")
                    End Select
            End Select
        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnLanguage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLanguage.Click
        SwitchLanguage()

    End Sub

    ''' <summary>
    ''' Runs on every cell validation while a TextBox is editing. The values it saves are read by
    ''' the next panel key press in btnAlphabet_Click.
    ''' </summary>
    Private Sub dgView_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs)
        If TypeOf dgView.EditingControl Is TextBox Then
            currentSelectionStart = CType(dgView.EditingControl, TextBox).SelectionStart
            currentSelectionLength = CType(dgView.EditingControl, TextBox).SelectionLength

            If CType(dgView.EditingControl, TextBox).Text.EndsWith(".") Then
                dotMode = True
                dotText = CType(dgView.EditingControl, TextBox).Text
            Else
                dotMode = False
                dotText = String.Empty
            End If
        End If
    End Sub

    ''' <summary>
    ''' Nothing is done if the base or a handler cancels the close. stateSaved makes the state file
    ''' be written at most once even if closing runs again.
    ''' </summary>
    Protected Overrides Sub OnFormClosing(ByVal e As FormClosingEventArgs)
        MyBase.OnFormClosing(e)

        If e.Cancel Then Exit Sub

        Delegates.ShowTouchScreen.Invoke(False)

        If Not stateSaved Then
            SaveControlsState()
            stateSaved = True
        End If
    End Sub

    Private Sub TouchScreenForm_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' The grid fills the form below its top edge, leaving 33 px at the bottom and 22 px in
        ' width. On a 1024x768 form with Top 300 it becomes 1002x435.
        dgView.Height = Me.Height - dgView.Top - 33
        dgView.Width = Me.Width - 22
    End Sub

    ''' <summary>
    ''' After the user change the new active user becomes the operator. A positive configured object
    ''' ID switches the form to the Objects lock and refills the operator and location; the captions
    ''' are then refreshed.
    ''' </summary>
    Private Sub btnChangeUser_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChangeUser.Click
        Busy(True)
        Delegates.ActiveUserChange.Invoke()
        m_sale.OperatorID = m_sale.Config.ActiveUserID
        If m_operation.Config.GetObjectID(m_sale.DatabaseApplication, True) > 0 Then
            operatorLock = CommonModule.OperatorLockMode.Objects
            m_operation.FillOperatorAndLocation(m_operation.Config.GetObjectID(m_sale.DatabaseApplication, True), m_operation.Config.ActiveUserID)
        End If
        SetSelectedPartner(m_sale.PartnerID)
        SetSelectedObject(m_sale.ObjectID)
    End Sub

    ''' <summary>
    ''' Partners may change freely until the grid has rows and the first operation row has a GoodID
    ''' above 0. After that the old and new partner must have equal Discount and PriceGroup. For
    ''' example, old discount 5 and new discount 0 is refused with a warning. An old partner ID of 0
    ''' is always allowed.
    ''' </summary>
    Private Function ValidatePartnerChoice(ByVal oldPartnerID As Integer, ByVal newPartnerID As Integer) As Boolean
        If dgView.Rows.GetRowCount(DataGridViewElementStates.None) > 0 AndAlso _
            CInt(m_operation.OperationTable.Rows(0)("GoodID")) > 0 Then
            If oldPartnerID = 0 Then
                Return True
            Else
                ' FindWithGroupChange loads each partner into m_partners.Partner. The old one is
                ' copied first, so after the second call m_partners holds the new partner.
                m_partners.FindWithGroupChange(oldPartnerID)
                Dim oldPartner As CommonModule.TPartner = m_partners.Partner
                m_partners.FindWithGroupChange(newPartnerID)

                If oldPartner.Discount <> m_partners.Partner.Discount OrElse _
                    oldPartner.PriceGroup <> m_partners.Partner.PriceGroup Then
                    MIMessageBox.Show(m_operation.GetResourceString("strCannotChangePartner"), _
                        m_operation.GetResourceString("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, _
                        MIMessageBox.MIMessageBoxIcon.Exclamation)
                    Return False
                End If
            End If
        End If
        Return True
    End Function

    Private Sub lblPartnerCaption_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblPartnerCaption.Click
        Dim partnersForm As New PartnersForm(m_partners, False, True)
        ' Captured before the dialog, because the dialog changes m_partners.Partner; on refusal
        ' Find(lastPartner) puts the previous partner back.
        Dim lastPartner As Integer = m_partners.Partner.ID

        If partnersForm.ShowDialog() = Windows.Forms.DialogResult.OK Then
            If ValidatePartnerChoice(lastPartner, m_partners.Partner.ID) = True Then
                tbPartner.Text = m_partners.Partner.Company
                ' An accepted partner can change the prices, so the locked object data, price
                ' display and goods are reloaded after PartnerID is set.
                m_operation.PartnerID = m_partners.Partner.ID()
                Me.LoadLockedObjectData(m_operation.ObjectID)
                Me.SetDisplayPriceOut()
                Me.LoadGoods()
                dgView.Focus()
                SetSelectedPartner(m_partners.Partner.ID)
            Else
                m_partners.Find(lastPartner)
            End If
        End If

        partnersForm.Dispose()
    End Sub

    Private Sub lblObjectCaption_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblObjectCaption.Click
        Dim tmpForm As New ObjectsForm(m_objects, False, True)
        Dim result As DialogResult

        result = tmpForm.ShowDialog()

        If result = DialogResult.OK Then
            ' A new object also reloads prices and goods. Under the Objects lock the label is
            ' disabled by SetSelectedObject and does not raise Click.
            m_operation.ObjectID = m_objects.Object.ID
            SetSelectedObject(m_objects.Object.ID())
            Me.SetDisplayPriceOut()
            Me.LoadGoods()
        End If

        tmpForm.Dispose()
    End Sub

    Private Sub lblPartnerCaption_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblPartnerCaption.Resize
        ' Keeps the object caption 8 px to the right of the partner caption as the partner text
        ' changes width.
        lblObjectCaption.Left = lblPartnerCaption.Left + lblPartnerCaption.Width + 8
    End Sub

    Private Sub btnNote2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNote2.Click
        btnNote_Click(sender, e)
    End Sub

#Region "Language"
    ''' <summary>
    ''' Toggles only for Bulgaria and Russia: the keys switch between the national language and EN,
    ''' and the button shows the other one. For other countries the same alphabet is simply applied
    ''' again.
    ''' </summary>
    Private Sub SwitchLanguage()
        Select Case m_operation.Config.Country

            Case CommonModule.TCountry.cntBulgaria
                If touchLanguage = "BG" Then
                    touchLanguage = "EN"
                    btnLanguage.Text = "BG"
                ElseIf touchLanguage = "EN" Then
                    touchLanguage = "BG"
                    btnLanguage.Text = "EN"
                End If
            Case CommonModule.TCountry.cntRussia
                If touchLanguage = "RU" Then
                    touchLanguage = "EN"
                    btnLanguage.Text = "RU"
                ElseIf touchLanguage = "EN" Then
                    touchLanguage = "RU"
                    btnLanguage.Text = "EN"
                End If
        End Select

        ChangeAlphabet(touchLanguage)
    End Sub

    ''' <summary>
    ''' Настройва алфабет бутоните за даден език
    ''' </summary>
    ''' <param name="displayLanguage">Езикът на бутоните</param>
    Private Sub ChangeAlphabet(ByVal displayLanguage As String)
        ' Each btnAlphabet button's Tag holds its characters. Index 0 is used for BG and RU, and
        ' index 2 for EN and any other value, so each Tag needs at least 3 characters. A space at
        ' the chosen position hides the button.
        Dim index As Integer
        Select Case displayLanguage
            Case "BG", "RU"
                index = 0
            Case "EN"
                index = 2
            Case Else
                index = 2
        End Select

        For Each ctrl As Control In pnlTouchScreen.Controls
            If TypeOf (ctrl) Is Button Then
                ' The length check keeps Substring(0, 11) from failing on short button names.
                If ctrl.Name.Length >= 11 Then
                    If ctrl.Name.Substring(0, 11) = "btnAlphabet" Then
                        ctrl.Text = ctrl.Tag.ToString.Substring(index, 1)
                        If ctrl.Text = " " Then
                            ctrl.Visible = False
                        Else
                            ctrl.Visible = True
                        End If
                    End If
                End If
            End If
        Next
    End Sub
#End Region

#Region "btnPartner"
    ''' <summary>
    ''' Задава текущия Партньорър 
    ''' </summary>
    ''' <param name="partnerID">Цяло число - стойност на ключът за Партньор </param>
    Private Sub SetSelectedPartner(ByVal partnerID As Integer)
        ' The caption shows the resource text and the company of whatever partner Find leaves in
        ' m_partners.Partner.
        m_partners.Find(partnerID)
        Me.lblPartnerCaption.Text = m_sale.GetResourceString("lblPartnerCaption.Text") + ": " + m_partners.Partner.Company
    End Sub
#End Region

#Region "btnObject"
    Private Sub SetSelectedObject(ByVal objectID As Integer)
        ' Under the Objects lock the object comes from the sale itself and cannot be changed here;
        ' otherwise the ID is looked up in m_objects.
        If (operatorLock = CommonModule.OperatorLockMode.Objects) Then
            Me.lblObjectCaption.Text = m_sale.GetResourceString("lblObjectCaption.Text") + ": " + m_sale.ObjectName
            Me.lblObjectCaption.Enabled = False
        Else
            m_objects.Find(objectID)
            Me.lblObjectCaption.Text = m_sale.GetResourceString("lblObjectCaption.Text") + ": " + m_objects.Object.Name
        End If
    End Sub
#End Region

#Region "Save/Load Controls State"
    ''' <summary>
    ''' Зарежда данни за състоянието на контролите 
    ''' </summary>
    Private Sub LoadControlsState()
        ' The default object is the smallest non-deleted object ID other than 1. If the query
        ' fails or returns no value, minID stays 1. PartnerID defaults to 1 when nothing is saved.
        Dim command As String
        Dim minID As Integer = 1
        command = "SELECT MIN(ID) FROM objects WHERE ID <> 1 AND [Deleted] = 0"
        Try
            minID = CInt(m_sale.DatabaseApplication.ExecuteScalar(command))
        Catch
        End Try

        m_sale.PartnerID = CType(_statePersistency.ReadState("TouchScreen", "PartnerID", 1), Integer)
        m_sale.ObjectID = CType(_statePersistency.ReadState("TouchScreen", "ObjectID", minID), Integer)
    End Sub

    ''' <summary>
    ''' Записва състоянието на контролите
    ''' </summary>
    Private Sub SaveControlsState()
        ' Only the partner and object IDs are kept, under the "TouchScreen" section, and they are
        ' written to stateFileName right away.
        _statePersistency.WriteState("TouchScreen", "PartnerID", m_sale.PartnerID)
        _statePersistency.WriteState("TouchScreen", "ObjectID", m_sale.ObjectID)

        ' Запаметяване на настройките
        _statePersistency.Save(stateFileName)
    End Sub

#End Region

#Region "Permissions"
    ''' <summary>
    ''' Задава достъп до контролите от вътрешното меню, според правата на текущия потребител. 
    ''' </summary>
    Private Sub SetControlsPermissions()
        ' The change-user button stays enabled only if all three menu settings are ptEnabled. The
        ' loop stops at the first one that is not. For example, if mnuEditAdministrate is not
        ' enabled the button is disabled and the third setting is never checked.
        Dim persList() As String = {"mnuEdit", "mnuEditAdministrate", "mnuEditAdminUserChange"}

        For persCnt As Integer = 0 To persList.Length - 1
            btnChangeUser.Enabled = (UserSecurity.Security.GetControlSetting(persList(persCnt)) = PermisionType.ptEnabled)
            If Not btnChangeUser.Enabled Then Exit For
        Next
    End Sub

#End Region

End Class
End Namespace
