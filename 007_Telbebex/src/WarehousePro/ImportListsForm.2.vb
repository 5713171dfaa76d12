' Drives a three-page wizard that imports an Excel file: choose the file and the
' rdbPartners/rdbItems option, fill the parameters grid, then preview and insert rows. Load builds
' and localizes the controls, then restores the last file path, options and import mode from
' ImportLists.dat. Closing deletes the temporary errors file, releases Excel objects, returns the
' form to its starting size and saves the same controls back. btnNext validates the current page
' and advances only on success; every page change re-runs ProcessNavigationControls to set the
' buttons.
Imports DictionaryResources = Telbebex.Resources.Dictionary
Imports System.ComponentModel
Imports System.IO
Imports Telbebex.Common
Imports Telbebex.Controls

Namespace WarehousePro
Partial Public Class ImportListsForm
    Inherits Telbebex.Controls.MIForm

    ''' <summary>
    ''' Starts at -1 and is set to 0 on Load; page decisions elsewhere read
    ''' ImportWizard.SelectedIndex instead.
    ''' </summary>
    Private currentPanelIndex As Integer = -1

    Private groupsTree As New TreeView()

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Stores the database and configuration; config.Language is read on Load by
    ''' LocalizeControlsByLanguage.
    ''' </summary>
    Public Sub New(ByVal dbApp As Telbebex.Data.Database, ByVal cfg As Telbebex.Setup.Configuration)
        MyBase.New()
        InitializeComponent()
        dbApplication = dbApp
        config = cfg
    End Sub

    Private Sub ImportListsForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' InitControls sets defaults (rdbPartners checked, import mode 0) before Restore, so saved
        ' choices override them. LocalizeWizardControls also assigns the wizard pages.
        InitControls()
        LocalizeWizardControls()
        ' ResizeForm returns to this size when the form collapses.
        initialFormSize = Me.Size
		Serialization.Restore("ImportLists.dat", Me, tbImportFile, rdbPartners, rdbItems, cmbImportMode)

        currentPanelIndex = 0
        ' Same rule as tbImportFile_TextChanged: the trimmed path must be non-empty and name an
        ' existing file.
        btnNext.Enabled = (tbImportFile.Text.Trim() <> String.Empty) AndAlso (System.IO.File.Exists(tbImportFile.Text.Trim()))
        btnOpen.Enabled = btnNext.Enabled
        ProcessNavigationControls()
        LocalizeControlsByLanguage()

        pnlImportFile.BringToFront()

    End Sub

    Private Sub ImportListsForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Removes the temporary errors file in the application data folder so it does not outlive
        ' the form.
        Dim errorsFilePath As String = IO.Path.Combine(GetApplicationDataPath, "TempImport_Errors.txt")
        If File.Exists(errorsFilePath) Then
            File.Delete(errorsFilePath)
        End If
        ReleaseExcelObjects()
        ' Collapses any preview widening before the form state is saved.
        isFormExpanded = False
        ResizeForm()

        Serialization.Save("ImportLists.dat", Me, tbImportFile, rdbPartners, rdbItems, cmbImportMode)
    End Sub

    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        ChooseExcelFile()
    End Sub

    Private Sub btnBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBack.Click
        ' The page is read before MovePrevious; leaving the Finish page undoes the widening added
        ' when the preview was built.
        Dim currentPanelIndex As Integer = ImportWizard.SelectedIndex

        If currentPanelIndex = ImportPanels.Finish Then
            isFormExpanded = False
            ResizeForm()
        End If

        ImportWizard.MovePrevious()

    End Sub

    ''' <summary>
    ''' Each page case sets result, and the wizard moves forward only when it ends True.
    ''' </summary>
    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        
        Dim result As Boolean = True

        Select Case ImportWizard.SelectedIndex
            Case ImportPanels.ImportFile

                ' The extension is lower-cased and tested with StartsWith, so ".xls" and ".xlsx"
                ' pass and ".csv" shows the warning without advancing. A path that does not exist
                ' skips this check.
                If (System.IO.File.Exists(tbImportFile.Text) AndAlso _
                        Not Path.GetExtension(tbImportFile.Text).ToLowerInvariant.StartsWith(".xls")) Then
                    MIMessageBox.Show(DictionaryResources.GetResource("strInvalidExcelFile"), DictionaryResources.GetResource("strWarning"), _
                           MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                    Exit Sub
                End If

                result = InitParamsPanel()

            Case ImportPanels.EditPrices

                ' Cleared before the preview is rebuilt so a flag from an earlier pass does not
                ' carry over.
                Me.hasUnimportedNomenclatures = False

                ' Stays False when ValidateParameters fails, keeping the user on the parameters
                ' page.
                result = False

                If ValidateParameters() Then
                    CommonModule.Busy(True)
                    InitPreviewTable()
                    FillPreviewTable()
                    result = True
                    ' Widens the form by 200 pixels for the preview grid.
                    isFormExpanded = True
                    ResizeForm()
                    CommonModule.Busy(False)
                End If
        End Select

        If (result) Then
            ImportWizard.MoveNext()
        End If


    End Sub

    Private Sub ImportWizard_SelectedPageChanged(ByVal pageType As Controls.WizardControl.SelectedPageType) Handles ImportWizard.SelectedPageChanged
        ProcessNavigationControls()
    End Sub

    Private Sub btnFinish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFinish.Click
        CommonModule.Busy(True)

        Me.InsertImportData()
        CommonModule.Busy(False)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Rows whose NomenclatureID is above 0 are drawn blue in every cell. When IsNewGroup is true,
    ''' the Group column turns green; that test runs second, so green wins in that cell.
    ''' </summary>
    Private Sub dgPreview_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles dgPreview.CellFormatting
        Dim drv As DataRowView
        If e.RowIndex > -1 AndAlso e.ColumnIndex > -1 Then
            drv = TryCast(dgPreview.Rows(e.RowIndex).DataBoundItem, DataRowView)
            If Not drv Is Nothing Then
                If CInt(drv("NomenclatureID")) > 0 Then
                    e.CellStyle.ForeColor = Color.Blue
                End If
                If CBool(drv("IsNewGroup")) AndAlso dgPreview.Columns.Contains("Group") AndAlso dgPreview.Columns("Group").Index = e.ColumnIndex Then
                    e.CellStyle.ForeColor = Color.Green
                End If

            End If
        End If
    End Sub

	Private Sub tbImportFile_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbImportFile.TextChanged
		btnNext.Enabled = (tbImportFile.Text.Trim() <> String.Empty) AndAlso (System.IO.File.Exists(tbImportFile.Text.Trim()))
		btnOpen.Enabled = btnNext.Enabled
	End Sub

	Private Sub cmbImportMode_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbImportMode.SelectedIndexChanged
		ChangeKeyFieldsState()
	End Sub

	''' <summary>
	''' Keeps at least one key field checked: clearing the last one re-checks chbKeyField3 while it
	''' is enabled. The re-check raises this handler again, but the condition is then false.
	''' </summary>
	Private Sub chbKeyFields_CheckedChanged(sender As Object, e As EventArgs) Handles chbKeyField1.CheckedChanged, chbKeyField2.CheckedChanged, chbKeyField3.CheckedChanged
		If chbKeyField1.Checked = False AndAlso chbKeyField2.Checked = False AndAlso chbKeyField3.Checked = False AndAlso chbKeyField3.Enabled Then
			chbKeyField3.Checked = True
		End If
	End Sub
	''' <summary>
	''' Opens the workbook in its associated program; a Win32Exception from the shell is shown as an
	''' error message.
	''' </summary>
	Private Sub btnOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpen.Click
		If System.IO.File.Exists(tbImportFile.Text.Trim()) Then
			Try
				Process.Start(tbImportFile.Text)
			Catch Ex As Win32Exception
				MIMessageBox.Show(DictionaryResources.GetResource("strExcelError"), DictionaryResources.GetResource("strErrorCaption"), _
							MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Error)
			End Try
		End If

	End Sub

	''' <summary>
	''' Per-language layout adjustments for longer or wrapped captions.
	''' </summary>
	Private Sub LocalizeControlsByLanguage()
		Select Case config.Language

			Case CommonModule.TLanguage.English
				btnBrowse.Width = 85
			Case CommonModule.TLanguage.Turkish, CommonModule.TLanguage.Russian
				lblChooseExcelFile.Height = 44
		End Select
	End Sub

	Private Sub InitControls()
		dgParams.AllowNewRow = False
		dgParams.MultiSelect = False
		dgParams.ReadOnly = False
		dgParams.EditMode = DataGridViewEditMode.EditOnEnter
		dgParams.SelectionMode = DataGridViewSelectionMode.CellSelect

		rdbPartners.Checked = True

		dgPreview.Type = MIDataGridView.DataGridViewType.dgvOperations
		dgPreview.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None

		' Items are added in this order, so Add, Replace and Ignore sit at indices 0, 1 and 2.
		cmbImportMode.Items.Add(DictionaryResources.GetResource("strModeAdd"))
		cmbImportMode.Items.Add(DictionaryResources.GetResource("strModeReplace"))
		cmbImportMode.Items.Add(DictionaryResources.GetResource("strModeIgnore"))
		cmbImportMode.SelectedIndex = 0

	End Sub

	Private Sub LocalizeWizardControls()
		grpFileContent.Text = DictionaryResources.GetResource("grpFileContent.Text")
		rdbItems.Text = DictionaryResources.GetResource("rdbItems.Text")
		rdbPartners.Text = DictionaryResources.GetResource("rdbPartners.Text")

		btnBrowse.Text = DictionaryResources.GetResource("btnBrowse.Text")
		lblImportFile.Text = DictionaryResources.GetResource("lblImportFile.Text")
		btnOpen.Text = DictionaryResources.GetResource("btnOpen.Text")

		lblChooseExcelFile.Text = DictionaryResources.GetResource("lblChooseExcelFile.Text")
		lblChooseExcelFile.Text = DictionaryResources.GetResource("lblChooseExcelFile.Text")

		lblImportMode.Text = DictionaryResources.GetResource("lblImportMode.Text")
		lblTitleParams.Text = DictionaryResources.GetResource("lblTitleParams.Text")

		lblPreviewCount.Text = DictionaryResources.GetResource("lblPreviewCount.Text")

		lblTitleFinish.Text = DictionaryResources.GetResource("lblTitleFinish.Text")

		pnlImportFile.Caption = DictionaryResources.GetResource("strImportFileCaption")
		pnlParams.Caption = DictionaryResources.GetResource("strParamsCaption")
		pnlFinish.Caption = DictionaryResources.GetResource("strFinishCaption")

		' The array order gives the page indices that SelectedIndex is compared with as
		' ImportPanels values.
		ImportWizard.Pages = New Telbebex.Controls.WizardPage() {pnlImportFile, pnlParams, pnlFinish}
	End Sub

	Private Sub ChooseExcelFile()
		Dim fileDlg As New Controls.MIFileDialog(Telbebex.Controls.MIFileDialog.WindowType.OpenFile, DictionaryResources.GetResource("strImportOpen"), _
												 CommonModule.GetApplicationDataPath())
		' A single pattern entry lets the dialog list both .xls and .xlsx files.
		fileDlg.FileTypes = New String() {"*.xls;*.xlsx"}
		If fileDlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
			tbImportFile.Text = fileDlg.FileName
		End If
	End Sub

	''' <summary>
	''' On the first page Next is left to the file-path check. On Finish, Back keeps the enabled
	''' state set on the parameters page.
	''' </summary>
	Private Sub ProcessNavigationControls()
		Select Case ImportWizard.SelectedIndex
			Case ImportPanels.ImportFile
				btnFinish.Enabled = False
				btnBack.Enabled = False

			Case ImportPanels.EditPrices
				btnFinish.Enabled = False
				btnBack.Enabled = True
				btnNext.Enabled = True

			Case ImportPanels.Finish
				btnNext.Enabled = False
				btnFinish.Enabled = True
		End Select
	End Sub

    Private Sub ResizeForm()

        If isFormExpanded Then
            ' Adds to the current width, so the widening happens only on a call made while the
            ' form is at its starting size; collapsing always restores initialFormSize exactly.
            Me.Width += 200
            Me.CenterToParent()
        Else
            Me.Size = Me.initialFormSize
        End If
        Me.CenterToParent()
    End Sub
End Class

End Namespace
