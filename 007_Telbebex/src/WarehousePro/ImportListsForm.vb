Imports System.Data.OleDb
Imports Telbebex.Data
Imports Telbebex.Common
Imports xlsGen
Imports System.Runtime.InteropServices
Imports Telbebex.Setup
Imports Telbebex.Nomenclatures
Imports Telbebex.Setup.Configuration
Imports System.Collections.Generic

Namespace WarehousePro
    ''' <summary>
    ''' Форма за импорт на номенклатурни елементи или партньори
    ''' </summary>
    <Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
    Partial Public Class ImportListsForm
        Inherits Telbebex.Controls.MIForm

        'Form overrides dispose to clean up the component list.
        <System.Diagnostics.DebuggerNonUserCode()> _
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            ' The Finally block makes sure the base form is disposed even if disposing the
            ' component container throws.
            Try
                ' The components container stays Nothing when the designer adds no components. It
                ' is released only on an explicit Dispose, not on the finalizer path.
                If disposing AndAlso components IsNot Nothing Then
                    components.Dispose()
                End If
            Finally
                MyBase.Dispose(disposing)
            End Try
        End Sub

        'Required by the Windows Form Designer
        Private components As System.ComponentModel.IContainer
        Friend WithEvents btnFinish As Telbebex.Controls.MIButton
        Friend WithEvents btnNext As Telbebex.Controls.MIButton
        Friend WithEvents btnBack As Telbebex.Controls.MIButton
        Friend WithEvents btnCancel As Telbebex.Controls.MIButton
        Friend WithEvents lblChooseExcelFile As Telbebex.Controls.MILabel
        Friend WithEvents tbImportFile As Telbebex.Controls.MITextBox
        Friend WithEvents btnOpen As Telbebex.Controls.MIButton
        Friend WithEvents lblImportFile As Telbebex.Controls.MILabel
        Friend WithEvents btnBrowse As Telbebex.Controls.MIButton
        Friend WithEvents grpFileContent As Telbebex.Controls.MIGroupBox
        Friend WithEvents rdbPartners As Telbebex.Controls.MIRadioButton
        Friend WithEvents rdbItems As Telbebex.Controls.MIRadioButton
        Friend WithEvents pnlParams As Telbebex.Controls.WizardPage
        Friend WithEvents lblTitleParams As Telbebex.Controls.MILabel
        Friend WithEvents lblImportMode As Telbebex.Controls.MILabel
        Friend WithEvents dgParams As Telbebex.Controls.MIDataGridViewOperations
        Friend WithEvents cmbImportMode As Telbebex.Controls.MIComboBox
        Friend WithEvents pnlFinish As Telbebex.Controls.WizardPage
        Friend WithEvents lblTitleFinish As Telbebex.Controls.MILabel
        Friend WithEvents dgPreview As Telbebex.Controls.MIDataGridView
        Friend WithEvents lblPreviewCount As Telbebex.Controls.MILabel
        Friend WithEvents ImportWizard As Telbebex.Controls.WizardControl
        Friend WithEvents chbKeyField2 As Telbebex.Controls.MICheckBox
        Friend WithEvents chbKeyField1 As Telbebex.Controls.MICheckBox
        Friend WithEvents chbKeyField3 As Telbebex.Controls.MICheckBox
        Friend WithEvents lblImportModeDescription As Telbebex.Controls.MILabel
        Friend WithEvents MiFlowLayoutPanel1 As Telbebex.Controls.MIFlowLayoutPanel

#Region "   Declarations"

        ' глобален обект за работа с базата данни
        Private dbApplication As Telbebex.Data.Database

        ' инстанция за разчитане на настройки от конфигурационния файл
        Private config As Telbebex.Setup.Configuration

#Region " Excel Interaction "

        ' Excel Application
        Private xlsApp As CoXlsEngine

        ' Excel Workbook
        Private objWorkbook As IXlsWorkbook

        ' Excel Worksheet
        Private objWorksheet As IXlsWorksheet

        ' име на временен файл, в който се съхраняват данните от импортираните клетки от excel
        Private Const tempFile As String = "~tmpImportLists.xls"

#End Region

#End Region

#Region "   Class Methods"

#Region "       Excel Working Block"

#Region " Declarations "

        Private Const setupSheetName As String = "Setup"    ' име на таблицата в Excel файла, съдържаща информация за параметрите при импорт
        Private isExcelObjectInit As Boolean                ' указва дали е инициализиран обект Excel 
        Private hasSetupSheet As Boolean                    ' указва дали е налична таблица със съответствията между полетата в БД и в Excel 
        Private hasUnimportedNomenclatures As Boolean       ' указва дали при импорт в номенклатури е попаднал некоректен екземпляр
        Private dtSetup As DataTable                        ' таблица със зададените параметри за съответствия 
        Private Const maxColSeek As Integer = 30            ' максималнен брой проверявани колони
        Private Const maxRowSeek As Integer = 30            ' максимален брой проверявани редове


        ' таблица съдържаща екранна информация за параметрите на импорта (съответните квадратчета)
        ' за номенклатури и партньори
        Private dtParameters As DataTable

        ' таблица съдържаща екранна информация за избраните за импорт данни
        Private dtPreview As DataTable

        ' настоящи координати в Excel файла
        Private m_rowIndices As TRowIndices

        ' колекция за съхранение на имената на групите, подредени по код
        Private groupPathCache As Hashtable

#End Region

#End Region

#End Region

#Region " Size Properties "

        Private initialFormSize As Size

#End Region

#Region " Declarations "

        Private isFormExpanded As Boolean

#End Region

#Region "   Shared Fields"

        Private groupsInstance As Groups

#End Region

    End Class
End Namespace
