' A modal dialog that collects one condition or result value for a price rule. The kind of value
' is fixed by the ValueType given to the constructor. The constructor and the Load handler pick
' the visible panel, captions and size, and for some kinds build controls in code. ValidateData
' and FillData branch on the same formType when OK is pressed. FillData turns the input into text
' in ValueFrom, ValueTo or GoodsInPromotion, using invariant-culture numbers, fixed tokens and
' flag strings, which the caller reads after the dialog returns OK. For the Promotion kind, a
' DataTable bound to dgView holds the chosen goods, added through a barcode scan, a text search or
' the goods picker.
Imports Telbebex.Common.CommonModule
Imports Telbebex.Common
Imports Telbebex.Controls

Namespace Operations.PriceRules
Partial Public Class PriceRulesValueForm

    ''' <summary>
    ''' Main result written by FillData. It stays String.Empty when the From side is left blank or
    ''' OK was never accepted, so callers should read it after the dialog returns OK.
    ''' </summary>
    Public ReadOnly Property ValueFrom() As String
        Get
            Return m_valueFrom
        End Get
    End Property
    Private m_valueFrom As String = String.Empty

    ''' <summary>
    ''' Upper bound of the range kinds, or the address for the Email kind. It is String.Empty when
    ''' that side was left blank.
    ''' </summary>
    Public ReadOnly Property ValueTo() As String
        Get
            Return m_valueTo
        End Get
    End Property
    Private m_valueTo As String = String.Empty


    ''' <summary>
    ''' Filled only by the Promotion branch of FillData. The backing field has no initializer, so it
    ''' is Nothing for every other kind.
    ''' </summary>
    Public ReadOnly Property GoodsInPromotion() As String
        Get
            Return m_goodsInPromotion
        End Get
    End Property

    ''' <summary>
    ''' Set once by either constructor and read by every Select in the form. The constructors,
    ''' SetVisiblePanel, ValidateData and FillData must therefore agree on which controls belong to
    ''' each kind.
    ''' </summary>
    Private formType As PriceRulesEditForm.ValueType

    ''' <summary>
    ''' Backing table of dgView. The Load handler replaces it through InitTable, so the table
    ''' created in a constructor is not the one that ends up bound.
    ''' </summary>
    Private goodsPromotion As DataTable
    ''' <summary>
    ''' Set only by the four-argument constructor. The grid's key handler searches and opens the
    ''' goods picker through it, so the Promotion grid relies on that constructor.
    ''' </summary>
    Private goods As Nomenclatures.Goods

    Private m_goodsInPromotion As String
    ''' <summary>
    ''' Display formats from the caller. InitDataGridView applies them to the PriceOut and Quantity
    ''' columns during Load; the stored numbers keep full precision.
    ''' </summary>
    Private formatQuantityString As String
    Private formatPriceString As String

    ''' <summary>
    ''' Sets up the dialog without a goods source or display formats. Panel visibility is left to
    ''' SetVisiblePanel at Load; this constructor sets only masks, captions and sizes, plus the
    ''' extra controls for AdditionalGoodValue.
    ''' </summary>
    Public Sub New(ByVal type As PriceRulesEditForm.ValueType)
        Me.InitializeComponent()

        formType = type

        ' Sizes are design pixels multiplied by DpiXRatio and DpiYRatio, so the form keeps its
        ' proportions at higher screen scaling.
        Select Case formType
            Case PriceRulesEditForm.ValueType.Hour
                tbValueFrom.Mask = "00:00"
                tbValueFrom.TextAlign = HorizontalAlignment.Center
                tbValueFrom.PromptChar = "_"c
                tbValueTo.Mask = "00:00"
                tbValueTo.TextAlign = HorizontalAlignment.Center
                tbValueTo.PromptChar = "_"c
                lblCaption.Text = Resources.Dictionary.GetResource("strEnterHour")
                Me.Size = New Size(384 * DpiXRatio, 100 * DpiYRatio)
                ' Prefills the whole day, from 00:00 to 23:59, so accepting without edits gives a
                ' range covering every minute.
                tbValueFrom.Text = "00:00"
                tbValueTo.Text = "23:59"
            Case PriceRulesEditForm.ValueType.Date
                ' The Date kind writes to its own caption label, because its inputs sit on
                ' pnValueDate rather than pnValueType1.
                lblDateCaption.Text = Resources.Dictionary.GetResource("strEnterDate")
                Me.Size = New Size(387 * DpiXRatio, 100 * DpiYRatio)
            Case PriceRulesEditForm.ValueType.Duty
                lblCaption.Text = Resources.Dictionary.GetResource("strEnterDuty")
                Me.Size = New Size(387 * DpiXRatio, 100 * DpiYRatio)
            Case PriceRulesEditForm.ValueType.OperationSum
                lblCaption.Text = Resources.Dictionary.GetResource("strEnterOperationsSum")
                Me.Size = New Size(387 * DpiXRatio, 100 * DpiYRatio)
            Case PriceRulesEditForm.ValueType.Turnover
                lblCaption.Text = Resources.Dictionary.GetResource("strEnterTurnover")
                Me.Size = New Size(387 * DpiXRatio, 100 * DpiYRatio)
            Case PriceRulesEditForm.ValueType.Quantity
                lblCaption.Text = Resources.Dictionary.GetResource("strEnterQuantity")
                Me.Size = New Size(387 * DpiXRatio, 100 * DpiYRatio)
            Case PriceRulesEditForm.ValueType.Message
                lblMessage.Text = Resources.Dictionary.GetResource("strEnterMessage")
            Case PriceRulesEditForm.ValueType.Price
                lblPrice.Text = Resources.Dictionary.GetResource("strEnterPrice")
                Me.Size = New Size(387 * DpiXRatio, 148 * DpiYRatio)
            Case PriceRulesEditForm.ValueType.Discount
                lblValue.Text = Resources.Dictionary.GetResource("strEnterDiscount")
                ' NumbersOnly and a nine-character limit narrow what can be typed, while
                ' ValidateData still enforces the -100 to 100 range.
                tbValue.NumbersOnly = True
                tbValue.MaxLength = 9
                Me.Size = New Size(387 * DpiXRatio, 100 * DpiYRatio)
            Case PriceRulesEditForm.ValueType.Promotion
                goodsPromotion = New DataTable("Goods")
                Me.Size = New Size(600 * DpiXRatio, 193 * DpiYRatio)
            Case PriceRulesEditForm.ValueType.UnpaidDocumentsSum
                lblCaption.Text = Resources.Dictionary.GetResource("strUnpaidDocumentsSum")
                Me.Size = New Size(387 * DpiXRatio, 100 * DpiYRatio)
            Case PriceRulesEditForm.ValueType.PurchasePriceIn
                lblCaption.Text = Resources.Dictionary.GetResource("strEnterPurchasePrice")
                Me.Size = New Size(387 * DpiXRatio, 100 * DpiYRatio)
            Case PriceRulesEditForm.ValueType.PriceOut
                lblCaption.Text = Resources.Dictionary.GetResource("strEnterSalePrice")
                Me.Size = New Size(387 * DpiXRatio, 100 * DpiYRatio)
            ' These controls are not in the designer. Seven check boxes and a value box are
            ' created here, and ValidateData and FillData later find them by name through
            ' Controls, so the names used here must match those lookups.
            Case PriceRulesEditForm.ValueType.AdditionalGoodValue
                lblCaption.Text = Resources.Dictionary.GetResource("PriceRulesValueForm.Text")
                Dim posX1 As Integer = 13 * DpiXRatio
                Dim posX2 As Integer = 150 * DpiXRatio
                Dim posY1 As Integer = 9 * DpiYRatio

                Dim posY2 As Integer = 29 * DpiYRatio
                Dim posY3 As Integer = 49 * DpiYRatio

                Dim posY4 As Integer = 69 * DpiYRatio

                ' The layout is two columns of three boxes plus Description below them. The order
                ' of the result flags is fixed separately in FillData and does not depend on these
                ' positions.
                AddAdditionalGoodValueCheckBox(New Point(posX1, posY1), "chbBarcode1", 0, Resources.Dictionary.GetResource("strColumnBarcode1"))
                AddAdditionalGoodValueCheckBox(New Point(posX1, posY2), "chbBarcode2", 1, Resources.Dictionary.GetResource("strColumnBarcode2"))
                AddAdditionalGoodValueCheckBox(New Point(posX1, posY3), "chbBarcode3", 2, Resources.Dictionary.GetResource("strColumnBarcode3"))
                AddAdditionalGoodValueCheckBox(New Point(posX2, posY1), "chbCatalog1", 0, Resources.Dictionary.GetResource("strCatalog1"))
                AddAdditionalGoodValueCheckBox(New Point(posX2, posY2), "chbCatalog2", 1, Resources.Dictionary.GetResource("strCatalog2"))
                AddAdditionalGoodValueCheckBox(New Point(posX2, posY3), "chbCatalog3", 2, Resources.Dictionary.GetResource("strCatalog3"))
                AddAdditionalGoodValueCheckBox(New Point(posX1, posY4), "chbDescription", 6, Resources.Dictionary.GetResource("strDescription"))
                Dim labelAdditionalGoodValue As New MILabel
                labelAdditionalGoodValue.AutoSize = True
                labelAdditionalGoodValue.FlatStyle = System.Windows.Forms.FlatStyle.System
                labelAdditionalGoodValue.Location = New System.Drawing.Point(posX1, 94 * DpiYRatio)
                labelAdditionalGoodValue.Name = "lblAdditionalGoodValue"
                labelAdditionalGoodValue.Size = New System.Drawing.Size(19 * DpiXRatio, 13 * DpiYRatio)
                labelAdditionalGoodValue.TabIndex = 7
                labelAdditionalGoodValue.Text = Resources.Dictionary.GetResource("strValuePriceRules")
                Me.Controls.Add(labelAdditionalGoodValue)
                Dim textboxAdditionalGoodValue As New MITextBox
                ' The value box starts 20 scaled pixels after the measured label text and 3 pixels
                ' above the label, so it lines up whatever the length of the translated label. Its
                ' width is what remains of Me.Width after the OK button and a 13-pixel margin.
                ' Me.Width here is still the width from before the resize below.
                textboxAdditionalGoodValue.Location = New Point(TextRenderer.MeasureText(labelAdditionalGoodValue.Text, labelAdditionalGoodValue.Font).Width + 20 * DpiXRatio, labelAdditionalGoodValue.Location.Y - 3 * DpiYRatio)
                textboxAdditionalGoodValue.Name = "tbAdditionalGoodValue"
                textboxAdditionalGoodValue.Size = New Size(Me.Width - textboxAdditionalGoodValue.Location.X - btnOK.Width - 13 * DpiXRatio, 20 * DpiYRatio)
                textboxAdditionalGoodValue.TabIndex = 8
                textboxAdditionalGoodValue.MaxLength = 500
                Me.Controls.Add(textboxAdditionalGoodValue)
                Me.Size = New Size(387 * DpiXRatio, 150 * DpiYRatio)
        End Select
    End Sub

    ''' <summary>
    ''' Creates one DPI-scaled check box and adds it to the form's own Controls collection, which is
    ''' where the name lookups in ValidateData and FillData search.
    ''' </summary>
    Private Sub AddAdditionalGoodValueCheckBox(ByVal location As Point, ByVal name As String, ByVal tabIndex As Integer, ByVal text As String)
        Dim cb As New MICheckBox
        cb.AutoSize = True
        cb.ImeMode = System.Windows.Forms.ImeMode.NoControl
        cb.Location = location
        cb.Name = name
        cb.Size = New System.Drawing.Size(88 * DpiXRatio, 17 * DpiYRatio)
        cb.TabIndex = tabIndex
        cb.TabStop = True
        cb.Text = text
        cb.UseVisualStyleBackColor = True
        Me.Controls.Add(cb)
    End Sub

    ''' <summary>
    ''' Unlike the first constructor, this one shows each kind's panel immediately. It also stores
    ''' the goods source and the display formats used by the promotion grid. It has no case for
    ''' AdditionalGoodValue, so that kind gets no extra controls when built this way.
    ''' </summary>
    Public Sub New(ByVal type As PriceRulesEditForm.ValueType, ByVal goodsNomenclature As Nomenclatures.Goods, ByVal configQttyFormat As String, ByVal configPriceFormat As String)
        Me.InitializeComponent()
        formType = type

        Select Case formType
            Case PriceRulesEditForm.ValueType.Hour
                pnValueType1.Visible = True
                tbValueFrom.Mask = "00:00"
                tbValueTo.Mask = "00:00"
                lblCaption.Text = Resources.Dictionary.GetResource("strEnterHour")
                Me.Size = New Size(387 * DpiXRatio, 100 * DpiYRatio)
            Case PriceRulesEditForm.ValueType.Date
                pnValueDate.Visible = True
                lblDateCaption.Text = Resources.Dictionary.GetResource("strEnterDate")
                Me.Size = New Size(387 * DpiXRatio, 100 * DpiYRatio)
            Case PriceRulesEditForm.ValueType.Duty
                pnValueType1.Visible = True
                lblCaption.Text = Resources.Dictionary.GetResource("strEnterDuty")
                Me.Size = New Size(387 * DpiXRatio, 100 * DpiYRatio)
            Case PriceRulesEditForm.ValueType.OperationSum
                pnValueType1.Visible = True
                lblCaption.Text = Resources.Dictionary.GetResource("strEnterOperationsSum")
                Me.Size = New Size(387 * DpiXRatio, 100 * DpiYRatio)
            Case PriceRulesEditForm.ValueType.Turnover
                pnValueType1.Visible = True
                lblCaption.Text = Resources.Dictionary.GetResource("strEnterTurnover")
                Me.Size = New Size(387 * DpiXRatio, 100 * DpiYRatio)
            Case PriceRulesEditForm.ValueType.Quantity
                pnValueType1.Visible = True
                lblCaption.Text = Resources.Dictionary.GetResource("strEnterQuantity")
                Me.Size = New Size(387 * DpiXRatio, 100 * DpiYRatio)
            Case PriceRulesEditForm.ValueType.Message
                pnValueType2.Visible = True
                lblMessage.Text = Resources.Dictionary.GetResource("strEnterMessage")
            Case PriceRulesEditForm.ValueType.Price
                pnPrice.Visible = True
                lblPrice.Text = Resources.Dictionary.GetResource("strEnterPrice")
                Me.Size = New Size(387 * DpiXRatio, 100 * DpiYRatio)
            Case PriceRulesEditForm.ValueType.Discount
                pnValueType3.Visible = True
                lblValue.Text = Resources.Dictionary.GetResource("strEnterDiscount")
                Me.Size = New Size(387 * DpiXRatio, 100 * DpiYRatio)
            Case PriceRulesEditForm.ValueType.Email
                pnValueType4.Visible = True
            Case PriceRulesEditForm.ValueType.Promotion
                dgView.Visible = True
                goodsPromotion = New DataTable("Goods")
                Me.Size = New Size(600 * DpiXRatio, 193 * DpiYRatio)
            Case PriceRulesEditForm.ValueType.UnpaidDocumentsSum
                pnValueType1.Visible = True
                lblCaption.Text = Resources.Dictionary.GetResource("strUnpaidDocumentsSum")
                Me.Size = New Size(387 * DpiXRatio, 100 * DpiYRatio)
            Case PriceRulesEditForm.ValueType.PurchasePriceIn
                pnValueType1.Visible = True
                lblCaption.Text = Resources.Dictionary.GetResource("strEnterPurchasePrice")
                Me.Size = New Size(387 * DpiXRatio, 100 * DpiYRatio)
            Case PriceRulesEditForm.ValueType.PriceOut
                pnValueType1.Visible = True
                lblCaption.Text = Resources.Dictionary.GetResource("strEnterSalePrice")
                Me.Size = New Size(387 * DpiXRatio, 100 * DpiYRatio)
        End Select

        ' Stored after the Select, so they are set for every kind. InitDataGridView reads the
        ' formats at Load, which runs after this constructor has finished.
        goods = goodsNomenclature
        Me.formatQuantityString = configQttyFormat
        Me.formatPriceString = configPriceFormat

    End Sub

    ''' <summary>
    ''' On a bad value it warns, focuses the offending control and returns False, which keeps the
    ''' dialog open. A True result lets btnOK_Click call FillData, whose Parse calls rely on the
    ''' TryParse checks made here.
    ''' </summary>
    Private Function ValidateData() As Boolean
        Dim nVal As Double

        Select Case formType
            Case PriceRulesEditForm.ValueType.Hour
                ' The input is rejected only when both masks are incomplete, so one complete side
                ' is enough to pass.
                If Not tbValueFrom.MaskCompleted And Not tbValueTo.MaskCompleted Then
                    MIMessageBox.Show(Resources.Dictionary.GetResource("strValueError"), Resources.Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                    tbValueFrom.Focus()
                    Return False
                End If
            Case PriceRulesEditForm.ValueType.Date
                ' Passes when at least one date is set. An open-ended range leaves the other side
                ' at String.Empty in FillData.
                If tbDateTo.Text.Trim = String.Empty And tbDateFrom.Text.Trim = String.Empty Then
                    MIMessageBox.Show(Resources.Dictionary.GetResource("strValueError"), Resources.Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                    tbDateFrom.Focus()
                    Return False
                End If
            Case PriceRulesEditForm.ValueType.OperationSum, PriceRulesEditForm.ValueType.Turnover, PriceRulesEditForm.ValueType.Quantity, PriceRulesEditForm.ValueType.Duty, PriceRulesEditForm.ValueType.UnpaidDocumentsSum _
             , PriceRulesEditForm.ValueType.PurchasePriceIn, PriceRulesEditForm.ValueType.PriceOut
                ' Fails when both sides are blank, or when From is filled but is not a number in
                ' the current culture. For example, From blank and To "50" passes, and FillData
                ' then sets only ValueTo.
                If (tbValueFrom.Text.Trim = String.Empty And tbValueTo.Text.Trim = String.Empty) OrElse (tbValueFrom.Text.Trim <> String.Empty And (Not Double.TryParse(tbValueFrom.Text.Trim, nVal))) Then
                    MIMessageBox.Show(Resources.Dictionary.GetResource("strValueError"), Resources.Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                    tbValueFrom.Focus()
                    Return False
                End If
                ' The To side is checked separately so that focus lands on the box that actually
                ' failed.
                If tbValueTo.Text.Trim <> String.Empty AndAlso Not Double.TryParse(tbValueTo.Text.Trim, nVal) Then
                    MIMessageBox.Show(Resources.Dictionary.GetResource("strValueError"), Resources.Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                    tbValueTo.Focus()
                    Return False
                End If
            Case PriceRulesEditForm.ValueType.Message
                If tbMessage.Text.Trim = String.Empty Then
                    MIMessageBox.Show(Resources.Dictionary.GetResource("strValueError"), Resources.Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                    tbMessage.Focus()
                    Return False
                End If
            Case PriceRulesEditForm.ValueType.Discount
                Dim nValue As Double
                ' Accepts only a number from -100 to 100 inclusive: "-15" passes and "150" fails.
                ' This branch returns at once in both cases.
                If Not IsNullOrWhiteSpace(tbValue.Text) AndAlso Double.TryParse(tbValue.Text.Trim(), nValue) AndAlso nValue >= -100 AndAlso nValue <= 100 Then
                    Return True
                Else
                    MIMessageBox.Show(Resources.Dictionary.GetResource("strValueError"), Resources.Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                    tbValue.Focus()
                    Return False
                End If
            Case PriceRulesEditForm.ValueType.Price
                ' The same radio button picks the branch here and in FillData. A literal price
                ' must parse as a number. In formula mode only the operand is checked, not the
                ' price source.
                If rdbByValue.Checked Then
                    If tbPrice.Text.Trim = String.Empty OrElse Not Double.TryParse(tbPrice.Text.Trim, nVal) Then
                        MIMessageBox.Show(Resources.Dictionary.GetResource("strValueError"), Resources.Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                        tbPrice.Focus()
                        Return False
                    End If
                Else
                    Dim operand As Double
                    If tbPriceOperand.Text.Trim = String.Empty OrElse Not Double.TryParse(tbPriceOperand.Text.Trim, operand) Then
                        MIMessageBox.Show(Resources.Dictionary.GetResource("strValueError"), Resources.Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                        tbPriceOperand.Focus()
                        Return False
                    End If
                End If
            Case PriceRulesEditForm.ValueType.Email
                ' The address is only checked for being non-blank; its format is not inspected.
                If tbEmail.Text.Trim = String.Empty Then   'проверка за email
                    MIMessageBox.Show(Resources.Dictionary.GetResource("strEmailError"), Resources.Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                    tbEmail.Focus()
                    Return False
                End If

                If tbBody.Text.Trim = String.Empty Then   'проверка за съобщение
                    MIMessageBox.Show(Resources.Dictionary.GetResource("strEmailBodyError"), Resources.Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                    tbBody.Focus()
                    Return False
                End If
            Case PriceRulesEditForm.ValueType.Promotion
                ' An ID of 0 is the column default for a row with no good chosen, so an unfilled
                ' first grid row blocks OK.
                If CInt(goodsPromotion.Rows(0)("ID")) = 0 Then
                    MIMessageBox.Show(Resources.Dictionary.GetResource("strValueError"), Resources.Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                    dgView.Focus()
                    Return False
                End If
            Case PriceRulesEditForm.ValueType.WeekDay
                ' No warning is shown for this kind; the dialog simply stays open until at least
                ' one day is checked.
                Return chbMonday.Checked Or chbTuesday.Checked Or chbWednesday.Checked Or chbThursday.Checked Or chbFriday.Checked Or chbSaturday.Checked Or chbSunday.Checked
            Case PriceRulesEditForm.ValueType.AdditionalGoodValue
                ' With no field selected, the dialog is cancelled through btnCancel instead of
                ' showing a warning, and returning False keeps FillData from running.
                If Not DirectCast(Controls("chbBarcode1"), MICheckBox).Checked AndAlso
                    Not DirectCast(Controls("chbBarcode2"), MICheckBox).Checked AndAlso
                    Not DirectCast(Controls("chbBarcode3"), MICheckBox).Checked AndAlso
                    Not DirectCast(Controls("chbCatalog1"), MICheckBox).Checked AndAlso
                    Not DirectCast(Controls("chbCatalog2"), MICheckBox).Checked AndAlso
                    Not DirectCast(Controls("chbCatalog3"), MICheckBox).Checked AndAlso
                    Not DirectCast(Controls("chbDescription"), MICheckBox).Checked Then
                    btnCancel.PerformClick()
                    Return False
                End If

                ' Found by the name given to it in the first constructor.
                Dim tbAdditional As MITextBox = DirectCast(Controls("tbAdditionalGoodValue"), MITextBox)
                If IsNullOrWhiteSpace(tbAdditional.Text) Then
                    MIMessageBox.Show(Resources.Dictionary.GetResource("strValueError"), Resources.Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                    tbAdditional.Focus()
                    Return False
                End If
        End Select

        Return True
    End Function

    ''' <summary>
    ''' Writes the results for formType into the fields behind the public properties. It runs only
    ''' after ValidateData has passed.
    ''' </summary>
    Private Sub FillData()
        Select Case formType
            Case PriceRulesEditForm.ValueType.Hour
                ' Comparing with a lone ":" keeps an empty masked box from being stored, so that
                ' side stays String.Empty; "08:30" is stored as typed.
                If tbValueFrom.Text.Trim() <> ":" Then m_valueFrom = tbValueFrom.Text.Trim()
                If tbValueTo.Text.Trim() <> ":" Then m_valueTo = tbValueTo.Text.Trim()
            Case PriceRulesEditForm.ValueType.Date
                ' The stored date comes from Tag, the DateTime that LoadDate put there, not from
                ' the displayed text. It is written as day.month.year, so day 5 of month 3 becomes
                ' "05.03." followed by the four-digit year.
                If tbDateFrom.Text.Trim() <> "" Then m_valueFrom = CDate(tbDateFrom.Tag).ToString("dd.MM.yyyy").Trim()
                If tbDateTo.Text.Trim() <> "" Then m_valueTo = CDate(tbDateTo.Tag).ToString("dd.MM.yyyy").Trim()
            Case PriceRulesEditForm.ValueType.Message
                ' Message text goes into ValueFrom only; ValueTo is left unchanged.
                m_valueFrom = tbMessage.Text.Trim()
            Case PriceRulesEditForm.ValueType.OperationSum, PriceRulesEditForm.ValueType.Turnover, PriceRulesEditForm.ValueType.Quantity, PriceRulesEditForm.ValueType.Duty, PriceRulesEditForm.ValueType.UnpaidDocumentsSum _
             , PriceRulesEditForm.ValueType.PurchasePriceIn, PriceRulesEditForm.ValueType.PriceOut
                ' The number is parsed with the current culture, as ValidateData checked it.
                ' The Double result is stored as text with a "." decimal, as the rule's calculator reads it.
                If tbValueFrom.Text.Trim() <> String.Empty Then m_valueFrom = Double.Parse(tbValueFrom.Text.Trim()).ToString(Globalization.CultureInfo.InvariantCulture)
                If tbValueTo.Text.Trim <> String.Empty Then m_valueTo = Double.Parse(tbValueTo.Text.Trim()).ToString(Globalization.CultureInfo.InvariantCulture)
            Case PriceRulesEditForm.ValueType.Discount
                ' Stored with a "." decimal separator, so "-15,5" typed under a comma culture is
                ' stored as "-15.5".
                If tbValue.Text.Trim() <> String.Empty Then m_valueFrom = Double.Parse(tbValue.Text.Trim()).ToString(Globalization.CultureInfo.InvariantCulture)
            Case PriceRulesEditForm.ValueType.Price
                If rdbByValue.Checked Then
                    If tbPrice.Text.Trim() <> String.Empty Then m_valueFrom = Double.Parse(tbPrice.Text.Trim()).ToString(Globalization.CultureInfo.InvariantCulture)
                Else
                    ' Each combo index maps to the token at the same position in
                    ' FillPriceGroupCombo's list. Adding or reordering combo items needs the same
                    ' change here. Any index outside 0 to 12 throws.
                    Select Case cmbPrice.SelectedIndex
                        Case 0
                            m_valueFrom = "lastsaleprc"
                        Case 1
                            m_valueFrom = "goodprcout01"
                        Case 2
                            m_valueFrom = "goodprcout02"
                        Case 3
                            m_valueFrom = "goodprcout03"
                        Case 4
                            m_valueFrom = "goodprcout04"
                        Case 5
                            m_valueFrom = "goodprcout05"
                        Case 6
                            m_valueFrom = "goodprcout06"
                        Case 7
                            m_valueFrom = "goodprcout07"
                        Case 8
                            m_valueFrom = "goodprcout08"
                        Case 9
                            m_valueFrom = "goodprcout09"
                        Case 10
                            m_valueFrom = "goodprcout10"
                        Case 11
                            m_valueFrom = "goodprcin"
                        Case 12
                            m_valueFrom = "price"
                        Case Else
                            Throw New Exception("Unhandled comboitem's value in price rules.")
                    End Select

                    ' The operand text is converted to Double implicitly, using the current
                    ' culture, which is the same culture TryParse used in ValidateData.
                    Dim operand As Double = tbPriceOperand.Text.Trim()
                    ' A multiplication by 1 is left out, so the default operator with operand 1
                    ' gives only the token, such as "price". Index 1 with "+" and 2.5 gives
                    ' "goodprcout01 + 2.5". Any operator index other than 0 to 2 falls to
                    ' division.
                    If (cmbPriceOperator.SelectedIndex <> 2) Or (operand <> 1) Then
                        Select Case cmbPriceOperator.SelectedIndex
                            Case 0
                                m_valueFrom &= " + "
                            Case 1
                                m_valueFrom &= " - "
                            Case 2
                                m_valueFrom &= " * "
                            Case Else
                                m_valueFrom &= " / "
                        End Select
                        m_valueFrom &= operand.ToString(Globalization.CultureInfo.InvariantCulture)
                    End If

                    Exit Sub
                End If
            Case PriceRulesEditForm.ValueType.Email
                ' The body goes to ValueFrom and the address to ValueTo, so callers must read them
                ' in that order.
                m_valueFrom = tbBody.Text.Trim
                m_valueTo = tbEmail.Text.Trim
            Case PriceRulesEditForm.ValueType.Promotion
                ' Each chosen good becomes "ID;Quantity;PriceOut" with invariant-culture numbers,
                ' and the entries are joined by "|". Rows with ID 0 are skipped and the final "|"
                ' is cut. For example, rows (12, 2, 3.5), an unfilled row and (40, 1, 10) give
                ' "12;2;3.5|40;1;10".
                m_goodsInPromotion = String.Empty

                For Each currRow As DataRow In goodsPromotion.Rows
                    If CInt(currRow("ID")) <> 0 Then
                        m_goodsInPromotion &= CStr(currRow("ID")) & ";" & CDbl(currRow("Quantity")).ToString(Globalization.CultureInfo.InvariantCulture) & ";" & CDbl(currRow("PriceOut")).ToString(Globalization.CultureInfo.InvariantCulture) & "|"
                    End If
                Next
                m_goodsInPromotion = m_goodsInPromotion.Substring(0, m_goodsInPromotion.Length - 1)
            Case PriceRulesEditForm.ValueType.WeekDay
                ' Builds seven 0/1 characters from Monday to Sunday, so Monday and Friday checked
                ' give "1000100".
                Dim weekDayString As String = String.Empty
                If chbMonday.Checked Then
                    weekDayString &= "1"
                Else
                    weekDayString &= "0"
                End If

                If chbTuesday.Checked Then
                    weekDayString &= "1"
                Else
                    weekDayString &= "0"
                End If

                If chbWednesday.Checked Then
                    weekDayString &= "1"
                Else
                    weekDayString &= "0"
                End If

                If chbThursday.Checked Then
                    weekDayString &= "1"
                Else
                    weekDayString &= "0"
                End If

                If chbFriday.Checked Then
                    weekDayString &= "1"
                Else
                    weekDayString &= "0"
                End If

                If chbSaturday.Checked Then
                    weekDayString &= "1"
                Else
                    weekDayString &= "0"
                End If

                If chbSunday.Checked Then
                    weekDayString &= "1"
                Else
                    weekDayString &= "0"
                End If

                m_valueFrom = weekDayString

            Case PriceRulesEditForm.ValueType.AdditionalGoodValue
                ' Seven flags in the order Barcode1 to Barcode3, Catalog1 to Catalog3,
                ' Description, then ";" and the trimmed value. For example, Barcode2 and
                ' Description checked with "red" give "0100001;red". Only the first ";" separates
                ' flags from value, since the value is appended as typed.
                Dim fieldFlags As String

                If DirectCast(Controls("chbBarcode1"), MICheckBox).Checked Then
                    fieldFlags = "1"
                Else
                    fieldFlags = "0"
                End If
                If DirectCast(Controls("chbBarcode2"), MICheckBox).Checked Then
                    fieldFlags &= "1"
                Else
                    fieldFlags &= "0"
                End If
                If DirectCast(Controls("chbBarcode3"), MICheckBox).Checked Then
                    fieldFlags &= "1"
                Else
                    fieldFlags &= "0"
                End If
                If DirectCast(Controls("chbCatalog1"), MICheckBox).Checked Then
                    fieldFlags &= "1"
                Else
                    fieldFlags &= "0"
                End If
                If DirectCast(Controls("chbCatalog2"), MICheckBox).Checked Then
                    fieldFlags &= "1"
                Else
                    fieldFlags &= "0"
                End If
                If DirectCast(Controls("chbCatalog3"), MICheckBox).Checked Then
                    fieldFlags &= "1"
                Else
                    fieldFlags &= "0"
                End If
                If DirectCast(Controls("chbDescription"), MICheckBox).Checked Then
                    fieldFlags &= "1"
                Else
                    fieldFlags &= "0"
                End If

                m_valueFrom = fieldFlags & ";" & DirectCast(Controls("tbAdditionalGoodValue"), MITextBox).Text.Trim
        End Select
    End Sub

#Region "Goods for promotion datagridview"

    ''' <summary>
    ''' Rebuilds goodsPromotion as the grid's backing table. RowNumber counts up from 1 and serves
    ''' as the row key for the duplicate checks. Every other column has a default, so a row added
    ''' with no values is a blank row with ID 0. The method ends by adding that first blank row.
    ''' </summary>
    Private Sub InitTable()
        goodsPromotion = New DataTable("Style")
        goodsPromotion.Columns.Clear()

        Dim rowNumberColumn As New DataColumn("RowNumber", GetType(Integer))
        rowNumberColumn.AutoIncrement = True
        rowNumberColumn.AutoIncrementSeed = 1
        rowNumberColumn.AutoIncrementStep = 1
        rowNumberColumn.ReadOnly = True
        goodsPromotion.Columns.Add(rowNumberColumn)

        Dim idColumn As New DataColumn("ID", GetType(Integer))
        idColumn.DefaultValue = 0
        goodsPromotion.Columns.Add(idColumn)

        Dim nameColumn As New DataColumn("Name", GetType(String))
        nameColumn.DefaultValue = " "
        goodsPromotion.Columns.Add(nameColumn)

        Dim originalGoodNameColumn As New DataColumn("OriginalGoodName", GetType(String))
        originalGoodNameColumn.DefaultValue = " "
        goodsPromotion.Columns.Add(originalGoodNameColumn)

        Dim measureColumn As New DataColumn("Measure", GetType(String))
        measureColumn.DefaultValue = Resources.Dictionary.GetResource("strMeasureNumber")
        goodsPromotion.Columns.Add(measureColumn)

        Dim ratioColumn As New DataColumn("Ratio", GetType(Double))
        ratioColumn.DefaultValue = 0
        goodsPromotion.Columns.Add(ratioColumn)

        Dim quantityColumn As New DataColumn("Quantity", GetType(Double))
        quantityColumn.DefaultValue = 0
        goodsPromotion.Columns.Add(quantityColumn)

        Dim priceInColumn As New DataColumn("PriceIn", GetType(Double))
        priceInColumn.DefaultValue = 0
        goodsPromotion.Columns.Add(priceInColumn)

        Dim priceOutColumn As New DataColumn("PriceOut", GetType(Double))
        priceOutColumn.DefaultValue = 0
        goodsPromotion.Columns.Add(priceOutColumn)

        ' PaintDuplicate drives the red text in dgView_CellFormatting. PriceDisparity only
        ' receives its default value in this form.
        Dim paintDuplicateColumn As New DataColumn("PaintDuplicate", GetType(Boolean))
        paintDuplicateColumn.DefaultValue = False
        goodsPromotion.Columns.Add(paintDuplicateColumn)

        Dim priceDisparityColumn As New DataColumn("PriceDisparity", GetType(Boolean))
        priceDisparityColumn.DefaultValue = False
        goodsPromotion.Columns.Add(priceDisparityColumn)

        AddEmptyRow()

    End Sub

    ''' <summary>
    ''' Adds a row made only of column defaults, with the next RowNumber. Its ID of 0 marks it as
    ''' not yet holding a good, which ValidateData and FillData both test.
    ''' </summary>
    Private Sub AddEmptyRow()
        goodsPromotion.Rows.Add()
    End Sub

    ''' <summary>
    ''' Each column is named after the table column it shows, and those names are what FocusOnCell,
    ''' DisableInvalidRow and the key handlers look up. The FillWeight values give Name twice the
    ''' weight of each numeric column. DataSource is set only after the columns exist.
    ''' </summary>
    Private Sub InitDataGridView()
        Dim colName As DataGridViewColumn = New MIDataGridViewOperationsTextBoxColumn
        colName.HeaderText = Resources.Dictionary.GetResource("strSortItem")
        colName.DataPropertyName = "Name"
        colName.Name = "Name"
        colName.FillWeight = 50.0F
        dgView.Columns.Add(colName)

        Dim colPriceOut As DataGridViewColumn = New MIDataGridViewTextBoxColumn(True)
        colPriceOut.HeaderText = Resources.Dictionary.GetResource("strColumnPriceOut")
        colPriceOut.DataPropertyName = "PriceOut"
        colPriceOut.Name = "PriceOut"
        colPriceOut.DefaultCellStyle.Format = formatPriceString
        colPriceOut.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        colPriceOut.FillWeight = 25.0F
        dgView.Columns.Add(colPriceOut)

        Dim colQuantity As DataGridViewColumn = New MIDataGridViewTextBoxColumn(True)
        colQuantity.HeaderText = Resources.Dictionary.GetResource("strSortQtty")
        colQuantity.DataPropertyName = "Quantity"
        colQuantity.Name = "Quantity"
        colQuantity.DefaultCellStyle.Format = formatQuantityString
        colQuantity.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        colQuantity.FillWeight = 25.0F
        dgView.Columns.Add(colQuantity)
        dgView.DataSource = goodsPromotion
    End Sub

    ''' <summary>
    ''' Wraps one good in a list so that both entry points share the row-filling logic below.
    ''' </summary>
    Private Sub AddSelectedGoods(ByVal goodToAdd As CommonModule.TGood, ByVal qtty As Double)
        Dim goodsList As New ArrayList
        goodsList.Add(goodToAdd)
        AddSelectedGoods(goodsList, qtty)
    End Sub

    ''' <summary>
    ''' Writes the goods into consecutive rows starting at the grid's current row. Existing rows are
    ''' overwritten and new rows are appended past the end, each with the same quantity, a ratio of
    ''' 1 and PriceOut2 as its price. For example, with the cursor on the last of three rows and two
    ''' goods chosen, row three is overwritten and a fourth row is added.
    ''' </summary>
    Private Sub AddSelectedGoods(ByVal goodsRows As ArrayList, Optional ByVal qtty As Double = 0)
        Dim data As New OperationData
        Dim currentRowIndex As Integer = dgView.CurrentRow.Index
        Dim curGoodRow As DataRow
        ' RowNumber of the row that was current when the call began, used to exclude that row from
        ' the duplicate check for overwritten rows.
        Dim tempIndex As Integer = goodsPromotion.Rows(currentRowIndex)("RowNumber")
        For Each currGood As CommonModule.TGood In goodsRows
            If currentRowIndex <= goodsPromotion.Rows.Count - 1 Then
                goodsPromotion.Rows(currentRowIndex).BeginEdit()
                goodsPromotion.Rows(currentRowIndex)("ID") = currGood.ID
                goodsPromotion.Rows(currentRowIndex)("Name") = currGood.Name
                goodsPromotion.Rows(currentRowIndex)("OriginalGoodName") = currGood.Name
                goodsPromotion.Rows(currentRowIndex)("Measure") = currGood.Measure1
                goodsPromotion.Rows(currentRowIndex)("Ratio") = 1
                goodsPromotion.Rows(currentRowIndex)("Quantity") = qtty
                goodsPromotion.Rows(currentRowIndex)("PriceIn") = currGood.PriceIn
                goodsPromotion.Rows(currentRowIndex)("PriceOut") = currGood.PriceOut2
                ' Excluding that row number keeps the row being overwritten from counting as its
                ' own duplicate.
                goodsPromotion.Rows(currentRowIndex)("PaintDuplicate") = CheckForDuplicatedGoods(currGood.ID, tempIndex)
                goodsPromotion.Rows(currentRowIndex).EndEdit()
            Else
                curGoodRow = goodsPromotion.NewRow()
                curGoodRow("ID") = currGood.ID
                curGoodRow("Name") = currGood.Name
                curGoodRow("OriginalGoodName") = currGood.Name
                curGoodRow("Measure") = currGood.Measure1
                curGoodRow("Ratio") = 1
                curGoodRow("Quantity") = qtty
                curGoodRow("PriceIn") = currGood.PriceIn
                curGoodRow("PriceOut") = currGood.PriceOut2
                ' An appended row is checked before it is added, so any existing row with the same
                ' ID marks it red. The earlier row keeps its own flag unchanged.
                curGoodRow("PaintDuplicate") = CheckForDuplicatedGoods(currGood.ID)
                goodsPromotion.Rows.Add(curGoodRow)
            End If
            currentRowIndex += 1
        Next
        ' After filling, editing moves to the Quantity cell of the starting row and new rows are
        ' allowed again. The read-only states saved by DisableInvalidRow are then put back on that
        ' row.
        FocusOnCell("Quantity")
        dgView.AllowNewRow = True
        RestoreInvalidRow()
    End Sub

    ''' <summary>
    ''' Keeps the current row, moves to the named column and opens its editor. BeginEdit(False)
    ''' leaves the text unselected.
    ''' </summary>
    Private Sub FocusOnCell(ByVal colName As String)
        dgView.CurrentCell = dgView.Rows(dgView.CurrentRow.Index).Cells(colName)
        dgView.CurrentCell.Selected = True
        dgView.BeginEdit(False)
    End Sub

    ''' <summary>
    ''' Locks every cell of the last grid row except Name, saving each cell's previous ReadOnly
    ''' value in its Tag. A new row can therefore only be filled by choosing a good, and
    ''' RestoreInvalidRow reads the saved Tags back.
    ''' </summary>
    Private Sub DisableInvalidRow()
        For i As Integer = 0 To dgView.Columns.Count - 1
            If dgView.Columns("Name").Index <> i Then
                Dim invalidCell As DataGridViewCell = dgView.Rows(dgView.Rows.Count - 1).Cells(i)
                invalidCell.Tag = invalidCell.ReadOnly
                invalidCell.ReadOnly = True
            End If
        Next
    End Sub

    ''' <summary>
    ''' Only cells with a saved Tag are changed, so cells that were never locked keep their state.
    ''' It works on the current row, which after AddSelectedGoods is the row where the fill started.
    ''' </summary>
    Private Sub RestoreInvalidRow()
        Dim invalidCell As DataGridViewCell
        For i As Integer = 0 To dgView.Columns.Count - 1
            invalidCell = dgView.CurrentRow.Cells(i)
            If invalidCell.Tag IsNot Nothing Then
                invalidCell.ReadOnly = CBool(invalidCell.Tag)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns True when any row already holds this ID. It is called before the new row is added,
    ''' so that row cannot match itself. goodID is an Integer, so the filter text is a plain
    ''' integer.
    ''' </summary>
    Private Function CheckForDuplicatedGoods(ByVal goodID As Integer) As Boolean
        Dim viewGoods As New DataView(goodsPromotion)
        viewGoods.RowFilter = "ID = " & goodID
        Dim result As Boolean = viewGoods.Count > 0
        viewGoods.Dispose()
        Return result
    End Function

    ''' <summary>
    ''' Same test, ignoring the row with the given RowNumber. For example, with rows numbered 1 and
    ''' 3 both holding ID 12, ID 12 and exceptRowNumber 1 return True because of row 3.
    ''' </summary>
    Private Function CheckForDuplicatedGoods(ByVal goodID As Integer, ByVal exceptRowNumber As Integer) As Boolean
        Dim viewGoods As New DataView(goodsPromotion)
        viewGoods.RowFilter = "(RowNumber <> " & exceptRowNumber & ") AND (ID = " & goodID & ")"
        Dim result As Boolean = viewGoods.Count > 0
        viewGoods.Dispose()
        Return result
    End Function

#End Region

#Region "User Input Validation And Processing"

    ''' <summary>
    ''' Expects a ":" in any non-empty input, which the "00:00" mask set in each
    ''' constructor provides. Through Val, hours are clamped to 0-23 and minutes to 0-59, so "25:75"
    ''' becomes "23:59". A blank side becomes "00" when the other side has digits. If both sides are
    ''' blank, the result is only the colon and blanks, which FillData treats as no value.
    ''' </summary>
    Private Function ValidateTime(ByVal time As String) As String
        Dim resultTime As String = String.Empty
        If time.Length > 0 Then
            Dim hours As String = time.Substring(0, time.IndexOf(":"))
            Dim minutes As String = time.Substring(time.IndexOf(":") + 1)

            If Val(hours) < 0 Then
                hours = "00"
            End If
            If Val(hours) > 23 Then
                hours = "23"
            End If

            If Val(minutes) < 0 Then
                minutes = "00"
            End If
            If Val(minutes) > 59 Then
                minutes = "59"
            End If
            If minutes.Trim <> String.Empty Or hours.Trim <> String.Empty Then
                If minutes.Trim = String.Empty Then minutes = "00"
                If hours.Trim = String.Empty Then hours = "00"
            End If
            resultTime = hours & ":" & minutes
        End If
        Return resultTime
    End Function

    ''' <summary>
    ''' Opens the calendar modally. On OK, the box shows the calendar's SystemDate text and keeps
    ''' the DateTime in Tag for FillData to format, so Text and Tag change together. Any other
    ''' result leaves both unchanged, and the calendar is disposed either way.
    ''' </summary>
    Private Sub LoadDate(ByRef tbX As MITextBox)
        Dim cal As New Controls.CalendarForm
        cal.ShowDialog()

        If cal.DialogResult = Windows.Forms.DialogResult.OK Then
            tbX.Text = cal.MyCalendar.SystemDate
            tbX.Tag = cal.MyCalendar.Date
            tbX.SelectAll()
        End If

        cal.Dispose()
    End Sub

#End Region

#Region "Objects initializing"

    ''' <summary>
    ''' Runs at Load for both constructors and shows the one panel for formType, including WeekDay,
    ''' which neither constructor handles. The seven day boxes are always cleared, so the WeekDay
    ''' kind starts with no day chosen and OK is blocked until one is checked.
    ''' </summary>
    Private Sub SetVisiblePanel()
        Select Case formType
            Case PriceRulesEditForm.ValueType.Hour, PriceRulesEditForm.ValueType.OperationSum, PriceRulesEditForm.ValueType.Turnover, PriceRulesEditForm.ValueType.Quantity, PriceRulesEditForm.ValueType.Duty,
                PriceRulesEditForm.ValueType.UnpaidDocumentsSum, PriceRulesEditForm.ValueType.PurchasePriceIn, PriceRulesEditForm.ValueType.PriceOut
                pnValueType1.Visible = True
            Case PriceRulesEditForm.ValueType.Date
                pnValueDate.Visible = True
            Case PriceRulesEditForm.ValueType.Message
                pnValueType2.Visible = True
            Case PriceRulesEditForm.ValueType.Discount
                pnValueType3.Visible = True
            Case PriceRulesEditForm.ValueType.Email
                pnValueType4.Visible = True
            Case PriceRulesEditForm.ValueType.Promotion
                dgView.Visible = True
            Case PriceRulesEditForm.ValueType.Price
                pnPrice.Visible = True
            Case PriceRulesEditForm.ValueType.WeekDay
                pnWeekDay.Visible = True
        End Select
        chbMonday.Checked = False
        chbTuesday.Checked = False
        chbWednesday.Checked = False
        chbThursday.Checked = False
        chbFriday.Checked = False
        chbSaturday.Checked = False
        chbSunday.Checked = False
    End Sub

    ''' <summary>
    ''' The item positions must match FillData's index-to-token list: index 0 gives "lastsaleprc", 1
    ''' to 10 give "goodprcout01" to "goodprcout10", 11 gives "goodprcin" and 12 gives "price".
    ''' </summary>
    Private Sub FillPriceGroupCombo()
        With cmbPrice.Items
            .Clear()
            .Add(Resources.Dictionary.GetResource("strPartnerLastSalePrice"))
            .Add(Resources.Dictionary.GetResource("strWholesalePrice"))
            .Add(Resources.Dictionary.GetResource("strRetailPrice"))
            .Add(Resources.Dictionary.GetResource("strPriceGroup2"))
            .Add(Resources.Dictionary.GetResource("strPriceGroup3"))
            .Add(Resources.Dictionary.GetResource("strPriceGroup4"))
            .Add(Resources.Dictionary.GetResource("strPriceGroup5"))
            .Add(Resources.Dictionary.GetResource("strPriceGroup6"))
            .Add(Resources.Dictionary.GetResource("strPriceGroup7"))
            .Add(Resources.Dictionary.GetResource("strPriceGroup8"))
            .Add(Resources.Dictionary.GetResource("strPriceGroup9"))
            .Add(Resources.Dictionary.GetResource("strDeliveryPrice"))
            .Add(Resources.Dictionary.GetResource("strSellingPriceOfTheOperation"))
        End With
        cmbPrice.SelectedIndex = 0

        With cmbPriceOperator.Items
            .Clear()
            .Add(Resources.Dictionary.GetResource("strAritmeticAddition"))
            .Add(Resources.Dictionary.GetResource("strAritmeticSubstraction"))
            .Add(Resources.Dictionary.GetResource("strAritmeticMultiplication"))
            .Add(Resources.Dictionary.GetResource("strAritmeticDivision"))
        End With
        ' Multiplication is preselected, so with an operand of 1 FillData stores the bare price
        ' token.
        cmbPriceOperator.SelectedIndex = 2
    End Sub

#End Region

#Region "Controls Events"

    ''' <summary>
    ''' Setting DialogResult closes a form shown modally, so the results are filled before it
    ''' closes. If ValidateData fails, nothing is set and the form stays open.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        If ValidateData() Then
            FillData()
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If
    End Sub

    ''' <summary>
    ''' The order matters: InitTable builds the table that InitDataGridView binds. The grid is set
    ''' up for every kind, although only Promotion shows it.
    ''' </summary>
    Private Sub PriceRulesValueForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        InitTable()
        InitDataGridView()
        SetVisiblePanel()
        FillPriceGroupCombo()
        cmbPriceOperator.Size = New Size(187, 20)
    End Sub

    ''' <summary>
    ''' When the grid asks for a new row, one blank row is added to the table and further new rows
    ''' are turned off. Its cells other than Name are locked until AddSelectedGoods fills the row.
    ''' </summary>
    Private Sub dgView_AddNewRow(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgView.AddNewRow
        AddEmptyRow()
        dgView.AllowNewRow = False
        DisableInvalidRow()
    End Sub

    ''' <summary>
    ''' Every cell of a row flagged PaintDuplicate gets red text; the flag is read from the
    ''' DataRowView behind that grid row.
    ''' </summary>
    Private Sub dgView_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles dgView.CellFormatting
        If CBool(DirectCast(dgView.Rows(e.RowIndex).DataBoundItem, DataRowView)("PaintDuplicate")) Then
            e.CellStyle.ForeColor = Color.Red
        End If
    End Sub

    ''' <summary>
    ''' A double-click anywhere is treated as F4, and the key handler ignores it unless the current
    ''' cell is in the Name column.
    ''' </summary>
    Private Sub dgView_CellMouseDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs) Handles dgView.CellMouseDoubleClick
        dgView_OwnKeyDown(sender, New KeyEventArgs(Keys.F4))
    End Sub

    ''' <summary>
    ''' The same handler is removed before it is added each time a Name cell becomes current, so
    ''' repeated visits never stack subscriptions on that cell.
    ''' </summary>
    Private Sub dgView_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgView.CurrentCellChanged
        If dgView.CurrentCell IsNot Nothing AndAlso dgView.Columns("Name").Index = dgView.CurrentCell.ColumnIndex Then
            RemoveHandler DirectCast(dgView.CurrentCell, TextBoxCell).OwnKeyDown, AddressOf dgView_OwnKeyDown
            AddHandler DirectCast(dgView.CurrentCell, TextBoxCell).OwnKeyDown, AddressOf dgView_OwnKeyDown
        End If
    End Sub

    ''' <summary>
    ''' Handling DataError keeps the grid from showing its default error dialog for bad cell input.
    ''' </summary>
    Private Sub dgView_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles dgView.DataError
        e.Cancel = False
    End Sub

    ''' <summary>
    ''' Only keys in the Name column act. Enter resolves the typed text or a scanned barcode to a
    ''' good, and F4 opens the goods picker. Both paths add the result through AddSelectedGoods.
    ''' </summary>
    Private Sub dgView_OwnKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dgView.OwnKeyDown
        If dgView.CurrentCell.ColumnIndex = dgView.Columns("Name").Index Then
            Dim isBarCode As Boolean
            Dim barCode As String = String.Empty
            Dim strQuantity As Double = 1
            Dim editedText As String = String.Empty

            If dgView.EditingControl IsNot Nothing Then
                editedText = dgView.EditingControl.Text
            End If

            ' BarCodeDetect reports whether this keystroke ended a barcode and passes the code
            ' back through barCode.
            isBarCode = CommonModule.BarCodeDetect(e.KeyCode, barCode)

            Select Case e.KeyCode
                Case Keys.Enter
                    If isBarCode Then
                        ' Text typed before the scanned code is read as the quantity: "3" followed
                        ' by a scan gives 3, a prefix of 0 becomes 1, and 250 is capped at 100.
                        ' With no prefix, the starting value of 1 stays.
                        If editedText.Length >= barCode.Length Then
                            MINumericParse(editedText.Substring(0, editedText.Length - barCode.Length), strQuantity)
                            If strQuantity = 0 Then
                                strQuantity = 1
                            ElseIf strQuantity > 100 Then
                                strQuantity = 100
                            End If
                        End If
                    End If

                    If isBarCode Then
                        If goods.FindByBarcode(barCode) Then
                            ' A non-zero WeightQtty on the found good overrides the quantity typed
                            ' before the scan.
                            If goods.Good.WeightQtty <> 0 Then
                                AddSelectedGoods(goods.Good, goods.Good.WeightQtty)
                            Else
                                AddSelectedGoods(goods.Good, strQuantity)
                            End If
                        Else
                            ' An unknown barcode opens the goods picker, and the list overload
                            ' adds the picked goods with quantity 0.
                            Dim goodsFormBC As New Nomenclatures.GoodsForm(goods, True, True)
                            If goodsFormBC.ShowDialog = Windows.Forms.DialogResult.OK Then
                                AddSelectedGoods(goodsFormBC.SelectedNomenclatures)
                            End If
                            goodsFormBC.Dispose()
                        End If
                    Else
                        ' Without a barcode, only an exact match is added directly, with quantity
                        ' 0; any other result opens the picker.
                        If goods.Find(editedText, False) = Nomenclatures.INomenclature.SearchResultsType.Exact Then
                            AddSelectedGoods(goods.Good, 0)
                        Else
                            Dim goodsFormBC As New Nomenclatures.GoodsForm(goods, True, True)
                            If goodsFormBC.ShowDialog = Windows.Forms.DialogResult.OK Then
                                AddSelectedGoods(goodsFormBC.SelectedNomenclatures)
                            End If
                            goodsFormBC.Dispose()
                        End If
                    End If

                    CommonModule.Busy(False)
                    e.Handled = True
                Case Keys.F4
                    CommonModule.Busy(True)
                    ' Find runs first so that the picker opens positioned at the good matching the
                    ' cell's text.
                    goods.Find(dgView.CurrentCell.Value, False)
                    Dim goodsForm As New Nomenclatures.GoodsForm(goods, True, True)

                    If goodsForm.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        AddSelectedGoods(goodsForm.SelectedNomenclatures)
                    End If
                    goodsForm.Dispose()

                    CommonModule.Busy(False)
                    e.Handled = True
            End Select
        End If
    End Sub

    ''' <summary>
    ''' In Date mode every key except F4 is swallowed, so the date text changes only through
    ''' LoadDate and Tag stays in step with it.
    ''' </summary>
    Private Sub tbDateFrom_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbDateFrom.KeyDown
        If formType = PriceRulesEditForm.ValueType.Date Then
            If e.KeyCode = Keys.F4 Then
                LoadDate(tbDateFrom)
            Else
                e.Handled = True
                e.SuppressKeyPress = True
            End If
        End If
    End Sub

    Private Sub tbDateTo_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbDateTo.KeyDown
        If formType = PriceRulesEditForm.ValueType.Date Then
            If e.KeyCode = Keys.F4 Then
                LoadDate(tbDateTo)
            Else
                e.Handled = True
                e.SuppressKeyPress = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Double-clicking opens the calendar in any mode, unlike the key handler, which acts only for
    ''' the Date kind.
    ''' </summary>
    Private Sub tbDateFrom_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbDateFrom.DoubleClick
        LoadDate(tbDateFrom)
    End Sub

    Private Sub tbDateTo_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbDateTo.DoubleClick
        LoadDate(tbDateTo)
    End Sub

    ''' <summary>
    ''' Runs ValidateTime when the box loses focus, so out-of-range parts are corrected before
    ''' ValidateData and FillData read the text.
    ''' </summary>
    Private Sub tbValueFrom_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbValueFrom.LostFocus
        If formType = PriceRulesEditForm.ValueType.Hour Then
            tbValueFrom.Text = ValidateTime(tbValueFrom.Text)
        End If
    End Sub

    Private Sub tbValueTo_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbValueTo.LostFocus
        If formType = PriceRulesEditForm.ValueType.Hour Then
            tbValueTo.Text = ValidateTime(tbValueTo.Text)
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Switches the Price panel between the literal price box and the source, operator and operand
    ''' controls. ValidateData and FillData branch on the same rdbByValue state, so the hidden
    ''' inputs are ignored.
    ''' </summary>
    Private Sub rbPriceValue_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rdbByValue.CheckedChanged
        If rdbByValue.Checked Then
            tbPrice.Visible = True
            cmbPrice.Visible = False
            cmbPriceOperator.Visible = False
            tbPriceOperand.Visible = False
        Else
            tbPrice.Visible = False
            cmbPrice.Visible = True
            cmbPriceOperator.Visible = True
            tbPriceOperand.Visible = True
        End If
    End Sub

End Class
End Namespace
