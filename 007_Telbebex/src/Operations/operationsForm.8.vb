' Prepares the operations document form: it fills captions, icons and menu items, binds the grids
' and lays out the totals. Menu items are switched off by per-control security settings looked up
' under "mnuOperSales" plus the item name. FillControls restores saved grid and menu settings and
' only then stores the grid's Tag as htColumnsWidthCollection, so GetColumnWeight returns defaults
' until that has run. In lot mode the item grid and the lot grid are bound through two chained
' binding sources, so the lot grid follows the selected item. Additional grid columns come from
' the configuration's flag set, and overridable hooks can add or remove columns both in the column
' list and in the header context menu.
Option Explicit On

Imports Telbebex.Common
Imports Telbebex.Common.Delegates
Imports Telbebex.Common.Progress
Imports Telbebex.Controls
Imports Telbebex.DataAccess
Imports Telbebex.Database
Imports Telbebex.Nomenclatures
Imports Telbebex.Resources
Imports Telbebex.Security
Imports Telbebex.Setup

Imports System.ComponentModel
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Namespace Operations

    Partial Public Class OperationsForm
        Inherits MIForm

        ''' <summary>
        ''' Populates the array with the necessary column names 
        ''' and sets their viewing order in the grid.
        ''' </summary>
        Private Function SetColumnsOrder(ByVal arrColumns As String()) As String()
            ' Each known column gets a two-letter prefix, and sorting the prefixed strings gives a
            ' fixed display order. The returned names keep their prefix, and duplicates are kept.
            ' For example {"Name","Code","RowNumber"} becomes "CAName","BACode","AARowNumber" and
            ' sorts to AARowNumber, BACode, CAName.
            Dim alColumnNames As New ArrayList
            Dim prefix As String
            For Each colname As String In arrColumns
                Select Case colname
                    Case "RowNumber"
                        prefix = "AA"
                    Case "Code"
                        prefix = "BA"
                    Case "Barcode1"
                        prefix = "BB"
                    Case "Catalog1"
                        prefix = "BC"
                    Case "Name"
                        prefix = "CA"
                    Case "Measure"
                        prefix = "DA"
                    Case "ConsigQuantity"
                        prefix = "DB"
                    Case "Quantity"
                        prefix = "EA"
                    Case "StoreQuantity"
                        prefix = "EB"
                    Case "StoreQuantityTo_Transfer"
                        prefix = "EC"
                    Case "PriceInNoVAT"
                        prefix = "FA"
                    Case "BasePrice"
                        prefix = "FB"
                    Case "PriceIn"
                        prefix = "FC"
                    Case "LastPriceIn"
                        prefix = "FD"
                    Case "CalculatedPrice"
                        prefix = "FE"
                    Case "PriceOut"
                        prefix = "GA"
                    Case "AdditionPercent"
                        prefix = "HA"
                    Case "Discount"
                        prefix = "HB"
                    Case "Currency"
                        prefix = "IA"
                    Case "OSSVATName"
                        prefix = "IB"
                    Case "ConsigPrice"
                        prefix = "IC"
                    Case "SerialNo"
                        prefix = "ID"
                    Case "Period"
                        prefix = "IE"
                    Case "VATPercent"
                        prefix = "IF"
                    Case "LotName"
                        prefix = "JA"
                    Case "DisplaySum"
                        prefix = "KA"
                    Case "SaleSum"
                        prefix = "KB"
                    Case "EndDate"
                        prefix = "KC"
                    Case "Location"
                        prefix = "KD"
                    Case "Manufacturer"
                        prefix = "KE"
                    Case "DocType"
                        prefix = "KF"
                    Case "Note"
                        prefix = "KG"
                    Case Else
                        ' Unknown columns sort after every known prefix, since "N" comes after
                        ' "K", and among themselves they sort by their own names.
                        prefix = "N/A"
                End Select
                alColumnNames.Add(prefix & colname)
            Next
            alColumnNames.Sort()
            Return alColumnNames.ToArray(GetType(String))
        End Function

        ''' <summary>
        ''' Returns the saved weight for colName when the restored width table contains it, and
        ''' otherwise defaultWeight. Before FillControls has read the table from dgView.Tag, the
        ''' default is always returned.
        ''' </summary>
        Protected Function GetColumnWeight(ByVal colName As String, ByVal defaultWeight As Single) As Single
            If htColumnsWidthCollection Is Nothing Then
                Return defaultWeight
            Else
                Return If(htColumnsWidthCollection.ContainsKey(colName), _
                    CSng(htColumnsWidthCollection.Item(colName)), defaultWeight)
            End If
        End Function

        ''' <summary>
        ''' Fills forms controls.
        ''' </summary>
        Private Sub FillControls()

            Icon = m_operation.GetOperationIcon()

            Telbebex.Common.CommonModule.SetHelpKeyword(Me, m_operation.GetHelpKeyword())

            ' Lot mode: the lot grid is hidden when the options ignore lots, and users can neither
            ' add nor delete lot rows. The totals labels are sent back in the z-order so that
            ' overlapping controls draw above them.
            If m_operation.Config.Lot Then
                'Shows grid of lots.
                dgLots.Visible = Not m_operation.Options.IgnoreLots
                dgLots.AllowNewRow = False
                dgLots.ReadOnly = m_operation.Options.ReadOnlyLots
                dgLots.AllowUserToDeleteRows = False
                ' 17.01.2013 
                lblTotalSum.SendToBack()
                lblTotalVAT.SendToBack()
                lblTotalValue.SendToBack()
                lblUSN.SendToBack()
            End If

            Text = m_operation.GetFormText()
            lblCaption.Text = m_operation.GetCaptionText()


            'Turn of Regulation 18
            If m_operation.Config.isRegulation18 Then
                mnuPrintReceipt.Checked = True
            End If

            ' Each menu item is disabled when its security setting, keyed by "mnuOperSales" plus
            ' the item's control name, converts to True. The same key prefix is used whatever the
            ' operation type.
            mnuCaluclatePriceByVAT.Enabled = _
                Not CBool(UserSecurity.Security.GetControlSetting("mnuOperSales" & mnuCaluclatePriceByVAT.Name))
            mnuPrintBarcodes.Text = Resources.Dictionary.GetResource("btnPrintBarcodes.Text")
            ' Barcode printing is only offered when the barcode printer program is detected.
            mnuPrintBarcodes.Visible = CommonModule.IsBarcodePrinterProInstalled()
            mnuPrintBarcodes.Enabled = _
                Not CBool(UserSecurity.Security.GetControlSetting("mnuOperSales" & mnuPrintBarcodes.Name))

            ' The item is checked when the configuration does not price with VAT included.
            mnuCaluclatePriceByVAT.Checked = Not m_operation.Config.VATPrice

            mnuWithoutZeroQuantities.Enabled = Not CBool(UserSecurity.Security.GetControlSetting("mnuOperSales" & mnuWithoutZeroQuantities.Name))

            mnuSendDocByEMail.Enabled = Not CBool(UserSecurity.Security.GetControlSetting("mnuOperSales" & mnuSendDocByEMail.Name))
            mnuAutomaticRequest.Enabled = Not CBool(UserSecurity.Security.GetControlSetting("mnuOperSales" & mnuAutomaticRequest.Name))
            ' The operation state decides the grid behaviour. A new document gets one empty row
            ' and no grid-added rows. View and linked states get the document navigation buttons
            ' and forbid row deletion. All listed states create a fresh note form.
            Select Case m_operation.OperState
                Case TOperationState.New
                    'Adds an empty row to the bottom or the top of grid.
                    'For sales this row placed at top.
                    m_operation.AddEmptyRow()
                    dgView.AllowNewRow = False
                    btnOptions.Enabled = False
                    frmNote = New NoteForm(m_operation.OperType, m_operation.DatabaseApplication, m_operation.Config.Country, Nothing, Nothing, Nothing)

                Case TOperationState.OperLiked, TOperationState.View
                    btnDocFirst.Visible = True
                    btnDocPrevious.Visible = True
                    btnDocNext.Visible = True
                    btnDocLast.Visible = True
                    btnOptions.Visible = False

                    ' Clears the receipt check that the Regulation 18 setting may have set above,
                    ' so viewed documents never start with receipt printing checked.
                    mnuPrintReceipt.Checked = False
                    frmNote = New NoteForm(m_operation.OperType, m_operation.DatabaseApplication, m_operation.Config.Country, Nothing, Nothing, Nothing)
                    dgView.AllowUserToDeleteRows = False
                Case TOperationState.Edit, TOperationState.Copy, TOperationState.Import, TOperationState.Transformation
                    frmNote = New NoteForm(m_operation.OperType, m_operation.DatabaseApplication, m_operation.Config.Country, Nothing, Nothing, Nothing)
            End Select

            ' A bold note button tells the user that a note exists. On a touch screen the note is
            ' not copied into the document here.
            If frmNote.HasSetNote Then
                btnNote.Font = New Font(btnNote.Font, FontStyle.Bold)
                If Not isTouchScreen Then
                    m_operation.DocNote = frmNote.Note
                End If
            Else
                btnNote.Font = New Font(btnNote.Font, FontStyle.Regular)
            End If

            ' Sets the behavior of the trigger key in Notes Form.
            ' Used for touch screen.
            CleanNoteForm()

            mnuIncludeVAT.Text = Resources.Dictionary.GetResource("mnuIncludeVAT.Text")
            mnuPrintReceipt.Text = Resources.Dictionary.GetResource("mnuPrintReceipt.Text")
            mnuCaluclatePriceByVAT.Text = Resources.Dictionary.GetResource("mnuCaluclatePriceByVAT.Text")
            mnuOperInvoicePublish.Text = If(m_operation.OperType = TOperType.ReceiveFromPartner, _
                                            Resources.Dictionary.GetResource("strHelpReceiveInvoice"), _
                                            Resources.Dictionary.GetResource("strHelpPublishInvoice"))
            mnuWithoutZeroQuantities.Text = Resources.Dictionary.GetResource("mnuWithoutZeroQuantities.Text")
            mnuSendDocByEMail.Text = Resources.Dictionary.GetResource("chbSendDocByEMail.Text")
            mnuTransferPriceOut.Text = Resources.Dictionary.GetResource("mnuTransferPriceOut.Text")
            mnuAutomaticRequest.Text = Resources.Dictionary.GetResource("mnuAutomaticRequest.Text")
            mnuAutoFillQuantities.Text = Resources.Dictionary.GetResource("mnuAutoFillQuantities.Text")
            ' loadingFlag is set before the restore below and is not cleared in this method.
            loadingFlag = True

            ' The current location is saved first because restoring settings may move the form. It
            ' is put back only when m_hasKeepOldLocation is set.
            Dim oldLocation As Point = Me.Location
            ' Restores saved settings into the form, the grid and the listed menu items from a
            ' file named after the operation's serialization name with "3.dat" appended. Because
            ' this runs after the values set above, restored state can replace them.
            Serialization.Restore(m_operation.GetSerializationFileName() & "3" & ".dat", _
                                  Me, _
                                  dgView, _
                                  mnuOperInvoicePublish, _
                                  mnuWithoutZeroQuantities, _
                                  mnuSendDocByEMail, _
                                  mnuPrintBarcodes, _
                                  mnuTransferPriceOut, _
                                  mnuAutomaticRequest, _
                                  mnuPrintReceipt)
            If m_hasKeepOldLocation Then
                MyClass.Location = oldLocation
            End If

            ' After the restore, the grid's Tag holds the column width table. TryCast gives
            ' Nothing for any other content, and GetColumnWeight then falls back to its defaults.
            htColumnsWidthCollection = TryCast(dgView.Tag, Hashtable)

            ' This check runs after the restore, so a denied permission always wins over a
            ' restored checked state.
            If CBool(UserSecurity.Security.GetControlSetting("mnuOperSales" & mnuOperInvoicePublish.Name)) Then
                mnuOperInvoicePublish.Enabled = False
                mnuOperInvoicePublish.Checked = False
            End If

        End Sub

        ''' <summary>
        ''' Sets datasource for data grid.
        ''' </summary>
        Private Sub SetDataSource()
            ' Without lots, the grid binds straight to the operation table. With lots, the item
            ' binding source binds to the lots data set with the table name as its member.
            BindingSourceOperations = New BindingSource()
            If Not m_operation.Config.Lot Then
                BindingSourceOperations.DataSource = m_operation.OperationTable

            Else
                BindingSourceOperations.DataSource = m_operation.OperationLots
                BindingSourceOperations.DataMember = m_operation.OperationTable.TableName

                ' The lot source uses its parent binding source as data source and the relation
                ' "GoodLots" as data member, so dgLots shows only the lots of the item currently
                ' selected in dgView.
                BindingSourceLots = New BindingSource
                BindingSourceLots.DataSource = BindingSourceOperations
                BindingSourceLots.DataMember = "GoodLots"

                'dgLots
                dgLots.DataSource = BindingSourceLots
            End If

            'dgView
            ' The grid shows the columns CreateOperationColumns made, not one more for every other field of
            ' the table: those would take the fill width from the document's own columns.
            dgView.AutoGenerateColumns = False
            dgView.DataSource = BindingSourceOperations

        End Sub

        ''' <summary>
        ''' Changes position of Lot grid and labels where Totals is printed.
        ''' </summary>
        Private Sub LotsAndTotalsPosition()
            ' In lot mode the fields panel is narrowed by the widest of the three totals texts
            ' plus 40 pixels. For example, a form width of 800 and a widest text of 120 give a
            ' panel width of 640.
            If isLotActive Then
                Dim MaxTotalValueWidth As SizeF = GraphicsHelper.MeasureString(lblTotalValue.Text, lblTotalValue.Font)
                If MaxTotalValueWidth.Width < GraphicsHelper.MeasureString(lblTotalVAT.Text, lblTotalVAT.Font).Width Then
                    MaxTotalValueWidth.Width = GraphicsHelper.MeasureString(lblTotalVAT.Text, lblTotalVAT.Font).Width
                End If
                If MaxTotalValueWidth.Width < GraphicsHelper.MeasureString(lblTotalSum.Text, lblTotalSum.Font).Width Then
                    MaxTotalValueWidth.Width = GraphicsHelper.MeasureString(lblTotalSum.Text, lblTotalSum.Font).Width
                End If

                FieldsLayoutPanel.Width = Width - CInt(MaxTotalValueWidth.Width) - 40
            End If
            ' The labels are auto-sized and then right-aligned 25 pixels inside the form width.
            ' For example, a label 100 wide on an 800-wide form is placed at x = 800 - 100 - 25 =
            ' 675.
            lblTotalValue.AutoSize = True
            lblTotalVAT.AutoSize = True
            lblTotalSum.AutoSize = True
            lblTotalValue.Location = New Point(Width - lblTotalValue.Width - 25, lblTotalValue.Location.Y)
            lblTotalVAT.Location = New Point(Width - lblTotalVAT.Width - 25, lblTotalVAT.Location.Y)
            lblTotalSum.Location = New Point(Width - lblTotalSum.Width - 25, lblTotalSum.Location.Y)

            ' With a right-to-left layout the labels' parent is repainted so that the moved labels
            ' draw correctly.
            If RightToLeftLayout Then
                lblTotalValue.Parent.Invalidate()
            End If
        End Sub

        ''' <summary>
        ''' Shows the total sum VAT, Value.
        ''' </summary>
        Protected Overridable Sub ShowTotals()
            ' Only makes the three totals labels visible; derived forms may override this.
            lblTotalValue.Visible = True
            lblTotalVAT.Visible = True
            lblTotalSum.Visible = True
        End Sub

        Private Sub SetOperationProgress(ByVal e As ProgressChangedEventArgs)
            ' Passes the worker's progress percentage, converted to Double, to the MDI progress
            ' indicator delegate.
            Delegates.SetMDIPercent.Invoke(CType(e.ProgressPercentage, Double))
        End Sub

        ''' <summary>
        ''' Partner, object and operator boxes suggest and append text from the names supplied by
        ''' their nomenclatures; derived forms may override this.
        ''' </summary>
        Protected Overridable Sub InitAutoComplete()

            tbPartner.AutoCompleteSource = AutoCompleteSource.CustomSource
            tbPartner.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            tbPartner.AutoCompleteCustomSource = m_partners.AutoCompleteSource

            tbObject.AutoCompleteSource = AutoCompleteSource.CustomSource
            tbObject.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            tbObject.AutoCompleteCustomSource = m_objects.AutoCompleteSource

            tbOperator.AutoCompleteSource = AutoCompleteSource.CustomSource
            tbOperator.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            tbOperator.AutoCompleteCustomSource = m_users.AutoCompleteSource

        End Sub

        ''' <summary>
        ''' Returns datasource for column Measure.
        ''' Consists of one or two rows
        ''' </summary>
        ''' <returns>DataTable Name - measure. 
        ''' Column Name - measure.</returns>
        Private Function MeasureDataSource()
            ' The good is found through the row of OperationTable at the grid's current row index,
            ' so a current row must exist. The view has a single "Name" column.
            Dim dtTmp As New DataTable("measure")
            Dim drTmp As DataRow

            Dim idxGood As Integer = CInt(m_operation.OperationTable.Rows(dgView.CurrentRow.Index).Item("GoodID"))

            dtTmp.Columns.Add("Name")
            If m_goods.Find(idxGood) = INomenclature.SearchResultsType.SearchResultFound Then
                drTmp = dtTmp.NewRow()
                'First measure 
                drTmp.Item("Name") = m_goods.Good.Measure1
                dtTmp.Rows.Add(drTmp)

                ' A second measure is added only when it is not blank and differs from the first.
                ' For example, "pcs" and "box" give two rows, while "pcs" and "pcs" give one.
                If (m_goods.Good.Measure2 IsNot Nothing) _
                    AndAlso (m_goods.Good.Measure2.Trim() <> String.Empty AndAlso _
                             m_goods.Good.Measure1 <> m_goods.Good.Measure2) Then

                    'Second measure
                    drTmp = dtTmp.NewRow()
                    drTmp.Item("Name") = m_goods.Good.Measure2
                    dtTmp.Rows.Add(drTmp)
                End If
            Else
                ' When the good is not found, a single row with the localized measure resource
                ' string is offered instead.
                drTmp = dtTmp.NewRow()
                drTmp.Item("Name") = m_operation.GetResourceString("strMeasureNumber")
                dtTmp.Rows.Add(drTmp)

            End If

            Return dtTmp.DefaultView
        End Function

        Private Function CurrencyDataSource()
            ' Copies the "Currency" column of the currency nomenclature's first table into a
            ' one-column "Name" view. An empty nomenclature gives an empty view.
            Dim dtTmp As New DataTable("currency")
            Dim drTmp As DataRow
            dtTmp.Columns.Add("Name")
            For Each dr As DataRow In m_currency.NomenclatureDataSet.Tables(0).Rows
                drTmp = dtTmp.NewRow
                drTmp.Item("Name") = dr.Item("Currency")
                dtTmp.Rows.Add(drTmp)
            Next
            Return dtTmp.DefaultView
        End Function

        ''' <summary>
        ''' The base form offers no OSS VAT choices and returns an empty view; derived forms
        ''' override this to supply rows.
        ''' </summary>
        Protected Overridable Function OSSVATDataSource() As DataView
            Return New DataView
        End Function

        ''' <summary>
        ''' Copies display and behaviour settings into fields that the rest of the form reads.
        ''' </summary>
        Private Sub LoadConfigurations()
            qttyStringFormat = m_operation.Config.StringFormatQuantity
            priceStringFormat = m_operation.Config.StringFormatPrice
            additionalColumns = m_operation.Config.AdditionalColumns
            paymentMethod = m_operation.Config.PaymentMethod
            paintInvalidData = m_operation.Config.ColoredInvalidQtty
            isPriceInHidden = m_operation.Config.HideDeliveryPrices
            isLotActive = m_operation.Config.Lot
            operatorLock = OperatorLockMode.OperatorLockOff
            ' An object bound to the configuration makes the operator field read-only, and this
            ' takes precedence. Otherwise a plain User role gets the lock mode OperatorLockSet,
            ' and everyone else has no lock.
            If m_operation.Config.GetObjectID(m_operation.DatabaseApplication, True) > 0 Then
                operatorLock = OperatorLockMode.OperatorLockReadOnly
            ElseIf GetOperatorRole(m_operation.Config.ActiveUserID) = UserLevel.User Then
                operatorLock = OperatorLockMode.OperatorLockSet
            End If
        End Sub

        ''' <summary>
        ''' Each standard flag set in ac adds its column name in a fixed order: Code, Barcode1,
        ''' Catalog1, Note, Currency. For example, acStdCode Or acStdNote gives {"Code","Note"}
        ''' before the hooks run.
        ''' </summary>
        Private Function GetAdditionalColumns(ByVal ac As Configuration.TAdditionalColumns) As String()

            Dim arr As New List(Of String)
            If (ac And Configuration.TAdditionalColumns.acStdCode) Then
                arr.Add("Code")
            End If
            If (ac And Configuration.TAdditionalColumns.acStdBarcode) Then
                arr.Add("Barcode1")
            End If
            If (ac And Configuration.TAdditionalColumns.acStdCatalog) Then
                arr.Add("Catalog1")
            End If
            If (ac And Configuration.TAdditionalColumns.acStdNote) Then
                arr.Add("Note")
            End If
            If (ac And Configuration.TAdditionalColumns.acStdCurrency) Then
                arr.Add("Currency")
            End If


            ' The specific hook may append further columns first, and the exclusion hook then
            ' removes unwanted ones from the same list.
            SetSpecificAdditionalColumn(ac, arr)

            ExcludeAdditionalColumn(arr)


            Return arr.ToArray()

        End Function


        ''' <summary>
        ''' Builds one checkable header menu item per additional-column flag, captioned with its
        ''' localized resource string and handled by mnuColumns_Click.
        ''' </summary>
        Public Sub InitializeHeaderContextMenu()
            Try
                Dim dictCol As New Dictionary(Of Configuration.TAdditionalColumns, String)
                dictCol.Add(Configuration.TAdditionalColumns.acStdCode, _
                                            m_operation.GetResourceString("strCode"))

                dictCol.Add(Configuration.TAdditionalColumns.acStdBarcode, _
                            m_operation.GetResourceString("strBarcode"))
                dictCol.Add(Configuration.TAdditionalColumns.acStdCatalog, _
                            m_operation.GetResourceString("strCatalog"))
                dictCol.Add(Configuration.TAdditionalColumns.acStdNote, _
                            m_operation.GetResourceString("strNoteReport"))

                dictCol.Add(Configuration.TAdditionalColumns.acStdCurrency, _
                            m_operation.GetResourceString("strCurrency"))


                ' The hooks may add or remove flags before the menu items are built. Adding a flag
                ' that is already present makes Dictionary.Add throw, and the exception is logged
                ' below.
                SetSpecificContextMenuColumn(dictCol)
                ExcludeContextMenuColumn(dictCol)

                For Each item In dictCol
                    Dim mnu As ContextMenuStrip = dgView.HeaderContextMenu
                    ' The flag is passed as the item's key and as its tag. The last argument is
                    ' the flag masked with the configured columns, which is nonzero only when that
                    ' column is currently shown.
                    AddMenuItem(Of Configuration.TAdditionalColumns)(mnu, _
                                                        item.Key, Me.Font, item.Value, _
                                                        AddressOf mnuColumns_Click, _
                                                        item.Key, _
                                                        True, _
                                                        (item.Key And m_operation.Config.AdditionalColumns))

                    dgView.HeaderContextMenu = mnu
                Next

            Catch ex As System.Exception
                ' Failures are logged and not rethrown, so any items created before the failure
                ' remain in the menu.
                WriteError(ex, "OperationsForm.InitializeHeaderContextMenu")
            End Try

        End Sub
    End Class
End Namespace
