' Dialog that lets the user choose a source operation type, a document number and a target
' operation type. It confirms the transformation only if a matching document exists and the user
' may open the target's menu items. On load it fills both combo boxes from operation-type values
' and restores the last saved choices. It then reapplies any source type and number the caller set
' beforehand through SourceOperType and SetDocNumber. On OK it maps the combo texts to a numeric
' source type and to a target TOperType with a menu path, checks each path item's permission, and
' counts rows in the operations table with that number and type. A positive count with permission
' sets DialogResult to OK; the caller then reads SelectedOperType, DocNumbers, SourceOperType and
' IsAdvancedPurchase, and closing the form saves the current values for the next opening.
Imports Telbebex.Common.CommonModule, Telbebex.Common
Imports Telbebex.Data
Imports Telbebex.Controls
Imports Telbebex.Resources
Imports Telbebex.Security

Namespace Operations
''' <summary>
''' Modal form whose results are exposed only through read-only properties, and those values are set
''' by btnOK_Click.
''' </summary>
Public Class QuickTransformationForm
    Inherits Controls.MIForm

    ''' <summary>
    ''' Source operation type as a raw number, where -1 means the caller preset none. Load uses this
    ''' to decide whether to override the restored selection, and btnOK_Click overwrites it from the
    ''' combo text.
    ''' </summary>
    Private m_srcOperType As Integer
    Private m_ToOperType As CommonModule.TOperType
    ''' <summary>
    ''' Single-element array: btnOK_Click stores the parsed document number in element 0, and
    ''' DocNumbers hands this same array to the caller.
    ''' </summary>
    Private m_docNumbers() As Integer = New Integer(0) {}
    Private dbApplication As Data.Database
    Private m_config As Setup.Configuration
    ''' <summary>
    ''' True while the number box holds non-numeric text. It is set by tbNumber_TextChanged and
    ''' checked first in btnOK_Click, so such text is reported as a missing document before any
    ''' numeric conversion.
    ''' </summary>
    Private CheckingForValidValue As Boolean = False
    ''' <summary>
    ''' Set only when the advanced purchase target is chosen. The target type is then still
    ''' Delivery, so this flag is what tells the two apart.
    ''' </summary>
    Private m_isAdvancedPurchase As Boolean


    ''' <summary>
    ''' Keeps the database used for the existence check and the configuration whose country decides
    ''' the target list.
    ''' </summary>
    Sub New(ByVal dbApp As Data.Database, ByVal currentConfig As Setup.Configuration)
        InitializeComponent()
        dbApplication = dbApp
        m_config = currentConfig
        ' -1 marks that no source type is preset; Load reselects the source combo only when the
        ' caller replaced it with a value of 0 or more.
        m_srcOperType = -1
    End Sub

    ''' <summary>
    ''' Target type chosen on the last OK click; Delivery covers both the delivery entry and the
    ''' advanced purchase entry.
    ''' </summary>
    Public ReadOnly Property SelectedOperType() As CommonModule.TOperType
        Get
            Return m_ToOperType
        End Get
    End Property

    Public Property SourceOperType() As Integer
        Get
            Return m_srcOperType
        End Get
        Set(ByVal value As Integer)
            m_srcOperType = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the field's array itself, so element 0 holds the number parsed on the last OK click.
    ''' </summary>
    Public ReadOnly Property DocNumbers() As Integer()
        Get
            Return m_docNumbers
        End Get
    End Property

    Public ReadOnly Property IsAdvancedPurchase() As Boolean
        Get
            Return m_isAdvancedPurchase
        End Get
    End Property

    ''' <summary>
    ''' Lets the caller prefill the number before the form is shown; Load keeps this text when a
    ''' source type was also preset.
    ''' </summary>
    Public WriteOnly Property SetDocNumber() As String
        Set(ByVal value As String)
            tbNumber.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Adds one localized ComboItem per recognised operation type, in the order given, with the
    ''' type as Value and a resource string as Name. Types with no matching Case produce no item.
    ''' </summary>
    Private Sub QuickFillCombo(ByRef cmb As Controls.MIComboBox, ByVal ParamArray ind() As CommonModule.TOperType)
        Dim cmbItem As ComboItem
        For I As Integer = 0 To ind.GetLength(0) - 1
            Select Case ind(I)
                ' These three types are matched with an empty body, so they never appear in either
                ' list.
                Case CommonModule.TOperType.ActOfTake, _
                    CommonModule.TOperType.Admin1, _
                    CommonModule.TOperType.Admin2
                Case CommonModule.TOperType.Delivery
                    cmbItem = New ComboItem
                    cmbItem.Value = ind(I)
                    cmbItem.Name = Dictionary.GetResource("strDeliveryOp")
                    cmb.Items.Add(cmbItem)
                    ' Only the target combo, recognised by its control name, gets a second item
                    ' with the same Delivery value but the advanced purchase label. btnOK_Click
                    ' tells the two apart by their displayed text, and renaming the control would
                    ' drop this entry.
                    If cmb.Name = "cmbTransformTo" Then
                        cmbItem = New ComboItem
                        cmbItem.Value = ind(I)
                        cmbItem.Name = Dictionary.GetResource("mnuEditDocsAdvancedPurchase.Text")
                        cmb.Items.Add(cmbItem)
                    End If
                Case CommonModule.TOperType.Sale
                    cmbItem = New ComboItem
                    cmbItem.Value = ind(I)
                    cmbItem.Name = Dictionary.GetResource("strSaleOp")
                    cmb.Items.Add(cmbItem)
                Case CommonModule.TOperType.ConsignationAccounting
                    cmbItem = New ComboItem
                    cmbItem.Value = ind(I)
                    cmbItem.Name = Dictionary.GetResource("strHelpConsigAcct")
                    cmb.Items.Add(cmbItem)
                Case CommonModule.TOperType.ReceiveConsignationAccounting
                    cmbItem = New ComboItem
                    cmbItem.Value = ind(I)
                    cmbItem.Name = Dictionary.GetResource("mnuOperReceiveConsignationAccounting.Text")
                    cmb.Items.Add(cmbItem)
                ' Поръчки
                Case CommonModule.TOperType.Request
                    cmbItem = New ComboItem
                    cmbItem.Value = ind(I)
                    cmbItem.Name = Dictionary.GetResource("strRequest")
                    cmb.Items.Add(cmbItem)
                Case CommonModule.TOperType.Offer
                    cmbItem = New ComboItem
                    cmbItem.Value = ind(I)
                    cmbItem.Name = Dictionary.GetResource("strOffer")
                    cmb.Items.Add(cmbItem)
                Case CommonModule.TOperType.ProformaInvoice
                    cmbItem = New ComboItem
                    cmbItem.Value = ind(I)
                    cmbItem.Name = Dictionary.GetResource("strProformInvoice")
                    cmb.Items.Add(cmbItem)
                Case CommonModule.TOperType.Order
                    cmbItem = New ComboItem
                    cmbItem.Value = ind(I)
                    cmbItem.Name = Dictionary.GetResource("strOrderOp")
                    cmb.Items.Add(cmbItem)
                Case CommonModule.TOperType.WarrantyCard
                    cmbItem = New ComboItem
                    cmbItem.Value = ind(I)
                    cmbItem.Name = Dictionary.GetResource("strWarrantyCard")
                    cmb.Items.Add(cmbItem)
                Case CommonModule.TOperType.ConsignationGiving
                    cmbItem = New ComboItem
                    cmbItem.Value = ind(I)
                    cmbItem.Name = Dictionary.GetResource("strConsigGivingTooltip")
                    cmb.Items.Add(cmbItem)
                Case CommonModule.TOperType.ReceiveConsignationGiving
                    cmbItem = New ComboItem
                    cmbItem.Value = ind(I)
                    cmbItem.Name = Dictionary.GetResource("mnuOperReceiveConsignationGive.Text")
                    cmb.Items.Add(cmbItem)
                Case CommonModule.TOperType.TransferOut
                    cmbItem = New ComboItem
                    cmbItem.Value = ind(I)
                    cmbItem.Name = Dictionary.GetResource("strTransferOp")
                    cmb.Items.Add(cmbItem)
                Case CommonModule.TOperType.Waste
                    cmbItem = New ComboItem
                    cmbItem.Value = ind(I)
                    cmbItem.Name = Dictionary.GetResource("strWasteOp")
                    cmb.Items.Add(cmbItem)
                Case CommonModule.TOperType.WriteOut
                    cmbItem = New ComboItem
                    cmbItem.Value = ind(I)
                    cmbItem.Name = Dictionary.GetResource("strWriteOutToolbar")
                    cmb.Items.Add(cmbItem)
                Case CommonModule.TOperType.DebitNote
                    cmbItem = New ComboItem
                    cmbItem.Value = ind(I)
                    cmbItem.Name = Dictionary.GetResource("strDebitNote")
                    cmb.Items.Add(cmbItem)

                Case CommonModule.TOperType.CreditNote
                    cmbItem = New ComboItem
                    cmbItem.Value = ind(I)
                    cmbItem.Name = Dictionary.GetResource("strCreditNote")
                    cmb.Items.Add(cmbItem)
                Case CommonModule.TOperType.Refund
                    cmbItem = New ComboItem
                    cmbItem.Value = ind(I)
                    cmbItem.Name = Dictionary.GetResource("strRefund")
                    cmb.Items.Add(cmbItem)
                Case CommonModule.TOperType.Production
                    cmbItem = New ComboItem
                    cmbItem.Value = ind(I)
                    cmbItem.Name = Dictionary.GetResource("strProductionToolbar")
                    cmb.Items.Add(cmbItem)
                Case CommonModule.TOperType.ComplexProduction
                    cmbItem = New ComboItem
                    cmbItem.Value = ind(I)
                    cmbItem.Name = Dictionary.GetResource("strComplexProductionTooltip")
                    cmb.Items.Add(cmbItem)
                Case CommonModule.TOperType.Revision
                    cmbItem = New ComboItem
                    cmbItem.Value = ind(I)
                    cmbItem.Name = Dictionary.GetResource("strRevisionOp")
                    cmb.Items.Add(cmbItem)
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Persists both combo selections and the number box under a fixed file name, so the next
    ''' opening starts from the last choices.
    ''' </summary>
    Protected Sub SerializationSave()
        Telbebex.Common.Serialization.Save("QuickTransformation.dat", Me, cmbTransformFrom, cmbTransformTo _
                                              , tbNumber)
    End Sub

    Protected Sub SerializationRestore()
        Telbebex.Common.Serialization.Restore("QuickTransformation.dat", Me, cmbTransformFrom, _
                                                 cmbTransformTo, tbNumber)
    End Sub

    Private Sub QuickTransformation_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) _
    Handles Me.FormClosing
        ' Runs on every close, including after OK, so the values used for a successful
        ' transformation are what SerializationRestore loads next time.
        SerializationSave()
    End Sub

    Private Sub QuickTransformation_Load(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles Me.Load
        Try
            Dim sOfferNumber As String = String.Empty
            ' With no prefilled number the OK button starts disabled until tbNumber_TextChanged
            ' sees text. sOfferNumber keeps the caller's number because SerializationRestore below
            ' may overwrite the text box.
            If tbNumber.Text = String.Empty Then
                btnOK.Enabled = False
            Else
                sOfferNumber = tbNumber.Text
            End If

            If tbNumber.Text = String.Empty Then
                btnOK.Enabled = False
            End If

            ' The source list is the same in every configuration, while the target list depends on
            ' the configured country group.
            cmbTransformTo.Items.Clear()
            QuickFillCombo(cmbTransformFrom, 2, 1, 6, 25, 8, 3, 11, 34, 26, 27, 15, 16, _
                           41, 42, 19, 13, 14, 12, 4)
            ' Configurations in the Bulgaria country group get a shorter target list than the
            ' others.
            If (CountryGroup(m_config.Country, TCountryGroups.Bulgaria)) Then
                QuickFillCombo(cmbTransformTo, 1, 8, 3, 11, 41, 19, 13, 12, 28, 4)
            Else
                QuickFillCombo(cmbTransformTo, 2, 1, 8, 3, 11, 34, 26, 27, 15, 41, 19, 13, 14, 12, 28, 4)
            End If
           
            ' Selecting index 0 gives both combos a default before SerializationRestore, which can
            ' replace the selections and the number with saved ones.
            cmbTransformFrom.SelectedIndex = 0
            cmbTransformTo.SelectedIndex = 0
            SerializationRestore()
            ' A preset source type wins over the restored one: the first source item whose Value
            ' equals it is selected, and the caller's number is written back over any restored
            ' number. If no item matches, the restored selection stays.
            If m_srcOperType > -1 Then
                For Each item As Common.ComboItem In cmbTransformFrom.Items
                    If item.Value = m_srcOperType Then
                        cmbTransformFrom.SelectedItem = item
                        Exit For
                    End If
                Next
                If Not String.IsNullOrEmpty(sOfferNumber) Then
                    tbNumber.Text = sOfferNumber
                End If
            End If
        Catch ex As Exception
            ErrorReport.ShowError(ex, "QuickTransformation_Load", "")
        End Try
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles btnOK.Click
        Try
            Dim result As Object = Nothing
            Dim sSourceDocNumber As String = tbNumber.Text
            ' Non-numeric text is reported as a missing document for the chosen source type, and
            ' nothing else happens.
            If CheckingForValidValue Then
                MessageNotSuchDocument()
                Exit Sub
            End If
            ' Rejects numbers larger than an Integer. OrElse stops at the length check for 11 or
            ' more characters. A 10-character text such as "2147483648" passes that check, but it
            ' converts to 2147483648 as Int64, which exceeds Integer.MaxValue 2147483647, so the
            ' warning is shown.
            If sSourceDocNumber.Length > 10 OrElse CType(tbNumber.Text, Int64) > Integer.MaxValue Then
                MIMessageBox.Show(Dictionary.GetResource("strNumberTooHighQuickTransformation"), Dictionary.GetResource("strWarning"))
                Exit Sub

            End If
            ' Stores the parsed number in the single slot the caller reads through DocNumbers.
            m_docNumbers(0) = CType(tbNumber.Text, Integer)
            If tbNumber.Text = String.Empty Then Exit Sub

            ' The source type is found by comparing the combo text with the same localized
            ' resources QuickFillCombo used, not by reading the selected item's Value. If no Case
            ' matches, m_srcOperType keeps its earlier value.
            Select Case cmbTransformFrom.Text()
                Case Dictionary.GetResource("strDeliveryOp")
                    m_srcOperType = 1
                Case Dictionary.GetResource("strSaleOp")
                    m_srcOperType = 2
                Case Dictionary.GetResource("strConsigGivingTooltip")
                    m_srcOperType = 15
                Case Dictionary.GetResource("mnuOperReceiveConsignationGive.Text")
                    m_srcOperType = 41
                Case Dictionary.GetResource("strHelpConsigAcct")
                    m_srcOperType = 16
                Case Dictionary.GetResource("mnuOperReceiveConsignationAccounting.Text")
                    m_srcOperType = 42
                    ' Поръчки
                Case Dictionary.GetResource("strRequest")
                    m_srcOperType = 12
                Case Dictionary.GetResource("strOffer")
                    m_srcOperType = 13
                Case Dictionary.GetResource("strProformInvoice")
                    m_srcOperType = 14
                Case Dictionary.GetResource("strOrderOp")
                    m_srcOperType = 19
                Case Dictionary.GetResource("strWasteOp")
                    m_srcOperType = 3
                Case Dictionary.GetResource("strWriteOutToolbar")
                    m_srcOperType = 11
                Case Dictionary.GetResource("strTransferOp")
                    m_srcOperType = 7
                Case Dictionary.GetResource("strRefund")
                    m_srcOperType = 34
                Case Dictionary.GetResource("strDebitNote")
                    m_srcOperType = 26
                Case Dictionary.GetResource("strCreditNote")
                    m_srcOperType = 27
                Case Dictionary.GetResource("strProductionToolbar")
                    m_srcOperType = 6
                Case Dictionary.GetResource("strComplexProductionTooltip")
                    m_srcOperType = 25
                Case Dictionary.GetResource("strRevisionOp")
                    m_srcOperType = 4
            End Select

            ' Each target label sets the TOperType to return, plus the chain of menu item names
            ' from the top menu down. The permissions on that chain decide whether the user may
            ' open that kind of document.
            Dim tmpOperType As String = cmbTransformTo.Text
            Dim path() As String
            Select Case tmpOperType
                Case Dictionary.GetResource("strDeliveryOp")
                    m_ToOperType = TOperType.Delivery
                    path = New String() {"mnuOperations", "mnuOperDeliveries"}
                Case Dictionary.GetResource("mnuEditDocsAdvancedPurchase.Text")
                    m_ToOperType = TOperType.Delivery
                    m_isAdvancedPurchase = True
                    path = New String() {"mnuOperations", "mnuOperManagement", "mnuOperManagementAdvancedPurchase"}
                Case Dictionary.GetResource("strSaleOp")
                    m_ToOperType = TOperType.Sale
                    path = New String() {"mnuOperations", "mnuOperSales"}
                    ' Поръчки
                Case Dictionary.GetResource("strRequest")
                    m_ToOperType = TOperType.Request
                    path = New String() {"mnuOperations", "mnuOperManagement", "mnuOperManagementRequests"}
                Case Dictionary.GetResource("strOffer")
                    m_ToOperType = TOperType.Offer
                    path = New String() {"mnuOperations", "mnuOperManagement", "mnuOperManagementOffers"}
                Case Dictionary.GetResource("strProformInvoice")
                    m_ToOperType = TOperType.ProformaInvoice
                    path = New String() {"mnuOperations", "mnuOperManagement", "mnuOperManagementProforms"}
                Case Dictionary.GetResource("strOrderOp")
                    m_ToOperType = TOperType.Order
                    path = New String() {"mnuOperations", "mnuOperManagement", "mnuOperManagementOrders"}
                Case Dictionary.GetResource("strWarrantyCard")
                    m_ToOperType = TOperType.WarrantyCard
                    path = New String() {"mnuOperations", "mnuOperManagement", "mnuOperManagementGuarantees"}
                Case Dictionary.GetResource("strConsigGivingTooltip")
                    m_ToOperType = TOperType.ConsignationGiving
                    path = New String() {"mnuOperations", "mnuOperConsignation", "mnuOperIssueConsign", "mnuOperConsignationGive"}
                Case Dictionary.GetResource("mnuOperReceiveConsignationGive.Text")
                    m_ToOperType = TOperType.ReceiveConsignationGiving
                    path = New String() {"mnuOperations", "mnuOperConsignation", "mnuOperReceiveConsign", "mnuOperReceiveConsignationGive"}
                Case Dictionary.GetResource("strTransferOp")
                    m_ToOperType = TOperType.Transfer
                    path = New String() {"mnuOperations", "mnuOperTransfer"}
                Case Dictionary.GetResource("strWasteOp")
                    m_ToOperType = TOperType.Waste
                    path = New String() {"mnuOperations", "mnuOperWaste"}
                Case Dictionary.GetResource("strWriteOutToolbar")
                    m_ToOperType = TOperType.WriteOut
                    path = New String() {"mnuOperations", "mnuOperWriteOut"}
                Case Dictionary.GetResource("strRefund")
                    m_ToOperType = TOperType.Refund
                    path = New String() {"mnuOperations", "mnuOperRefund"}
                Case Dictionary.GetResource("strDebitNote")
                    m_ToOperType = TOperType.DebitNote
                    path = New String() {"mnuOperations", "mnuOperNotes", "mnuOperDebitNote"}
                Case Dictionary.GetResource("strCreditNote")
                    m_ToOperType = TOperType.CreditNote
                    path = New String() {"mnuOperations", "mnuOperNotes", "mnuOperCreditNote"}
                Case Dictionary.GetResource("strRevisionOp")
                    m_ToOperType = TOperType.Revision
                    path = New String() {"mnuEdit", "mnuEditAdministrate", "mnuEditAdminRevision"}
                ' An unknown label leaves m_ToOperType unchanged and gives an empty path.
                Case Else
                    path = New String() {}
            End Select

            ' Each menu item in the path must have the Available permission. The loop stops at the
            ' first one that does not, leaving AllowToTransform False; with an empty path the loop
            ' does not run and the flag stays True.
            Dim AllowToTransform As Boolean = True
            For Each item As String In path
                AllowToTransform = UserSecurity.Security.GetControlSetting(item) = PermisionType.Available
                If Not AllowToTransform Then
                    Exit For
                End If
            Next

            ' Counts operations whose Acct is the parsed number and whose OperType is the chosen
            ' source type. The number is taken from the Integer field, not from the raw text box.
            If Not String.IsNullOrEmpty(tbNumber.Text) Then
                Dim sSQL As String = "SELECT COUNT(Acct) " + "FROM operations WHERE Acct = " & m_docNumbers(0).ToString() & " AND OperType = " & m_srcOperType
                result = dbApplication.ExecuteScalar(sSQL)
            End If

            ' If the count query did not run, result is still Nothing and CInt turns it into 0,
            ' which gives the not-found message. With a match and permission, DialogResult OK ends
            ' the dialog; without permission the user is told the target type is denied and the
            ' form stays open.
            If CInt(result) > 0 Then
                If AllowToTransform Then
                    Me.DialogResult = Windows.Forms.DialogResult.OK
                Else
                    MIMessageBox.Show(String.Format(Dictionary.GetResource("strTransformationDenied"), cmbTransformTo.Text), Dictionary.GetResource("strWarning"))
                End If


            Else
                MessageNotSuchDocument()

            End If
        Catch ex As Exception
            ErrorReport.ShowError(ex, "QuickTransformation_Load", "")

        End Try
    End Sub
    ''' <summary>
    ''' Message naming the currently shown source type, used both for non-numeric input and for a
    ''' zero count.
    ''' </summary>
    Private Sub MessageNotSuchDocument()
        MIMessageBox.Show(String.Format(Dictionary.GetResource("strQuickTransformationNotDocument"), cmbTransformFrom.Text), Dictionary.GetResource("strWarning"))
    End Sub

    ''' <summary>
    ''' Keeps OK enabled for any non-empty text and disabled for empty text. Non-numeric text is
    ''' flagged rather than blocked, so btnOK_Click can explain it to the user.
    ''' </summary>
    Private Sub tbNumber_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles tbNumber.TextChanged
        If tbNumber.Text <> String.Empty Then
            If Not IsNumeric(tbNumber.Text) Then
                CheckingForValidValue = True
                btnOK.Enabled = True
            Else
                CheckingForValidValue = False
                btnOK.Enabled = True
                Exit Sub
            End If
        Else : btnOK.Enabled = False
        End If
    End Sub
End Class
End Namespace
