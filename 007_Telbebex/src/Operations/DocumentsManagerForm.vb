' Declares the fields of a partial form class that derives from MIForm. The WithEvents fields hold
' the form's controls: a filter panel, two data grids in a split container, each with its own
' BindingSource, and a row of action buttons. The private fields hold database connections, the
' configuration, key-state flags, the lookup lists and selected IDs used for filtering, and a
' table for column widths.
Imports Telbebex.Common
Imports Telbebex.CommonLibrary
Imports Telbebex.Common.Core
Imports Telbebex.Common.Utils
Imports Telbebex.CommonDatabase
Imports Telbebex.CommonDatabase.Core
Imports Telbebex.Data
Imports Telbebex.Documents
Imports Telbebex.Documents.DocumentAttributes
Imports Telbebex.Nomenclatures
Imports Telbebex.Controls
Imports Telbebex.Common.Properties

Namespace Operations
    Partial Public Class DocumentsManagerForm
        Inherits MIForm

        'Является обязательной для конструктора форм Windows Forms
        Private components As System.ComponentModel.IContainer

        ''' <summary>
        ''' Filter controls: range filters come as From/To text box pairs with a label each, single
        ''' text boxes cover user, object, partner and item, and a date filter control sits
        ''' alongside, with separate buttons to apply or clear the filter.
        ''' </summary>
        Friend WithEvents filterPanel As Telbebex.Controls.MIPanel
        Friend WithEvents cmbOperType As Telbebex.Controls.MIComboBox
        Friend WithEvents lblOperTypeFilter As MILabel
        ''' <summary>
        ''' The split container divides the form between the two grids, dgvOperations and dgvItems,
        ''' which are held as separate fields so each can be filled independently.
        ''' </summary>
        Friend WithEvents MiSplitContainer1 As Telbebex.Controls.MISplitContainer
        Friend WithEvents dgvOperations As Telbebex.Controls.MIDataGridView
        Friend WithEvents dgvItems As Telbebex.Controls.MIDataGridView
        Friend WithEvents flpButtons As Telbebex.Controls.MIFlowLayoutPanel
        Friend WithEvents btnInvoice As Telbebex.Controls.MIButton
        Friend WithEvents btnPayment As Telbebex.Controls.MIButton
        Friend WithEvents btnDelete As Telbebex.Controls.MIButton
        Friend WithEvents btnPrint As Telbebex.Controls.MIButton
        Friend WithEvents btnEdit As Telbebex.Controls.MIButton
        Friend WithEvents lblGoodsFilter As MILabel
        Friend WithEvents MiLabel3 As Telbebex.Controls.MILabel
        ''' <summary>
        ''' The To box is declared before the From box in each pair, so the order of these fields
        ''' says nothing about the layout.
        ''' </summary>
        Friend WithEvents tbDocNumberTo As Telbebex.Controls.MITextBox
        Friend WithEvents tbDocNumberFrom As Telbebex.Controls.MITextBox
        Friend WithEvents lblDocNumFilter As Telbebex.Controls.MILabel
        Friend WithEvents btnFilterOk As Telbebex.Controls.MIButton
        Friend WithEvents MiLabel12 As Telbebex.Controls.MILabel
        Friend WithEvents tbQuantityTo As Telbebex.Controls.MITextBox
        Friend WithEvents tbQuantityFrom As Telbebex.Controls.MITextBox
        Friend WithEvents lblAmountFilter As Telbebex.Controls.MILabel
        Friend WithEvents MiLabel10 As Telbebex.Controls.MILabel
        Friend WithEvents tbAmountTo As Telbebex.Controls.MITextBox
        Friend WithEvents tbAmountFrom As Telbebex.Controls.MITextBox
        Friend WithEvents lblQuantityFilter As Telbebex.Controls.MILabel
        Friend WithEvents tbUser As Telbebex.Controls.MITextBox
        Friend WithEvents lblUserFilter As Telbebex.Controls.MILabel
        Friend WithEvents tbObject As Telbebex.Controls.MITextBox
        Friend WithEvents lblObjectFilter As Telbebex.Controls.MILabel
        Friend WithEvents tbPartner As Telbebex.Controls.MITextBox
        Friend WithEvents lblPartnerFilter As Telbebex.Controls.MILabel
        Friend WithEvents tbItem As Telbebex.Controls.MITextBox
        Friend WithEvents btnTransform As Telbebex.Controls.MIButton
        Friend WithEvents dateFilter As Telbebex.Controls.MIDateFilter
        ''' <summary>
        ''' Each BindingSource sits between a grid and its data, so changing a source's DataSource
        ''' or Filter changes what the grid shows without touching the grid itself.
        ''' </summary>
        Friend WithEvents bsOperations As System.Windows.Forms.BindingSource
        Friend WithEvents bsItems As System.Windows.Forms.BindingSource
        Friend WithEvents btnFilterClear As Telbebex.Controls.MIButton

#Region "Fields & Properties"

        ''' <summary>
        ''' Being Shared, this flag holds one value for the whole process rather than one per form
        ''' instance, and it starts as False.
        ''' </summary>
        Public Shared Property IsWindowOpen As Boolean = False
        Private m_ShiftPressed As Boolean
        ''' <summary>
        ''' Application database connection
        ''' </summary>
        Private dbApplication As Database
        ''' <summary>
        ''' Replication database connection
        ''' </summary>
        Private dbReplication As Database
        ''' <summary>
        ''' Application configuration
        ''' </summary>
        Private ReadOnly m_config As Setup.Configuration
        Private disableKeys As Boolean
        'информация о товаре по которому фильтруются операции
        Private m_goods As Goods
        ''' <summary>
        ''' Each lookup list field is paired with an Integer ID field; an Integer that is never
        ''' assigned stays at 0.
        ''' </summary>
        Private m_SelectedGoodID As Integer
        Private m_partners As Partners
        Private m_SelectedPartnerID As Integer
        Private m_objects As Objects
        Private m_SelectedObjectID As Integer
        Private m_users As Users
        Private m_SelectedUserID As Integer
        ''' <summary>
        ''' A Hashtable stores keys and values as Object, so any value read back needs a cast to its
        ''' real type.
        ''' </summary>
        Private operationsColumnsWidthCollection As Hashtable
#End Region

    End Class
End Namespace
