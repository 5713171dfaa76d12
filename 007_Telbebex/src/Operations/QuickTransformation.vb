' Dialog that lets the user pick an existing document by its number and source operation type, and
' choose a target operation type. It accepts only when the document exists and the user may open
' the target. Load fills the two combo boxes with localized captions and then restores the last
' choices and number, which closing saves again. The OK handler maps the captions back to
' operation codes, checks menu permissions for the target and counts matching rows in the
' operations table. It sets DialogResult to OK only when both checks pass, and the choices are
' then exposed through the read-only properties.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports System.Diagnostics
Imports Telbebex.Common
Imports Telbebex.Common.CommonModule
Imports Telbebex.Security
Imports Telbebex.Setup
Imports Telbebex.Data
Imports Telbebex.Resources

Namespace Operations
Partial Public Class QuickTransformation
    Inherits Controls.MIForm

#Region "Fields"
    Private documentsDBL As ChooseDocument_DBL

    ''' <summary>
    ''' Operation code of the source document as stored in the OperType column; the OK handler sets
    ''' it from the source caption and the existence query uses it.
    ''' </summary>
    Dim m_srcOperType As Integer
    ''' <summary>
    ''' Target operation type chosen in the OK handler; it keeps its previous value when the target
    ''' caption matches no case.
    ''' </summary>
    Dim m_ToOperType As TOperType
    ''' <summary>
    ''' One-element array (upper bound 0) holding the entered document number, filled by the OK
    ''' handler before the existence check.
    ''' </summary>
    Dim m_docNumbers(0) As Integer
    Private dbApplication As Database
    Private m_config As Configuration

    Private _statePersistency As Common.ElementStatePersistency
    Private strSortColumn As String
    Private m_stateFileName As String = "QuickTransformation_xml.dat"
    Private m_statePersistency As New Common.ElementStatePersistency
    Private WithEvents viewData As System.Data.DataView
#End Region

#Region "Properties"
    ''' <summary>
    ''' Target type from the last OK click; meaningful once the dialog has returned OK.
    ''' </summary>
    ReadOnly Property SelectedOperType() As TOperType
        Get
            Return m_ToOperType
        End Get
    End Property

    ''' <summary>
    ''' Source operation code from the last OK click, the same value used in the existence query.
    ''' </summary>
    ReadOnly Property SourceOperType() As Integer
        Get
            Return m_srcOperType
        End Get
    End Property

    ''' <summary>
    ''' Returns the field's array itself, not a copy, so changes made through it are seen by the
    ''' form.
    ''' </summary>
    ReadOnly Property DocNumbers() As Integer()
        Get
            Return m_docNumbers
        End Get
    End Property

#End Region

#Region "Methods"

    ''' <summary>
    ''' Stores the database and configuration for the existence query; InitializeComponent runs
    ''' first so the designer controls exist before any handler uses them.
    ''' </summary>
    Public Sub New(ByVal dbApp As Database, ByVal currentConfig As Configuration)
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        dbApplication = dbApp
        m_config = currentConfig
        _statePersistency = New Common.ElementStatePersistency
        documentsDBL = New ChooseDocument_DBL(dbApp, currentConfig)

    End Sub

    ''' <summary>
    ''' Appends one localized caption per operation type, in the order given, so item order follows
    ''' the argument list. The captions double as keys: the OK handler and MessageNotSuchDocument
    ''' map the selected text back through the same resource names, so a caption changed here must
    ''' change there too. A type with no case adds nothing and only raises an assertion in debug
    ''' builds.
    ''' </summary>
    Private Sub QuickFillCombo(ByRef cmb As Controls.MIComboBox, ByVal ParamArray ind() As TOperType)
        Dim I As Integer
        For I = 0 To ind.GetLength(0) - 1
            Select Case ind(I)
                Case TOperType.optSales
                    cmb.Items.Add(Dictionary.GetResource("strSaleOp"))
                Case TOperType.optDelivery
                    cmb.Items.Add(Dictionary.GetResource("strDeliveryOp"))
                Case TOperType.optHelpingConsignmentAccounting
                    cmb.Items.Add(Dictionary.GetResource("strHelpConsigAcct"))
                Case TOperType.optRequest
                    cmb.Items.Add(Dictionary.GetResource("strRequest"))
                Case TOperType.optOffer
                    cmb.Items.Add(Dictionary.GetResource("strOffer"))
                Case TOperType.optProformInvoice
                    cmb.Items.Add(Dictionary.GetResource("strProformInvoice"))
                Case TOperType.optOrder
                    cmb.Items.Add(Dictionary.GetResource("strOrderOp"))
                Case TOperType.optWarrantyCard
                    cmb.Items.Add(Dictionary.GetResource("strWarrantyCard"))
                Case TOperType.optConsignmentGroup
                    cmb.Items.Add(Dictionary.GetResource("strConsigGivingTooltip"))
                Case TOperType.optTranfers
                    cmb.Items.Add(Dictionary.GetResource("strTransferOp"))
                Case TOperType.optWaste
                    cmb.Items.Add(Dictionary.GetResource("strWasteOp"))
                Case TOperType.optWriteOff
                    cmb.Items.Add(Dictionary.GetResource("strWriteOutToolbar"))
                Case TOperType.optDebitNote
                    cmb.Items.Add(Dictionary.GetResource("strDebitNote"))
                Case TOperType.optCreditNote
                    cmb.Items.Add(Dictionary.GetResource("strCreditNote"))
                Case TOperType.optRefund
                    cmb.Items.Add(Dictionary.GetResource("strRefund"))
                Case TOperType.optProduction
                    cmb.Items.Add(Dictionary.GetResource("strProductionToolbar"))
                Case TOperType.optProductionRecipe
                    cmb.Items.Add(Dictionary.GetResource("strComplexProductionTooltip"))
                Case TOperType.optRevision
                    cmb.Items.Add(Dictionary.GetResource("strRevisionOp"))
                Case Else
                    Debug.Assert(False, "The resource for the target operation is not set!")
            End Select
        Next I
    End Sub

    ''' <summary>
    ''' Writes the two combo selections and the number box to a state file so the next opening can
    ''' restore them.
    ''' </summary>
    Protected Sub SerializationSave()
        Serialization.Save("QuickTransformation.dat", Me, cmbTransformFrom, cmbTransformTo, tbNumber)
    End Sub

    ''' <summary>
    ''' Reads back what SerializationSave wrote; it must run after the combos are filled so a
    ''' restored selection can match an existing item.
    ''' </summary>
    Protected Sub SerializationRestore()
        Serialization.Restore("QuickTransformation.dat", Me, cmbTransformFrom, cmbTransformTo, tbNumber)
    End Sub

    ''' <summary>
    ''' Saving on every close, whether or not OK was accepted, keeps the last entry for the next
    ''' time the dialog opens.
    ''' </summary>
    Private Sub QuickTransformation_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        SerializationSave()
    End Sub

    ''' <summary>
    ''' Errors while filling or restoring are reported through ErrorReport instead of stopping the
    ''' form from opening.
    ''' </summary>
    Private Sub QuickTransformation_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' With no number yet, OK stays disabled; the text-changed handler turns it on once
            ' text is present.
            If tbNumber.Text = String.Empty Then
                btnOK.Enabled = False
            End If
            ' Only the target list is cleared before filling. The source list offers production,
            ' recipe production and helper consignment accounting, which the target list lacks,
            ' while only the target list offers the warranty card.
            cmbTransformTo.Items.Clear()
            QuickFillCombo(cmbTransformFrom, TOperType.optSales, TOperType.optDelivery, TOperType.optProduction, TOperType.optProductionRecipe, _
                                    TOperType.optTranfers, TOperType.optWaste, TOperType.optWriteOff, TOperType.optRefund, TOperType.optDebitNote, _
                                    TOperType.optCreditNote, TOperType.optConsignmentGroup, TOperType.optHelpingConsignmentAccounting, TOperType.optOrder, TOperType.optOffer, TOperType.optProformInvoice, TOperType.optRequest, TOperType.optRevision)
            QuickFillCombo(cmbTransformTo, TOperType.optSales, TOperType.optDelivery, TOperType.optTranfers, TOperType.optWaste, TOperType.optWriteOff, _
                                    TOperType.optRefund, TOperType.optDebitNote, TOperType.optCreditNote, TOperType.optConsignmentGroup, TOperType.optOrder, TOperType.optOffer, TOperType.optProformInvoice, _
                                    TOperType.optRequest, TOperType.optWarrantyCard, TOperType.optRevision)
            ' Defaults to the first item of each list; SerializationRestore below may replace
            ' these with the last saved choice.
            cmbTransformFrom.SelectedIndex = 0
            cmbTransformTo.SelectedIndex = 0
            SerializationRestore()
        Catch exc As Exception
            Telbebex.Controls.ErrorReport.ShowError(exc, "QuickTransformation_Load", "")
        End Try
    End Sub

    ''' <summary>
    ''' Validates in a fixed order: non-numeric text, then size, then the caption-to-code mappings,
    ''' permissions and finally the database count. Each failure shows a message and leaves the
    ''' dialog open. Only a found document with full permission sets DialogResult.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Try
            ' cnt starts as Nothing and receives the scalar query result only when the number box
            ' has text.
            Dim blnAllowed As Boolean, cnt As Object = Nothing
            Dim sqlString, strNumberDocument As String
            Dim listOperations() As String

            strNumberDocument = tbNumber.Text

            ' The text-changed handler sets this flag for non-numeric text. Such input is reported
            ' as a missing document, and the exit comes before the CLng conversion below.
            If CheckingForValidValue = True Then
                MessageNotSuchDocument()
                Exit Sub
            End If

            ' OrElse stops after the length test, so an 11-digit entry never reaches CLng. A
            ' 10-digit entry is converted as Long first: 2147483648 exceeds Integer.MaxValue
            ' 2147483647 and gets the warning, while 2147483647 passes and fits CInt.
            If strNumberDocument.Length > 10 OrElse CLng(tbNumber.Text) > Integer.MaxValue Then
                Telbebex.Controls.MIMessageBox.Show(String.Format(Dictionary.GetResource("strNumberTooHighQuickTransformation"), Dictionary.GetResource("strHelpConsigAcct")), Dictionary.GetResource("strWarning"))
                Exit Sub
            Else : m_docNumbers(0) = CInt(tbNumber.Text)
            End If
            If tbNumber.Text = String.Empty Then
                Exit Sub
            End If

            ' Turns the selected source caption into the code stored in the OperType column; some
            ' types use fixed numbers and others the enum value. An unmatched caption keeps the
            ' previous code and only asserts in debug builds.
            Select Case cmbTransformFrom.Text
                Case Dictionary.GetResource("strDeliveryOp")
                    m_srcOperType = 1
                Case Dictionary.GetResource("strSaleOp")
                    m_srcOperType = 2
                Case Dictionary.GetResource("strConsigGivingTooltip")
                    m_srcOperType = 15
                Case Dictionary.GetResource("strHelpConsigAcct")
                    m_srcOperType = 16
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
                    m_srcOperType = TOperType.optRefund
                Case Dictionary.GetResource("strDebitNote")
                    m_srcOperType = TOperType.optDebitNote
                Case Dictionary.GetResource("strCreditNote")
                    m_srcOperType = TOperType.optCreditNote
                Case Dictionary.GetResource("strProductionToolbar")
                    m_srcOperType = TOperType.optProduction
                Case Dictionary.GetResource("strComplexProductionTooltip")
                    m_srcOperType = TOperType.optProductionRecipe
                Case Dictionary.GetResource("strRevisionOp")
                    m_srcOperType = 4
                Case Else
                    Debug.Assert(False, "Source OperType for the selected operation is not set!")
            End Select

            ' Each target caption yields the target type and the menu path the user must be fully
            ' allowed to open, from the top menu down to the item. The revision target is guarded
            ' by the edit menu path instead of the operations menu.
            Select Case cmbTransformTo.Text
                Case Dictionary.GetResource("strDeliveryOp")
                    m_ToOperType = TOperType.optDelivery
                    listOperations = New String() {"mnuOperations", "mnuOperDeliveries"}
                Case Dictionary.GetResource("strSaleOp")
                    m_ToOperType = TOperType.optSales
                    listOperations = New String() {"mnuOperations", "mnuOperSales"}
                Case Dictionary.GetResource("strRequest")
                    m_ToOperType = TOperType.optRequest
                    listOperations = New String() {"mnuOperations", "mnuOperManagement", "mnuOperManagementRequests"}
                Case Dictionary.GetResource("strOffer")
                    m_ToOperType = TOperType.optOffer
                    listOperations = New String() {"mnuOperations", "mnuOperManagement", "mnuOperManagementOffers"}
                Case Dictionary.GetResource("strProformInvoice")
                    m_ToOperType = TOperType.optProformInvoice
                    listOperations = New String() {"mnuOperations", "mnuOperManagement", "mnuOperManagementProforms"}
                Case Dictionary.GetResource("strOrderOp")
                    m_ToOperType = TOperType.optOrder
                    listOperations = New String() {"mnuOperations", "mnuOperManagement", "mnuOperManagementOrders"}
                Case Dictionary.GetResource("strWarrantyCard")
                    m_ToOperType = TOperType.optWarrantyCard
                    listOperations = New String() {"mnuOperations", "mnuOperManagement", "mnuOperManagementGuarantees"}
                Case Dictionary.GetResource("strConsigGivingTooltip")
                    m_ToOperType = TOperType.optConsignmentGroup
                    listOperations = New String() {"mnuOperations", "mnuOperConsignation", "mnuOperConsignationGive"}
                Case Dictionary.GetResource("strTransferOp")
                    m_ToOperType = TOperType.optTranfers
                    listOperations = New String() {"mnuOperations", "mnuOperTransfer"}
                Case Dictionary.GetResource("strWasteOp")
                    m_ToOperType = TOperType.optWaste
                    listOperations = New String() {"mnuOperations", "mnuOperWaste"}
                Case Dictionary.GetResource("strWriteOutToolbar")
                    m_ToOperType = TOperType.optWriteOff
                    listOperations = New String() {"mnuOperations", "mnuOperWriteOut"}
                Case Dictionary.GetResource("strRefund")
                    m_ToOperType = TOperType.optRefund
                    listOperations = New String() {"mnuOperations", "mnuOperRefund"}
                Case Dictionary.GetResource("strDebitNote")
                    m_ToOperType = TOperType.optDebitNote
                    listOperations = New String() {"mnuOperations", "mnuOperNotes", "mnuOperDebitNote"}
                Case Dictionary.GetResource("strCreditNote")
                    m_ToOperType = TOperType.optCreditNote
                    listOperations = New String() {"mnuOperations", "mnuOperNotes", "mnuOperCreditNote"}
                Case Dictionary.GetResource("strRevisionOp")
                    m_ToOperType = TOperType.optRevision
                    listOperations = New String() {"mnuEdit", "mnuEditAdministrate", "mnuEditAdminRevision"}
                Case Else
                    ' An empty path leaves blnAllowed True in the loop below, so an unmatched
                    ' target is not blocked by permissions.
                    listOperations = New String() {}
                    Debug.Assert(False, "Destination OperType for the selected operation is not set!")
            End Select

            ' Starts allowed, so the loop only has to look for a failing item.
            blnAllowed = True

            Dim p As String
            For Each p In listOperations
                ' Each name must have exactly OpenFull, and the first item with any other setting
                ' ends the loop with blnAllowed False. For an offer, mnuOperations,
                ' mnuOperManagement and mnuOperManagementOffers must all be OpenFull.
                blnAllowed = Security.UserSecurity.Security.GetControlSetting(p) = PermisionType.OpenFull
                If Not blnAllowed Then Exit For
            Next p


            If Not String.IsNullOrEmpty(tbNumber.Text) Then
                ' Counts operations rows whose Acct equals the entered number and whose OperType
                ' equals the source code; both values are integers turned into text with CStr.
                sqlString = "SELECT COUNT(Acct) FROM operations WHERE Acct = " & CStr(m_docNumbers(0)) & " AND OperType = " & CStr(m_srcOperType)


                cnt = dbApplication.ExecuteScalar(sqlString)

            End If

            ' If the query did not run, cnt is still Nothing, which CInt turns into 0, so that
            ' case falls to the missing-document message. A count above zero means the source
            ' document exists.
            If CInt(cnt) > 0 Then

                If blnAllowed = True Then
                    ' Setting DialogResult on a dialog shown modally closes it and returns OK,
                    ' after which the properties hold the accepted choices.
                    Me.DialogResult = System.Windows.Forms.DialogResult.OK
                Else
                    Telbebex.Controls.MIMessageBox.Show(String.Format(Dictionary.GetResource("strTransformationDenied"), cmbTransformTo.Text), Dictionary.GetResource("strWarning"))
                End If
            Else

                ' Reached whenever the document is absent, whatever the permissions.
                MessageNotSuchDocument()
            End If

        Catch exc As Exception
            Telbebex.Controls.ErrorReport.ShowError(exc, "QuickTransformation_Load", "")
        End Try
    End Sub
    ''' <summary>
    ''' Warns that no document of the selected source type has the entered number. Each branch
    ''' formats the shared message with the caption it matched, so the text names the chosen source
    ''' type; a caption with no case shows nothing.
    ''' </summary>
    Private Sub MessageNotSuchDocument()
        Select Case cmbTransformFrom.Text
            Case Dictionary.GetResource("strDeliveryOp")
                Telbebex.Controls.MIMessageBox.Show(String.Format(Dictionary.GetResource("strQuickTransformationNotDocument"), Dictionary.GetResource("strDeliveryOp")), Dictionary.GetResource("strWarning"))
            Case Dictionary.GetResource("strSaleOp")
                Telbebex.Controls.MIMessageBox.Show(String.Format(Dictionary.GetResource("strQuickTransformationNotDocument"), Dictionary.GetResource("strSaleOp")), Dictionary.GetResource("strWarning"))
            Case Dictionary.GetResource("strConsigGivingTooltip")
                Telbebex.Controls.MIMessageBox.Show(String.Format(Dictionary.GetResource("strQuickTransformationNotDocument"), Dictionary.GetResource("strConsigGivingTooltip")), Dictionary.GetResource("strWarning"))
            Case Dictionary.GetResource("strHelpConsigAcct")
                Telbebex.Controls.MIMessageBox.Show(String.Format(Dictionary.GetResource("strQuickTransformationNotDocument"), Dictionary.GetResource("strHelpConsigAcct")), Dictionary.GetResource("strWarning"))
            Case Dictionary.GetResource("strRequest")
                Telbebex.Controls.MIMessageBox.Show(String.Format(Dictionary.GetResource("strQuickTransformationNotDocument"), Dictionary.GetResource("strRequest")), Dictionary.GetResource("strWarning"))
            Case Dictionary.GetResource("strOffer")
                Telbebex.Controls.MIMessageBox.Show(String.Format(Dictionary.GetResource("strQuickTransformationNotDocument"), Dictionary.GetResource("strOffer")), Dictionary.GetResource("strWarning"))
            Case Dictionary.GetResource("strProformInvoice")
                Telbebex.Controls.MIMessageBox.Show(String.Format(Dictionary.GetResource("strQuickTransformationNotDocument"), Dictionary.GetResource("strProformInvoice")), Dictionary.GetResource("strWarning"))
            Case Dictionary.GetResource("strOrderOp")
                Telbebex.Controls.MIMessageBox.Show(String.Format(Dictionary.GetResource("strQuickTransformationNotDocument"), Dictionary.GetResource("strOrderOp")), Dictionary.GetResource("strWarning"))
            Case Dictionary.GetResource("strWasteOp")
                Telbebex.Controls.MIMessageBox.Show(String.Format(Dictionary.GetResource("strQuickTransformationNotDocument"), Dictionary.GetResource("strWasteOp")), Dictionary.GetResource("strWarning"))
            Case Dictionary.GetResource("strWriteOutToolbar")
                Telbebex.Controls.MIMessageBox.Show(String.Format(Dictionary.GetResource("strQuickTransformationNotDocument"), Dictionary.GetResource("strWriteOutToolbar")), Dictionary.GetResource("strWarning"))
            Case Dictionary.GetResource("strTransferOp")
                Telbebex.Controls.MIMessageBox.Show(String.Format(Dictionary.GetResource("strQuickTransformationNotDocument"), Dictionary.GetResource("strTransferOp")), Dictionary.GetResource("strWarning"))
            Case Dictionary.GetResource("strRefund")
                Telbebex.Controls.MIMessageBox.Show(String.Format(Dictionary.GetResource("strQuickTransformationNotDocument"), Dictionary.GetResource("strRefund")), Dictionary.GetResource("strWarning"))
            Case Dictionary.GetResource("strDebitNote")
                Telbebex.Controls.MIMessageBox.Show(String.Format(Dictionary.GetResource("strQuickTransformationNotDocument"), Dictionary.GetResource("strDebitNote")), Dictionary.GetResource("strWarning"))

            Case Dictionary.GetResource("strCreditNote")
                Telbebex.Controls.MIMessageBox.Show(String.Format(Dictionary.GetResource("strQuickTransformationNotDocument"), Dictionary.GetResource("strCreditNote")), Dictionary.GetResource("strWarning"))
            Case Dictionary.GetResource("strProductionToolbar")
                Telbebex.Controls.MIMessageBox.Show(String.Format(Dictionary.GetResource("strQuickTransformationNotDocument"), Dictionary.GetResource("strProductionToolbar")), Dictionary.GetResource("strWarning"))
            Case Dictionary.GetResource("strComplexProductionTooltip")
                Telbebex.Controls.MIMessageBox.Show(String.Format(Dictionary.GetResource("strQuickTransformationNotDocument"), Dictionary.GetResource("strComplexProductionTooltip")), Dictionary.GetResource("strWarning"))
            Case Dictionary.GetResource("strRevisionOp")
                Telbebex.Controls.MIMessageBox.Show(String.Format(Dictionary.GetResource("strQuickTransformationNotDocument"), Dictionary.GetResource("strRevisionOp")), Dictionary.GetResource("strWarning"))
        End Select
    End Sub

    ''' <summary>
    ''' True while the number box holds non-empty text that IsNumeric rejects, and the OK handler
    ''' checks it first. It keeps its last value when the box is emptied, but OK is then disabled.
    ''' </summary>
    Private CheckingForValidValue As Boolean = False
    ''' <summary>
    ''' OK is enabled for any non-empty text, numeric or not, so bad input is reported by the OK
    ''' handler rather than blocked here.
    ''' </summary>
    Private Sub tbNumber_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbNumber.TextChanged

        If Not tbNumber.Text = String.Empty Then
            If IsNumeric(tbNumber.Text) = False Then
                CheckingForValidValue = True
                btnOK.Enabled = True
            Else
                CheckingForValidValue = False
                btnOK.Enabled = True
            End If

        Else
            btnOK.Enabled = False
        End If


    End Sub
#End Region
End Class
End Namespace
