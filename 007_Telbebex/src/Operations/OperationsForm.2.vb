' Runs one operations document inside a form. The constructor binds the form to an operations
' object, picks the fiscal printer class from configuration, hooks the total and saving-progress
' events and creates the draft serialization folders. Load fills the caption and wires the lots
' grid. On database failures it warns the user and closes the form after Load returns. Closing can
' ask for confirmation, save or delete the draft, store column fill weights in the grid's Tag and
' serialize the layout before raising m_FormClosed. Toolbar handlers save, cancel, move between
' documents, reload goods and edit the document note.
Imports Telbebex.Common
Imports Telbebex.Common.CommonModule
Imports Telbebex.Common.Serialization
Imports Telbebex.Controls
Imports Telbebex.Common.Delegates
Imports Telbebex.Common.Import.Lots
Imports Telbebex.Common.Import
Imports Telbebex.Setup
Imports Telbebex.Controls.ErrorReport
Imports Telbebex.WarehousePro
Imports System.ComponentModel
Imports Telbebex.Controls.MIMessageBox
Imports Telbebex.Reports
Imports Telbebex.Common.Export
Imports Telbebex.Resources
Imports Telbebex.Common.PriceFormatter
Imports Telbebex.CommonDatabase
Imports System.IO
Imports Telbebex.Admin
Imports Telbebex.Common.Download
Imports Telbebex.OfflineLicense
Imports Telbebex.Documents
Imports System.Threading
Imports System.Reflection


Namespace Operations
Partial Public Class OperationsForm
    Inherits MIForm


    Private refreshPrice As Boolean = True
    Private restoreInvalidName As Boolean = True
    Private loadingFlag As Boolean = False
    Protected m_ECRData As New ECRReceipt()

    Protected m_UniqueSaleNumber As String = String.Empty
    Private WithEvents BackgroundWorkerRestoreDataFromDraftFile As New BackgroundWorker()
    ''' <summary>
    ''' Supports cancellation but reports no progress, so its work can be stopped but it raises no
    ''' ProgressChanged events.
    ''' </summary>
    Private WithEvents bwValidatePartnerDues As New BackgroundWorker() With {
            .WorkerReportsProgress = False,
            .WorkerSupportsCancellation = True
        }

#Region "Constructors"


    ''' <summary>
    ''' This constructor leaves m_operation Nothing, so the Load handler skips all of its setup.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        Me.DoubleBuffered = True
    End Sub
    Public Sub New(ByVal op As operations)
        MyBase.New()
        InitializeComponent()
        Me.DoubleBuffered = True

        'Save the operations object to the class field
        'because it will be used as "the current object" :
        m_operation = op

        'Create the necessary FPPrint class:
        Select Case m_operation.Config.FPPrintSource
            ' The printer class is chosen by Config.FPPrintSource, and each class gets the same
            ' replication database and configuration; any other source value leaves FPPrint
            ' Nothing.
            Case Configuration.TPrintReceiptSource.PrintToFPServerOld
                FPPrint = New Telbebex.WarehousePro.PrintToFPServerOld(m_operation.DatabaseReplication, Me.m_operation.Config)
            Case Configuration.TPrintReceiptSource.PrintToFPManagerNew
                FPPrint = New Telbebex.WarehousePro.PrintToFPManagerNew(m_operation.DatabaseReplication, Me.m_operation.Config)
            Case Configuration.TPrintReceiptSource.PrintToDeviceManager
                FPPrint = New Telbebex.WarehousePro.PrintToDeviceManager(m_operation.DatabaseReplication, Me.m_operation.Config)
            Case Configuration.TPrintReceiptSource.PrintToSmartPrinter
                FPPrint = New Telbebex.WarehousePro.PrintToSmartPrinter(m_operation.DatabaseReplication, Me.m_operation.Config)
            Case Else
                FPPrint = Nothing
        End Select

        'Add the event handlers to events
        AddHandler m_operation.DocumentTotalChanged, AddressOf CalculateTotals
        AddHandler m_operation.OperationSavingProgressChanged, AddressOf SetOperationProgress

        ' Only the delivery editing and reviewing states move the summary panel 50 pixels to the
        ' right.
        If m_operation.OperState = TOperationState.EDITING_DELIVERY OrElse m_operation.OperState = TOperationState.REVIEWING_DELIVERY Then
            SummaryInfoLayoutPanel.Left += 50
        End If

        ' Builds the draft folder tree one level at a time, SerializationFolder, then
        ' DatabaseName, then SerializationIndex, and checks each level first so existing folders
        ' are left alone.
        If Not Directory.Exists(SerializationFolder) Then
            Directory.CreateDirectory(SerializationFolder)
        End If

        If Not Directory.Exists(String.Format("{0}/{1}", SerializationFolder, DatabaseName)) Then
            Directory.CreateDirectory(String.Format("{0}/{1}", SerializationFolder, DatabaseName))
        End If

        If Not Directory.Exists(String.Format("{0}/{1}/{2}", SerializationFolder, DatabaseName, SerializationIndex)) Then
            Directory.CreateDirectory(String.Format("{0}/{1}/{2}", SerializationFolder, DatabaseName, SerializationIndex))
        End If

        ' With initial and maximum count both 1, the semaphore allows only one holder at a time.
        m_Semaphore = New System.Threading.Semaphore(1, 1)
    End Sub

#End Region

#Region "Form events"

    ''' <summary>
    ''' Undoes the increment made in Load, so the counter tracks how many forms are open.
    ''' </summary>
    Private Sub OperationsForm_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        m_VirtualUSNCounter -= 1
    End Sub
    Private Sub OperationsForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        OnOperationsFormKeyDown(e)
    End Sub
    Private Sub OperationsForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If m_operation IsNot Nothing Then
            Try

                lblCaption.Text = m_operation.GetCaptionText()

                OnOperationsFormLoad()

                ' Hooks the lots grid's horizontal scrollbar so the grid layout can react when the
                ' bar appears or disappears.
                For Each ctrl As Control In dgLots.Controls
                    If TypeOf ctrl Is HScrollBar Then
                        AddHandler ctrl.VisibleChanged, AddressOf HScrollBar1_VisibleChanged
                    End If
                Next

                ' Runs after the scrollbar hook so the first layout pass and later visibility
                ' changes take the same path.
                CalculateDgLotsPosition()

                'check if not touch screen
                If Not isTouchScreen Then
                    InitializeHeaderContextMenu()
                End If

                ' m_IsHikovi is True only when the CatalogsForm.Text resource exactly equals this
                ' fixed literal.
                m_IsHikovi = m_operation.GetResourceString("CatalogsForm.Text") = "Параметри на плочките"
                ' The form takes the counter value before the increment: if two forms are open,
                ' this one gets 2 and the counter becomes 3.
                m_AutoIncrementUSN = m_VirtualUSNCounter

                m_VirtualUSNCounter += 1

            Catch ex1 As DatabaseConnectionException
                ' Database failures are logged and shown, then Close is queued with BeginInvoke so
                ' it runs after Load has returned; any error from queuing is ignored.
                WriteError(ex1, "OperationsForm.OperationsForm_Load")

                MIMessageBox.Show(m_operation.GetResourceString("strNoConnection"), m_operation.GetResourceString("strWarning"), _
                                  MIMessageBoxButtons.OK, _
                                  MIMessageBoxIcon.Warning)

                Try
                    Me.BeginInvoke(New MethodInvoker(AddressOf Me.Close))
                Catch
                End Try
            Catch ex1 As DatabaseNoSpaceException
                WriteError(ex1, "OperationsForm.OperationsForm_Load")

                MIMessageBox.Show(m_operation.GetResourceString("strDatabaseSpaceIsFull"), m_operation.GetResourceString("strWarning"), _
                                  MIMessageBoxButtons.OK, _
                                  MIMessageBoxIcon.Warning)

                Try
                    Me.BeginInvoke(New MethodInvoker(AddressOf Me.Close))
                Catch
                End Try
            Catch ex2 As DatabaseCorruptedException
                WriteError(ex2, "OperationsForm.OperationsForm_Load")

                MIMessageBox.Show(m_operation.GetResourceString("strDatabaseIsCorrupted"), m_operation.GetResourceString("strWarning"), _
                                  MIMessageBoxButtons.OK, _
                                  MIMessageBoxIcon.Warning)

                Try
                    Me.BeginInvoke(New MethodInvoker(AddressOf Me.Close))
                Catch
                End Try

                Return
            Catch ex As Exception
                ' Other exceptions are only logged, with no message to the user, before the same
                ' queued close.
                WriteError(ex, "OperationsForm.OperationsForm_Load")

                Try
                    Me.BeginInvoke(New MethodInvoker(AddressOf Me.Close))
                Catch

                End Try

                Return
            End Try
        End If
    End Sub

    Protected Overrides Sub OnFormClosing(ByVal e As System.Windows.Forms.FormClosingEventArgs)
        MyBase.OnFormClosing(e)

        ' The exit question appears only while ClosingFlag is set and the configuration asks to
        ' warn about changes; ClosingFlag is cleared further down.
        If ClosingFlag AndAlso m_operation.Config.WarningSaveChanges Then
            Dim strConfirmExit As String = m_operation.GetResourceString("strConfirmExit")
            Dim strWarning As String = m_operation.GetResourceString("strWarning")

            ' The default button is the second one (No). Answering No cancels the close and calls
            ' ExitChangeBase(True).
            If MIMessageBox.Show(strConfirmExit, strWarning, MIMessageBoxButtons.YesNo, MIMessageBoxIcon.Question, _
                                  MessageBoxDefaultButtonEx.Button2) = MIMessageBox.DialogResult.No Then
                e.Cancel = True
                ExitChangeBase(True)
                Exit Sub
            ElseIf draft IsNot Nothing AndAlso CInt(m_operation.OperationTable.Rows(0)("GoodID")) <> 0 Then

                'Ако имаме нови редове, тогава ще питаме дали да се съхрани операцията като проект или не
                If m_operation.Config.SavingDraft = Configuration.CheckMatching.Ask Then
                    ' With the Ask setting, ticking the checkbox stores the user's answer in
                    ' Config.SavingDraft and saves the configuration, so later closings skip the
                    ' question.
                    Dim result As MIMessageBox.DialogResult = MIMessageBox.Show(m_operation.GetResourceString("strSaveDraftOperation"), m_operation.GetResourceString("strWarning"), MIMessageBoxButtons.YesNo, MIMessageBoxIcon.Question, Dictionary.GetResource("strDontAskMeAgain"), False)

                    Select Case result
                        Case MIMessageBox.DialogResult.Yes
                            draft.SaveFile()

                            If MIMessageBox.CheckBoxChecked Then
                                m_operation.Config.SavingDraft = Configuration.CheckMatching.Yes
                                m_operation.Config.SaveChanges(m_operation.DatabaseApplication)
                            End If

                        Case MIMessageBox.DialogResult.No
                            draft.DeleteFile()

                            If MIMessageBox.CheckBoxChecked Then
                                m_operation.Config.SavingDraft = Configuration.CheckMatching.No
                                m_operation.Config.SaveChanges(m_operation.DatabaseApplication)
                            End If
                    End Select
                ElseIf m_operation.Config.SavingDraft = Configuration.CheckMatching.Yes Then
                    draft.SaveFile()
                End If
            End If

            e.Cancel = False
        End If

        ' Maps each DataPropertyName to its column's fill weight; when names repeat, the first
        ' column wins.
        Dim namesColumn As Hashtable = New Hashtable()

        For Each column As DataGridViewColumn In dgView.Columns
            'if there are different columns with same dataPropertyName, then save only the first
            If column.DataPropertyName IsNot Nothing AndAlso Not namesColumn.ContainsKey(column.DataPropertyName) Then
                ' Negative weights are stored as 0.1, so a column with -1 is saved as 0.1F.
                column.FillWeight = If(column.FillWeight < 0, 0.1F, column.FillWeight)
                namesColumn.Add(column.DataPropertyName, column.FillWeight)
            End If

        Next

        ClosingFlag = False

        ' The weight table goes into dgView.Tag before Save runs, so it is written out together
        ' with the grid.
        dgView.Tag = namesColumn

        ' The layout file name is the operation's serialization file name followed by "3.dat". It
        ' stores the form, the grid and the listed menu items and their visibility.
        FixBindingContextTouchScreen()

        'Serializes menu item(if exist) and visibility in dictionary based on item name
        Save(m_operation.GetSerializationFileName() & "3" & ".dat", Me, dgView, mnuOperInvoicePublish, mnuWithoutZeroQuantities, mnuSendDocByEMail, _
             mnuPrintBarcodes, mnuTransferPriceOut, mnuAutomaticRequest, mnuPrintReceipt)

        ' Raised last, after the layout has been saved.
        RaiseEvent m_FormClosed(Me)
    End Sub


#End Region

#Region "Toolbar"

    Protected frmNote As NoteForm
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        ' The button is disabled while saving so repeated clicks cannot start a second save, and
        ' SaveOperation runs only when the connection check succeeds.
        btnSave.Enabled = False
        If m_operation.CheckConnection() Then
            SaveOperation()
        End If

        btnSave.Enabled = True

        ' Repaints the form when right-to-left layout is active.
        If Me.RightToLeftLayout AndAlso Me.RightToLeft = Windows.Forms.RightToLeft.Yes Then
            Me.Invalidate()
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub NavigateDocsButtons_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDocPrevious.Click, btnDocNext.Click, btnDocFirst.Click, btnDocLast.Click

        'Взема номера на следващия документ
        Dim docNumber As Integer

        ' Busy(True) is matched by Busy(False) in the Finally block, so the busy state is cleared
        ' even when loading fails.
        Busy(True)

        Try
            ' If the sender is none of the four buttons, docNumber keeps its default of 0 and that
            ' value is passed on.
            If sender Is btnDocFirst Then
                docNumber = m_operation.GetFirstDocumentNumber()

            ElseIf sender Is btnDocPrevious Then
                docNumber = m_operation.GetPreviousDocumentNumber()

            ElseIf sender Is btnDocNext Then
                docNumber = m_operation.GetNextDocumentNumber()

            ElseIf sender Is btnDocLast Then
                docNumber = m_operation.GetLastDocumentNumber()

            End If


            GoToNextDocument(docNumber)

            RefreshSummaryLabels()

            ' A document that fails validation is loaded with a read-only grid.
            If Not ValidateOperationFields(False) Then
                dgView.ReadOnly = True
            End If

            ' A failure to build the USN label is ignored, so it cannot block navigation.
            Try
                lblUSN.Text = GetExistingUSNLabelText(m_operation.DocNumber, m_operation.OperType)
            Catch ex As Exception

            End Try
        Catch ex As Exception
            ShowError(ex, "OperationsFrom.NavigateDocsButtons_Click", "")
        Finally
            Busy(False)
        End Try
    End Sub

    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click

        ' Sets the price display first so the goods reloaded next and their refreshed quantities
        ' use it.
        SetDisplayPriceOut()
        LoadGoods(True)
        RefreshQuantity()
    End Sub

    Private Sub btnOptions_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnOptions.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' The menu opens at the click point inside the button, and only for the left mouse
            ' button.
            mnuOptionsContext.Show(btnOptions, e.Location)
        End If
    End Sub

    'Note

    Protected Sub btnNote_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNote.Click
        ' The note form is created on first use with the stored email, phone and VAT number, then
        ' reused.
        If frmNote Is Nothing Then
            frmNote = New NoteForm(m_operation.OperType, m_operation.DatabaseApplication,
                                              m_operation.Config.Country, m_Email, m_Phone, m_VATNum)
        End If

        ' For Belarus, the VAT number on the note form comes from m_VATNum when it has text,
        ' otherwise from the partner's trimmed TaxNo, which stays Nothing if TaxNo is Nothing.
        If m_operation.Config.Country = TCountry.BELARUS Then 'we have to set the VATNumber of the NoteForm in some cases based on where it is called from
            If Not CommonModule.IsNullOrWhiteSpace(m_VATNum) Then ''based only on buyer partnerInfo.VATNumber
                frmNote.VATNumber = m_VATNum
            Else 'based only on buyer partner  m_partners.Partner.TaxNo
                frmNote.VATNumber = m_partners.Partner.TaxNo?.Trim()
            End If
        End If

        ' Only OK copies the edited note, email, phone and VAT number back; cancelling keeps the
        ' old values.
        If (frmNote.ShowDialog() = Windows.Forms.DialogResult.OK) Then
            'Assign the changes
            m_operation.DocNote = frmNote.Note
            m_Email = frmNote.Email
            m_Phone = frmNote.Phone
            m_VATNum = frmNote.VATNumber

            'При натиснат бутон Прилагане за всички трябва да слагаме същото Note на всички документи.


            If frmNote.HasSetNote Then
                ' A bold button font shows that the document has a note.
                btnNote.Font = New Font(btnNote.Font, FontStyle.Bold)

            Else
                btnNote.Font = New Font(btnNote.Font, FontStyle.Regular)

            End If

            ' Passes the note and the apply-to-all choice on, so the note can be set on other
            ' documents as well.
            SetOperationNotes(frmNote.GetSetNote, frmNote.IsApplyToAll)
        End If

        ' Runs whether or not the dialog was confirmed.
        CleanNoteForm()
    End Sub


#End Region

End Class

End Namespace
