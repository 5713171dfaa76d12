Imports System.Data.OleDb
Imports System.Windows.Forms.Control
Imports Telbebex.Common.CommonModule
Imports Telbebex.Data
Imports Telbebex.Nomenclatures
Imports Telbebex.Operations.ServiceRSGE
Imports Telbebex.Resources
Imports Telbebex.Security
Imports Telbebex.Controls
Imports Telbebex.Controls.MIMessageBox

Namespace Operations

    Public Class TransferForm

        Inherits OperationsForm

        Private m_transfer As Transfer

        ''' <summary>
        ''' Флаг, указващ че "Обект от" и "Обект към" са равни
        ''' </summary>
        ''' <remarks></remarks>
        Private equalObjectsFlag As Boolean

        Public Sub New(op As Transfer)
            MyBase.New(op)
            ' This call is required by the designer.
            InitializeComponent()

            m_transfer = op
            ' Adds the country-specific RSGE items to the options menu. Load hides them again
            ' afterwards.
            ManagerRSGE.AddContextMenuItem(m_operation.Config.Country, mnuOptionsContext)
        End Sub

        Private Sub TransferForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

            'инициализация на контролите за трансфер
            InitTransferControls()

            'За Унгария, Полша и Литва по подразбиране не е отметка "Вкл.ДДС"
            If (Me.m_operation.Config.Country = TCountry.Hungary _
             Or Me.m_operation.Config.Country = TCountry.Poland _
             Or Me.m_operation.Config.Country = TCountry.Lithuania) _
             AndAlso Me.mnuIncludeVAT.Checked Then
                ' PerformClick goes through the item's Click handler instead of only changing
                ' Checked. It runs only when VAT is currently included.
                Me.mnuIncludeVAT.PerformClick()
            End If

            'Обарботка на потребителските права
            btnOptions.Visible = m_transfer.OperState <> TOperationState.Edit
            ' This hides every context menu item, including the RSGE items the constructor added.
            ' Only the price-out item is shown again below.
            For Each item As MIMenuItem In mnuOptionsContext.MenuItems
                item.Visible = False
            Next
            'visible = true
            Me.mnuTransferPriceOut.Visible = True

            'обаботка на потребителски права със нивото на достъп 'По подразбиране = видим проси != забранен'
            Me.mnuTransferPriceOut.Enabled = UserSecurity.Security.GetControlSetting("mnuOperTransfer" + Me.mnuTransferPriceOut.Name) = 0
        End Sub

        ''' <summary>
        ''' Обработва Double Click събитията на стока и цена, като ги препраща към 
        ''' съответната процедура за обработка на събитието от клавиатурата F4 (лупа)
        ''' </summary>
        ''' <param name="sender">Обект, който е инициирал събитието</param>
        ''' <param name="e">Данни за събитието</param>
        ''' <remarks></remarks>
        Private Sub OperationFields_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles tbObjectFrom.DoubleClick, tbObjectTo.DoubleClick

            ' A double-click behaves like F4, which always opens the object selection dialog.
            Dim key As New KeyEventArgs(Keys.F4)
            If sender Is tbObjectFrom Then
                tbObjectFrom_KeyDown(sender, key)
            ElseIf sender Is tbObjectTo Then
                tbObjectTo_KeyDown(sender, key)
            End If

        End Sub

        ''' <summary>
        ''' Обработва Leave събитията на всички полетата от хедъра на операцията
        ''' </summary>
        ''' <param name="sender">Обект, който е инициирал събитието</param>
        ''' <param name="e">Данни за събитието</param>
        ''' <remarks></remarks>
        Private Sub OperationFields_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles tbObjectFrom.Leave, tbObjectTo.Leave

            ' Header validation runs only when the objects are accepted as different (or the flag
            ' is set) and focus has already moved into the grid. Leaving one header field for
            ' another does not validate the rest.
            If equalObjectsFlag OrElse ValidateObjectsFields() Then
                'проверка на ValidateObjectsFields, само ако курсорът е в таблицата
                If TypeOf (ActiveControl) Is MIDataGridViewOperations Then
                    ValidateOperationFields()
                End If
            End If
        End Sub

        ''' <summary>
        ''' Обработва PreviewKeyDown събитието на всичко текстови полета от хедъра на опеърацията
        ''' </summary>
        ''' <param name="sender">Обект, който е инициирал събитието</param>
        ''' <param name="e">Данни за събитието</param>
        ''' <remarks></remarks>
        Private Sub TextBox_PreviewKeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) _
            Handles tbObjectFrom.PreviewKeyDown, tbObjectTo.PreviewKeyDown

            ' Tab is marked as an input key so that focus does not leave the field before the
            ' lookup. It is then handled exactly like Enter.
            If e.KeyCode = Keys.Tab Then
                'поставя се true, за да може да се хване събитието KeyDown
                e.IsInputKey = True

                ' The sender is matched by control name.
                Select Case CType(sender, MITextBox).Name
                    Case tbObjectFrom.Name
                        tbObjectFrom_KeyDown(sender, New KeyEventArgs(Keys.Enter))
                    Case tbObjectTo.Name
                        tbObjectTo_KeyDown(sender, New KeyEventArgs(Keys.Enter))
                End Select
            End If

        End Sub

        ''' <summary>
        ''' Обработва KeyDown събитито за поле Obekt - "Обект от"
        ''' </summary>
        ''' <param name="sender">tbObjectFrom</param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Private Sub tbObjectFrom_KeyDown(ByVal sender As Object, _
                                         ByVal e As KeyEventArgs) _
            Handles tbObjectFrom.KeyDown

            ' Only the F4 branch assigns this value. Only a non-zero value triggers
            ' RefreshQuantity at the end of the handler, so a choice made with Enter or Tab does
            ' not recalculate there.
            Dim oldObjectId As Integer

            'винаги първо търси, за да попълни обекта, ако обектът е празно поле
            Select Case e.KeyCode
                Case Keys.Down
                    'При натискане на стрелка надолу - фокуса се мести върху поле "Към обект"
                    tbObjectTo.Focus()
                Case Keys.F4
                    Busy(True)
                    'запазване на old object
                    oldObjectId = m_transfer.ObjectID
                    ' This preselects entries matching the typed text for the dialog. The result
                    ' is not checked because the dialog is always shown on F4.
                    m_objects.Find(tbObjectFrom.Text.Trim, False)
                    Dim dlg As New ObjectsForm(m_objects, False, True)
                    'Показва се прозорец за избор на ОБЕКТ
                    If dlg.ShowDialog = Windows.Forms.DialogResult.OK Then

                        ' Ако операцията е изтрита, не прави проверката, защото при отказване
                        ' на повторение старият артикула остава нов и не позволява да бъде изтрита
                        ' или възстановена в списъка =============================================
                        If m_operation.OperState = TOperationState.Copy _
                            OrElse m_operation.OperState = TOperationState.Transformation _
                            OrElse ValidateObjectChoice(oldObjectId, m_objects.Object.ID) Then

                            'изписва името на избраният ОБЕКТ в поле "Обект от"
                            tbObjectFrom.Text = m_objects.Object.Name
                            'Задава надписите на колоните на грида
                            If dgView.Columns.Contains("StoreQuantity") Then
                                ' The header is the resource text, a line break, then the source
                                ' name in brackets, e.g. "<stock text>" over "(Main store)". It is
                                ' set only when the column exists.
                                dgView.Columns("StoreQuantity").HeaderText = _
                                    String.Format("{0}" & Environment.NewLine & "({1})", _
                                                  m_transfer.GetResourceString("strHeaderStoreQtty"), _
                                                  tbObjectFrom.Text)
                            End If

                            m_transfer.ObjectID = m_objects.Object.ID
                            ' SetDisplayPriceOut reads the price group of m_operation.ObjectID.
                            ' LoadGoods then reloads the goods with that price group and the new
                            ' source stock.
                            SetDisplayPriceOut()
                            LoadGoods()
                            tbObjectTo.Focus() 'обаботка на клавиша Down, минава на следващото поле
                        End If
                    End If
                    dlg.Dispose()
                    Busy(False)

                Case Keys.Enter
                    Busy(True)

                    'При натискане на клавиша Enter
                    If m_objects.Find(tbObjectFrom.Text.Trim, False) = Nomenclatures.INomenclature.SearchResultsType.srtOne Then
                        'ако е намерен един обект

                        ' Ако операцията е изтрита, не прави проверката, защото при отказване
                        ' на повторение старият артикула остава нов и не позволява да бъде изтрита
                        ' или възстановена в списъка =============================================
                        If m_operation.OperState = TOperationState.Copy _
                            OrElse m_operation.OperState = TOperationState.Transformation _
                            OrElse ValidateObjectChoice(oldObjectId, m_objects.Object.ID) Then

                            'изписва името на избраният ОБЕКТ в поле "Обект от"
                            tbObjectFrom.Text = m_objects.Object.Name
                            'Задава надписите на колоните на грида
                            If dgView.Columns.Contains("StoreQuantity") Then
                                dgView.Columns("StoreQuantity").HeaderText =
                                    String.Format("{0}" & Environment.NewLine & "({1})",
                                                  m_transfer.GetResourceString("strHeaderStoreQtty"),
                                                  tbObjectFrom.Text)
                            End If

                            m_operation.ObjectID = m_objects.Object.ID
                            ' Must follow the ObjectID assignment above, because
                            ' SetDisplayPriceOut looks up m_operation.ObjectID.
                            SetDisplayPriceOut()
                            LoadGoods()
                            tbObjectTo.Focus() 'обаботка на клавиша Down, минава на следващото поле
                        End If
                    Else
                        'Ако не е намерен точно един ОБЕКТ - показва се прозорец с всички ОБЕКТИ
                        Dim dlg As New ObjectsForm(m_objects, False, True)

                        'Показва се прозорец за избор на ОБЕКТ
                        If dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
                            ' Ако операцията е изтрита, не прави проверката, защото при отказване
                            ' на повторение старият артикула остава нов и не позволява да бъде изтрита
                            ' или възстановена в списъка =============================================
                            If m_operation.OperState = TOperationState.Copy _
                                 OrElse m_operation.OperState = TOperationState.Transformation _
                                 OrElse ValidateObjectChoice(oldObjectId, m_objects.Object.ID) Then
                                'изписва името на избраният ОБЕКТ в поле "Обект от"
                                tbObjectFrom.Text = m_objects.Object.Name
                                'Задава надписите на колоните на грида
                                If dgView.Columns.Contains("StoreQuantity") Then
                                    dgView.Columns("StoreQuantity").HeaderText =
                                        String.Format("{0}" & Environment.NewLine & "({1})",
                                                      m_transfer.GetResourceString("strHeaderStoreQtty"),
                                                      tbObjectFrom.Text)
                                End If

                                m_operation.ObjectID = m_objects.Object.ID
                                SetDisplayPriceOut()
                                LoadGoods()
                                tbObjectTo.Focus() 'обаботка на клавиша Down, минава на следващото поле
                            End If
                        End If
                        dlg.Dispose()
                    End If
                    Busy(False)
            End Select

            'Изчислява количеството, когато се промени ОБЕКТ от
            If oldObjectId <> 0 Then
                'След промяна на обект от - преизчисляване на количествата по колона "Налично към ..."
                RefreshQuantity()
            End If
        End Sub

        ''' <summary>
        ''' Обработва KeyDown събитито за поле Obekt - "Обект към"
        ''' </summary>
        ''' <param name="sender">tbObjectTo</param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Private Sub tbObjectTo_KeyDown(ByVal sender As Object, _
                                       ByVal e As KeyEventArgs) _
            Handles tbObjectTo.KeyDown

            Select Case e.KeyCode
                Case Keys.Up
                    'При натискане на стрелка нагоре - фокуса се мести върху поле "Обект от"
                    tbObjectFrom.Focus()

                Case Keys.Down
                    'При натискане на стрелка надолу - фокуса се мести върху поле "ОПЕРАТОР"
                    tbOperator.Focus()

                Case Keys.F4
                    Busy(True)
                    m_objects.Find(tbObjectTo.Text.Trim, False)
                    Dim dlg As New ObjectsForm(m_objects, False, True)
                    'Показва се прозорец за избор на ОБЕКТ
                    If dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
                        'изписва името на избраният ОБЕКТ в поле "Обект към"
                        tbObjectTo.Text = m_objects.Object.Name 'Задава надписите на колоните на грида
                        If dgView.Columns.Contains("StoreQuantityTo_Transfer") Then
                            dgView.Columns("StoreQuantityTo_Transfer").HeaderText = _
                                String.Format("{0}" & Environment.NewLine & "({1})", _
                                              m_transfer.GetResourceString("strHeaderStoreQtty"), _
                                              tbObjectTo.Text)
                        End If

                        m_transfer.ObjectToID = m_objects.Object.ID
                        ' The destination price group is recorded together with its ID.
                        m_transfer.ObjectToPriceGroup = m_objects.Object.PriceGroup
                        LoadGoods()
                        ' Under an operator lock the operator field is disabled, so focus goes
                        ' straight to the grid. In that case the source price group is refreshed
                        ' first.
                        If operatorLock <> OperatorLockMode.OperatorLockOff Then
                            SetDisplayPriceOut()
                            FocusOnDataGridView()
                        Else
                            tbOperator.Focus() 'обаботка на клавиша Down, минава на следващото поле
                        End If
                    End If
                    dlg.Dispose()
                    Busy(False)

                Case Keys.Enter
                    Busy(True)
                    'При натискане на клавиша Enter
                    If m_objects.Find(tbObjectTo.Text.Trim, False) = Nomenclatures.INomenclature.SearchResultsType.srtOne Then

                        'изписва името на избраният ОБЕКТ в поле "Обект към"
                        tbObjectTo.Text = m_objects.Object.Name
                        'Задава надписите на колоните на грида
                        If dgView.Columns.Contains("StoreQuantityTo_Transfer") Then
                            dgView.Columns("StoreQuantityTo_Transfer").HeaderText = _
                                String.Format("{0}" & Environment.NewLine & "({1})", _
                                              m_transfer.GetResourceString("strHeaderStoreQtty"), _
                                              tbObjectTo.Text)
                        End If

                        m_transfer.ObjectToID = m_objects.Object.ID
                        m_transfer.ObjectToPriceGroup = m_objects.Object.PriceGroup
                        LoadGoods()
                        If operatorLock <> OperatorLockMode.OperatorLockOff Then
                            SetDisplayPriceOut()
                            FocusOnDataGridView()
                        Else
                            tbOperator.Focus() 'обаботка на клавиша Down, минава на следващото поле
                        End If
                    Else
                        ' Reached on zero or several matches. Cancelling the dialog leaves the
                        ' text and the destination ID unchanged.
                        Dim dlg As New ObjectsForm(m_objects, False, True)
                        'Показва се прозорец за избор на ОБЕКТ
                        If dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
                            'изписва името на избраният ОБЕКТ в поле "Обект към"
                            tbObjectTo.Text = m_objects.Object.Name
                            'Задава надписите на колоните на грида
                            If dgView.Columns.Contains("StoreQuantityTo_Transfer") Then
                                dgView.Columns("StoreQuantityTo_Transfer").HeaderText = _
                                    String.Format("{0}" & Environment.NewLine & "({1})", _
                                                  m_transfer.GetResourceString("strHeaderStoreQtty"), _
                                                  tbObjectTo.Text)
                            End If

                            m_transfer.ObjectToID = m_objects.Object.ID
                            m_transfer.ObjectToPriceGroup = m_objects.Object.PriceGroup
                            LoadGoods()
                            If operatorLock <> OperatorLockMode.OperatorLockOff Then
                                SetDisplayPriceOut()
                                FocusOnDataGridView()
                            Else
                                tbOperator.Focus() 'обаботка на клавиша Down, минава на следващото поле
                            End If
                        End If
                        dlg.Dispose()
                    End If
                    Busy(False)
            End Select

        End Sub

        ''' <summary>
        ''' Инициализира контролите за прехвърляне
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub InitTransferControls()
            ' The partner and object fields of the base form are hidden, and the source and
            ' destination fields take over their positions.
            Me.lblPartner.Visible = False
            Me.tbPartner.Visible = False
            Me.lblObject.Visible = False
            Me.tbObject.Visible = False
            Me.lblObjectFrom.Location = Me.lblPartner.Location
            Me.tbObjectFrom.Location = Me.tbPartner.Location
            Me.lblObjectTo.Location = Me.lblObject.Location
            Me.tbObjectTo.Location = Me.tbObject.Location

            Me.lblObjectFrom.AutoSize = True
            Me.lblObjectTo.AutoSize = True
        End Sub

        ''' <summary>
        ''' Валидира равенството на "Обект от" и "Обект към"
        ''' </summary>
        ''' <returns>Връща булева величина, като показва дали полетата са различни</returns>
        ''' <remarks></remarks>
        Private Function ValidateObjectsFields() As Boolean

            ' The two ends count as equal only when the IDs match, the displayed names match, and
            ' the name is not blank. For example, both IDs 7 and both fields "Main store" give the
            ' warning, move focus to the destination field and return False. An empty source field
            ' always passes.
            If m_transfer.ObjectID = m_transfer.ObjectToID AndAlso
                tbObjectFrom.Text = tbObjectTo.Text AndAlso
                tbObjectFrom.Text.Trim <> String.Empty Then

                'Съобщение, че обектите са еднакви
                MIMessageBox.Show(m_transfer.GetResourceString("strEqualObjectsError"), _
                                m_transfer.GetResourceString("strWarning"), _
                                MIMessageBoxButtons.OK, _
                                MIMessageBoxIcon.Warning)
                'фокус върху поле "Към обект"
                tbObjectTo.Focus()
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' Попълва полетата на операцията след зареждане на XML
        ''' </summary>
        ''' <remarks></remarks>
        Protected Overrides Sub FillingFieldsOperation(ByVal XmlActiveFormCopy As DraftModel)

            ' The base class restores the common fields first. The source object is then set from
            ' the draft.
            MyBase.FillingFieldsOperation(XmlActiveFormCopy)

            m_operation.ObjectID = XmlActiveFormCopy.SerializationObjectID
            Me.SetObject(m_operation.ObjectID, Me.tbObjectFrom)

            'Задава надписите на колоните на грида
            If dgView.Columns.Contains("StoreQuantity") Then
                dgView.Columns("StoreQuantity").HeaderText = _
                    String.Format("{0}" & Environment.NewLine & "({1})", _
                                  m_transfer.GetResourceString("strHeaderStoreQtty"), _
                                  tbObjectFrom.Text)
            End If

            'зареждане на полето "Обект към" (от партньор)
            Dim objProperty = m_operation.GetType.GetProperty("ObjectToID")
            ' A draft stores the destination object in its partner ID slot, so it is read back
            ' from SerializationPartnerID. The value is written through reflection, which needs
            ' the runtime type of m_operation to have a public ObjectToID property, since
            ' GetProperty returns Nothing otherwise.
            Dim objectTo As Integer = XmlActiveFormCopy.SerializationPartnerID
            objProperty.SetValue(m_operation, objectTo, Nothing)
            Me.SetObject(objectTo, Me.tbObjectTo)

            'Задава надписите на колоните на грида
            If dgView.Columns.Contains("StoreQuantityTo_Transfer") Then
                dgView.Columns("StoreQuantityTo_Transfer").HeaderText = _
                    String.Format("{0}" & Environment.NewLine & "({1})", _
                                  m_transfer.GetResourceString("strHeaderStoreQtty"), _
                                  tbObjectTo.Text)
            End If
        End Sub

        ''' <summary>
        ''' Обработка на POST процедурите за РСГЕ и преизчисляване на наличностите
        ''' </summary>
        ''' <remarks></remarks>
        Protected Overrides Sub ProcessOperationAfterSaveOperation()
            'Обработка на POST процедурите за РСГЕ
            ManagerRSGE.PostProcess(mnuOptionsContext, m_operation.DatabaseApplication)
            ' Stock levels are rebuilt only after saving a transfer in the Opened state. Busy
            ' brackets the rebuild.
            If m_transfer.OperState = TOperationState.Edit Then
                Busy(True)
                DBLayer.Operations_DBL.OptimizedRebuildStore(m_transfer.DatabaseApplication, m_transfer.Config)
                Busy(False)
            End If

            ' The base post-save step runs last, after RSGE post-processing and the stock rebuild.
            MyBase.ProcessOperationAfterSaveOperation()
        End Sub

        Protected Overrides Sub InitAutoComplete()
            Me.tbObjectFrom.AutoCompleteSource = AutoCompleteSource.CustomSource
            Me.tbObjectFrom.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            ' Both object fields share the same object suggestion list.
            Me.tbObjectFrom.AutoCompleteCustomSource = m_objects.AutoCompleteSource

            Me.tbObjectTo.AutoCompleteSource = AutoCompleteSource.CustomSource
            Me.tbObjectTo.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            Me.tbObjectTo.AutoCompleteCustomSource = m_objects.AutoCompleteSource

            Me.tbOperator.AutoCompleteSource = AutoCompleteSource.CustomSource
            Me.tbOperator.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            Me.tbOperator.AutoCompleteCustomSource = m_users.AutoCompleteSource
        End Sub

        ''' <summary>
        ''' Задава фокуса върху Грида, като текущ е първия ред
        ''' </summary>
        ''' <remarks></remarks>
        Protected Overrides Sub FocusOnDataGridView()
            'ако има невалидни редове в таблицата да се коригират
            If dgView.Rows.Count = 1 AndAlso
                dgView.Rows(0).Cells("Name").Value.ToString.Trim = String.Empty Then
                ' A single row with an empty Name is a blank placeholder. It is handled before
                ' focus moves into the grid.
                DisableInvalidRow()
            End If

            Dim del As New SetDataGridViewColumn(AddressOf SetCurrentCell)

            dgView.Focus()
            ' Current-cell selection is posted with BeginInvoke so that it runs after the focus
            ' change has been processed. It then opens the "Name" cell for editing.
            dgView.BeginInvoke(del, New Object() {"Name"})

            ClosingFlag = True
        End Sub

        Private Sub SetCurrentCell(name As String)
            ' Requires the grid to have a current row when the posted call runs.
            dgView.CurrentCell = dgView.CurrentRow.Cells(name)
            dgView.BeginEdit(True)
        End Sub

        ''' <summary>
        ''' Попълва надпис на колоните на грида на база името на избрания ОБЕКТ (Обект от)
        ''' </summary>
        ''' <remarks></remarks>
        Protected Overrides Sub FillOperationFields()
            ' State None is a new transfer. Depending on the lock mode, the operator, and with
            ' ComboBoxAllForms also the source object, are filled from configuration.
            Select Case m_operation.OperState
                Case TOperationState.New
                    Select Case operatorLock
                        Case OperatorLockMode.OperatorLockReadOnly
                            m_operation.FillOperatorAndLocation(m_operation.Config.GetObjectID( _
                                                                m_operation.DatabaseApplication, True), _
                                                                m_operation.Config.ActiveUserID)
                            tbObjectFrom.Text = m_operation.ObjectName
                            tbOperator.Text = m_operation.OperatorName
                        Case OperatorLockMode.OperatorLockSet
                            m_operation.FillOperator(m_operation.Config.ActiveUserID)
                            tbOperator.Text = m_operation.OperatorName
                    End Select

                ' Existing transfers show their stored source, destination and operator, and the
                ' totals are recalculated.
                Case TOperationState.Edit, TOperationState.Copy, TOperationState.Transformation
                    Select Case operatorLock
                        Case OperatorLockMode.OperatorLockReadOnly
                            m_operation.FillOperatorAndLocation(m_operation.Config.GetObjectID( _
                                                                 m_operation.DatabaseApplication, True), _
                                                                 m_operation.Config.ActiveUserID)
                        Case OperatorLockMode.OperatorLockSet
                            m_operation.FillOperator(m_operation.Config.ActiveUserID)
                    End Select
                    tbObjectFrom.Text = m_transfer.ObjectName
                    'Задава надписите на колоните на грида
                    If dgView.Columns.Contains("StoreQuantity") Then
                        dgView.Columns("StoreQuantity").HeaderText = _
                            String.Format("{0}" & Environment.NewLine & "({1})", _
                                          m_transfer.GetResourceString("strHeaderStoreQtty"), _
                                          tbObjectFrom.Text)
                        m_goods.ObjectName = m_transfer.ObjectName
                    End If
                    tbObjectTo.Text = m_transfer.ObjectToName
                    'Задава надписите на колоните на грида
                    If dgView.Columns.Contains("StoreQuantityTo_Transfer") Then
                        dgView.Columns("StoreQuantityTo_Transfer").HeaderText = _
                            String.Format("{0}" & Environment.NewLine & "({1})", _
                                          m_transfer.GetResourceString("strHeaderStoreQtty"), _
                                          tbObjectTo.Text)
                        m_goods.ObjectNameTo_Transfer = m_transfer.ObjectToName
                    End If
                    tbOperator.Text = m_transfer.OperatorName
                    CalculateTotals()
                    ' When documents are kept per object, the source of an opened transfer cannot
                    ' be changed.
                    If m_operation.OperState = TOperationState.Edit AndAlso m_operation.Config.DocsByObjects Then
                        tbObjectFrom.Enabled = False
                    End If
            End Select

            ' Lock mode disables fields in every state: the operator for both lock modes, and the
            ' source object as well for ComboBoxAllForms.
            Select Case operatorLock
                Case OperatorLockMode.OperatorLockOff
                Case OperatorLockMode.OperatorLockSet
                    Me.tbOperator.Enabled = False
                Case OperatorLockMode.OperatorLockReadOnly
                    Me.tbObjectFrom.Enabled = False
                    Me.tbOperator.Enabled = False
            End Select
        End Sub

        ''' <summary>
        ''' Зарежда номенклатурите - Обекти и Стоки
        ''' </summary>
        ''' <remarks></remarks>
        Protected Overrides Sub LoadNomenclatures()
            InitNomenclatures()
            m_objects.Load()
            ' Goods are loaded up front only for an existing transfer. A new one waits until a
            ' source object is chosen.
            If m_operation.OperState <> TOperationState.New Then
                SetDisplayPriceOut()
                LoadGoods()
            End If
            m_currency.Load()
            ' The user list is needed only when the operator is typed freely.
            If operatorLock = OperatorLockMode.OperatorLockOff Then
                m_users.Load(m_transfer.Config.ActiveUserID)
            End If
        End Sub

        ''' <summary>
        ''' Going back from the grid lands on the destination object field.
        ''' </summary>
        Protected Overrides Sub GoToPreviousField()
            tbObjectTo.Focus()
        End Sub

        Protected Overrides Sub SetDisplayPriceOut()
            ' The source object's price group drives the goods display, the price update and the
            ' transfer's source price group.
            m_objects.Find(CLng(m_operation.ObjectID))
            m_goods.DisplayPriceOut = m_objects.Object.PriceGroup
            m_operation.PriceGroupToUpdate = m_objects.Object.PriceGroup
            m_transfer.ObjectFromPriceGroup = m_objects.Object.PriceGroup
        End Sub

        ''' <summary>
        ''' Валидира полетата от хединга на операцията, с обаданинето на операцията прехвърляне
        ''' от-към обект се попълват по-различен начин от документа и касова бележка, 
        ''' поради което за да няма двойни сигнали, че таблицата е празна се добавя и това  
        ''' валидиране
        ''' </summary>
        ''' <returns>Връща булева величина, като показвата дали полетата са валидни</returns>
        ''' <remarks></remarks>
        Protected Overrides Function ValidateOperationFields(Optional ByVal validateOnly As Boolean = False) As Boolean
            ' The checks run in a fixed order: source object, destination object, operator, loaded
            ' goods. Each failure makes the grid read-only, disables Options, focuses the
            ' offending field and clears ClosingFlag. The source check is skipped under
            ' ComboBoxAllForms, where the source is filled from configuration and locked.
            If operatorLock <> OperatorLockMode.OperatorLockReadOnly AndAlso _
               m_objects.Search(Me.tbObjectFrom.Text.Trim) = Nomenclatures.INomenclature.SearchResultsType.srtNone Then
                dgView.ReadOnly = True
                btnOptions.Enabled = False
                tbObjectFrom.Focus()
                ClosingFlag = False
                Return False
            ElseIf m_objects.Search(tbObjectTo.Text.Trim) = Nomenclatures.INomenclature.SearchResultsType.srtNone Then
                dgView.ReadOnly = True
                btnOptions.Enabled = False
                tbObjectTo.Focus()
                ClosingFlag = False
                Return False
            ElseIf operatorLock = OperatorLockMode.OperatorLockOff AndAlso
                    m_users.Find(tbOperator.Text.Trim, False) = Nomenclatures.INomenclature.SearchResultsType.srtNone AndAlso
                        (Not IsNumeric(tbOperator.Text.Trim) OrElse
                        m_users.Search(tbOperator.Text.Trim) = Nomenclatures.INomenclature.SearchResultsType.srtNone) Then
                dgView.ReadOnly = True
                btnOptions.Enabled = False
                tbOperator.Focus()
                ClosingFlag = False
                Return False
            ElseIf Not goodsLoaded Then
                dgView.ReadOnly = True
                btnOptions.Enabled = False
                tbObjectFrom.Focus()
                ClosingFlag = False
                Return False
            Else
                ' With validateOnly the fields are checked, but the grid, buttons, focus and
                ' ClosingFlag are left as they are.
                If Not validateOnly Then
                    dgView.ReadOnly = False
                    btnOptions.Enabled = True
                    RestoreInvalidRow()
                    ChangeOperationFieldsState()
                    FocusOnDataGridView()
                    ClosingFlag = True
                End If
                Return True
            End If
        End Function

        ''' <summary>
        ''' Изчиства полетата от хединга на операцията
        ''' </summary>
        ''' <remarks></remarks>
        Protected Overrides Sub ClearControls()
            MyBase.ClearControls()
            ' A source object locked by ComboBoxAllForms is kept when the form is cleared.
            If operatorLock <> OperatorLockMode.OperatorLockReadOnly Then
                tbObjectFrom.Clear()
            End If
            tbObjectTo.Clear()
            ' Validation fails until goods are loaded again.
            goodsLoaded = False
            tbObjectFrom.Focus()
        End Sub

        ''' <summary>
        ''' Зарежда стоки в таблицата, поставя новите количества от склада в полето Налично в склада
        ''' </summary>
        ''' <param name="showAll">булева стойност, която определя дали да се заредят всички стоки от номенклатурата</param>
        ''' <remarks></remarks>
        Protected Overrides Sub LoadGoods(Optional ByVal showAll As Boolean = False)
            GC.Collect()

            m_goods.ObjectName = Me.tbObjectFrom.Text
            m_goods.ObjectNameTo_Transfer = Me.tbObjectTo.Text

            ' Loads goods with stock for both ends, filling the Quantity and QuantityTo_Transfer
            ' columns used below.
            m_goods.Load(m_operation.ObjectID, m_transfer.ObjectToID, showAll)

            'Започва обработка на количествата при отваряне на документа за прехвърляне
            Dim rows As DataRow()
            If m_operation.OperationTable.Rows.Count > 0 Then
                For Each wRow As DataRow In m_operation.OperationTable.Rows
                    ' The filter is built from the integer GoodID, e.g. GoodID 42 gives "ID = 42".
                    ' Rows whose good is not in the loaded nomenclature keep their previous
                    ' quantities.
                    rows = m_goods.NomenclatureDataSet.Tables(0).Select("ID = " & CInt(wRow("GoodID")))
                    'обаботва стоките, които имат кодове от номенклатурата и са въведени в таблицата на операциите
                    If rows.Length > 0 Then
                        If m_operation.OperationTable.Columns.Contains("StoreQuantity") AndAlso _
                            m_goods.NomenclatureDataSet.Tables(0).Columns.Contains("Quantity") Then
                            ' Only the first matching nomenclature row is used. Each column is
                            ' copied only when it exists on both sides.
                            wRow("StoreQuantity") = rows(0)("Quantity")
                        End If
                        If m_operation.OperationTable.Columns.Contains("StoreQuantityTo_Transfer") AndAlso _
                            m_goods.NomenclatureDataSet.Tables(0).Columns.Contains("QuantityTo_Transfer") Then
                            wRow("StoreQuantityTo_Transfer") = rows(0)("QuantityTo_Transfer")
                        End If
                    End If
                Next
            End If

            ' A constraint error while loading stock means the stock data has to be rebuilt first.
            ' The form warns the user and closes itself through BeginInvoke, so Close runs after
            ' the current call returns. Any exception from scheduling the close is ignored.
            ' goodsLoaded stays False so that ValidateOperationFields keeps failing.
            If m_goods.HasConstraintExOnLoad Then
                MIMessageBox.Show(m_operation.GetResourceString("strPlsRebuildItemsInStock"), _
                                  m_operation.GetResourceString("strWarning"), _
                                  MIMessageBoxButtons.OK, _
                                  MIMessageBoxIcon.Warning)
                Try
                    Me.BeginInvoke(New MethodInvoker(AddressOf Me.Close))
                Catch ex As Exception
                End Try
                goodsLoaded = False
            Else
                goodsLoaded = True
            End If
        End Sub

        ''' <summary>
        ''' Създава структура от тип OperationData и и задава стойност
        ''' </summary>
        ''' <param name="opData">Структура за данни при работа с таблицата с данни - tblOperations</param>
        ''' <remarks></remarks>
        Protected Overrides Sub SetOperationData(ByRef opData As OperationData)
            ' Replaces the base data with the transfer type, so SetSpecificOperationDataValues can
            ' fill the destination quantity.
            opData = New TransferOperationData
        End Sub

        ''' <summary>
        ''' Задава специфични стойности за всяка една операция
        ''' </summary>
        ''' <param name="opData">Структура за данни при работа с таблицата с данни - tblOperations</param>
        ''' <remarks></remarks>
        Protected Overrides Sub SetSpecificOperationDataValues(ByRef opData As OperationData)

            'Количество от склад
            Dim rowsTo As DataRow() = m_goods.NomenclatureDataSet.Tables(0).Select("ID = " & opData.GoodID)
            ' A missing row or column leaves StoreQuantityTo untouched. A DBNull quantity is
            ' stored as 0.
            If rowsTo.Length > 0 AndAlso m_goods.NomenclatureDataSet.Tables(0).Columns.Contains("QuantityTo_Transfer") Then
                Dim qttyTo = rowsTo(0)("QuantityTo_Transfer")
                If IsDBNull(qttyTo) Then qttyTo = 0
                ' Only a TransferOperationData, as created by SetOperationData, has the
                ' StoreQuantityTo field.
                If TypeOf (opData) Is TransferOperationData Then
                    CType(opData, TransferOperationData).StoreQuantityTo = qttyTo
                End If
            End If

        End Sub

    End Class

End Namespace
