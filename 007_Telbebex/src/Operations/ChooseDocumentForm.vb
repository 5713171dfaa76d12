Imports Telbebex.Common
Imports Telbebex.Common.CommonModule
Imports System.Windows.Forms
Imports Telbebex.Controls
Imports System.IO
Imports Telbebex.Management


Namespace Operations
<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class ChooseDocumentForm
    Inherits Telbebex.Controls.MIForm

#Region "Fields"

    Private isMultipleRow As Boolean

    ''' <summary>
    ''' Declared WithEvents so that handlers in the class can bind to the view's events with Handles
    ''' clauses.
    ''' </summary>
    Private WithEvents viewData As DataView
    Private strSortColumn As String

    Private defaultSortString As String
    Private keyColumn As String

    Private m_Char As String
    ''' <summary>
    ''' Shift beeing pressed
    ''' </summary>
    Private m_ShiftPressed As Boolean

    Private validatedGoodID As Integer
    ' Serialization file name
    Private m_SerializationStateFileName As String

    ' Collection of selected items
    ' Chosen document type
    Private m_ChosenDocumentType As DocumentType

    Private targetIn As Telbebex.Common.CommonModule.TOperType
    Private targetOut As Telbebex.Common.CommonModule.TOperType
    Private m_DocData As Document
    Private m_Accounts() As SelectedAccountDetails

    Private m_SelectedDocNumber As Long
    Private m_SelectedDocDate As Date
    Private m_SelectedOpertype As TOperType
    Private m_SelectedDocType As Integer

    Private isDeliveryForRomania As Boolean

    Private dbApplication As Data.Database
    Private dbReplication As Data.Database
    Private m_Config As Setup.Configuration

    ' Serialization manager
    Private _statePersistency As ElementStatePersistency

    Private documentsDBL As ChooseDocument_DBL

    Public Cm As CurrencyManager

#End Region

    ''' <summary>
    ''' m_Dataset and viewData are released only when disposing is True and components exists.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' components is created first in InitializeComponent, so after a normal construction this
        ' test comes down to the disposing flag alone.
        If disposing AndAlso components IsNot Nothing Then
            ' This also releases TelbebexToolTip, the only component built with components as its
            ' container.
            components.Dispose()
            If m_Dataset IsNot Nothing Then
                m_Dataset.Dispose()
            End If
            If viewData IsNot Nothing Then
                viewData.Dispose()
            End If
        End If
        ' This runs on every path, including finalization, so the base form always releases its
        ' own resources.
        MyBase.Dispose(disposing)
    End Sub

#Region "Windows Form Designer generated code"
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer


    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ChooseDocumentForm))
        Me.dgView = New Telbebex.Controls.MIDataGridView
        Me.rdbByDocument = New Telbebex.Controls.MIRadioButton
        Me.rdbByCompany = New Telbebex.Controls.MIRadioButton
        Me.rdbByObject = New Telbebex.Controls.MIRadioButton
        Me.rdbByDate = New Telbebex.Controls.MIRadioButton
        Me.rdbByOperator = New Telbebex.Controls.MIRadioButton
        Me.lbSearch = New Telbebex.Controls.MILabel
        Me.btnOK = New Telbebex.Controls.MIButton
        Me.TelbebexToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnCancel = New Telbebex.Controls.MIButton
        Me.chbFilter = New Telbebex.Controls.MICheckBox
        Me.chbOption = New Telbebex.Controls.MICheckBox
        Me.btnDeleteDoc = New Telbebex.Controls.MIButton
        Me.lbSearchText = New Telbebex.Controls.MILabel
        Me.grpSortOrder = New Telbebex.Controls.MIGroupBox
        Me.lblShortcuts = New Telbebex.Controls.MILabel
        Me.chbOrderDesc = New Telbebex.Controls.MICheckBox
        Me.ucDateFilter = New Telbebex.Controls.MIDateFilter
        CType(Me.dgView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpSortOrder.SuspendLayout()
        Me.SuspendLayout()
        '
        'dgView
        '
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.dgView.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.dgView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.dgView.GridColor = System.Drawing.Color.FromArgb(CType(CType(212, Byte), Integer), CType(CType(208, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.dgView.Location = New System.Drawing.Point(4, 80)
        Me.dgView.Name = "dgView"
        Me.dgView.ReadOnly = True
        Me.dgView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgView.Size = New System.Drawing.Size(522, 344)
        Me.dgView.TabIndex = 0
        Me.dgView.Type = Telbebex.Controls.MIDataGridView.DataGridViewType.All
        '
        'rdbByDocument
        '
        Me.rdbByDocument.Checked = True
        Me.rdbByDocument.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdbByDocument.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.rdbByDocument.Location = New System.Drawing.Point(4, 16)
        Me.rdbByDocument.Name = "rdbByDocument"
        Me.rdbByDocument.Size = New System.Drawing.Size(80, 16)
        Me.rdbByDocument.TabIndex = 7
        Me.rdbByDocument.TabStop = True
        Me.rdbByDocument.Tag = "Document"
        Me.rdbByDocument.Text = "Документ"
        Me.TelbebexToolTip.SetToolTip(Me.rdbByDocument, "Сортиране по номер на документ")
        '
        'rdbByCompany
        '
        Me.rdbByCompany.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdbByCompany.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.rdbByCompany.Location = New System.Drawing.Point(4, 32)
        Me.rdbByCompany.Name = "rdbByCompany"
        Me.rdbByCompany.Size = New System.Drawing.Size(80, 16)
        Me.rdbByCompany.TabIndex = 7
        Me.rdbByCompany.Tag = "Company"
        Me.rdbByCompany.Text = "Партньор"
        Me.TelbebexToolTip.SetToolTip(Me.rdbByCompany, "Сортиране по име на обект (фирма)")
        '
        'rdbByObject
        '
        Me.rdbByObject.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdbByObject.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.rdbByObject.Location = New System.Drawing.Point(4, 48)
        Me.rdbByObject.Name = "rdbByObject"
        Me.rdbByObject.Size = New System.Drawing.Size(80, 16)
        Me.rdbByObject.TabIndex = 10
        Me.rdbByObject.Tag = "ObjectName"
        Me.rdbByObject.Text = "Обект"
        Me.TelbebexToolTip.SetToolTip(Me.rdbByObject, "Сортиране по име на обект")
        '
        'rdbByDate
        '
        Me.rdbByDate.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdbByDate.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.rdbByDate.Location = New System.Drawing.Point(4, 64)
        Me.rdbByDate.Name = "rdbByDate"
        Me.rdbByDate.Size = New System.Drawing.Size(80, 16)
        Me.rdbByDate.TabIndex = 9
        Me.rdbByDate.Tag = "DocDate"
        Me.rdbByDate.Text = "Дата"
        Me.TelbebexToolTip.SetToolTip(Me.rdbByDate, "Сортиране по дата")
        '
        'rdbByOperator
        '
        Me.rdbByOperator.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdbByOperator.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.rdbByOperator.Location = New System.Drawing.Point(4, 80)
        Me.rdbByOperator.Name = "rdbByOperator"
        Me.rdbByOperator.Size = New System.Drawing.Size(80, 16)
        Me.rdbByOperator.TabIndex = 9
        Me.rdbByOperator.Tag = "OperatorName"
        Me.rdbByOperator.Text = "Оператор"
        '
        'lbSearch
        '
        Me.lbSearch.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbSearch.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbSearch.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbSearch.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lbSearch.Location = New System.Drawing.Point(530, 388)
        Me.lbSearch.Name = "lbSearch"
        Me.lbSearch.Size = New System.Drawing.Size(88, 16)
        Me.lbSearch.TabIndex = 5
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnOK.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnOK.IsComboButton = False
        Me.btnOK.Location = New System.Drawing.Point(534, 8)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(82, 23)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "ОК"
        Me.TelbebexToolTip.SetToolTip(Me.btnOK, "Потвърждава избора и затваря прозореца")
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnCancel.IsComboButton = False
        Me.btnCancel.Location = New System.Drawing.Point(534, 36)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(82, 23)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "Отказ"
        Me.TelbebexToolTip.SetToolTip(Me.btnCancel, "Затваря прозореца без избор на обект")
        '
        'chbFilter
        '
        Me.chbFilter.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chbFilter.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chbFilter.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chbFilter.Location = New System.Drawing.Point(530, 404)
        Me.chbFilter.Name = "chbFilter"
        Me.chbFilter.Size = New System.Drawing.Size(88, 16)
        Me.chbFilter.TabIndex = 5
        Me.chbFilter.Text = "филтър"
        Me.TelbebexToolTip.SetToolTip(Me.chbFilter, "Бързо търсене с филтър")
        '
        'chbOption
        '
        Me.chbOption.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chbOption.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chbOption.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chbOption.Location = New System.Drawing.Point(530, 423)
        Me.chbOption.Name = "chbOption"
        Me.chbOption.Size = New System.Drawing.Size(88, 16)
        Me.chbOption.TabIndex = 4
        Me.chbOption.Text = "активни"
        Me.TelbebexToolTip.SetToolTip(Me.chbOption, "Филтър за неотчетените консигнации")
        Me.chbOption.Visible = False
        '
        'btnDeleteDoc
        '
        Me.btnDeleteDoc.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDeleteDoc.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnDeleteDoc.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnDeleteDoc.IsComboButton = False
        Me.btnDeleteDoc.Location = New System.Drawing.Point(534, 65)
        Me.btnDeleteDoc.Name = "btnDeleteDoc"
        Me.btnDeleteDoc.Size = New System.Drawing.Size(82, 23)
        Me.btnDeleteDoc.TabIndex = 3
        Me.btnDeleteDoc.Text = "Анулиране"
        Me.TelbebexToolTip.SetToolTip(Me.btnDeleteDoc, "Изтриване на избрания документ")
        '
        'lbSearchText
        '
        Me.lbSearchText.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbSearchText.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbSearchText.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lbSearchText.Location = New System.Drawing.Point(530, 372)
        Me.lbSearchText.Name = "lbSearchText"
        Me.lbSearchText.Size = New System.Drawing.Size(90, 16)
        Me.lbSearchText.TabIndex = 6
        Me.lbSearchText.Text = "Бързо търсене"
        '
        'grpSortOrder
        '
        Me.grpSortOrder.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpSortOrder.Controls.Add(Me.rdbByDocument)
        Me.grpSortOrder.Controls.Add(Me.rdbByCompany)
        Me.grpSortOrder.Controls.Add(Me.rdbByObject)
        Me.grpSortOrder.Controls.Add(Me.rdbByDate)
        Me.grpSortOrder.Controls.Add(Me.rdbByOperator)
        Me.grpSortOrder.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpSortOrder.Location = New System.Drawing.Point(530, 270)
        Me.grpSortOrder.Name = "grpSortOrder"
        Me.grpSortOrder.Size = New System.Drawing.Size(88, 100)
        Me.grpSortOrder.TabIndex = 4
        Me.grpSortOrder.TabStop = False
        Me.grpSortOrder.Text = "Сортиране"
        '
        'lblShortcuts
        '
        Me.lblShortcuts.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblShortcuts.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblShortcuts.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblShortcuts.Location = New System.Drawing.Point(3, 424)
        Me.lblShortcuts.Name = "lblShortcuts"
        Me.lblShortcuts.Size = New System.Drawing.Size(483, 20)
        Me.lblShortcuts.TabIndex = 7
        Me.lblShortcuts.Text = "ОК - Enter / Отказ - Esc"
        Me.lblShortcuts.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'chbOrderDesc
        '
        Me.chbOrderDesc.AutoSize = True
        Me.chbOrderDesc.Location = New System.Drawing.Point(470, 185)
        Me.chbOrderDesc.Name = "chbOrderDesc"
        Me.chbOrderDesc.Size = New System.Drawing.Size(15, 14)
        Me.chbOrderDesc.TabIndex = 0
        Me.chbOrderDesc.UseVisualStyleBackColor = True
        Me.chbOrderDesc.Visible = False
        '
        'ucDateFilter
        '
        Me.ucDateFilter.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ucDateFilter.DateFrom = New Date(0)
        Me.ucDateFilter.DateRangeSelectedIndex = -1
        Me.ucDateFilter.DateTo = New Date(0)
        Me.ucDateFilter.Location = New System.Drawing.Point(4, 4)
        Me.ucDateFilter.Name = "ucDateFilter"
        Me.ucDateFilter.Size = New System.Drawing.Size(522, 65)
        Me.ucDateFilter.TabIndex = 1
        '
        'ChooseDocumentForm
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(622, 445)
        Me.Controls.Add(Me.chbOrderDesc)
        Me.Controls.Add(Me.btnDeleteDoc)
        Me.Controls.Add(Me.chbOption)
        Me.Controls.Add(Me.lbSearch)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.lbSearchText)
        Me.Controls.Add(Me.grpSortOrder)
        Me.Controls.Add(Me.lblShortcuts)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.chbFilter)
        Me.Controls.Add(Me.dgView)
        Me.Controls.Add(Me.ucDateFilter)
        Me.Culture = Telbebex.Resources.MILocalizableForm.SupportedCultures.Bulgarian
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(590, 400)
        Me.Name = "ChooseDocumentForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Избор на документ"
        Telbebex.Resources.Dictionary.ApplyResources(Me)
        CType(Me.dgView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpSortOrder.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    ''' <summary>
    ''' Anchored on all four sides, the grid grows and shrinks with the form while the button column
    ''' stays at the right edge. It is read-only and selects whole rows. Because the form sets
    ''' KeyPreview, form-level key events see each keystroke before the grid does.
    ''' </summary>
    Friend WithEvents dgView As Telbebex.Controls.MIDataGridView
    ''' <summary>
    ''' lbSearch gets no text from the designer. It is a bordered box placed between the
    ''' lbSearchText caption and chbFilter.
    ''' </summary>
    Friend WithEvents lbSearch As Telbebex.Controls.MILabel
    ''' <summary>
    ''' btnOK has no DialogResult of its own, so Enter through AcceptButton only raises its Click.
    ''' The dialog result must be set there. btnCancel carries DialogResult.Cancel, so Esc closes
    ''' the form without any handler.
    ''' </summary>
    Friend WithEvents btnOK As Telbebex.Controls.MIButton
    Friend WithEvents TelbebexToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents lbSearchText As Telbebex.Controls.MILabel
    ''' <summary>
    ''' grpSortOrder, lbSearchText, lbSearch, chbFilter and chbOption are all anchored bottom-right,
    ''' so the sort and search column follows the lower right corner when the form is resized. The
    ''' five radio buttons share this group, so checking one unchecks the others; rdbByDocument
    ''' starts checked.
    ''' </summary>
    Friend WithEvents grpSortOrder As Telbebex.Controls.MIGroupBox
    ''' <summary>
    ''' Anchored bottom, left and right with centered text, the shortcut hint stays centered along
    ''' the bottom edge as the form widens.
    ''' </summary>
    Friend WithEvents lblShortcuts As Telbebex.Controls.MILabel
    Friend WithEvents btnCancel As Telbebex.Controls.MIButton
    Friend WithEvents chbFilter As Telbebex.Controls.MICheckBox
    ''' <summary>
    ''' Each sort radio button keeps its sort key in Tag: Document, Company, ObjectName, DocDate,
    ''' OperatorName.
    ''' </summary>
    Friend WithEvents rdbByDocument As Telbebex.Controls.MIRadioButton
    Friend WithEvents rdbByCompany As Telbebex.Controls.MIRadioButton
    Friend WithEvents rdbByObject As Telbebex.Controls.MIRadioButton
    Friend WithEvents rdbByDate As Telbebex.Controls.MIRadioButton
    ''' <summary>
    ''' rdbByOperator is the only sort button that gets no tooltip.
    ''' </summary>
    Friend WithEvents rdbByOperator As Telbebex.Controls.MIRadioButton
    ''' <summary>
    ''' This starts hidden, as does chbOrderDesc.
    ''' </summary>
    Friend WithEvents chbOption As Telbebex.Controls.MICheckBox
    ''' <summary>
    ''' DateFrom and DateTo start at New Date(0), which is DateTime.MinValue, and
    ''' DateRangeSelectedIndex is -1. So no date range is chosen until one is set at run time.
    ''' </summary>
    Friend WithEvents ucDateFilter As Telbebex.Controls.MIDateFilter
    Friend WithEvents btnDeleteDoc As Telbebex.Controls.MIButton
    Friend WithEvents chbOrderDesc As Telbebex.Controls.MICheckBox
#End Region

End Class
End Namespace
