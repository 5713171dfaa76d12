' Keeps the export form's per-document filter controls in step with the user's choices, and fills
' the product, location and filter lists. Each document check box enables its own filter combo and
' its from/to boxes, and two pairs of check boxes are kept mutually exclusive. Each filter combo
' switches its from/to boxes between date entry with a browse button and numeric entry, depending
' on which of the two items from FillFilterComboboxes is selected. The Fill methods load the
' combos and select their first item. Box texts are only reset while serializationFlag is false,
' so values written while it is true survive a mode switch.
Imports Telbebex.Common
Imports Telbebex.Controls
Imports Telbebex.Resources.Dictionary

Namespace WarehousePro
Partial Public Class ExportToAccountingForm
    Inherits Controls.MIForm

#Region " Methods "

#Region " Private "

#Region " CheckBoxesAll "
    ''' <summary>
    ''' Shared handler for all nine document check boxes. It dispatches on the sender's Name, so
    ''' renaming a control without updating its Case string stops that control's combo and boxes
    ''' from being toggled. Each case copies the box's Checked state to the Enabled property of its
    ''' filter combo and its from/to boxes, so unchecking a document type greys out its whole filter
    ''' row.
    ''' </summary>
    Private Sub CheckBoxesAll_CheckedChanged(sender As Object, e As EventArgs) Handles chbSalesReceipts.CheckedChanged, chbCreditNotes.CheckedChanged, chbReceiveDebitNotes.CheckedChanged, chbIvoiceOUT.CheckedChanged, chbReceiveCreditNotes.CheckedChanged, chbSalesCashStatement.CheckedChanged, chbDebitNotes.CheckedChanged, chbIvoiceIN.CheckedChanged, chbDelivery.CheckedChanged

        ' Every control in the Handles list is a check box, so the cast to Control always succeeds
        ' here.
        Dim ctrlName As String = CType(sender, Control).Name

        Select Case ctrlName
            Case "chbIvoiceIN"
                cmbReceivedInvoicesFilter.Enabled = chbIvoiceIN.Checked
                tbInvINDateFrom.Enabled = chbIvoiceIN.Checked
                tbInvINDateTo.Enabled = chbIvoiceIN.Checked

            Case "chbDelivery"
                cmbPurchasesFilter.Enabled = chbDelivery.Checked
                tbDeliveryDateFrom.Enabled = chbDelivery.Checked
                tbDeliveryDateTo.Enabled = chbDelivery.Checked

            Case "chbReceiveDebitNotes"
                cmbReceiveDebitNotesFilter.Enabled = chbReceiveDebitNotes.Checked
                tbReceiveDebitNotesDateFrom.Enabled = chbReceiveDebitNotes.Checked
                tbReceiveDebitNotesDateTo.Enabled = chbReceiveDebitNotes.Checked

            Case "chbReceiveCreditNotes"
                cmbReceiveCreditNotesFilter.Enabled = chbReceiveCreditNotes.Checked
                tbReceiveCreditNotesDateFrom.Enabled = chbReceiveCreditNotes.Checked
                tbReceiveCreditNotesDateTo.Enabled = chbReceiveCreditNotes.Checked

            Case "chbIvoiceOUT"
                cmbIssuedInvoicesFilter.Enabled = chbIvoiceOUT.Checked
                tbInvOUTDateFrom.Enabled = chbIvoiceOUT.Checked
                tbInvOUTDateTo.Enabled = chbIvoiceOUT.Checked

            Case "chbSalesReceipts"
                ' Checking sales receipts clears the cash statement box. That assignment raises
                ' CheckedChanged again for chbSalesCashStatement, whose case then disables its own
                ' combo and boxes. The nested call goes no further because it only clears the
                ' other box when its own box is checked.
                If chbSalesReceipts.Checked Then chbSalesCashStatement.Checked = False
                cmbSalesFilter.Enabled = chbSalesReceipts.Checked
                tbSaleDateFrom.Enabled = chbSalesReceipts.Checked
                tbSaleDateTo.Enabled = chbSalesReceipts.Checked

            Case "chbSalesCashStatement"
                ' Mirrors the rule above, so at most one of the two sales sources is checked at a
                ' time. Unchecking either one leaves the other as it is, so both may be unchecked.
                If chbSalesCashStatement.Checked Then chbSalesReceipts.Checked = False
                cmbCashStatementFilter.Enabled = chbSalesCashStatement.Checked
                tbCashStatementFrom.Enabled = chbSalesCashStatement.Checked
                tbCashStatementTo.Enabled = chbSalesCashStatement.Checked

            Case "chbDebitNotes"
                cmbDebitNotesFilter.Enabled = chbDebitNotes.Checked
                tbDebitNotesDateFrom.Enabled = chbDebitNotes.Checked
                tbDebitNotesDateTo.Enabled = chbDebitNotes.Checked

            Case "chbCreditNotes"
                cmbCreditNotesFilter.Enabled = chbCreditNotes.Checked
                tbCreditNotesDateFrom.Enabled = chbCreditNotes.Checked
                tbCreditNotesDateTo.Enabled = chbCreditNotes.Checked

        End Select

    End Sub
#End Region

#Region " FilterComboBoxes "
    ''' <summary>
    ''' Shared handler for eight filter combos. cmbCashStatementFilter is not in the Handles list
    ''' and only ever gets one item, so its boxes stay in date mode. Index 1 is the second item that
    ''' FillFilterComboboxes adds, the document number entry. Any other index, including 0 for the
    ''' date item and -1 when nothing is selected, takes the Else branch.
    ''' </summary>
    Private Sub FilterComboBoxes_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbReceiveDebitNotesFilter.SelectedIndexChanged, cmbReceiveCreditNotesFilter.SelectedIndexChanged, cmbIssuedInvoicesFilter.SelectedIndexChanged, cmbReceivedInvoicesFilter.SelectedIndexChanged, cmbSalesFilter.SelectedIndexChanged, cmbPurchasesFilter.SelectedIndexChanged, cmbDebitNotesFilter.SelectedIndexChanged, cmbCreditNotesFilter.SelectedIndexChanged

        Dim currentCMB As MIComboBox = CType(sender, MIComboBox)
        Dim ctrlName As String = currentCMB.Name

        Select Case ctrlName
            Case "cmbReceivedInvoicesFilter"
                ' Example: picking the second item on cmbReceivedInvoicesFilter turns
                ' tbInvINDateFrom and tbInvINDateTo into right-aligned, numbers-only boxes without
                ' a browse button, with the range starting as "0" to "0" unless serializationFlag
                ' is set.
                If currentCMB.SelectedIndex = 1 Then
                    ' While serializationFlag is true the Text is left untouched, so values
                    ' already written into the boxes are kept and only the input mode changes.
                    If Not serializationFlag Then
                        tbInvINDateFrom.Text = "0"
                        tbInvINDateTo.Text = "0"
                    End If
                    tbInvINDateFrom.BrowseButton = False
                    tbInvINDateTo.BrowseButton = False
                    tbInvINDateFrom.NumbersOnly = True
                    tbInvINDateTo.NumbersOnly = True
                    ' Moves focus into the From box so the user can type the number range right
                    ' after choosing the filter.
                    tbInvINDateFrom.Focus()
                    tbInvINDateFrom.TextAlign = HorizontalAlignment.Right
                    tbInvINDateTo.TextAlign = HorizontalAlignment.Right
                Else
                    ' Going back to date mode clears both boxes, so a number such as "0" is not
                    ' left in a box that now expects a date picked with the browse button.
                    If Not serializationFlag Then
                        tbInvINDateFrom.Text = String.Empty
                        tbInvINDateTo.Text = String.Empty
                    End If
                    tbInvINDateFrom.BrowseButton = True
                    tbInvINDateTo.BrowseButton = True
                    tbInvINDateFrom.NumbersOnly = False
                    tbInvINDateTo.NumbersOnly = False
                    tbInvINDateFrom.TextAlign = HorizontalAlignment.Left
                    tbInvINDateTo.TextAlign = HorizontalAlignment.Left
                    tbInvINDateFrom.Focus()

                End If

            ' The remaining cases repeat the same two-mode pattern, each for its own from/to pair.
            ' A change to either mode's settings has to be repeated in every case to keep the
            ' filters behaving alike.
            Case "cmbPurchasesFilter"
                If currentCMB.SelectedIndex = 1 Then
                    If Not serializationFlag Then
                        tbDeliveryDateFrom.Text = "0"
                        tbDeliveryDateTo.Text = "0"
                    End If
                    tbDeliveryDateFrom.BrowseButton = False
                    tbDeliveryDateTo.BrowseButton = False
                    tbDeliveryDateFrom.NumbersOnly = True
                    tbDeliveryDateTo.NumbersOnly = True
                    tbDeliveryDateFrom.Focus()
                    tbDeliveryDateFrom.TextAlign = HorizontalAlignment.Right
                    tbDeliveryDateTo.TextAlign = HorizontalAlignment.Right
                Else
                    If Not serializationFlag Then
                        tbDeliveryDateFrom.Text = String.Empty
                        tbDeliveryDateTo.Text = String.Empty
                    End If
                    tbDeliveryDateFrom.BrowseButton = True
                    tbDeliveryDateTo.BrowseButton = True
                    tbDeliveryDateFrom.NumbersOnly = False
                    tbDeliveryDateTo.NumbersOnly = False
                    tbDeliveryDateFrom.TextAlign = HorizontalAlignment.Left
                    tbDeliveryDateTo.TextAlign = HorizontalAlignment.Left
                    tbDeliveryDateFrom.Focus()

                End If

            Case "cmbIssuedInvoicesFilter"
                If currentCMB.SelectedIndex = 1 Then
                    If Not serializationFlag Then
                        tbInvOUTDateFrom.Text = "0"
                        tbInvOUTDateTo.Text = "0"
                    End If
                    tbInvOUTDateFrom.BrowseButton = False
                    tbInvOUTDateTo.BrowseButton = False
                    tbInvOUTDateFrom.NumbersOnly = True
                    tbInvOUTDateTo.NumbersOnly = True
                    tbInvOUTDateFrom.Focus()
                    tbInvOUTDateFrom.TextAlign = HorizontalAlignment.Right
                    tbInvOUTDateTo.TextAlign = HorizontalAlignment.Right
                Else
                    If Not serializationFlag Then
                        tbInvOUTDateFrom.Text = String.Empty
                        tbInvOUTDateTo.Text = String.Empty
                    End If
                    tbInvOUTDateFrom.BrowseButton = True
                    tbInvOUTDateTo.BrowseButton = True
                    tbInvOUTDateFrom.NumbersOnly = False
                    tbInvOUTDateTo.NumbersOnly = False
                    tbInvOUTDateFrom.TextAlign = HorizontalAlignment.Left
                    tbInvOUTDateTo.TextAlign = HorizontalAlignment.Left
                    tbInvOUTDateFrom.Focus()

                End If


            ' Affects only the tbSaleDate boxes. These are enabled only while chbSalesReceipts is
            ' checked, which means the cash statement box is unchecked.
            Case "cmbSalesFilter"
                If currentCMB.SelectedIndex = 1 Then
                    If Not serializationFlag Then
                        tbSaleDateFrom.Text = "0"
                        tbSaleDateTo.Text = "0"
                    End If
                    tbSaleDateFrom.BrowseButton = False
                    tbSaleDateTo.BrowseButton = False
                    tbSaleDateFrom.NumbersOnly = True
                    tbSaleDateTo.NumbersOnly = True
                    tbSaleDateFrom.Focus()
                    tbSaleDateFrom.TextAlign = HorizontalAlignment.Right
                    tbSaleDateTo.TextAlign = HorizontalAlignment.Right
                Else
                    If Not serializationFlag Then
                        tbSaleDateFrom.Text = String.Empty
                        tbSaleDateTo.Text = String.Empty
                    End If
                    tbSaleDateFrom.BrowseButton = True
                    tbSaleDateTo.BrowseButton = True
                    tbSaleDateFrom.NumbersOnly = False
                    tbSaleDateTo.NumbersOnly = False
                    tbSaleDateFrom.TextAlign = HorizontalAlignment.Left
                    tbSaleDateTo.TextAlign = HorizontalAlignment.Left
                    tbSaleDateFrom.Focus()

                End If

            Case "cmbDebitNotesFilter"
                If currentCMB.SelectedIndex = 1 Then
                    If Not serializationFlag Then
                        tbDebitNotesDateFrom.Text = "0"
                        tbDebitNotesDateTo.Text = "0"
                    End If
                    tbDebitNotesDateFrom.BrowseButton = False
                    tbDebitNotesDateTo.BrowseButton = False
                    tbDebitNotesDateFrom.NumbersOnly = True
                    tbDebitNotesDateTo.NumbersOnly = True
                    tbDebitNotesDateFrom.Focus()
                    tbDebitNotesDateFrom.TextAlign = HorizontalAlignment.Right
                    tbDebitNotesDateTo.TextAlign = HorizontalAlignment.Right
                Else
                    If Not serializationFlag Then
                        tbDebitNotesDateFrom.Text = String.Empty
                        tbDebitNotesDateTo.Text = String.Empty
                    End If
                    tbDebitNotesDateFrom.BrowseButton = True
                    tbDebitNotesDateTo.BrowseButton = True
                    tbDebitNotesDateFrom.NumbersOnly = False
                    tbDebitNotesDateTo.NumbersOnly = False
                    tbDebitNotesDateFrom.TextAlign = HorizontalAlignment.Left
                    tbDebitNotesDateTo.TextAlign = HorizontalAlignment.Left
                    tbDebitNotesDateFrom.Focus()

                End If

            Case "cmbCreditNotesFilter"
                If currentCMB.SelectedIndex = 1 Then
                    If Not serializationFlag Then
                        tbCreditNotesDateFrom.Text = "0"
                        tbCreditNotesDateTo.Text = "0"
                    End If
                    tbCreditNotesDateFrom.BrowseButton = False
                    tbCreditNotesDateTo.BrowseButton = False
                    tbCreditNotesDateFrom.NumbersOnly = True
                    tbCreditNotesDateTo.NumbersOnly = True
                    tbCreditNotesDateFrom.Focus()
                    tbCreditNotesDateFrom.TextAlign = HorizontalAlignment.Right
                    tbCreditNotesDateTo.TextAlign = HorizontalAlignment.Right
                Else
                    If Not serializationFlag Then
                        tbCreditNotesDateFrom.Text = String.Empty
                        tbCreditNotesDateTo.Text = String.Empty
                    End If
                    tbCreditNotesDateFrom.BrowseButton = True
                    tbCreditNotesDateTo.BrowseButton = True
                    tbCreditNotesDateFrom.NumbersOnly = False
                    tbCreditNotesDateTo.NumbersOnly = False
                    tbCreditNotesDateFrom.TextAlign = HorizontalAlignment.Left
                    tbCreditNotesDateTo.TextAlign = HorizontalAlignment.Left
                    tbCreditNotesDateFrom.Focus()

                End If

            ' Received debit and credit notes follow the same pattern for their own from/to boxes,
            ' so the mode rules match the issued note filters above.
            Case "cmbReceiveDebitNotesFilter"
                If currentCMB.SelectedIndex = 1 Then
                    If Not serializationFlag Then
                        tbReceiveDebitNotesDateFrom.Text = "0"
                        tbReceiveDebitNotesDateTo.Text = "0"
                    End If
                    tbReceiveDebitNotesDateFrom.BrowseButton = False
                    tbReceiveDebitNotesDateTo.BrowseButton = False
                    tbReceiveDebitNotesDateFrom.NumbersOnly = True
                    tbReceiveDebitNotesDateTo.NumbersOnly = True
                    tbReceiveDebitNotesDateFrom.Focus()
                    tbReceiveDebitNotesDateFrom.TextAlign = HorizontalAlignment.Right
                    tbReceiveDebitNotesDateTo.TextAlign = HorizontalAlignment.Right
                Else
                    If Not serializationFlag Then
                        tbReceiveDebitNotesDateFrom.Text = String.Empty
                        tbReceiveDebitNotesDateTo.Text = String.Empty
                    End If
                    tbReceiveDebitNotesDateFrom.BrowseButton = True
                    tbReceiveDebitNotesDateTo.BrowseButton = True
                    tbReceiveDebitNotesDateFrom.NumbersOnly = False
                    tbReceiveDebitNotesDateTo.NumbersOnly = False
                    tbReceiveDebitNotesDateFrom.TextAlign = HorizontalAlignment.Left
                    tbReceiveDebitNotesDateTo.TextAlign = HorizontalAlignment.Left
                    tbReceiveDebitNotesDateFrom.Focus()

                End If

            Case "cmbReceiveCreditNotesFilter"
                If currentCMB.SelectedIndex = 1 Then
                    If Not serializationFlag Then
                        tbReceiveCreditNotesDateFrom.Text = "0"
                        tbReceiveCreditNotesDateTo.Text = "0"
                    End If
                    tbReceiveCreditNotesDateFrom.BrowseButton = False
                    tbReceiveCreditNotesDateTo.BrowseButton = False
                    tbReceiveCreditNotesDateFrom.NumbersOnly = True
                    tbReceiveCreditNotesDateTo.NumbersOnly = True
                    tbReceiveCreditNotesDateFrom.Focus()
                    tbReceiveCreditNotesDateFrom.TextAlign = HorizontalAlignment.Right
                    tbReceiveCreditNotesDateTo.TextAlign = HorizontalAlignment.Right
                Else
                    If Not serializationFlag Then
                        tbReceiveCreditNotesDateFrom.Text = String.Empty
                        tbReceiveCreditNotesDateTo.Text = String.Empty
                    End If
                    tbReceiveCreditNotesDateFrom.BrowseButton = True
                    tbReceiveCreditNotesDateTo.BrowseButton = True
                    tbReceiveCreditNotesDateFrom.NumbersOnly = False
                    tbReceiveCreditNotesDateTo.NumbersOnly = False
                    tbReceiveCreditNotesDateFrom.TextAlign = HorizontalAlignment.Left
                    tbReceiveCreditNotesDateTo.TextAlign = HorizontalAlignment.Left
                    tbReceiveCreditNotesDateFrom.Focus()

                End If

        End Select

    End Sub

#End Region

#Region " ChbAssetType "
    ''' <summary>
    ''' Together with chbAccountingValue_CheckedChanged, this keeps the two asset-type boxes
    ''' mutually exclusive. Checking one clears the other, whose handler then does nothing because
    ''' that box is now unchecked. Unchecking a box never sets the other, so both may end up
    ''' unchecked.
    ''' </summary>
    Private Sub chbGeneralNetAsset_CheckedChanged(sender As Object, e As EventArgs) Handles chbGeneralNetAsset.CheckedChanged
        If chbGeneralNetAsset.Checked Then chbAccountingValue.Checked = False
    End Sub

    Private Sub chbAccountingValue_CheckedChanged(sender As Object, e As EventArgs) Handles chbAccountingValue.CheckedChanged
        If chbAccountingValue.Checked Then chbGeneralNetAsset.Checked = False
    End Sub
#End Region

#Region " FillProducts "
    ''' <summary>
    ''' Item ids do not follow display order: the entry with id 11 sits between ids 3 and 4. Code
    ''' reading the choice must therefore use the ComboItem id, not SelectedIndex. For example,
    ''' index 4 carries id 11 and index 5 carries id 4.
    ''' </summary>
    Private Sub FillProducts()
        Dim list As List(Of ComboItem) = New List(Of ComboItem)

        list.Add(New ComboItem(0, GetResource("strMIDelta"), ""))
        list.Add(New ComboItem(1, GetResource("strCFBusinessNavigator"), ""))
        list.Add(New ComboItem(2, GetResource("strCFBusinessNavigator_ver2"), ""))
        list.Add(New ComboItem(3, GetResource("strCFBusinessNavigator_ver3"), ""))
        list.Add(New ComboItem(11, GetResource("strCFBusinessNavigator_ver4"), ""))
        list.Add(New ComboItem(4, GetResource("strCFBusinessNavigator_partners"), ""))
        list.Add(New ComboItem(5, GetResource("strEDKSoftware"), ""))
        list.Add(New ComboItem(6, GetResource("strBSAjurL"), ""))
        list.Add(New ComboItem(7, GetResource("strBSAjurLSklad"), ""))
        list.Add(New ComboItem(8, GetResource("strXMLExport"), ""))
        ' Separator row of 75 dashes with id -1. It is an ordinary item, so it can be selected,
        ' and any consumer of the selection then sees id -1.
        list.Add(New ComboItem(-1, StrDup(75, "-"c), ""))
        list.Add(New ComboItem(9, GetResource("str1C"), ""))
        list.Add(New ComboItem(10, GetResource("str1Cver2"), ""))
        ' AddRange appends to the existing items, so calling FillProducts a second time would list
        ' every entry twice.
        cmbProduct.Items.AddRange(list.ToArray)
        ' Selects the first entry, the one with id 0.
        cmbProduct.SelectedIndex = 0
    End Sub
#End Region

#Region " FillLocations "
    ''' <summary>
    ''' Fills cmbObjects with an "all" entry of id 0 first, followed by each row of objects whose
    ''' Deleted is 0. Rows are sorted by IsVeryUsed and then by Name, and each row's ID and Name
    ''' become the item's id and text.
    ''' </summary>
    Private Sub FillLocations()

        ' Added before the query results so it lands at index 0, which the selection below picks
        ' by default.
        cmbObjects.Items.Add(New ComboItem(0, GetResource("strAll"), ""))

        Dim reader As IDataReader = dbAppl.ExecuteReader("SELECT ID, Name FROM objects WHERE [Deleted] = 0 ORDER BY IsVeryUsed, Name")

        While reader.Read()
            Dim location As ComboItem
            ' Columns are read by position, so the SELECT must keep ID first as an integer and
            ' Name second as a string.
            location = New ComboItem(reader.GetInt32(0), reader.GetString(1), "")
            cmbObjects.Items.Add(location)
        End While

        cmbObjects.SelectedIndex = 0
        reader.Close()
    End Sub
#End Region

#Region " FillFilterComboboxes "
    ''' <summary>
    ''' Only combos placed directly inside a GroupBox that is itself a direct child of the form are
    ''' reached, so a filter combo nested any deeper, or sitting outside a group box, stays empty.
    ''' cmbCashStatementFilter gets only the date item. Every other combo whose name ends in
    ''' "Filter" gets the date item and then the document number item, which matches the index 1
    ''' test in FilterComboBoxes_SelectedIndexChanged.
    ''' </summary>
    Private Sub FillFilterComboboxes()

        Dim currentCMB As MIComboBox

        For Each ctrl As Control In Me.Controls
            If TypeOf (ctrl) Is GroupBox Then
                For Each groupCtrl As Control In ctrl.Controls
                    If TypeOf (groupCtrl) Is MIComboBox Then
                        currentCMB = CType(groupCtrl, MIComboBox)
                        ' Checked before the EndsWith test because this name also ends in "Filter"
                        ' and would otherwise get both items.
                        If currentCMB.Name = "cmbCashStatementFilter" Then
                            currentCMB.Items.Add(GetResource("strHeaderTextDate"))
                            currentCMB.SelectedIndex = 0
                        ElseIf currentCMB.Name.EndsWith("Filter") Then
                            currentCMB.Items.Add(GetResource("strHeaderTextDate"))
                            currentCMB.Items.Add(GetResource("strDocNum"))
                            ' Selecting index 0 starts each filter in date mode. For the combos
                            ' that FilterComboBoxes_SelectedIndexChanged handles, an index change
                            ' raising SelectedIndexChanged runs its Else branch. That branch turns
                            ' on the browse buttons and clears the boxes unless serializationFlag
                            ' is set.
                            currentCMB.SelectedIndex = 0
                        End If
                    End If
                Next
            End If
        Next
    End Sub
#End Region

#End Region

#End Region

End Class
End Namespace
