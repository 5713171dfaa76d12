' Imports bank statement spreadsheets as payments against open partner debts, using a two-page
' wizard. Page one copies the chosen file to a temp path, reads the selected bank's column mapping
' and parses the first worksheet into dtRawData, scoring each row in its Flag column. Qualifying
' rows become ExternalPayment entries, matched to partners by IBAN or company. The open debts of
' those partners are loaded into dtPaymentMatrix, and FillImportTable finds groups of debts whose
' sums equal each payment and marks at most one group per payment. Page two lets the user check or
' uncheck groups, and Finish inserts one payments row per marked debt inside a single transaction.
' Row positions in dtPaymentMatrix and indexes in externalPayments serve as the keys in group
' strings and PaymentID, so both lists must stay in load order.
Imports Spire
Imports xlsgen
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports Telbebex.Common
Imports Telbebex.Controls
Imports Telbebex.Nomenclatures
Imports Telbebex.Setup
Imports System.Globalization
Imports System.IO
Imports System.Xml

Namespace Operations.PaymentsImport
Public Class PaymentsImportForm
  Inherits Telbebex.Controls.MIForm

  ''' <summary>
  ''' File name of the bank column mapping. A copy under the application data path (DataSetFileName)
  ''' is preferred over the embedded resource of the same name.
  ''' </summary>
  Const m_ImportBanks As String = "ImportBanks.xml"
  ''' <summary>
  ''' OLE Automation serial numbers must stay below this value for DateTime.FromOADate. TryParseDate
  ''' converts only numbers strictly between 0 and this value.
  ''' </summary>
  Const m_MaxOLEDate As Double = 2958466

  Private dbApplication As Data.Database
  Private config As Setup.Configuration
  ''' <summary>
  ''' Spreadsheet engine objects opened on the temp copy by InitExcelObjects and freed in
  ''' ReleaseExcelObjects. Only the first worksheet is ever read through objWorksheet.
  ''' </summary>
  Private xlsApp As CoXlsEngine
  Private objWorkbook As IXlsWorkbook
  Private objWorksheet As IXlsWorksheet

  Private m_TempFilePath As String = String.Empty 'Full name of processing file in temp directory

  Private dtRawData As New DataTable 'Use this datatable to store the parsed data from xls/xlsx files. Columns: Flag As Integer + ColumnXX where XX - column number as string
  Private dtPaymentMatrix As New DataTable
  'Structure of the datatable dtPaymentMatrix:
  'Acct As Integer
  'Opertype As Integer
  'DocumentDate As DateTime
  'Sum As Double
  'Company As String
  'IBAN As String
  'Group As String
  'Marked As Boolean
  'Position As Integer. Column Position will be used to proccess marked/unmarked payments
  Private externalPayments As New List(Of ExternalPayment)
  ''' <summary>
  ''' externalPayments holds payments in the order LoadExternalPayments accepts them. An index there
  ''' equals the payment's RowNumber and the PaymentID stored on the debts it marks. This
  ''' BindingSource shows that list in dgvPaymentsPreview and is reset after each marking change.
  ''' </summary>
  Private bsExternalPayments As New BindingSource

  Private initialFormSize As Size 'initial forms size is stored to return to it after import process is finished.
  ''' <summary>
  ''' Set True before ProcessImport on Next, and False on Back and on closing. ResizeForm reads it
  ''' to pick the layout.
  ''' </summary>
  Private isFormExpanded As Boolean 'stores form state: if it is full screen mode or normal. State depends on wizard pages.

  ''' <summary>
  ''' Holds only the active country's rows. InitImportParameters looks up the selected bank by Name
  ''' here.
  ''' </summary>
  Private dtImportBanks As DataTable 'Stores imported banks data from "ImportBanks.xml"
  ''' <summary>
  ''' Sheet column numbers, stored as strings, for each mapped field after InitImportParameters. "0"
  ''' marks a field the bank does not map, because no sheet column has number 0.
  ''' </summary>
  Private m_TableColumnIndexes As TMapTableColumnIndex
  ''' <summary>
  ''' Used range of the first worksheet in 1-based row and column numbers, taken from its R1C1
  ''' address in ParseInputFile.
  ''' </summary>
  Private m_TableSize As TTableSize

#Region "Types and enumerations"

  ''' <summary>
  ''' Stored in the dtPaymentMatrix PaymentSize column. It is Unpaid on load and after unmarking,
  ''' and is set by MarkPossibleGroupByPayment when a group is marked.
  ''' </summary>
  Private Enum EPaymentSize
    Unpaid = 0
    FullPayment = 1
    PartialPayment = 2
  End Enum

  ''' <summary>
  ''' Parsed from the optional Procedure column of the bank mapping. Text that does not parse yields
  ''' NoProcedure, because Enum.TryParse writes the default value on failure.
  ''' </summary>
  Private Enum eSpecialProcedures
    NoProcedure = 0
  End Enum

  ''' <summary>
  ''' Field-to-column map for the selected bank. Values arrive from the mapping file as letters or
  ''' numbers and are normalized to numeric strings; for example, Sum = "C" becomes "3".
  ''' </summary>
  Private Structure TMapTableColumnIndex
    Public [Date] As String
    Public Sum As String
    Public IBAN As String
    Public Company As String
    Public Description1 As String
    Public Description2 As String
    Public SpecialProcedure As eSpecialProcedures
  End Structure

  Private Structure TTableSize
    Public FirstRow As Integer
    Public FirstColumn As Integer
    Public LastRow As Integer
    Public LastColumn As Integer
  End Structure

#End Region

  Public Sub New()
    InitializeComponent()
  End Sub

  ''' <summary>
  ''' Stores the database and configuration used by every query and insert on this form, then
  ''' applies localized resources to the designer controls.
  ''' </summary>
  Public Sub New(ByVal dbApp As Data.Database, ByVal cfg As Setup.Configuration)
    InitializeComponent()
    dbApplication = dbApp
    config = cfg
    Resources.Dictionary.ApplyResources(Me)
  End Sub

  ''' <summary>
  ''' Sets the compact wizard size, loads the banks, objects and operations, then restores the saved
  ''' file path and combo selections. Next and Open are enabled only after the restore, so a
  ''' remembered file that still exists can be used right away.
  ''' </summary>
  Private Sub ImportListsForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    'Initially load fixed sized form
    Me.Size = New Size(470, 380)
    ' Pinning MinimumSize to the compact size stops the user shrinking the form. ResizeForm raises
    ' it while the preview page is shown.
    Me.MinimumSize = Me.Size

    InitControls()
    LocalizeWizardControls()

    tbpImportMelsatix.Visible = False

    ' Captured after the size is set, so ResizeForm can return to exactly this size.
    initialFormSize = Me.Size
    ' Pairs with Save in FormClosing, using the same file name and the same controls.
    Common.Serialization.Restore("PaymentsImportForm.dat", _
    Me, tbImportFile, cmbBankName, cmbOperation, cmbObject)

    btnNext.Enabled = (tbImportFile.Text.Trim <> String.Empty AndAlso File.Exists(tbImportFile.Text.Trim))
    btnOpen.Enabled = btnNext.Enabled

    ProcessNavigationControls()

    pnlImportFile.BringToFront()
  End Sub

  ''' <summary>
  ''' Frees the spreadsheet objects and the temp copy, collapses the form, and saves the file path
  ''' and combo selections for the next Load.
  ''' </summary>
  Private Sub ImportListsForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
    ReleaseExcelObjects()

    'Update form size
    isFormExpanded = False
    ' Collapsing before Save means the form is back at its initial size when it is handed to Save.
    ResizeForm()

    Common.Serialization.Save("PaymentsImportForm.dat", _
     Me, tbImportFile, cmbBankName, cmbOperation, cmbObject)
  End Sub

  Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
    ShowFileDialog()
  End Sub

  ''' <summary>
  ''' Back collapses the form before leaving the preview page, because the file page is laid out for
  ''' the compact size.
  ''' </summary>
  Private Sub btnBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBack.Click
    isFormExpanded = False
    ResizeForm()

    ImportWizard.MovePrevious()
  End Sub

  ''' <summary>
  ''' On the file page, Next validates the inputs, runs the whole parse-and-match pipeline, and
  ''' moves to the preview page only if that succeeds.
  ''' </summary>
  Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
    Select Case tabControl.SelectedIndex
      Case tbpImportFile.TabIndex
        ' A missing file sends the user to the file dialog rather than failing later in File.Copy.
        If Not File.Exists(tbImportFile.Text) Then
          btnBrowse.PerformClick()
          Return
        End If
        ' Opening the dropdown prompts the user to pick a bank, since the column mapping depends
        ' on it.
        If cmbBankName.SelectedIndex = -1 Then
          cmbBankName.DroppedDown = True
          Return
        End If

        ' Set before ProcessImport so that ResizeForm, which runs only after a successful import,
        ' expands the form for the preview grids. On failure the form keeps its compact size.
        isFormExpanded = True

        If ProcessImport() Then
          ImportWizard.MoveNext()
          ResizeForm()
        End If

      Case tbpImportMelsatix.TabIndex
        If tbUserHash.Text.Length = 0 Then
          tbUserHash.Focus()
          Return
        End If

        If tbUserHash.Text.Length = 0 Then
          tbUserHash.Focus()
          Return
        End If
    End Select
  End Sub

  ''' <summary>
  ''' Writes the marked debts as payments. The form closes only when something was marked; after the
  ''' no-data warning it stays open so the user can mark groups or go back.
  ''' </summary>
  Private Sub btnFinish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFinish.Click
    CommonModule.Busy(True)
    ProcessImportData()
    CommonModule.Busy(False)

    ' DataTable expressions treat 1 as True for a Boolean column, so this counts the marked debt
    ' rows.
    If dtPaymentMatrix.Select("Marked = 1").Length > 0 Then
      Me.Close()
    End If
  End Sub

  ''' <summary>
  ''' Same enabling rule as in Load: the trimmed path must be non-empty and must exist.
  ''' </summary>
  Private Sub tbImportFile_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbImportFile.TextChanged
    btnNext.Enabled = (tbImportFile.Text.Trim <> String.Empty AndAlso File.Exists(tbImportFile.Text.Trim))
    btnOpen.Enabled = btnNext.Enabled
  End Sub

  ''' <summary>
  ''' Opens the source file with the shell's default application. Any failure to start it is
  ''' ignored.
  ''' </summary>
  Private Sub btnOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpen.Click
    If File.Exists(tbImportFile.Text.Trim) Then
      On Error Resume Next
      Process.Start(tbImportFile.Text)
      On Error GoTo 0
    End If
  End Sub

  ''' <summary>
  ''' Button states are recomputed from the page index every time the wizard page changes.
  ''' </summary>
  Private Sub ImportWizard_SelectedPageChanged(ByVal pageType As Telbebex.Controls.WizardControl.SelectedPageType) Handles ImportWizard.SelectedPageChanged
    ProcessNavigationControls()
  End Sub

  ''' <summary>
  ''' Acts only when the clicked cell is the current cell and is a checkbox. Rows without a group
  ''' cannot be checked. Checking is allowed only if some payment lists exactly this Group string
  ''' and still has an unpaid balance. CommitEdit pushes the new value at once, so CellValueChanged
  ''' runs on the click rather than when the cell loses focus.
  ''' </summary>
  Private Sub dgvImportPreview_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvImportPreview.CellContentClick, dgvImportPreview.CellContentDoubleClick
    If e.RowIndex >= 0 AndAlso e.ColumnIndex >= 0 Then
      With dgvImportPreview
        If .CurrentCell.RowIndex = e.RowIndex AndAlso .CurrentCell.ColumnIndex = e.ColumnIndex Then
          If .CurrentCell.GetType Is GetType(DataGridViewCheckBoxCell) Then
            ' An empty Group means FillImportTable found no payment whose sum this debt fits, so
            ' the edit is cancelled.
            If CStr(CType(.DataSource, DataTable).Rows(e.RowIndex)("Group")).Length = 0 Then
              .CancelEdit()
              Exit Sub
            End If

            ' Only the change to checked is validated; an uncheck goes straight to CommitEdit.
            If CBool(.Rows(e.RowIndex).Cells(e.ColumnIndex).Value) = False Then
              Dim validated As Boolean = False

              For Each payment As ExternalPayment In externalPayments
                If payment.PossibleGroups.Count > 0 Then
                  For i As Integer = 0 To payment.PossibleGroups.Count - 1
                    ' Equals compares whole Group strings, so a row that holds several groups
                    ' joined with "|" never matches here.
                    If payment.PossibleGroups(i).Equals(CStr(CType(.DataSource, DataTable).Rows(e.RowIndex)("Group"))) Then
                      If payment.PaidBalance > 0 Then 'CheckBox is just checked - if there is unpaid money
                        validated = True
                      End If
                    End If
                  Next
                End If
              Next

              If Not validated Then
                .CancelEdit()
                Exit Sub
              End If
            End If

            .CommitEdit(DataGridViewDataErrorContexts.Commit)
          End If
        End If
      End With
    End If
  End Sub

  ''' <summary>
  ''' Turns a committed checkbox change into marking logic. Checking an unmarked row marks its group
  ''' for the first payment that can take it. Unchecking a marked row releases a group of the
  ''' payment named in PaymentID. Both grids are then refreshed so Paid, Marked and PaidBalance show
  ''' the new values.
  ''' </summary>
  Private Sub dgvImportPreview_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvImportPreview.CellValueChanged
    If e.RowIndex >= 0 AndAlso e.ColumnIndex >= 0 Then
      If dgvImportPreview.CurrentCell.GetType Is GetType(DataGridViewCheckBoxCell) Then
        Dim isChecked As Boolean = CBool(dgvImportPreview.Rows(e.RowIndex).Cells(e.ColumnIndex).Value)
        Dim dt As DataTable = CType(dgvImportPreview.DataSource, DataTable)
        Dim Group As String = CStr(dt.Rows(e.RowIndex)("Group"))

        If isChecked Then
          If isChecked = True Then
            ' Marked is the deciding state; a row that is already marked needs no further action.
            If CType(dt.Rows(e.RowIndex)("Marked"), Boolean) = False Then
              FindAndMarkGroup(Group)
            End If
          End If
        Else
          If CType(dt.Rows(e.RowIndex)("Marked"), Boolean) Then
            ' PaymentID holds the index of the payment that marked this row, which is the value
            ' UnMarkGroup expects as its rowNumber.
            UnMarkGroup(CInt(dt.Rows(e.RowIndex)("PaymentID")))
          End If
        End If
      End If

      dgvImportPreview.Refresh()

      ' ResetBindings(False) makes the payments grid reread every item, picking up the PaidBalance
      ' changes made by marking or unmarking.
      bsExternalPayments.RaiseListChangedEvents = True
      bsExternalPayments.ResetBindings(False)
    End If
  End Sub

  ''' <summary>
  ''' When the configuration reports an active object (ID &gt; 0), the selection is forced to that
  ''' object and the combo is locked. Debts are then loaded, and payments saved, only for that
  ''' object.
  ''' </summary>
  Private Sub cmbObject_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbObject.SelectedIndexChanged
    Dim active As Integer
    active = config.GetObjectID(dbApplication, True)
    If active > 0 Then
      cmbObject.SelectedValue = active
      cmbObject.Enabled = False
    End If
  End Sub

  Private Sub cmbOperation_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbOperation.SelectedIndexChanged
  End Sub

  ''' <summary>
  ''' Sets up the import grid for checkbox editing and fills the bank, object and operation combos.
  ''' The bank list is loaded before any import, so InitImportParameters can read its mapping.
  ''' </summary>
  Private Sub InitControls()
    dgvImportPreview.AllowNewRow = False
    dgvImportPreview.MultiSelect = False
    dgvImportPreview.ReadOnly = False
    ' EditOnEnter puts a checkbox cell into edit mode as soon as it is entered, so one click both
    ' selects and toggles it.
    dgvImportPreview.EditMode = DataGridViewEditMode.EditOnEnter
    dgvImportPreview.SelectionMode = DataGridViewSelectionMode.CellSelect

    'Load banks data
    Dim ds As New DataSet
    If File.Exists(DataSetFileName) Then
      'First check if settings file exists, if not - use embedded resource.
      ds.ReadXml(DataSetFileName)
    Else
      ds = CommonModule.ReadEmbeddedResourceAsDataSet(m_ImportBanks, Reflection.Assembly.GetExecutingAssembly)
    End If
    'Filter by active country
    With ds.Tables(0).DefaultView
      ' Only banks for the active country are offered. The filtered copy dtImportBanks is what
      ' InitImportParameters and the Melsatix tab read.
      .RowFilter = String.Format("Country = '{0}'", config.ActiveCountryAbbreviation)
      dtImportBanks = .ToTable
    End With

    cmbBankName.DataSource = dtImportBanks
    cmbBankName.ValueMember = "Name"
    cmbBankName.DisplayMember = "Name"
    ' No bank is preselected. Next refuses to continue until one is chosen, unless
    ' Serialization.Restore in Load sets one.
    cmbBankName.SelectedIndex = -1

    'Load Objects data
    Dim dt As DataTable

    ' Deleted objects are excluded. The selected ID becomes the object filter of the debt query in
    ' LoadExternalPayments.
    dt = dbApplication.ExecuteDataset("SELECT ID, Name FROM objects WHERE [Deleted] = 0 ORDER BY IsVeryUsed, Name").Tables(0).Copy
    cmbObject.DisplayMember = "Name"
    cmbObject.ValueMember = "ID"
    cmbObject.DataSource = dt

    'Load operations data
    Dim dtImportOperations As DataTable
    ' The display column is the culture-specific name column given by CultureAbbreviation. Only
    ' operation types 2, 13 and 14 are offered, and ProcessImportData inserts rows only for 2.
    dtImportOperations = dbApplication.ExecuteDataset("SELECT ID, " & config.CultureAbbreviation(False) & " FROM OperationType WHERE ID IN (2,13,14)").Tables(0).Copy

    cmbOperation.DisplayMember = config.CultureAbbreviation(False)
    cmbOperation.ValueMember = "ID"
    cmbOperation.DataSource = dtImportOperations
    cmbOperation.SelectedIndex = 0 'At start - default payments (2)
    ' Locked, so the operation stays on the first entry; ProcessImportData branches on its value.
    cmbOperation.Enabled = False
  End Sub

  ''' <summary>
  ''' Path of the user-editable mapping file. InitControls prefers it over the embedded copy
  ''' whenever it exists.
  ''' </summary>
  Public ReadOnly Property DataSetFileName() As String
    Get
      Return Path.Combine(GetApplicationDataPath(), m_ImportBanks)
    End Get
  End Property

  ''' <summary>
  ''' Sets the localized captions and registers the two wizard pages in order.
  ''' ProcessNavigationControls relies on index 0 being the file page and index 1 the payments page.
  ''' </summary>
  Private Sub LocalizeWizardControls()
    btnBrowse.Text = Resources.Dictionary.GetResource("btnBrowse.Text")
    lblImportFile.Text = Resources.Dictionary.GetResource("lblImportFile.Text")
    btnOpen.Text = Resources.Dictionary.GetResource("btnOpen.Text")

    lblSelectedPaymentsToImport.Text = Resources.Dictionary.GetResource("lblSelectedPaymentsToImport.Text")
    lblLoadedPaymentsFromImportFile.Text = Resources.Dictionary.GetResource("lblLoadedPaymentsFromImportFile.Text")

    lblBankName.Text = Resources.Dictionary.GetResource("strColumnBankName")
    lblOperation.Text = Resources.Dictionary.GetResource("strOperation")

    lblChooseImportFile.Text = Resources.Dictionary.GetResource("lblChooseImportFile.Text")

    pnlImportFile.Caption = Resources.Dictionary.GetResource("strImportParametersCaption")
    pnlPayments.Caption = Resources.Dictionary.GetResource("strPayments")

    ImportWizard.Pages = _
    New Telbebex.Controls.WizardPage() {pnlImportFile, pnlPayments}

  End Sub

  ''' <summary>
  ''' Shows an open dialog for any file type, starting in the application data folder. The extension
  ''' check happens later, in InitExcelObjects.
  ''' </summary>
  Private Sub ShowFileDialog()
    Dim dlg As New MIFileDialog( _
    MIFileDialog.WindowType.OpenFile, _
    Resources.Dictionary.GetResource("strImportOpen"), _
    GetApplicationDataPath)

    dlg.FileTypes = New String() {"*.*"}

    ' Clearing the temp path makes InitImportFilePath choose a new temp name for the next import.
    m_TempFilePath = String.Empty

    If dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
      tbImportFile.Text = dlg.FileName
    End If
  End Sub

  ''' <summary>
  ''' Page 0 allows only Next; page 1 allows Back and Finish. Next is disabled on the last page
  ''' because the import completes through Finish.
  ''' </summary>
  Private Sub ProcessNavigationControls()
    Select Case ImportWizard.SelectedIndex
      Case 0
        btnFinish.Enabled = False
        btnBack.Enabled = False
        btnNext.Enabled = True
      Case 1
        btnFinish.Enabled = True
        btnBack.Enabled = True
        btnNext.Enabled = False
    End Select
  End Sub

  ''' <summary>
  ''' Expanded mode enlarges the form to 801 by 641 and widens both preview grids to the form width
  ''' minus a 26-pixel margin. Otherwise the size captured in Load is restored.
  ''' </summary>
  Private Sub ResizeForm()
    If isFormExpanded Then
      'Set max sizes if they are changed
      Me.MinimumSize = New Size(801, 641)
      Me.Width = 801
      Me.Height = 641

      dgvImportPreview.Width = Me.Width - 26
      dgvPaymentsPreview.Width = Me.Width - 26
    Else
      Me.MinimumSize = initialFormSize
      Me.Size = initialFormSize
    End If

    ' Recentred after every change, so the growing or shrinking form stays over its owner.
    Me.CenterToParent()
  End Sub

  ''' <summary>
  ''' Runs the import pipeline in its required order: temp copy, column mapping, sheet parse, grid
  ''' columns, empty tables, payments and debts, then grouping. Each step reads fields set by the
  ''' earlier ones, so the order must not change. Only the mapping and parsing steps can stop the
  ''' pipeline; they return False and the wizard does not move.
  ''' </summary>
  Private Function ProcessImport() As Boolean
    InitImportFilePath()

    If Not InitImportParameters() Then
      'Form cannot be proccessed! No mapping datatable is build
      Return False
    End If

    If Not ParseInputFile() Then
      'Parse inputfile to internal raw datatable!
      Return False
    End If

    InitDataGridViewColumns()
    ' Creates the empty dtPaymentMatrix that LoadExternalPayments fills, and binds both grids
    ' before any data arrives.
    InitImportTables()
    LoadExternalPayments()
    FillImportTable()

    ' The temp path is cleared once the sheet has been parsed, so a repeated import creates a new
    ' copy.
    m_TempFilePath = String.Empty
    Return True
  End Function

  ''' <summary>
  ''' Copies the selected file to the temp folder so the spreadsheet engine works on a private copy.
  ''' For names containing ".xls", GetRealFileType checks the content; if it disagrees with the
  ''' extension, the copy takes the detected type's name as its extension. For example, a report.xls
  ''' detected as another type is copied as report-&lt;timestamp&gt;.&lt;type&gt;.
  ''' </summary>
  Private Sub InitImportFilePath()
    'Load source file data to datatable here
    If tbImportFile.Text.Contains(".xls") Then
      Dim sourceFileType As CommonModule.FileTypes
      'It is possible that user had selected XLS file, but it really is XLSX or vice versa
      'Get the real file type first and use it to copy to temp file
      sourceFileType = GetRealFileType(tbImportFile.Text)
      If sourceFileType <> CommonModule.FileTypes.NaN Then
        'File extension and real file type do not match. It is possible that
        If Not Path.GetExtension(tbImportFile.Text).Replace(".", "").ToUpper Like sourceFileType.ToString Then
          'Set temp file name
          m_TempFilePath = Path.Combine(Path.GetTempPath(), _
          Path.GetFileNameWithoutExtension(tbImportFile.Text) & "-" & DateTime.Now.ToString("yyyyMMddhhmmss") & "." & sourceFileType.ToString)
        End If
      End If
    End If

    ' Default name: a new GUID prefix keeps repeated imports of the same file from colliding in
    ' the temp folder.
    If m_TempFilePath = String.Empty Then
      m_TempFilePath = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString & "_" & _
      Path.GetFileName(tbImportFile.Text))
    End If

    'Override copy file
    File.Copy(tbImportFile.Text, m_TempFilePath, True)

    'Clear attributes. It is possible that original file (on which norman is copied) have some protection
    File.SetAttributes(m_TempFilePath, FileAttributes.Normal)
  End Sub

  ''' <summary>
  ''' Opens the temp copy with the spreadsheet engine and selects its first worksheet. Accepted
  ''' extensions are XLS, XLSX, HTM, HTML and CSV, taken from the user's file name rather than the
  ''' temp copy. An unsupported extension returns False without a message; engine and other errors
  ''' show a message and then also return False.
  ''' </summary>
  Private Function InitExcelObjects() As Boolean
    Try
      Dim sourceFileType As String
      sourceFileType = Path.GetExtension(tbImportFile.Text).Replace(".", "").ToUpper()

      If sourceFileType <> "XLS" AndAlso _
         sourceFileType <> "XLSX" AndAlso _
         sourceFileType <> "HTM" AndAlso _
         sourceFileType <> "HTML" AndAlso _
         sourceFileType <> "CSV" Then

        Return False
      End If

      If File.Exists(tbImportFile.Text) Then

        xlsApp = New CoXlsEngine
        ' The second argument is a fresh temp path ending in .html, built from a new GUID on every
        ' call.
        objWorkbook = xlsApp.Open(m_TempFilePath, String.Format("{0}/{1}.html", Path.GetTempPath, Guid.NewGuid))
        ' Worksheets are numbered from 1 here, so this is the first sheet; no other sheet is read.
        objWorksheet = objWorkbook.WorksheetByIndex(1)

      End If
      Return True

    Catch excelEx As System.Runtime.InteropServices.COMException
      MIMessageBox.Show( _
      Resources.Dictionary.GetResource("strInvalidExcelFile"), _
      Resources.Dictionary.GetResource("strWarning"), _
      MIMessageBox.MIMessageBoxButtons.OK, _
      MIMessageBox.MIMessageBoxIcon.Warning)

    Catch badEx As BadImageFormatException
      MIMessageBox.Show( _
      Resources.Dictionary.GetResource("strExcelError"), _
      Resources.Dictionary.GetResource("strWarning"), _
      MIMessageBox.MIMessageBoxButtons.OK, _
      MIMessageBox.MIMessageBoxIcon.Warning)

    Catch vEx As AccessViolationException
      MIMessageBox.Show( _
      Resources.Dictionary.GetResource("strInvalidExcelFile"), _
      Resources.Dictionary.GetResource("strWarning"), _
      MIMessageBox.MIMessageBoxButtons.OK, _
      MIMessageBox.MIMessageBoxIcon.Warning)

    Catch ex As Exception
      ErrorReport.ShowError(ex, "ImportListsForm.InitExcelObjects", Resources.Dictionary.GetResource("strExcelError"))
    End Try

    Return False
  End Function

  ''' <summary>
  ''' Releases the workbook, engine and worksheet COM objects when present, and deletes the temp
  ''' copy. All exceptions are swallowed, so closing the form cannot fail here.
  ''' </summary>
  Private Sub ReleaseExcelObjects()

    Try
      If Not objWorkbook Is Nothing AndAlso System.Runtime.InteropServices.Marshal.IsComObject(objWorkbook) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(objWorkbook)
      If Not xlsApp Is Nothing AndAlso System.Runtime.InteropServices.Marshal.IsComObject(xlsApp) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(xlsApp)
      If Not objWorksheet Is Nothing AndAlso System.Runtime.InteropServices.Marshal.IsComObject(objWorksheet) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(objWorksheet)
      If IO.File.Exists(m_TempFilePath) Then IO.File.Delete(m_TempFilePath)

    Catch ex As AccessViolationException
    Catch ex As Exception
    End Try

  End Sub

  ''' <summary>
  ''' Fills paidDate from day-first text with two- or four-digit years and ".", "-", "/" or no
  ''' separator. For example, "150324" and "15.03.2024" both give 15 March 2024.
  ''' </summary>
  Private Sub TryParseDate(ByVal value As String, ByRef paidDate As Date)
    If Date.TryParseExact(value, _
                          New String() {"ddMMyy", "ddMMyyyy", _
                                        "dd.MM.yy", "dd.MM.yyyy", _
                                        "dd-MM-yy", "dd-MM-yyyy", _
                                        "dd/MM/yy", "dd/MM/yyyy"}, _
                          Globalization.CultureInfo.InvariantCulture, _
                          Globalization.DateTimeStyles.None, _
                          paidDate) = False Then

      ' Reached when no exact format matches. TryParseExact has then left paidDate at
      ' DateTime.MinValue.
      Dim dValue As Double
      If IsNumeric(value) Then
        dValue = Double.Parse(value)
      End If
      ' Numbers at or below 0, or at or above m_MaxOLEDate, are not converted, which leaves
      ' paidDate at MinValue.
      If IsNumeric(value) AndAlso dValue > 0 AndAlso dValue < m_MaxOLEDate Then
        paidDate = DateTime.FromOADate(CDbl(value))
      End If

      ' Only this fallback path is range-checked, and anything outside 2000 to 2050 becomes
      ' Nothing. A date parsed by an exact format is kept even if it is older than 2000; callers
      ' compare the result with 2000-01-01.
      If paidDate < New Date(2000, 1, 1) Or paidDate > New Date(2050, 1, 1) Then
        paidDate = Nothing
      End If

    Else
      'Parsing ok - all good.
    End If
  End Sub

  ''' <summary>
  ''' Recreates dtPaymentMatrix on every import so a second run starts empty, then binds it and the
  ''' payments list to their grids. AutoGenerateColumns is off because InitDataGridViewColumns has
  ''' already built the columns by DataPropertyName.
  ''' </summary>
  Private Sub InitImportTables()
    dtPaymentMatrix = New DataTable("PaymentMatrix")
    dtPaymentMatrix.Columns.Add("ObjectID", GetType(Integer))
    dtPaymentMatrix.Columns.Add("PartnerID", GetType(Integer))
    dtPaymentMatrix.Columns.Add("IBAN", GetType(String))
    dtPaymentMatrix.Columns.Add("Company", GetType(String))
    dtPaymentMatrix.Columns.Add("Acct", GetType(Integer))
    dtPaymentMatrix.Columns.Add("Opertype", GetType(Integer))
    dtPaymentMatrix.Columns.Add("DocumentDate", GetType(Date))
    dtPaymentMatrix.Columns.Add("Sum", GetType(Double))
    dtPaymentMatrix.Columns.Add("Group", GetType(String))
    dtPaymentMatrix.Columns.Add("Marked", GetType(Boolean))
    dtPaymentMatrix.Columns.Add("Position", GetType(Integer))
    dtPaymentMatrix.Columns.Add("PaymentSize", GetType(EPaymentSize))
    dtPaymentMatrix.Columns.Add("Paid", GetType(Double))
    dtPaymentMatrix.Columns.Add("PaymentDate", GetType(Date))
    dtPaymentMatrix.Columns.Add("EndDate", GetType(Date))
    ' Index into externalPayments of the payment that marked this row, or -1 when the row is
    ' unmarked.
    dtPaymentMatrix.Columns.Add("PaymentID", GetType(Integer))
    ' Bound to the checkbox column. The mark and unmark methods keep it equal to Marked.
    dtPaymentMatrix.Columns.Add("Value", GetType(Boolean))

    dgvImportPreview.AutoGenerateColumns = False
    dgvImportPreview.DataSource = dtPaymentMatrix

    bsExternalPayments.DataSource = externalPayments
    dgvPaymentsPreview.AutoGenerateColumns = False
    dgvPaymentsPreview.DataSource = bsExternalPayments
  End Sub

  ''' <summary>
  ''' Turns qualifying raw rows into ExternalPayment entries and loads the open debts of their
  ''' partners into dtPaymentMatrix. A row is kept only when a partner is found as a single match,
  ''' first by IBAN and then by company name; unmatched bank lines are dropped. RowNumber counts
  ''' only kept rows, so it equals the payment's index in externalPayments.
  ''' </summary>
  Private Sub LoadExternalPayments()
    Dim partnersNomenclature As New Nomenclatures.Partners(dbApplication, dbApplication, config)
    Dim PartnerIDs As New List(Of Integer)
    Dim payDate As Date

    Dim paidTotal As Double
    Dim iban As String
    Dim company As String
    Dim objectID As Integer
    Dim Description As String

    Dim rowNumber As Integer = 0

    externalPayments.Clear()
    ' The partner list is loaded once, before the loop and ahead of every Find call.
    partnersNomenclature.Load()
    For Each row As DataRow In dtRawData.Rows
      ' Same threshold as ParseInputFile: a date and a sum, plus an IBAN or a company.
      If CInt(row("Flag").ToString) >= 1101 Then
        'Validate payment row requirements
        company = String.Empty
        ' IBAN, Company, Description1 and Description2 are skipped when mapped to "0".
        If CInt(m_TableColumnIndexes.IBAN) > 0 Then
          iban = row("Column" & m_TableColumnIndexes.IBAN).ToString()
        End If

        If CInt(m_TableColumnIndexes.Company) > 0 Then
          company = row("Column" & m_TableColumnIndexes.Company).ToString()
        End If

        objectID = 0
        ' Only SingleMatch counts; any other result falls through to the company search.
        If partnersNomenclature.Find(iban, False) = Nomenclatures.INomenclature.SearchResultsType.SingleMatch Then
          'Try to find IBAN number first
          objectID = partnersNomenclature.Partner.ID
          company = partnersNomenclature.Partner.Company
        ElseIf partnersNomenclature.Find(company, False) = Nomenclatures.INomenclature.SearchResultsType.SingleMatch Then
          'If company name is given, and connot found payment partner by IBAN - try to find by company name
          objectID = partnersNomenclature.Partner.ID
          company = partnersNomenclature.Partner.Company
        End If

        If objectID > 0 Then
          'Validate if IBAN exists in partners base (table partners)
          'get partnerID and load Partner object
          paidTotal = Double.Parse(row("Column" & m_TableColumnIndexes.Sum).ToString)
          ' ParseInputFile has already shown that this cell parses to a date on or after
          ' 2000-01-01, so payDate is set afresh for each kept row.
          TryParseDate(row("Column" & m_TableColumnIndexes.Date).ToString, payDate)

          Description = String.Empty
          If CInt(m_TableColumnIndexes.Description1) > 0 Then
            Description = row("Column" & m_TableColumnIndexes.Description1).ToString()
          End If
          If CInt(m_TableColumnIndexes.Description2) > 0 Then
            ' Description2 is appended after a space, so a mapped Description2 without a
            ' Description1 yields a leading space.
            Description = Description & " " & row("Column" & m_TableColumnIndexes.Description2).ToString()
          End If

          externalPayments.Add(New ExternalPayment With {.RowNumber = rowNumber, _
                                                           .PartnerID = objectID, _
                                                           .CompanyExt = company, _
                                                           .PaidTotal = paidTotal, _
                                                           .PaymentDate = payDate, _
                                                           .PaidBalance = paidTotal, _
                                                           .Description = Description, _
                                                           .PossibleGroups = New List(Of String)})
          rowNumber += 1
        End If
      End If
    Next

    If externalPayments.Count > 0 Then
      For Each nep As ExternalPayment In externalPayments
        PartnerIDs.Add(nep.PartnerID)
      Next

      ' Aggregates debts per document and partner. Rows with the same Acct, Opertype, ObjectID,
      ' PartnerID, company and bank account are summed as Qtty*Mode, and only totals whose
      ' absolute value exceeds 0.01 are kept. The earliest Date becomes DocDate and the earliest
      ' EndDate is carried to the insert. Ordering by Acct, then Opertype, fixes the row order
      ' that becomes Position.
      Dim sqlText As String = String.Format("SELECT
                            Acct,
                            Opertype,
                            ObjectID,
                            PartnerID,
                            BankAcct AS IBAN,
                            Company,
	                        MIN(Date) AS DocDate,
	                        MIN(EndDate) AS EndDate,
                            ABS(SUM(Qtty*Mode)) AS [Debt]
	                        FROM payments paym LEFT JOIN
                                partners part ON part.ID = paym.PartnerID
	                        WHERE 1=1
                                AND Opertype IN (?, ?)
		                        AND PartnerID IN ({0})
                                AND ObjectID IN (?)
	                        GROUP BY Acct, Opertype, ObjectID, PartnerID, Company, BankAcct
                            HAVING ABS(SUM(Qtty*Mode)) > 0.01
                            ORDER BY Acct ASC, Opertype ASC ", String.Join(",", PartnerIDs))
      Dim reader As IDataReader
      Dim ID As Integer

      ' Positional arguments fill the ? markers in order: operation types 2 and 16, then the
      ' selected object ID.
      reader = dbApplication.ExecuteReader(sqlText, 2, 16, CInt(cmbObject.SelectedValue))

      'Foreach row create new row in dtPaymentMatrix
      ID = 0
      While reader.Read
        Dim newRow As DataRow = dtPaymentMatrix.NewRow
        With newRow
          .Item("Acct") = CInt(reader(0))
          .Item("Opertype") = CInt(reader(1))
          .Item("ObjectID") = CInt(reader(2))
          .Item("PartnerID") = CInt(reader(3))
          .Item("IBAN") = CStr(reader(4))
          .Item("Company") = CStr(reader(5))
          .Item("DocumentDate") = CDate(reader(6))
          .Item("EndDate") = CDate(reader(7))
          .Item("Sum") = CDbl(reader(8))
          .Item("Group") = ""
          .Item("Marked") = False
          ' Rows are appended in read order, so Position equals the row's index in
          ' dtPaymentMatrix. Group strings rely on this when they index Rows by Position.
          .Item("Position") = ID
          .Item("PaymentSize") = EPaymentSize.Unpaid
          .Item("Paid") = 0
          ' 1990-01-01 stands for an unset payment date; UnMarkGroup restores the same value.
          .Item("PaymentDate") = New Date(1990, 1, 1)
          .Item("PaymentID") = -1
          .Item("Value") = False

          dtPaymentMatrix.Rows.Add(newRow)
        End With

        ID += 1
      End While

      reader.Close()
      reader.Dispose()
    End If
  End Sub

  ''' <summary>
  ''' For each payment, finds combinations of its partner's debts whose rounded sum equals the
  ''' payment's PaidTotal and whose document dates are not after the payment date. Each match is a
  ''' group string of Positions joined with ";". It is recorded on the payment and in the Group
  ''' column of its rows. Finally, every payment with candidates gets its first selectable group
  ''' marked.
  ''' </summary>
  Private Sub FillImportTable()
    Dim i As Integer = 0
    Dim j As Integer = 0

    For h As Integer = 0 To externalPayments.Count - 1
      ' The working arrays are rebuilt for each payment from dtPaymentMatrix. Index i describes
      ' the same debt in every array, and entries appended below describe combinations.
      Dim paymentsPartners(dtPaymentMatrix.Rows.Count - 1) As Integer 'Array Of PartnerIDs
      Dim paymentsSum(dtPaymentMatrix.Rows.Count - 1) As Double 'Array of Sums (To)
      Dim rowIDs(dtPaymentMatrix.Rows.Count - 1) As String 'Format to Position/RowID
      Dim ids2Lines(dtPaymentMatrix.Rows.Count - 1) As Integer 'Array of rowIDs
      Dim docDate(dtPaymentMatrix.Rows.Count - 1) As Date 'Array of Dates
      Dim grp As New List(Of String) 'Array of groups for every row
      Dim paymentsAcct(dtPaymentMatrix.Rows.Count - 1) As Integer
      Dim itm() As String
      Dim valSplit As String

      i = 0
      While i < dtPaymentMatrix.Rows.Count
        paymentsPartners(i) = CInt(dtPaymentMatrix.Rows(i)("PartnerID"))
        paymentsSum(i) = CDbl(dtPaymentMatrix.Rows(i)("Sum"))
        docDate(i) = CDate(dtPaymentMatrix.Rows(i)("DocumentDate"))
        paymentsAcct(i) = CInt(dtPaymentMatrix.Rows(i)("Acct"))
        rowIDs(i) = CStr(dtPaymentMatrix.Rows(i)("Position")) 'Try to load only one row
        ' For a combined entry, ids2Lines holds the index j of the entry it last joined; single
        ' debts start at 0.
        ids2Lines(i) = 0

        i += 1
      End While

      'Compare every two rows and then divide them
      For i = 0 To UBound(paymentsPartners, 1)
        'iterate always from the next row
        For j = i + 1 To UBound(paymentsPartners, 1)
          If paymentsPartners(i) = paymentsPartners(j) Then 'If there are any payments to same partner - try to calculate payment format
            If paymentsPartners(j) = externalPayments(h).PartnerID Then
              ' Only debt j's date is checked here. A combination keeps debt i's date, which the
              ' selection loop below checks against the payment date.
              If docDate(j) <= externalPayments(h).PaymentDate Then
                ' A pair is kept only if it does not exceed the payment. Debts of 30.00 and 70.00
                ' against a 100.00 payment give 100.00 and pass; 60.00 and 70.00 give 130.00 and
                ' are skipped.
                If MIRound(paymentsSum(i) + paymentsSum(j), 2) <= externalPayments(h).PaidTotal Then
                  'Next line is append new line and rewrite it to arrays.
                  If ids2Lines(j) < i + 1 Then
                    ReDim Preserve paymentsPartners(UBound(paymentsPartners, 1) + 1)
                    ReDim Preserve paymentsSum(UBound(paymentsSum, 1) + 1)
                    ReDim Preserve rowIDs(UBound(rowIDs, 1) + 1)
                    ReDim Preserve docDate(UBound(docDate, 1) + 1)
                    ReDim Preserve ids2Lines(UBound(ids2Lines, 1) + 1)

                    ' The appended entry copies i's partner and date, stores the rounded sum,
                    ' joins the Positions as "i;j" and records j in ids2Lines.
                    paymentsPartners(UBound(paymentsPartners, 1)) = paymentsPartners(i)
                    paymentsSum(UBound(paymentsPartners, 1)) = MIRound(paymentsSum(i) + paymentsSum(j), 2) 'Recalculate sum
                    rowIDs(UBound(paymentsPartners, 1)) = rowIDs(i) & ";" & rowIDs(j)
                    docDate(UBound(docDate, 1)) = docDate(i)
                    ids2Lines(UBound(paymentsPartners, 1)) = j
                  End If
                End If
              End If
            End If
          End If
        Next
      Next

      ' Single debts and combinations qualify alike when partner, rounded sum and date all fit.
      ' With debts of 30.00 and 70.00 at Positions 0 and 1 against a 100.00 payment, only "0;1" is
      ' chosen.
      For i = 0 To UBound(rowIDs, 1)
        If paymentsPartners(i) = externalPayments(h).PartnerID Then
          ' Sums, rounded to cents, must equal PaidTotal; near matches are not offered as groups.
          If MIRound(paymentsSum(i), 2) = externalPayments(h).PaidTotal Then
            If docDate(i) <= externalPayments(h).PaymentDate Then
              grp.Add(rowIDs(i))
            End If
          End If
        End If
      Next

      ' Writes each chosen group into the Group column of every row it names, skipping a group the
      ' row already lists.
      For i = 0 To dtPaymentMatrix.Rows.Count - 1
        'Set their groups here
        For Each gr As String In grp
          ' Split with a limit of -1 returns every Position in the group string.
          itm = Split(gr, ";", -1)
          For Each valSplit In itm
            If CInt(dtPaymentMatrix.Rows(i)("Position")) = CInt(valSplit) AndAlso Not CStr(dtPaymentMatrix.Rows(i)("Group")).Split("|"c).Contains(gr) Then
              ' A row can belong to several groups. Its Group column then holds them joined with
              ' "|", e.g. "0|0;1", each group once, however many payments share it. Code that
              ' compares Group with a single group string (IsSelectableGroup, UnMarkGroup, the
              ' checkbox handlers) sees only rows that belong to exactly one group.
              dtPaymentMatrix.Rows(i)("Group") = (String.Join("|", CStr(dtPaymentMatrix.Rows(i)("Group")), gr)).Trim("|"c)
            End If
          Next
        Next
      Next

      ' PossibleGroups keeps discovery order, so single debts come before combinations, and
      ' MarkPossibleGroupByPayment tries them first.
      externalPayments(h).PossibleGroups.AddRange(grp.ToList)
      grp.Clear()
    Next

    ' Auto-marking runs only after every payment has its groups, going in payment order, so an
    ' earlier payment can claim a shared group before later payments are tried.
    For Each payment As ExternalPayment In externalPayments
      If payment.PossibleGroups.Count > 0 Then
        MarkPossibleGroupByPayment(payment)
      End If
    Next

    bsExternalPayments.RaiseListChangedEvents = True
    bsExternalPayments.ResetBindings(False)
  End Sub

  ''' <summary>
  ''' Rebuilds both grids' columns on each import. The import grid shows debt fields from
  ''' dtPaymentMatrix plus the editable Value checkbox; the payments grid shows ExternalPayment
  ''' properties. Each DataPropertyName must match a table column or property name.
  ''' </summary>
  Private Sub InitDataGridViewColumns()
    'Create new identical columns to import preview
    dgvImportPreview.Columns.Clear()
    dgvPaymentsPreview.Columns.Clear()

    Dim column As DataGridViewColumn

    column = New MIDataGridViewTextBoxColumn
    column.HeaderText = Resources.Dictionary.GetResource("strHeaderTextDocument")
    column.Name = "Acct"
    column.DataPropertyName = "Acct"
    column.MinimumWidth = 30
    column.ReadOnly = True
    column.DefaultCellStyle.Format = config.StringFormatDocument
    column.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
    column.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
    dgvImportPreview.Columns.Add(column)

    column = New MIDataGridViewTextBoxColumn
    column.HeaderText = Resources.Dictionary.GetResource("strHeaderTextDate")
    column.Name = "Date"
    column.DataPropertyName = "DocumentDate"
    column.MinimumWidth = 30
    column.ReadOnly = True
    column.DefaultCellStyle.FormatProvider = Common.CommonModule.SystemDTFI
    column.DefaultCellStyle.Format = Common.CommonModule.SystemDTFI.ShortDatePattern
    column.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
    column.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
    dgvImportPreview.Columns.Add(column)

    column = New MIDataGridViewTextBoxColumn
    column.HeaderText = Resources.Dictionary.GetResource("strSum")
    column.Name = "Sum"
    column.DataPropertyName = "Sum"
    column.MinimumWidth = 80
    column.ReadOnly = True
    column.DefaultCellStyle.Format = config.StringFormatPrice
    column.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
    column.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
    dgvImportPreview.Columns.Add(column)

    column = New MIDataGridViewTextBoxColumn
    column.HeaderText = Resources.Dictionary.GetResource("strIBAN")
    column.Name = "IBAN"
    column.DataPropertyName = "IBAN"
    column.MinimumWidth = 100
    column.ReadOnly = True
    column.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
    dgvImportPreview.Columns.Add(column)

    column = New MIDataGridViewTextBoxColumn
    column.HeaderText = Resources.Dictionary.GetResource("strCompany")
    column.Name = "Company"
    column.DataPropertyName = "Company"
    column.MinimumWidth = 60
    column.FillWeight = 100
    column.ReadOnly = True
    column.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
    dgvImportPreview.Columns.Add(column)

    ' The only editable column. Its clicks drive marking through the CellContentClick and
    ' CellValueChanged handlers.
    column = New DataGridViewCheckBoxColumn
    column.HeaderText = ""
    column.Name = "Value"
    column.DataPropertyName = "Value"
    column.MinimumWidth = 20
    column.Width = 20
    column.ReadOnly = False
    column.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
    dgvImportPreview.Columns.Add(column)

    column = New MIDataGridViewTextBoxColumn
    column.HeaderText = Resources.Dictionary.GetResource("strHeaderTextDate")
    column.Name = "PaymentDate"
    column.DataPropertyName = "PaymentDate"
    column.MinimumWidth = 30
    column.ReadOnly = True
    column.DefaultCellStyle.FormatProvider = Common.CommonModule.SystemDTFI
    column.DefaultCellStyle.Format = Common.CommonModule.SystemDTFI.ShortDatePattern
    column.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
    column.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
    dgvPaymentsPreview.Columns.Add(column)

    column = New MIDataGridViewTextBoxColumn
    column.HeaderText = Resources.Dictionary.GetResource("strPaid")
    column.Name = "PaidTotal"
    column.DataPropertyName = "PaidTotal"
    column.MinimumWidth = 80
    column.ReadOnly = True
    column.DefaultCellStyle.Format = config.StringFormatPrice
    column.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
    column.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
    dgvPaymentsPreview.Columns.Add(column)

    column = New MIDataGridViewTextBoxColumn
    column.HeaderText = Resources.Dictionary.GetResource("strRemaining")
    ' What remains of the payment after its marked group; it is 0 once a matching group is fully
    ' marked.
    column.Name = "PaidBalance"
    column.DataPropertyName = "PaidBalance"
    column.MinimumWidth = 80
    column.ReadOnly = True
    column.DefaultCellStyle.Format = config.StringFormatPrice
    column.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
    column.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
    dgvPaymentsPreview.Columns.Add(column)

    column = New MIDataGridViewTextBoxColumn
    column.HeaderText = Resources.Dictionary.GetResource("strCompany")
    column.Name = "CompanyExt"
    column.DataPropertyName = "CompanyExt"
    column.MinimumWidth = 60
    column.ReadOnly = True
    column.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
    dgvPaymentsPreview.Columns.Add(column)

    column = New MIDataGridViewTextBoxColumn
    column.HeaderText = Resources.Dictionary.GetResource("strDescription")
    column.Name = "Description"
    column.DataPropertyName = "Description"
    column.MinimumWidth = 60
    column.FillWeight = 100
    column.ReadOnly = True
    column.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
    dgvPaymentsPreview.Columns.Add(column)
  End Sub

  ''' <summary>
  ''' Finds the selected bank's row in dtImportBanks and copies its field columns into
  ''' m_TableColumnIndexes, treating an absent column as empty. Each value is then normalized: empty
  ''' becomes "0", numbers stay as they are, and letters are converted by NumberFromExcelColumn, so
  ''' "B" becomes "2". A Procedure column, when present, is parsed into SpecialProcedure.
  ''' </summary>
  Private Function InitImportParameters() As Boolean
    With m_TableColumnIndexes
      'Set properties from databank
      For Each rw As DataRow In dtImportBanks.Rows

        If CStr(cmbBankName.SelectedValue) = CStr(IIf(rw.Table.Columns.Contains("Name"), rw("Name").ToString(), String.Empty)) Then
          .Date = IIf(rw.Table.Columns.Contains("Date"), rw("Date").ToString(), String.Empty)
          .Sum = IIf(rw.Table.Columns.Contains("Sum"), rw("Sum").ToString(), String.Empty)
          .IBAN = IIf(rw.Table.Columns.Contains("IBAN"), rw("IBAN").ToString(), String.Empty)
          .Company = IIf(rw.Table.Columns.Contains("Company"), rw("Company").ToString(), String.Empty)
          .Description1 = IIf(rw.Table.Columns.Contains("Description1"), rw("Description1").ToString(), String.Empty)
          .Description2 = IIf(rw.Table.Columns.Contains("Description2"), rw("Description2").ToString(), String.Empty)
          'Add if is localized
          If rw.Table.Columns.Contains("Procedure") Then
            System.Enum.TryParse(Of eSpecialProcedures)(rw("Procedure").ToString, .SpecialProcedure)
          End If
          ' The first bank with a matching name wins.
          Exit For
        End If

      Next

      ' IIf evaluates both branches, so NumberFromExcelColumn runs even for empty or numeric text;
      ' its result is simply discarded in those cases.
      .Date = IIf(.Date.Length = 0, "0", IIf(IsNumeric(.Date), .Date, NumberFromExcelColumn(.Date)))
      .Sum = IIf(.Sum.Length = 0, "0", IIf(IsNumeric(.Sum), .Sum, NumberFromExcelColumn(.Sum)))
      .IBAN = IIf(.IBAN.Length = 0, "0", IIf(IsNumeric(.IBAN), .IBAN, NumberFromExcelColumn(.IBAN)))
      .Company = IIf(.Company.Length = 0, "0", IIf(IsNumeric(.Company), .Company, NumberFromExcelColumn(.Company)))
      .Description1 = IIf(.Description1.Length = 0, "0", IIf(IsNumeric(.Description1), .Description1, NumberFromExcelColumn(.Description1)))
      .Description2 = IIf(.Description2.Length = 0, "0", IIf(IsNumeric(.Description2), .Description2, NumberFromExcelColumn(.Description2)))
    End With

    Return _
    m_TableColumnIndexes.Date.Length > 0 AndAlso m_TableColumnIndexes.Sum.Length > 0 AndAlso (m_TableColumnIndexes.IBAN.Length > 0 Or _
    m_TableColumnIndexes.Company.Length > 0)
  End Function

  ''' <summary>
  ''' Reads the used range of the first worksheet into dtRawData, one string column per sheet
  ''' column, and scores each row in Flag. A valid date adds 1000, a valid sum 100, a valid IBAN 10
  ''' and a non-empty company 1. Only rows reaching 1101 count as payments: 1000 + 100 + 1 = 1101
  ''' passes, but 1000 + 100 = 1100 does not. Any exception during parsing returns False without a
  ''' message.
  ''' </summary>
  Private Function ParseInputFile() As Boolean
    Dim subCell As String
    Dim value As String
    Dim amount As Double
    Dim paidDate As Date

    Try

      If Not InitExcelObjects() Then
        Return False
      End If

      'Search initial and final region of values
      Dim sheetRange As Match = Regex.Match(objWorksheet.UsedRange.FullRange, "^(.*[!])[R](\d+)[C](\d+)\:[R](\d+)[C](\d+)$")

      ' UsedRange.FullRange is read as an R1C1 address; "Sheet1!R2C1:R40C9" gives rows 2 to 40 and
      ' columns 1 to 9. Without a match, m_TableSize keeps its earlier values.
      If sheetRange.Success Then
        With m_TableSize
          .FirstRow = sheetRange.Groups(2).Value
          .FirstColumn = sheetRange.Groups(3).Value
          .LastRow = sheetRange.Groups(4).Value
          .LastColumn = sheetRange.Groups(5).Value
        End With
      End If

      ' A new table is built on every parse. Flag defaults to 0, so scoring starts from zero for
      ' each row.
      dtRawData = New DataTable()
      Dim colFlag As New DataColumn("Flag", GetType(Integer))
      colFlag.DefaultValue = 0
      dtRawData.Columns.Add(colFlag)

      ' Columns are named by sheet column number, such as Column3 for the third column, so the
      ' mapped indexes address them directly.
      For i As Integer = m_TableSize.FirstColumn To m_TableSize.LastColumn
        dtRawData.Columns.Add("Column" & i, GetType(String))
      Next

      ' Read the sheets in the book
      For r As Integer = m_TableSize.FirstRow To m_TableSize.LastRow
        'Add cells in DataTable
        Dim rwData As DataRow = dtRawData.NewRow
        Dim pattern As Match

        For c As Integer = m_TableSize.FirstColumn To m_TableSize.LastColumn
          'Read Datavalues
          subCell = "Column" & CStr(c) 'Label pattern - use it only for column name
          ' Label gives the cell content as text, which is trimmed before it is scored.
          value = objWorksheet.Label(r, c).Trim

          ' Select Case takes only the first matching Case, so if two fields map to the same
          ' column, only the earlier one is scored. Unmapped fields hold 0, which no sheet column
          ' number equals.
          Select Case c
            Case CInt(m_TableColumnIndexes.Date)
              'Validate for non-empty string
              If value.Trim.Length = 0 Then
                value = "" 'Reset value
              Else
                TryParseDate(value, paidDate)

                ' TryParseDate leaves Nothing when parsing fails, so this test also rejects
                ' unparsed text; rejected dates are blanked.
                If paidDate >= New Date(2000, 1, 1) Then
                  rwData("Flag") = CInt(rwData("Flag")) + 1000
                Else
                  value = ""
                End If
              End If

            Case CInt(m_TableColumnIndexes.Sum)
              'Validate for non-empty string
              If value.Trim.Length = 0 OrElse Double.TryParse(value, amount) = False Then
                value = "" 'Reset value
              'Check is value double? Simple validate that values do not exceed limit
              ElseIf amount > 0.01 AndAlso amount < 999999.99 Then
                rwData("Flag") = CInt(rwData("Flag")) + 100
              End If

            Case CInt(m_TableColumnIndexes.IBAN)
              'Parse IBAN
              'Validate other possible IBAN values from the string
              pattern = Regex.Match(value, "[A-Z]{2}[0-9]{2}[A-Z0-9]{11,28}")
              If pattern.Success Then
                ' The pattern has no capture groups, so Groups holds only the whole match. If
                ' ValidateIBAN rejects it, the cell keeps its original text and scores nothing.
                For Each c1 As Group In pattern.Groups
                  If Partners.ValidateIBAN(c1.Value) Then
                    rwData("Flag") = CInt(rwData("Flag")) + 10
                    value = c1.Value
                    Exit For
                  End If
                Next
              Else
                value = "" 'Reset value

              End If

            Case CInt(m_TableColumnIndexes.Company)
              If value.Trim.Length = 0 Then
                value = ""
              Else
                rwData("Flag") = CInt(rwData("Flag")) + 1
              End If

            Case CInt(m_TableColumnIndexes.Description1)
              If value.Trim.Length = 0 Then
                value = "" ' Reset value
              End If

            Case CInt(m_TableColumnIndexes.Description2)
              If value.Trim.Length = 0 Then
                value = "" ' Reset value
              End If
          End Select

          ' Every cell is stored, mapped or not, after the clean-up above.
          rwData(subCell) = value
        Next

        dtRawData.Rows.Add(rwData)
      Next

      If FeatureIsAvailableInternal() Then
        'This is for debug purposes only
        dtRawData.TableName = "RawData"
        ' The parsed table is written next to the temp copy, with "_parsed" and an .xml extension.
        ' Path.Combine returns the second path because it is absolute, so C:\Temp\x.xls gives
        ' C:\Temp\x_parsed.xml.
        dtRawData.WriteXml(Path.Combine(Path.GetFullPath(m_TempFilePath), _
                                        m_TempFilePath.Replace(Path.GetFileName(m_TempFilePath), _
                                                               String.Format("{0}_parsed", Path.GetFileNameWithoutExtension(m_TempFilePath))) & ".xml"))
      End If

      'Validate if there is something to import or the workbook is empty
      With dtRawData.DefaultView
        ' The row filter stays set on the DefaultView. LoadExternalPayments iterates Rows directly
        ' and repeats the same test itself.
        .RowFilter = "Flag >= 1101"
        If .ToTable.Rows.Count = 0 Then
          MIMessageBox.Show( _
          Resources.Dictionary.GetResource("msgNoDataFoundToImport"), _
          Resources.Dictionary.GetResource("strWarning"), _
          MIMessageBox.MIMessageBoxButtons.OK, _
          MIMessageBox.MIMessageBoxIcon.Warning)

          Return False
        Else
          Return True
        End If
      End With

    Catch err As Exception
      Return False

    End Try

  End Function

  ''' <summary>
  ''' Converts a spreadsheet column name to its 1-based number in base 26, with A = 1; "AB" = 1 × 26
  ''' + 2 = 28. It expects upper-case letters, and an empty string gives 0.
  ''' </summary>
  Private Function NumberFromExcelColumn( _
       ByVal column As String _
     ) As Integer

    Dim retVal As Integer = 0

    For Each cColumn As Char In column
      retVal = retVal * 26 + Asc(cColumn) - Asc("A"c) + 1
    Next

    Return retVal
  End Function

  ''' <summary>
  ''' Releases a group belonging to the payment at index rowNumber, which is a PaymentID. It goes
  ''' through the payment's groups in order and collects Marked for the rows whose Group equals that
  ''' group exactly. The first group whose collected rows are all marked has every Position it lists
  ''' reset to unmarked, with each Sum added back to PaidBalance. A group with no exactly matching
  ''' rows also counts as all marked, because allMarked starts True.
  ''' </summary>
  Private Sub UnMarkGroup(ByVal rowNumber As Integer)
    ' A PaymentID of -1 fails the rowNumber >= 0 test, so nothing happens for it.
    If externalPayments.Count >= rowNumber AndAlso externalPayments.Count <> 0 AndAlso rowNumber >= 0 Then
      For g As Integer = 0 To externalPayments(rowNumber).PossibleGroups.Count - 1
        Dim checkLines() As String = externalPayments(rowNumber).PossibleGroups(g).Split(";"c)
        Dim paidMarked As New List(Of Boolean)
        Dim allMarked As Boolean = True
        For pi As Integer = 0 To dtPaymentMatrix.Rows.Count - 1
          If CStr(dtPaymentMatrix.Rows(pi)("Group")) = externalPayments(rowNumber).PossibleGroups(g) Then
            paidMarked.Add(CBool(dtPaymentMatrix.Rows(pi)("Marked")))
          End If
        Next

        For Each isMarked As Boolean In paidMarked
          If isMarked = False Then
            allMarked = False
            Exit For
          End If
        Next

        If allMarked Then
          For Each sLine As String In checkLines
            dtPaymentMatrix.Rows(CInt(sLine))("Marked") = False
            dtPaymentMatrix.Rows(CInt(sLine))("Value") = False
            dtPaymentMatrix.Rows(CInt(sLine))("PaymentSize") = EPaymentSize.Unpaid
            ' Adding each Sum back restores the balance: 0 + 30.00 + 70.00 = 100.00 for a 100.00
            ' payment.
            externalPayments(rowNumber).PaidBalance += CDbl(dtPaymentMatrix.Rows(CInt(sLine))("Sum"))
            dtPaymentMatrix.Rows(CInt(sLine))("Paid") = CDbl(dtPaymentMatrix.Rows(CInt(sLine))("Sum"))
            dtPaymentMatrix.Rows(CInt(sLine))("PaymentDate") = New Date(1990, 1, 1)
            dtPaymentMatrix.Rows(CInt(sLine))("PaymentID") = -1
          Next

          ' Only one group is released per call.
          Exit Sub
        End If
      Next
    End If
  End Sub

  ''' <summary>
  ''' Marks one group of debts as settled by payment. Each listed row gets Paid, PaymentDate and
  ''' PaymentID (the payment's index). A group is skipped when a marked row already carries exactly
  ''' that group. When selectedGroup is given, every other group is skipped as well.
  ''' </summary>
  Private Sub MarkPossibleGroupByPayment(ByVal payment As ExternalPayment, Optional selectedGroup As String = "")
    For g As Integer = 0 To payment.PossibleGroups.Count - 1
      Dim checkLines() As String = payment.PossibleGroups(g).Split(";"c)

      ' IsSelectableGroup compares whole Group strings, so rows that list several groups do not
      ' block marking here.
      If IsSelectableGroup(payment.PossibleGroups(g)) Then
        'If in this possible group is not mark any payment, the mark it
        'Method is new because in excel if you have the payment in one group,
        'but in another group you have the whole payment, it marks it in both groups,
        'which is not desired
        If selectedGroup.Length > 0 Then
          If payment.PossibleGroups(g).Equals(selectedGroup) = False Then
            Continue For
          End If
        End If

        ' PaidBalance is recomputed from PaidTotal for the chosen group, in cents. Because group sums
        ' equal PaidTotal, a marked payment ends at 0 and FindAndMarkGroup passes it over. Example:
        ' 100.00 − 30.00 − 70.00 = 0.
        payment.PaidBalance = payment.PaidTotal
        For Each sSplit As String In checkLines 'Mark group
          dtPaymentMatrix.Rows(CInt(sSplit))("Marked") = True
          dtPaymentMatrix.Rows(CInt(sSplit))("Value") = True
          payment.PaidBalance = MIRound(payment.PaidBalance - CDbl(dtPaymentMatrix.Rows(CInt(sSplit))("Sum")), 2)
          dtPaymentMatrix.Rows(CInt(sSplit))("Paid") = CDbl(dtPaymentMatrix.Rows(CInt(sSplit))("Sum"))
          ' Paid has just been set to Sum, so this comparison gives FullPayment.
          dtPaymentMatrix.Rows(CInt(sSplit))("PaymentSize") = IIf(CDbl(dtPaymentMatrix.Rows(CInt(sSplit))("Sum")) = CDbl(dtPaymentMatrix.Rows(CInt(sSplit))("Paid")), EPaymentSize.FullPayment, EPaymentSize.PartialPayment)
          dtPaymentMatrix.Rows(CInt(sSplit))("PaymentDate") = payment.PaymentDate
          ' RowNumber is the payment's index in externalPayments; UnMarkGroup later receives it
          ' back from this column.
          dtPaymentMatrix.Rows(CInt(sSplit))("PaymentID") = payment.RowNumber
        Next

        ' At most one group is marked per call; the remaining groups stay available for manual
        ' checking.
        Exit Sub
      End If
    Next
  End Sub

  ''' <summary>
  ''' Marks the given group for the first payment, in list order, that lists it and still has a
  ''' PaidBalance above 0. A fully allocated payment is passed over, so the group can go to another
  ''' payment that shares it.
  ''' </summary>
  Private Sub FindAndMarkGroup(ByVal group As String)
    For Each payment As ExternalPayment In externalPayments
      If payment.PossibleGroups.Count > 0 Then
        For g As Integer = 0 To payment.PossibleGroups.Count - 1
          If payment.PossibleGroups(g).Equals(group) Then
            If payment.PaidBalance > 0 Then
              MarkPossibleGroupByPayment(payment, group)
              Exit Sub
            Else
              'Prevents the loop to detect when to mark first group in the payment
              'Only in first unmark group row
              Continue For
            End If
          End If
        Next
      End If
    Next
  End Sub

  ''' <summary>
  ''' Overload keyed by payment index. It calls MarkPossibleGroupByPayment once per candidate group,
  ''' and each call marks the first group that is still selectable.
  ''' </summary>
  Private Sub FindAndMarkGroup(ByVal rowNumber As Integer)
    If externalPayments.Count >= rowNumber AndAlso externalPayments.Count <> 0 AndAlso rowNumber >= 0 Then
      If externalPayments(rowNumber).PossibleGroups.Count > 0 Then
        For g As Integer = 0 To externalPayments(rowNumber).PossibleGroups.Count - 1
          MarkPossibleGroupByPayment(externalPayments(rowNumber))
        Next
      End If
    End If
  End Sub

  ''' <summary>
  ''' Returns False when any marked row's Group equals the given string exactly, and True otherwise,
  ''' including for an empty table.
  ''' </summary>
  Private Function IsSelectableGroup(ByVal [group] As String) As Boolean
    For Each irow As DataRow In dtPaymentMatrix.Rows
      If CBool(irow("Marked")) = True AndAlso CStr(irow("Group")) = [group] Then
        Return False
      End If
    Next

    Return True
  End Function

  ''' <summary>
  ''' Writes the marking to the database inside one transaction. For operation 2, each marked debt
  ''' row becomes one payments insert carrying its Acct, Opertype, partner, object and EndDate, with
  ''' Qtty = Paid, Mode 1, Date = PaymentDate and the user from the configuration. Operations 13 and
  ''' 14 insert nothing but still commit. After the commit, the user is told whether anything was
  ''' marked.
  ''' </summary>
  Private Sub ProcessImportData()
    Try
      'Write data to database
      dbApplication.BeginTransaction()

      Select Case CInt(cmbOperation.SelectedValue)
        Case 2
          '1. Mark payments in table if check box is checked.
          For Each irow As DataRow In dtPaymentMatrix.Rows
            ' Marked, not the checkbox Value, decides what is saved; the mark methods keep the two
            ' equal. The TransactionNumber text names the source path and is cut to 254 characters
            ' by Mid.
            If CBool(irow("Marked")) Then
              'Save marked values to database: insert data in table payment (if OpType == 2 or 16).
              dbApplication.ExecuteNonQuery( _
              "INSERT INTO payments " & _
              "(Acct, OperType, PartnerID, Qtty, Mode, [Date], UserID, Type, TransactionNumber, ObjectID, [Sign], EndDate, UserRealTime) " & _
              "VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, GETDATE())", _
              CInt(irow("Acct")), _
              CInt(irow("Opertype")), _
              CInt(irow("PartnerID")), _
              CDbl(irow("Paid")), _
              1, _
              CDate(irow("PaymentDate")), _
              config.ActiveUserID, _
              2, _
              Mid(String.Format("Imported from {0}", tbImportFile.Text), 1, 254), _
              CInt(irow("ObjectID")), _
              1, _
              CDate(irow("EndDate")))

            End If
          Next
        Case 13
        Case 14
      End Select

      dbApplication.CommitTransaction()
      If dtPaymentMatrix.Select("Marked = 1").Length > 0 Then
        MIMessageBox.Show( _
        Resources.Dictionary.GetResource("strSuccessfulImport"), _
        Resources.Dictionary.GetResource("strImportCaption"), _
        MIMessageBox.MIMessageBoxButtons.OK, _
        MIMessageBox.MIMessageBoxIcon.Information)
      Else
        MIMessageBox.Show( _
        Resources.Dictionary.GetResource("strNoDataToImport"), _
        Resources.Dictionary.GetResource("strWarning"), _
        MIMessageBox.MIMessageBoxButtons.OK, _
        MIMessageBox.MIMessageBoxIcon.Warning)
      End If

    Catch ConEx As DatabaseConnectionException
      ' Each failure is logged under the InsertImportData name and shown to the user with its own
      ' localized message.
      Common.WriteError(ConEx, "PaymentsImportForm.InsertImportData")

      MIMessageBox.Show( _
      Resources.Dictionary.GetResource("strNoConnection"), _
      Resources.Dictionary.GetResource("strWarning"), _
      MIMessageBox.MIMessageBoxButtons.OK, _
      MIMessageBox.MIMessageBoxIcon.Error)

    Catch spaceEx As DatabaseNoSpaceException
      dbApplication.RollBackTransaction()
      Common.WriteError(spaceEx, "PaymentsImportForm.InsertImportData")

      MIMessageBox.Show( _
      Resources.Dictionary.GetResource("strDatabaseSpaceIsFull"), _
      Resources.Dictionary.GetResource("strWarning"), _
      MIMessageBox.MIMessageBoxButtons.OK, _
      MIMessageBox.MIMessageBoxIcon.Error)

    Catch corruptEx As DatabaseCorruptedException
      dbApplication.RollBackTransaction()
      Common.WriteError(corruptEx, "PaymentsImportForm.InsertImportData")

      MIMessageBox.Show( _
      Resources.Dictionary.GetResource("strDatabaseIsCorrupted"), _
      Resources.Dictionary.GetResource("strWarning"), _
      MIMessageBox.MIMessageBoxButtons.OK, _
      MIMessageBox.MIMessageBoxIcon.Error)

    Catch identityEx As ReplicationIdentityRangeException
      dbApplication.RollBackTransaction()
      Common.WriteError(identityEx, "PaymentsImportForm.InsertImportData")

      MIMessageBox.Show( _
      Resources.Dictionary.GetResource("strReplicationIdentityRangeException"), _
      Resources.Dictionary.GetResource("strWarning"), _
      MIMessageBox.MIMessageBoxButtons.OK, _
      MIMessageBox.MIMessageBoxIcon.Error)

    Catch dtEx As DatabaseTriggerMessageException
      dbApplication.RollBackTransaction()
      Common.WriteError(dtEx, "PaymentsImportForm.InsertImportData")

      ' The trigger's own message is shown as it came from the database.
      MIMessageBox.Show( _
      dtEx.Message, _
      Resources.Dictionary.GetResource("strWarning"), _
      MIMessageBox.MIMessageBoxButtons.OK, _
      MIMessageBox.MIMessageBoxIcon.Error)

    Catch ex As Exception
      dbApplication.RollBackTransaction()

      ErrorReport.ShowError(ex, "PaymentsImportForm.InsertImportData", Resources.Dictionary.GetResource("strImportError"))

    End Try
  End Sub
  ''' <summary>
  ''' Opens the registration page in the default browser.
  ''' </summary>
  Private Sub btnMelsatixURL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMelsatixURL.Click
    Process.Start("https://melsatix.bg/bg/Identity/Account/Register")
  End Sub

  ''' <summary>
  ''' Fills the checked combo with the active country's bank names and enables it only when there is
  ''' at least one. Next is turned off here; the tab handler later sets it from ccbBanks.Enabled.
  ''' </summary>
  Private Sub btnMelsatixLoadBanks_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMelsatixLoadBanks.Click

    ccbBanks.Items.Clear()

    For Each r As DataRow In dtImportBanks.Rows
      ccbBanks.Items.Add(r.Item("Name"))
    Next

    ccbBanks.Enabled = ccbBanks.Items.Count > 0

    ccbBanks.MaxDropDownItems = 5
    ccbBanks.DisplayMember = "Name"
    ccbBanks.ValueSeparator = ", "

    btnNext.Enabled = False
  End Sub

  ''' <summary>
  ''' Keeps Next in step with the selected tab. The file tab uses the same file-exists rule as Load
  ''' and TextChanged.
  ''' </summary>
  Private Sub tabControl_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tabControl.SelectedIndexChanged
    Select Case tabControl.SelectedIndex
      Case tbpImportFile.TabIndex
        btnNext.Enabled = (tbImportFile.Text.Trim <> String.Empty AndAlso File.Exists(tbImportFile.Text.Trim))
        btnOpen.Enabled = btnNext.Enabled
      Case tbpImportMelsatix.TabIndex
        ' On the Melsatix tab, Next follows whether the bank list has been loaded.
        btnNext.Enabled = ccbBanks.Enabled
    End Select
  End Sub
End Class

End Namespace
