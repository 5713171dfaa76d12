' Shows an import processing document on the screen used for received debit and credit notes, and
' lets the user spread extra expenses over the rows. The user spreads them either by quantity or
' by amount, through two text boxes and the ImportProcessing operation given to the constructor.
' On Enter, a text box calls the matching calculation on that operation and resets the other box
' to zero. The load override sets the label texts, calls the base load, and then rearranges the
' buttons and hides menus that do not apply. After a save, the form just closes.
Imports Telbebex.Common.CommonModule
Imports Telbebex.Common

Namespace Operations

#Region " Import Processing "

Public Class ImportProcessingForm
    Inherits ReceiveDebitCreditNotesForm

#Region "Fields"
    ''' <summary>
    ''' This is the same operation that is passed to the base constructor, kept here under its
    ''' ImportProcessing type so the expense calculations can be reached; the parameterless
    ''' constructor leaves it Nothing.
    ''' </summary>
    Dim m_importProcessing As ImportProcessing
#End Region

#Region "Constructor"
    Public Sub New()
        InitializeComponent()

    End Sub
    Public Sub New(ByVal opImportProcessing As ImportProcessing)
        MyBase.New(opImportProcessing)

        Me.InitializeComponent()

        ' Anchoring is cleared while the grid is placed below the by-amount label, then restored
        ' below so the grid stretches with the form in all directions.
        Me.dgView.Anchor = AnchorStyles.None
        Me.dgView.Location = New System.Drawing.Point(12, lblCalculationByAmount.Top + lblCalculationByAmount.Height + 12)
        Me.dgView.Top = lblCalculationByAmount.Top + lblCalculationByAmount.Height + 12
        ' The grid fills the height down to the buttons, e.g. form height 600, top 80 and button
        ' height 23 give 600 - 80 - 23 - 60 = 437.
        Me.dgView.Height = Me.Height - Me.dgView.Top - Me.btnOptions.Height - 50 - 10
        Me.dgView.Width = Me.Width - 40
        Me.dgView.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right

        InitControls()
        m_importProcessing = opImportProcessing
    End Sub
#End Region

#Region "Private Methods"

    Private Sub tbCalculationByQtty_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbCalculationByQtty.KeyDown
        Dim dExpensesByQtty As Double

        Select Case e.KeyCode
            Case Keys.Enter, Keys.Return
                ' The parse result is ignored, so text that cannot be parsed spreads 0. The
                ' decimal separator may be "." or ",".
                MINumericParse(Me.tbCalculationByQtty.Text, dExpensesByQtty)
                m_importProcessing.CalculateExpensesByQtty(dExpensesByQtty)
                ' Zeroing the other box shows that only the last spreading method entered applies,
                ' e.g. Enter on 120 by quantity calls CalculateExpensesByQtty(120) and sets the
                ' amount box to 0.00.
                Me.tbCalculationByAmount.Text = Format(0, "0.00")
        End Select

    End Sub
    Private Sub tbCalculationByAmount_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbCalculationByAmount.KeyDown
        Dim dExpensesByAmount As Double

        Select Case e.KeyCode
            Case Keys.Enter, Keys.Return
                MINumericParse(Me.tbCalculationByAmount.Text, dExpensesByAmount)
                m_importProcessing.CalculateExpensesByAmount(dExpensesByAmount)
                Me.tbCalculationByQtty.Text = Format(0, "0.00")
        End Select

    End Sub

    Protected Overrides Sub OnOperationsFormLoad()
        ' Both label texts come from resource dictionary keys and are set before the base load
        ' runs.
        Me.lblCalculationByQtty.Text = Resources.Dictionary.GetResource("strCalculateImportByQtty")
        Me.lblCalculationByAmount.Text = Resources.Dictionary.GetResource("strCalculateImportByAmount")

        MyBase.OnOperationsFormLoad()

        btnOptions.Visible = True
        ' The options button sits 50 pixels above the form's bottom edge, and the button panel is
        ' aligned 2 pixels above it and 30 pixels from the right edge.
        btnOptions.Location = New System.Drawing.Point(12, Me.Height - btnOptions.Height - 50)
        ButtonsLayoutPanel.Top = Me.btnOptions.Top - 2
        ButtonsLayoutPanel.Left = Me.Width - ButtonsLayoutPanel.Width - 30

        dgView.AllowNewRow = False
        SummaryInfoLayoutPanel.Visible = False

        mnuPrintBarcodes.Visible = False
        mnuWithoutZeroQuantities.Visible = False
        mnuSendDocByEMail.Visible = False

        ' The document note is emptied on every load.
        Me.m_importProcessing.DocNote = String.Empty
    End Sub
    ''' <summary>
    ''' Unlike the base, this always opens the delivery form as an import invoice, whatever the
    ''' country, and never sends by e-mail.
    ''' </summary>
    Protected Overrides Sub IssueInvoice()
        ' if legal invoice is issued when operation is saved
        Dim frmInvoice As InvoiceDeliveryForm = New InvoiceDeliveryForm(m_operation.DatabaseApplication, _
                                                                        TOperType.ImportInvoice, _
                                                                        m_operation.DocNumber, _
                                                                        m_operation.PartnerID, _
                                                                        m_operation.Config, _
                                                                        False)
        frmInvoice.ShowDialog()
        frmInvoice.Dispose()
    End Sub
    ''' <summary>
    ''' Left empty so that no row formatting is applied to the cells.
    ''' </summary>
    Protected Overrides Sub PaintData(ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs)
    End Sub
    ''' <summary>
    ''' The form closes right after a save, without the base after-save processing.
    ''' </summary>
    Protected Overrides Sub ProcessOperationAfterSaveOperation()
        ClosingFlag = False
        Me.Close()
    End Sub
    Private Sub InitControls()
        Me.tbCalculationByQtty.Text = Format(0, "0.00")
        Me.tbCalculationByAmount.Text = Format(0, "0.00")
    End Sub

#End Region

End Class

#End Region

End Namespace
