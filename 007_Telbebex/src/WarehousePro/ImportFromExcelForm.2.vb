' Runs a four-page wizard that imports data from an Excel workbook into a database operation
' chosen on the form. Load restores the last import file and operation choice and then validates
' them. Next starts Excel on the first page and opens the worksheet named in the operation
' details. It then either shows an enlarged preview grid or skips straight to the finish page.
' Back undoes each of these moves, and isFormExpanded is set before every ResizeForm call so the
' form size matches the page. Closing releases Excel and saves the file and operation fields.
Imports Telbebex.Common
Imports Telbebex.Resources

Namespace WarehousePro
Partial Class ImportFromExcelForm
    Inherits Telbebex.Controls.MIForm

    ''' <summary>
    ''' Read on the move to the finish page to pick the success or failure message and to enable
    ''' Finish; it starts False, so Finish stays disabled until it is set True.
    ''' </summary>
    Private hasData As Boolean = False
    Private fileToImport As String = String.Empty
    Private arrPreviewColumns As New ArrayList
    ''' <summary>
    ''' True only while the preview page is shown; ResizeForm reads it to choose between the
    ''' enlarged and the normal layout.
    ''' </summary>
    Private isFormExpanded As Boolean = False

    ''' <summary>
    ''' The database and configuration are stored after InitializeComponent, so they are in place
    ''' before the Load handler runs.
    ''' </summary>
    Public Sub New(ByVal dbApp As Telbebex.Data.Database, _
                   ByVal currentConfig As Telbebex.Setup.Configuration)

        InitializeComponent()
        dbApplication = dbApp
        m_Config = currentConfig
    End Sub

    ''' <summary>
    ''' Controls are initialised, localised and filled before Restore, so the restored file path and
    ''' operation are applied to controls that are already set up and are validated straight
    ''' afterwards.
    ''' </summary>
    Private Sub ImportFromExcelForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Common.SetHelpKeyword(Me, Dictionary.GetResource("strHelpImportFromExcel"))
        Me.InitControls()
        Me.LocalizeWizardControls()
        Me.FillOperationControls()

        Me.initialFormSize = Me.Size

        Telbebex.Common.Serialization.Restore("ImportFromExcel2.dat", _
            Me, tbImportFile, cmbOperation)
        ' The size is set after Restore, so the size the form was laid out in (scaled as its font
        ' scaled its controls, 1.5 times at 144 DPI on Windows) applies whatever was restored.
        Me.Size = Me.initialFormSize

        Me.ValidateImportFile()
        Me.ValidatePartner()

        Me.LocalizeControlsByLanguage()
    End Sub

    Private Sub ImportFromExcelForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Excel is released only if it was started, because a user can close the form on the first
        ' page before any workbook has been opened.
        If Me.isExcelLoaded Then
            Me.ReleaseExcel()
        End If

        ' The form is collapsed before Save, so the form state written to the file is the normal
        ' layout and not the preview size.
        Me.isFormExpanded = False
        Me.ResizeForm()

        Telbebex.Common.Serialization.Save("ImportFromExcel2.dat", _
            Me, tbImportFile, cmbOperation)
    End Sub

    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        Select Case Me.ImportWizard.SelectedIndex
            Case 0
                ' OrElse means InitExcel runs only when Excel is not loaded yet; if it returns
                ' False, the wizard stays on the first page.
                If (Me.isExcelLoaded OrElse Me.InitExcel) Then
                    Me.InitOperation()
                    Me.FillOperationParameters()
                    Me.ImportWizard.MoveNext()
                End If

            Case 1  'operation parameters page
                If Me.ValidateParameters() Then
                    ' The worksheet name comes from the Value column of the first
                    ' operation-details row, so that table needs at least one row by this point.
                    Me.objWorksheet = Me.objWorkbook.WorksheetByName(CStr(Me.dtOperationDetails.Rows(0)("Value")))

                    'if the preview is enabled then set the prview controls and move to the next page
                    If (Me.chbPreview.Checked) Then
                        ' Price and Production operations hide the partner fields. Transfer shows
                        ' the source object under the strFromObject caption, and every other type
                        ' shows the partner text.
                        Select Case Me.m_OperType
                            Case TOperType.otPrice, TOperType.Production
                                Me.lblPartnerCaption.Visible = False
                                Me.lblPartnerPreview.Visible = False
                                Me.lblObjectPreview.Text = Me.cmbObject.SelectedItem("Name").ToString
                                Me.lblUserPreview.Text = Me.cmbUser.SelectedItem("Name").ToString


                            Case Else
                                Me.lblPartnerCaption.Visible = True
                                Me.lblPartnerPreview.Visible = True
                                If (Me.m_OperType = TOperType.Transfer) Then
                                    Me.lblPartnerCaption.Text = Dictionary.GetResource("strFromObject")
                                    Me.lblPartnerPreview.Text = Me.cmbObjectFrom.SelectedItem("Name").ToString
                                Else
                                    Me.lblPartnerPreview.Text = Me.tbPartners.Text
                                End If
                                Me.lblObjectPreview.Text = Me.cmbObject.SelectedItem("Name").ToString
                                Me.lblUserPreview.Text = Me.cmbUser.SelectedItem("Name").ToString
                        End Select
                        'fill preview data - load the excel data in a table
                        Me.FillPreviewTable()
                        Me.isFormExpanded = True
                        Me.ResizeForm()

                        'fill the datagrid with preview data
                        Me.dgPreview.DataSource = Me.dtPreview

                        'set the color of the rows in preview datagrid - colors should be black if a new item is created
                        'else color should be blue
                        If Me.chbAddNewItems.Checked Then
                            ' Grid rows are matched to dtPreview by position. A null or blank ID
                            ' marks a new item and is painted black; for example, an ID of "  "
                            ' trims to empty and turns black. Any other ID is painted blue.
                            For x As Integer = 0 To Me.dgPreview.Rows.Count - 1
                                If dtPreview.Rows(x)("ID").GetType() Is GetType(DBNull) OrElse String.IsNullOrEmpty(CStr(dtPreview.Rows(x)("ID")).Trim) Then
                                    Me.dgPreview.Rows(x).DefaultCellStyle.ForeColor = Color.Black
                                Else
                                    Me.dgPreview.Rows(x).DefaultCellStyle.ForeColor = Color.Blue
                                End If
                            Next
                        End If

                        Me.CalculateTotal()
                        Me.ImportWizard.MoveNext()

                        'if preview is disabled then go ahead to the finish page
                    Else
                        Me.FillPreviewTable()
                        If hasData Then
                            Me.lblFinishInfo.Text = Dictionary.GetResource("strFinishSuccess")
                            Me.btnFinish.Enabled = True
                        Else
                            Me.lblFinishInfo.Text = Dictionary.GetResource("strFinishFailed")
                            Me.btnFinish.Enabled = False
                        End If

                        ' Setting the index directly skips the preview page and goes straight to
                        ' page 3.
                        Me.ImportWizard.SelectedIndex = 3

                    End If
                End If

            Case 2  'preview page

                'go ahead to the finish page
                If hasData Then
                    Me.lblFinishInfo.Text = Dictionary.GetResource("strFinishSuccess")
                    Me.btnFinish.Enabled = True
                Else
                    Me.lblFinishInfo.Text = Dictionary.GetResource("strFinishFailed")
                    Me.btnFinish.Enabled = False
                End If

                ' The form is collapsed on leaving the preview page, because the finish page uses
                ' the normal size.
                Me.isFormExpanded = False
                Me.ResizeForm()

                Me.ImportWizard.MoveNext()
        End Select
    End Sub

    ''' <summary>
    ''' Each case undoes the page change and the size change made by the matching step in
    ''' btnNext_Click.
    ''' </summary>
    Private Sub btnBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBack.Click
        Select Case Me.ImportWizard.SelectedIndex
            Case 1  'parameters page
                ' isInit is cleared when going back to the first page.
                Me.isInit = False
                Me.ImportWizard.MovePrevious()

            Case 2  'preview page
                Me.isFormExpanded = False
                Me.ResizeForm()

                Me.ImportWizard.MovePrevious()

            Case 3  'finish page - go back to preview page
                    'if the preview is disabled then go to parameters page
                If Me.chbPreview.Checked Then
                    Me.isFormExpanded = True
                    Me.ResizeForm()

                    Me.ImportWizard.MovePrevious()
                Else
                    Me.ImportWizard.SelectedIndex = 1
                End If
            Case Else
                Me.ImportWizard.MovePrevious()
        End Select
    End Sub

#Region "Operation parameters page handling"

    ''' <summary>
    ''' A value in the Value column that cannot be committed is replaced by a single space, so the
    ''' cell keeps an accepted value. Errors in other contexts or columns are not changed here.
    ''' </summary>
    Private Sub dgParams_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles dgParams.DataError
        If (e.Context = DataGridViewDataErrorContexts.Commit) Then
            If (Me.dgParams.Columns("Value").Index = e.ColumnIndex) Then
                Me.dgParams.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = " "
            End If
        End If
    End Sub

#End Region

End Class
End Namespace
