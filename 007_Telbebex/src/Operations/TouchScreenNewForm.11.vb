' Saves a touch-screen sale and then prints it, and keeps the touch-screen layout of goods-group
' and goods buttons fitted to the window. Saving runs in two phases. The first builds receipt
' data, payment and the saved operation without committing. The second rolls that work back or
' commits it, then invoices and prints. The splitter and panel-size handlers recompute button
' columns and heights, probing with a temporary button to see whether more fit, and reload
' nomenclatures when space or paging changes. The remaining handlers track focused text boxes on a
' shared stack, keep email and phone contact mutually exclusive, and open or close an on-screen
' keyboard.
Imports Telbebex.Common
Imports Telbebex.Common.DataTransferObjects
Imports Telbebex.Common.Delegates
Imports Telbebex.Controls
Imports Telbebex.Controls.MIMessageBox
Imports Telbebex.Data.Common
Imports Telbebex.Nomenclatures
Imports Telbebex.Resources
Imports System.Runtime.InteropServices
Imports Telbebex.Common.ECRControl

Namespace Operations
Partial Public Class TouchScreenNewForm
    Inherits OperationsForm

#Region "Declarations"

#End Region


#Region "Delegates"

    ''' <summary>
    ''' Touchscreen print
    ''' </summary>
    Private Sub SaveTouchScreenOperation()

        ' The first Try builds and saves the operation. Its Finally clears busy and progress state
        ' on every exit. On success the database transaction is left uncommitted for the second
        ' Try below to commit or roll back.
        Try
            ' Picks the receipt-printing backend from configuration. Any unlisted source leaves
            ' FPPrint as Nothing, and that Nothing is what later reaches the Regulation18
            ' constructor.
            Select Case m_operation.Config.FPPrintSource
                Case Is = Setup.Configuration.TPrintReceiptSource.PrintToFPServerOld
                    FPPrint = New WarehousePro.PrintToFPServerOld(m_operation.DatabaseReplication, m_operation.Config)
                Case Is = Setup.Configuration.TPrintReceiptSource.PrintToFPManagerNew
                    FPPrint = New WarehousePro.PrintToFPManagerNew(m_operation.DatabaseReplication, m_operation.Config)
                Case Is = Setup.Configuration.TPrintReceiptSource.PrintToDeviceManager
                    FPPrint = New WarehousePro.PrintToDeviceManager(m_operation.DatabaseReplication, m_operation.Config)
                Case Is = Setup.Configuration.TPrintReceiptSource.PrintToSmartPrinter
                    FPPrint = New WarehousePro.PrintToSmartPrinter(m_operation.DatabaseReplication, m_operation.Config)
                Case Else
                    FPPrint = Nothing
            End Select

            ' A deleted operation is saved without asking about printing.
            If m_operation.IsOperationDeleted Then
                printAction = PrintAction.None
            Else
                ' Config.StandardPrint is swapped for the touch screen's own print setting so that
                ' GetPrintAction reads it. The Finally restores the configured value on every
                ' path, including the Exit Sub for AlwaysAsk.
                Dim oldStandardPrint As Setup.Configuration.TStandartPrint = m_operation.Config.StandardPrint
                Try
                    Try
                        m_operation.Config.StandardPrint = tempSettings.PrintAction
                        printAction = m_operation.Config.GetPrintAction(True,
                                                                 m_operation.GetResourceString("strWarning"),
                                                                 m_operation.DatabaseApplication,
                                                                 False)
                        ' GetPrintAction may change StandardPrint, so the result is copied back
                        ' into tempSettings before the restore. Settings row 2 is taken to be the
                        ' print-action row.
                        tempSettings.PrintAction = m_operation.Config.StandardPrint
                        dgViewSettings.Rows(2).Cells("SettingValue").Value = tempSettings.PrintAction
                        dgViewSettings.Rows(2).Cells("Status").Value = StatusDisplayPrint(tempSettings.PrintAction)
                        With CType(dgViewSettings.Rows(2).Cells("Status"), ComboBoxCell)
                            .InitializeEditingControl(CType(tempSettings.PrintAction, Int32), dgViewSettings.Rows(2).Cells("Status").Value, .Style)
                        End With
                        dgViewSettings.CurrentCell = dgViewSettings.Rows(2).Cells(0)

                        If printAction = PrintAction.Ask Then Exit Sub

                    Catch ex As Exception
                    End Try
                Finally
                    m_operation.Config.StandardPrint = oldStandardPrint
                End Try
            End If
            ' IsSavingStarted is raised only after the print action is settled, so an Ask result
            ' that exits early never marks a save as started.
            IsSavingStarted = True

            ' save operation
            Dim supposedAcct As Integer = m_operation.GetSupposedNextAcct
            m_ECRData = m_operation.GetECRReceiptDataFromOperation(Nothing)
            m_ECRData.SourceDocs(0).Acct = supposedAcct

            ' Only for Ukraine, a unique sale number is drawn through Regulation18 and stored both
            ' in m_UniqueSaleNumber and on the first source document.
            If m_operation.Config.Country = CommonModule.TCountry.Ukraine Then
                Dim rg18 As New Regulation18(m_operation.DatabaseApplication, m_operation.Config, FPPrint, m_ECRData, 0, 0, True)
                m_UniqueSaleNumber = rg18.GetNextUniqueSaleNumber
                m_ECRData.SourceDocs(0).UniqueSerialNumber = m_UniqueSaleNumber
            End If

            SetPrintReceiptFlag()

            ' Payment setup is skipped when the operation has no payment or is in the
            ' entire-discount state. PatchPaymentTable reconciles the mixed-payment table with
            ' TotalSum before the receipt data is rebuilt.
            If m_operation.Options.HasPayment Then
                If m_operation.OperState <> TOperationState.EntireDisc Then
                    m_operation.InitPayment(True, supposedAcct)
                    m_operation.PatchPaymentTable(m_operation.TotalSum, frmMixedPayment.PaymentsTable)
                    m_operation.InitReceiptData()
                End If
                ' Lets pending UI messages run so the form repaints during the longer payment
                ' steps.
                Application.DoEvents()
            End If

            If m_operation.Options.HasPayment AndAlso m_operation.OperState <> TOperationState.EntireDisc Then
                m_operation.AddPaymentInfoToCashReceipt()
            End If

            ' Save(False) writes the operation without committing; CommitTransaction in the second
            ' phase finishes it. LoadGoods(False) then reloads the goods view.
            m_operation.Save(False)
            LoadGoods(False)

        Catch dbWrongLanguage As DatabaseWrongLanguageException
            WriteError(dbWrongLanguage, "TouchScreenForm.SaveOperation")
            MIMessageBox.Show(Dictionary.GetResource("strWrongServerLocalization"), Dictionary.GetResource("strWarning"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
            Exit Sub

        Catch connEx As DatabaseConnectionException
            WriteError(connEx, "TouchScreenForm.SaveOperation")
            MIMessageBox.Show(Dictionary.GetResource("strNoConnection"), Dictionary.GetResource("strWarning"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
            Exit Sub

        Catch spaceEx As DatabaseNoSpaceException
            m_operation.DatabaseApplication.RollBackTransaction()
            WriteError(spaceEx, "TouchScreenForm.SaveOperation")
            MIMessageBox.Show(Dictionary.GetResource("strDatabaseSpaceIsFull"), Dictionary.GetResource("strWarning"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
            Exit Sub

        Catch corruptEx As DatabaseCorruptedException
            m_operation.DatabaseApplication.RollBackTransaction()
            WriteError(corruptEx, "TouchScreenForm.SaveOperation")
            MIMessageBox.Show(Dictionary.GetResource("strDatabaseIsCorrupted"), Dictionary.GetResource("strWarning"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
            Exit Sub

        Catch rie As ReplicationIdentityRangeException
            m_operation.DatabaseApplication.RollBackTransaction()
            WriteError(rie, "TouchScreenForm.SaveOperation")
            MIMessageBox.Show(Dictionary.GetResource("strReplicationIdentityRangeException"), Dictionary.GetResource("strWarning"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
            Exit Sub

        Catch dtme As DatabaseTriggerMessageException
            m_operation.DatabaseApplication.RollBackTransaction()
            WriteError(dtme, "TouchScreenForm.SaveOperation")
            MIMessageBox.Show(dtme.Message, Dictionary.GetResource("strWarning"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
            Exit Sub

        Catch ex As ConcurrencyException
            m_operation.DatabaseApplication.RollBackTransaction()
            FocusOnCell(m_operation.InvalidData.RowIndex, m_operation.InvalidData.ColumnName)
            MIMessageBox.Show(m_operation.InvalidData.Message, m_operation.GetResourceString("strWarning"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Exclamation)
            Exit Sub

        Catch ex1 As Exception
            m_operation.DatabaseApplication.RollBackTransaction()
            Telbebex.Controls.ErrorReport.ShowError(ex1, "btnSave_Click", m_operation.GetResourceString("strOperSaveError"))
            Exit Sub

        Finally
            ' SetMDIPercent(-1) resets the MDI progress display. This Finally also runs on every
            ' Exit Sub in the catches above.
            Busy(False)
            IsSavingStarted = False
            SetMDIStatus.Invoke(String.Empty)
            SetMDIPercent.Invoke(-1)

        End Try

        ' print documents
        Dim isCommitted As Boolean = False
        Try
            Busy(True)
            PostUpdatePrices()
            m_operation.TrackSourceDocumentChanges()
            Dim reportResult As Common.CommonModule.ReportsResultStructure
            ' When price rules were confirmed, a follow-up operation is built from them and handed
            ' to the shared CreateOperationFromReportResult delegate. The advance-payment flag
            ' takes precedence over the new-sale flag.
            If m_operation.PriceRulesConfirmed Then
                If createNewOperationFlag OrElse createAdvancedPaymentFlag Then
                    If createAdvancedPaymentFlag Then
                        reportResult = m_operation.GetNewOperationDataFromPriceRule(CommonModule.TOperType.AdvancePayment)
                    Else
                        reportResult = m_operation.GetNewOperationDataFromPriceRule(CommonModule.TOperType.Sale)
                    End If
                    Telbebex.Common.Delegates.CreateOperationFromReportResult.Invoke(reportResult)
                End If
            End If

            If m_operation.OperState <> TOperationState.EntireDisc Then RequestPrintCashReceipt()

            ' The receipt counts as still owed when no BON was created but a receipt must be
            ' printed.
            Dim printCashReceipt As Boolean? = Not m_operation.BONCreated AndAlso mustPrintReceipt
            If (printCashReceipt Is Nothing OrElse CBool(printCashReceipt)) AndAlso
              (m_operation.OperType = TOperType.InvoicePayment OrElse
              m_operation.OperType = TOperType.SaleReceipt OrElse
              m_operation.OperType = TOperType.InvoiceRKO OrElse
              m_operation.OperType = TOperType.Sale) Then

                ' When that owed receipt belongs to an invoice payment, sale receipt, invoice RKO
                ' or sale, the whole save is rolled back and a print error is shown, so nothing is
                ' committed.
                If printCashReceipt IsNot Nothing Then
                    m_operation.DatabaseApplication.RollBackTransaction()
                    MIMessageBox.Show(Dictionary.GetResource("strPrintError"), Dictionary.GetResource("strWarning"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Exclamation)
                    Exit Sub
                End If

            End If

            ' The transaction is committed only here, after the receipt check passes. Invoicing,
            ' printing and post-save processing then run on committed data.
            m_operation.DatabaseApplication.CommitTransaction()
            isCommitted = True

            IssueInvoice()

            PrintOperation(False, printAction)

            ProcessOperationAfterSaveOperation()

            SaveOperationState()

            ' Goods buttons are refreshed only when tempSettings reports itself as available.
            If tempSettings.IsAvailable Then
                RefreshGoodsButtonsTouchScreen()
            End If

        Catch ex As Exception
            If Not isCommitted Then m_operation.DatabaseApplication.RollBackTransaction()
            ErrorReport.ShowError(ex, "PrintDocuments", m_operation.GetResourceString("strErrorPrintingDocument"))
            Exit Sub

        Finally
            Busy(False)
            Telbebex.Common.Delegates.SetMDIStatus.Invoke(String.Empty)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Converts the child's top-left corner to screen coordinates and then to the panel's client
    ''' coordinates, then hit-tests the panel there. The result is True only when the child itself
    ''' is the control at that point, so a child whose corner lies outside the panel's visible area
    ''' yields False.
    ''' </summary>
    Public Function IsControlVisible(ByRef pnl As Controls.MIFlowLayoutPanel, ByVal child As Control) As Boolean
        Return pnl.GetChildAtPoint(pnl.PointToClient(child.PointToScreen(Point.Empty))) Is child
    End Function

    Private Sub splLeftRight_SplitterMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles splLeftRight.SplitterMoved
        ' Layout is recalculated only once goods-group buttons exist.
        If pnlGoodsGroups.Controls IsNot Nothing AndAlso pnlGoodsGroups.Controls.Count <> 0 Then
            splLeftRightMoved()
        End If
    End Sub

    ''' <summary>
    ''' Snaps the splitter so the goods panel holds a whole number of button columns. Each column
    ''' takes the button width in pixels plus twice the right margin, and twice the margin more is
    ''' added once for the panel edge. For example, with a 500 px panel, a 3 px margin and a button
    ''' width of 100 px, the result is floor(494 / 106) = 4 columns.
    ''' </summary>
    Private Sub splLeftRightMoved()
        Dim newGoodsPerRow As Integer = CType(Math.Floor((pnlGoods.Width - (2 * pnlGoods.Margin.Right)) / (CommonModule.MillimetresToPixels(GoodsButtonSize.Width) + 2 * pnlGoods.Margin.Right)), Integer)
        ' A move to the left, where the old position is greater, rounds up by one column, so
        ' dragging left widens to the next column count and dragging right narrows to the floor.
        ' In the example, dragging left gives 5 columns, a width of 5 * 106 + 6 = 536 px, and a
        ' new position 36 px left of the splitter.
        If oldSplitterPosition > splLeftRight.SplitPosition Then
            newGoodsPerRow += 1
        End If
        Dim newWidth As Integer = ((newGoodsPerRow * (CommonModule.MillimetresToPixels(GoodsButtonSize.Width) + 2 * pnlGoods.Margin.Right)) + 2 * pnlGoods.Margin.Right)
        Dim newPosition As Integer = splLeftRight.Location.X + pnlGoods.Width - newWidth

        ' Enforces a column minimum: 2 columns normally, and 3 under Regulation18.
        If Not m_operation.Config.isRegulation18 Then
            While (newGoodsPerRow < 2)
                newGoodsPerRow += 1
                newWidth = ((newGoodsPerRow * (CommonModule.MillimetresToPixels(GoodsButtonSize.Width) + 2 * pnlGoods.Margin.Right)) + 2 * pnlGoods.Margin.Right)
                newPosition = splLeftRight.Location.X + pnlGoods.Width - newWidth
            End While
        Else
            'Regulation18: the grid needs at least 3 columns
            While (newGoodsPerRow < 3)
                newGoodsPerRow += 1
                newWidth = ((newGoodsPerRow * (CommonModule.MillimetresToPixels(GoodsButtonSize.Width) + 2 * pnlGoods.Margin.Right)) + 2 * pnlGoods.Margin.Right)
                newPosition = splLeftRight.Location.X + pnlGoods.Width - newWidth
            End While
        End If

        ' Removes columns until at least 130 mm remain to the left of the splitter. Because this
        ' loop runs last, the 130 mm floor wins over the column minimum.
        While (newPosition < CommonModule.MillimetresToPixels(130))
            newGoodsPerRow -= 1
            newWidth = ((newGoodsPerRow * (CommonModule.MillimetresToPixels(GoodsButtonSize.Width) + 2 * pnlGoods.Margin.Right)) + 2 * pnlGoods.Margin.Right)
            newPosition = splLeftRight.Location.X + pnlGoods.Width - newWidth
        End While

        ' Stores the snapped position so the next SplitterMoved can tell which way the splitter
        ' travelled. SplitPosition is set only when it differs from the snapped value.
        oldSplitterPosition = newPosition

        If Not (splLeftRight.SplitPosition = newPosition) Then
            splLeftRight.SplitPosition = newPosition
        End If
    End Sub

    ''' <summary>
    ''' Applies btnHeight to every group and goods button. The checked group's highlight rectangle
    ''' is redrawn to match, and goods layout is suspended so the whole panel is re-laid out once.
    ''' </summary>
    Private Sub SetDefaultButtonSize()

        If pnlGoodsGroups.Controls IsNot Nothing AndAlso pnlGoodsGroups.Controls.Count <> 0 Then
            For Each rb As MIRadioButton In pnlGoodsGroups.Controls
                rb.Height = btnHeight
                If rb.Checked Then
                    SetGoodsGroupsRectangle(rb)
                End If
            Next rb

            pnlGoods.SuspendLayout()
            For Each gb As Control In pnlGoods.Controls
                gb.Height = btnHeight
            Next
            pnlGoods.ResumeLayout()
        End If
    End Sub

    Private Sub ResizeButtons()
        If pnlGoodsGroups.Controls IsNot Nothing AndAlso pnlGoodsGroups.Controls.Count <> 0 Then
            ' Computes the height at which the current group buttons would fill the panel exactly.
            ' For example, with a 600 px panel, 5 buttons and a vertical margin of 6, the height
            ' is 600 / 5 - 6 = 114.
            Dim btnHeightTemp As Integer =
            CType(
                Math.Floor(pnlGoodsGroups.Height / (CType(pnlGoodsGroups.Controls.Count, Double)) -
                pnlGoodsGroups.Controls(0).Margin.Vertical),
                Integer)

            ' Appends a temporary group button to test whether the panel has room for one more.
            ' The probe is removed and disposed right after the test.
            pnlGoodsGroups.Controls.Add(
                GoodsButton(New MIRadioButton(),
                            String.Format("rdbGoodsGroup{0}", pnlGoodsGroups.Controls.Count),
                            CommonModule.MillimetresToPixels(GroupsButtonSize.Height)))

            Dim addHeight As Boolean
            Dim isVisible As Boolean
            isVisible = IsControlVisible(pnlGoodsGroups, pnlGoodsGroups.Controls(pnlGoodsGroups.Controls.Count - 1))

            Dim probe As Control = pnlGoodsGroups.Controls(pnlGoodsGroups.Controls.Count - 1)
            pnlGoodsGroups.Controls.Remove(probe)
            probe.Dispose()
            addHeight = Not (isVisible)

            ' The fill height is applied only when the probe was not visible, meaning the panel is
            ' already full, and the height actually changes.
            If Not (btnHeight = btnHeightTemp) AndAlso addHeight Then
                btnHeight = btnHeightTemp
                SetDefaultButtonSize()
            End If

        End If
    End Sub

    Private Sub SetlblUSNTS()
        ' Under Regulation18, PingECR is posted to run later on the UI thread. Otherwise the USN
        ' label is hidden.
        If Not m_operation Is Nothing Then
            If m_operation.Config.isRegulation18 Then
                Try
                    BeginInvoke(CType(AddressOf PingECR, MethodInvoker))
                Catch ex As Exception
                End Try
            Else
                lblUSNTS.Visible = False
            End If
        End If
    End Sub

    Private Sub TouchScreenNewForm_ResizeBegin(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ResizeBegin
    End Sub

    Private Sub TouchScreenNewForm_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ResizeEnd
    End Sub

    ''' <summary>
    ''' On resize, the button height is first reset to the default, room for more groups is probed,
    ''' nomenclatures are reloaded if needed, and only then are buttons shrunk and the paging and
    ''' navigation layout adjusted.
    ''' </summary>
    Private Sub pnlRight_SizeChanged(ByVal sender As Object, ByVal e As EventArgs) Handles pnlRight.SizeChanged
        If pnlGoodsGroups.Controls IsNot Nothing AndAlso pnlGoodsGroups.Controls.Count <> 0 Then

            ' Keeps the right panel at least MinExtra wide and gives the rest of the form to the
            ' left panel. This is skipped while the MDI parent is minimized.
            If pnlRight.Width < splLeftRight.MinExtra AndAlso Not MdiParent.WindowState = FormWindowState.Minimized Then
                pnlRight.Width = splLeftRight.MinExtra
                pnlLeft.Width = Me.Width - (pnlRight.Width + splLeftRight.Width)
            End If

            btnHeight = CommonModule.MillimetresToPixels(GroupsButtonSize.Height)

            SetDefaultButtonSize()

            ' When the last group button is visible, a probe button tests for room. If the probe
            ' is also visible, nomenclatures are reloaded to fill the space; otherwise the probe
            ' is discarded. When the last button is not visible, nomenclatures are reloaded
            ' directly.
            If IsControlVisible(pnlGoodsGroups, pnlGoodsGroups.Controls(pnlGoodsGroups.Controls.Count - 1)) Then
                pnlGoodsGroups.Controls.Add(
                    GoodsButton(New MIRadioButton(),
                                String.Format("rdbGoodsGroup{0}", pnlGoodsGroups.Controls.Count),
                                CommonModule.MillimetresToPixels(GroupsButtonSize.Height)))

                If IsControlVisible(pnlGoodsGroups, pnlGoodsGroups.Controls(pnlGoodsGroups.Controls.Count - 1)) Then
                    AddAndRefreshNomenclatures(True)
                Else
                    Dim probeButton As Control = pnlGoodsGroups.Controls(pnlGoodsGroups.Controls.Count - 1)
                    pnlGoodsGroups.Controls.Remove(probeButton)
                    probeButton.Dispose()
                End If
            Else
                AddAndRefreshNomenclatures(True)
            End If

            ResizeButtons()
            SetGoodsRectangle()
            pnlGoods.Invalidate()

            ' When there are more goods buttons than rows in the data view, goods per row is
            ' recomputed. A reload follows if the button for the last data row is off-screen.
            If context.Dv.Count < pnlGoods.Controls.Count Then
                CalculateGoodsPerRow()
                If context.Dv.Count > 0 Then
                    If Not IsControlVisible(pnlGoods, pnlGoods.Controls(context.Dv.Count - 1)) Then
                        Me.AddAndRefreshNomenclatures(True)
                    End If
                End If
            End If

            ' A reload also happens when the current page reaches the end of the data view.
            If ((context.Index + goodsOnCurrentPage) = context.Dv.Count) Then
                Me.AddAndRefreshNomenclatures(True)
            End If

            ' At two goods per row or fewer, the navigation text box is hidden and the first
            ' navigation column narrows from 50 to 30 percent. The first column style is replaced
            ' in place, so pnlNavigation must already have at least one column style.
            If goodsPerRow <= 2 Then
                tbNavigation.Visible = False
                pnlNavigation.ColumnStyles.RemoveAt(0)
                pnlNavigation.ColumnStyles.Insert(0,
                        New ColumnStyle(SizeType.Percent, 30.0F))
            Else
                tbNavigation.Visible = True
                pnlNavigation.ColumnStyles.RemoveAt(0)
                pnlNavigation.ColumnStyles.Insert(0,
                        New ColumnStyle(SizeType.Percent, 50.0F))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Pushes the focused box onto the shared ControlOnFocus stack unless it is already on top.
    ''' Matching is by hash code, so entering the same box twice leaves one entry.
    ''' </summary>
    Private Sub tbNomenclaturesFilter_Enter(sender As Object, e As System.EventArgs) Handles tbPassword.Enter, tbNomenclaturesFilter.Enter
        If CommonModule.ControlOnFocus.Count > 0 Then
            If CommonModule.ControlOnFocus.Peek.GetHashCode <> sender.GetHashCode Then
                CommonModule.ControlOnFocus.Push(sender)
            End If
        Else
            CommonModule.ControlOnFocus.Push(sender)
        End If
    End Sub

    ''' <summary>
    ''' Leaving pops whatever entry is on top, without checking that it belongs to the sender.
    ''' </summary>
    Private Sub tbNomenclaturesFilter_Leave(sender As Object, e As EventArgs) Handles tbPassword.Leave, tbNomenclaturesFilter.Leave
        If CommonModule.ControlOnFocus.Count > 0 Then
            CommonModule.ControlOnFocus.Pop()
        End If
    End Sub

    Private Sub tbVATNumber_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbVATNumber.TextChanged
        m_VATNumber = tbVATNumber.Text.Trim
    End Sub

    ''' <summary>
    ''' An error shows only for non-blank text that fails validation. Clearing the box also clears
    ''' the error.
    ''' </summary>
    Private Sub tbEmail_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbEmail.TextChanged
        m_email = tbEmail.Text.Trim
        Dim isvalid As Boolean = IsValidEmail(m_email)
        EmailErrorProvider.SetError(tbEmail, If((isvalid OrElse CommonModule.IsNullOrWhiteSpace(m_email)), String.Empty, Dictionary.GetResource("strInvalidEmail")))
        ' Email and phone are exclusive: a valid, non-blank email clears the stored phone. The
        ' phone handlers below clear the email the same way.
        If isvalid AndAlso Not CommonModule.IsNullOrWhiteSpace(m_email) Then
            m_phone = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Entering an email box that already holds text makes email the chosen contact even before it
    ''' is edited.
    ''' </summary>
    Private Sub tbEmail_Enter(sender As Object, e As System.EventArgs) Handles tbEmail.Enter
        m_email = tbEmail.Text.Trim
        If Not CommonModule.IsNullOrWhiteSpace(m_email) Then
            m_phone = Nothing
        End If
    End Sub

    Private Sub tbPhone_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbPhone.TextChanged
        m_phone = tbPhone.Text.Trim
        ' Spaces, plus signs, hyphens and parentheses are stripped before validation. For example,
        ' "+1 (555) 123-4567" becomes "15551234567", which has 11 characters and passes the length
        ' check of more than 4 and fewer than 15.
        Dim cleanedphone As String =
            System.Text.RegularExpressions.Regex.Replace(m_phone, "\s|\+|-|\(|\)", "")
        Dim isvalid As Boolean = IsNumeric(cleanedphone) AndAlso cleanedphone.Length > 4 AndAlso cleanedphone.Length < 15
        PhoneErrorProvider.SetError(tbPhone, If((isvalid OrElse CommonModule.IsNullOrWhiteSpace(m_phone)), String.Empty, Dictionary.GetResource("strInvalidPhone")))
        If isvalid AndAlso Not CommonModule.IsNullOrWhiteSpace(m_phone) Then
            m_email = Nothing
        End If
    End Sub

    Private Sub tbPhone_Enter(sender As Object, e As System.EventArgs) Handles tbPhone.Enter
        m_phone = tbPhone.Text.Trim
        If Not CommonModule.IsNullOrWhiteSpace(m_phone) Then
            m_email = Nothing
        End If
    End Sub

    Private Sub lblNote_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblNote.Click
        ' The keyboard toggle is posted to run after the click has been handled.
        BeginInvoke(CType(AddressOf TabTip, MethodInvoker))
    End Sub

    ''' <summary>
    ''' Opens or closes an on-screen keyboard. TabTip at its fixed path is preferred, with osk.exe
    ''' in the system folder as the fallback, and nothing happens if neither file exists. The
    ''' keyboard window is found by class name; when no window exists, the program is started.
    ''' </summary>
    Private Sub TabTip()
        Dim classname = "IPTip_Main_Window"
        Dim path = "C:\Program Files\Common Files\Microsoft Shared\ink\TabTip.exe"

        'check for correct path
        If Not IO.File.Exists(path) Then
            classname = "OSKMainClass"
            path = "osk.exe"
            If Not IO.File.Exists(IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.System), path)) Then
                Exit Sub
            End If
        End If

        Try

            Dim hwnd As IntPtr = NativeMethodsHelper.FindWindow(classname, Nothing)

            ' A zero handle means no keyboard window is open.
            Dim IsWindowEnabled As Boolean = hwnd.ToInt32 <> 0 AndAlso NativeMethodsHelper.IsWindowEnabled(hwnd)

            'execute
            If hwnd.ToInt32 = 0 Then
                System.Diagnostics.Process.Start(path)
            ElseIf IsWindowEnabled AndAlso path = "osk.exe" Then 'close
                If NativeMethodsHelper.IsIconic(hwnd) Then
                    NativeMethodsHelper.PostMessage(hwnd, &H112&, New IntPtr(&HF120&), IntPtr.Zero)
                Else
                    NativeMethodsHelper.PostMessage(hwnd, &H112&, New IntPtr(&HF020&), IntPtr.Zero)
                End If
            Else
                NativeMethodsHelper.ToggleVisibility()
            End If

        Catch ex As Exception
            ' Failures are logged with the window class that was tried, so the log shows which
            ' keyboard was involved.
            WriteError(ex, "TouchScreenNewForm.TabTip " & classname)
        End Try
    End Sub

End Class
End Namespace
