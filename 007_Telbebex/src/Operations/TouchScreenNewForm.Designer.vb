Namespace Operations
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TouchScreenNewForm
    Inherits Telbebex.Operations.OperationsForm

    'Требуется старшему модулю для модульной композиции Windows Forms.
    Private components As System.ComponentModel.IContainer


    Friend WithEvents cmbObjects As Telbebex.Controls.MIComboBox
    Friend WithEvents pnlSettings As Telbebex.Controls.MITableLayoutPanel
    Friend WithEvents btnOKOperation As Telbebex.Controls.MIButton
    Friend WithEvents btnCancelOperation As Telbebex.Controls.MIButton
    Friend WithEvents pnlOKCancel As Telbebex.Controls.MITableLayoutPanel
    Friend WithEvents tbPassword As Telbebex.Controls.MITextBox
    Friend WithEvents mnuPaymentsContext As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents btnDigit9 As Telbebex.Controls.MIButton
    Friend WithEvents btnDigit8 As Telbebex.Controls.MIButton
    Friend WithEvents pnlTouchScreen As Telbebex.Controls.MIPanel
    Friend WithEvents pnlLeft As Telbebex.Controls.MITableLayoutPanel
    Friend WithEvents pnlNumPad As Telbebex.Controls.MITableLayoutPanel
    Friend WithEvents btnDigit7 As Telbebex.Controls.MIButton
    Friend WithEvents btnDigit6 As Telbebex.Controls.MIButton
    Friend WithEvents btnDigit5 As Telbebex.Controls.MIButton
    Friend WithEvents btnDigit4 As Telbebex.Controls.MIButton
    Friend WithEvents btnDigit3 As Telbebex.Controls.MIButton
    Friend WithEvents btnDigit2 As Telbebex.Controls.MIButton
    Friend WithEvents btnDigit1 As Telbebex.Controls.MIButton
    Friend WithEvents btnEnter As Telbebex.Controls.MIButton
    Friend WithEvents btnDigitDot As Telbebex.Controls.MIButton
    Friend WithEvents btnCollapse As Telbebex.Controls.MIButton
    Friend WithEvents btnDigit0 As Telbebex.Controls.MIButton
    Friend WithEvents btnBackspace As Telbebex.Controls.MIButton
    Friend WithEvents btnPaymentOthers As Telbebex.Controls.MIButton
    Friend WithEvents lblTSTotal As Telbebex.Controls.MILabel
    Friend WithEvents btnUser As Telbebex.Controls.MIButton
    Friend WithEvents btnSettings As Telbebex.Controls.MIButton
    Friend WithEvents btnPaymentCash As Telbebex.Controls.MIButton
    Friend WithEvents btnPaymentCombined As Telbebex.Controls.MIButton
    Friend WithEvents splLeftRight As Telbebex.Controls.MISplitter
    Friend WithEvents pnlPayments As Telbebex.Controls.MITableLayoutPanel
    Friend WithEvents btnPaymentCard As Telbebex.Controls.MIButton
    Friend WithEvents pnlRight As Telbebex.Controls.MITableLayoutPanel
    Friend WithEvents pnlGoodsGroups As Telbebex.Controls.MIFlowLayoutPanel
    Friend WithEvents btnGroupsUp As Telbebex.Controls.MIButton
    Friend WithEvents btnGroupsDown As Telbebex.Controls.MIButton
    Friend WithEvents btnGroupsPageDown As Telbebex.Controls.MIButton
    Friend WithEvents btnGroupsPageUp As Telbebex.Controls.MIButton
    Friend WithEvents pnlUp As Telbebex.Controls.MITableLayoutPanel
    Friend WithEvents pnlDown As Telbebex.Controls.MITableLayoutPanel
    Friend WithEvents pnlGoods As Telbebex.Controls.MIFlowLayoutPanel
    Friend WithEvents pnlNavigation As Telbebex.Controls.MITableLayoutPanel
    Friend WithEvents btnCodeSort As Telbebex.Controls.MIButton
    Friend WithEvents btnPrevious As Telbebex.Controls.MIButton
    Friend WithEvents btnNext As Telbebex.Controls.MIButton
    Friend WithEvents tbNavigation As Telbebex.Controls.MITextBox
    Friend WithEvents btnNameSort As Telbebex.Controls.MIButton
    Friend WithEvents btnPriceSort As Telbebex.Controls.MIButton
    Friend WithEvents pnlTop As Telbebex.Controls.MITableLayoutPanel
    Friend WithEvents btnExit As Telbebex.Controls.MIButton
    Friend WithEvents btnClear As Telbebex.Controls.MIButton
    Friend WithEvents btnPartner As Telbebex.Controls.MIButton
    Friend WithEvents pnlCommon As Telbebex.Controls.MITableLayoutPanel
    Friend WithEvents lblPasswordChange As Telbebex.Controls.MILabel
    Friend WithEvents pnlNavigationPages As Telbebex.Controls.MITableLayoutPanel
    Friend WithEvents pnlCollapsed As Telbebex.Controls.MITableLayoutPanel
    Friend WithEvents mnuNomenclatureContext As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuNomenclatureGroupContext As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents btnNoteOperation As Telbebex.Controls.MIButton
    Friend WithEvents pnlNote As Telbebex.Controls.MITableLayoutPanel
    Friend WithEvents tbNote As Telbebex.Controls.MITextBox
    Friend WithEvents lblNote As Telbebex.Controls.MILabel
    Friend WithEvents lblEmail As Telbebex.Controls.MILabel
    Friend WithEvents lblPhone As Telbebex.Controls.MILabel
    Friend WithEvents lblVATNumber As Telbebex.Controls.MILabel
    Friend WithEvents tbEmail As Telbebex.Controls.MITextBox
    Friend WithEvents tbPhone As Telbebex.Controls.MITextBox
    Friend WithEvents tbVATNumber As Telbebex.Controls.MITextBox
    Friend WithEvents EmailErrorProvider As System.Windows.Forms.ErrorProvider
    Friend WithEvents pnlCaption As Telbebex.Controls.MIPanel
    Friend WithEvents tbNomenclaturesFilter As Telbebex.Controls.MITextBox
    Friend WithEvents lblMode As Telbebex.Controls.MILabel
    Friend WithEvents lblUSNTS As Telbebex.Controls.MILabel
    Friend WithEvents PhoneErrorProvider As System.Windows.Forms.ErrorProvider
    Friend WithEvents dgViewSettings As Telbebex.Controls.MIDataGridView
    Friend WithEvents pnlVATLabel As System.Windows.Forms.Panel
    Friend WithEvents chbVATNumber As Telbebex.Controls.MICheckBox

    Private Const NUMPAD_FONT_SIZE As Double = 12.0
    Private Const DGVIEW_FONT_SIZE As Double = 5.0
    Private Const DGVIEW_PAYMENT_FONT_SIZE As Double = 6.0
    Private Const DGVIEW_LOTS_ROWTEMPLATE_HEIGHT As Double = 10.0
    Private Const DGVIEW_ROW_HEIGHT As Double = 7.0
    Private Const SETTINGS_FONT_SIZE As Double = 6.0
    Private Const PARTNER_FONT_SIZE As Double = 3.5
    Private Const PAYMENTS_FONT_SIZE As Double = 4.5
    Private Const MENU_FONT_SIZE As Double = 4.5
    Private Const TEXTBOX_FONT_SIZE As Double = 7.5
    Private Const CAPTION_FONT_SIZE As Double = 8.0
    Private Const OK_CANCEL_FONT_SIZE As Single = 10.0F
    Private Const DEFAULT_QUANTITY As Double = 1.0

    Private statePersistency As Telbebex.Common.ElementStatePersistency
    Private goodsOnCurrentPage As Integer
    Private goodsPerRow As Integer
    Private lastGoodsButtonLocation As System.Drawing.Point
    Private pathImages As String
    Private state As TMode
    Private m_sale As Sale
    Private m_goodsGroups As System.Collections.Generic.Dictionary(Of Integer, Integer)
    Private partnersGroups As System.Collections.Generic.Dictionary(Of Integer, Integer)
    Private m_OldPartnerID As Integer?
    Private btnHeight As Integer
    Private tempSettings As Settings
    Private note As String
    Private m_email As String
    Private m_phone As String
    Private m_VATNumber As String
    Private mdiParentMinimumSize As System.Drawing.Size
    Private oldSplitterPosition As Integer
    Private oldFormWidth As Integer
    Private quantityFilter As String
    Private veryUsedFilter As String
    Private controlOnFocus As Object
    Private stateSaved As Boolean
    Private frmMixedPayment As MixedPaymentForm
    Private frmLot As LotForm
    Private isOperator As Boolean
    Private isManager As Boolean
    Private oldFolderIndex As String
    Private setDefaultPartner As Boolean
    Private isSave As Boolean
    Private inSettings As Boolean
    Private settingsObj As Boolean
    Private originalWarningSaveChanges As Boolean
    Private m_IsToolBar As Boolean
End Class
End Namespace
