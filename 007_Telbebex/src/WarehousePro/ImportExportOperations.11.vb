' Runs the exchange with Melsatix on a background worker. Starting it disables the form's exchange
' controls, and the worker hands its DoWorkEventArgs to the export routine. The export logs in,
' then posts an XML filter asking for exported documents. A non-OK reply sets Cancel (unless a
' cancellation is already pending) and returns, while exceptions are rethrown and reach completion
' as e.Error. One completion handler, shared with the import worker, reports the outcome and
' re-enables the controls.
Imports Telbebex.Common
Imports Telbebex.Controls

Namespace WarehousePro
Partial Public Class ImportExportOperations
    Inherits Controls.MIForm

  Public Delegate Sub RecalculationProgressChangedEventHandler(ByVal e As Telbebex.Operations.ProgressChangedEventArgs)

  ''' <summary>
  ''' Assigning a new instance to the WithEvents field re-attaches the Handles-bound handlers, and
  ''' disabling the five controls blocks a second start until completion re-enables them.
  ''' </summary>
  Private Sub InitAndStartBackgroundWorkerMelsatixExport()
    bgwMelsatixExport = New System.ComponentModel.BackgroundWorker
    bgwMelsatixExport.WorkerReportsProgress = True
    btnOKtbpImport1.Enabled = False
    btnCancel.Enabled = False
    cmbCompanyMelsatix.Enabled = False
    btnExportToMelsatix.Enabled = False
    btnImportFromMelsatix.Enabled = False

    ' Returns at once, and the controls stay disabled until RunWorkerCompleted runs.
    bgwMelsatixExport.RunWorkerAsync()
  End Sub

  Private Sub InitAndStartBackgroundWorkerMelsatixImport()
    MsgBox("not implemented")
  End Sub

  Private Sub bgwMelsatixExport_DoWork(
    sender As Object, 
    e As System.ComponentModel.DoWorkEventArgs) _
  Handles bgwMelsatixExport.DoWork

    SetWorkerCulture()

    Application.DoEvents()
    ' The args are passed on so the export can mark the run cancelled when a request fails.
    ExportAllDataToMelsatix(e)
  End Sub

  Private Sub bgwMelsatixImport_DoWork(
    ByVal sender As System.Object, 
    ByVal e As System.ComponentModel.DoWorkEventArgs) _
  Handles bgwMelsatixImport.DoWork

    SetWorkerCulture()

    Application.DoEvents()

    ImportAllDataWHPL()

  End Sub


  ''' <summary>
  ''' A cancelled run shows no message box, while a rethrown exception arrives here as e.Error and
  ''' shows the warning.
  ''' </summary>
  Private Sub bgwMelsatixExport_RunWorkerCompleted(
    ByVal sender As Object, 
    ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) _
  Handles bgwMelsatixExport.RunWorkerCompleted,
          bgwMelsatixImport.RunWorkerCompleted

    lblProgressStatus.Text = String.Empty

    If Not e.Cancelled Then
      If e.Error Is Nothing Then
        MIMessageBox.Show(
          Resources.Dictionary.GetResource("strExchangeWithMWPLightSuccessful"), 
          Me.Text, 
          MIMessageBox.MIMessageBoxButtons.OK, 
          MIMessageBox.MIMessageBoxIcon.Information)
      Else
        MIMessageBox.Show(
          Resources.Dictionary.GetResource("strExchangeDataError"), 
          Resources.Dictionary.GetResource("strWarning"), 
          MIMessageBox.MIMessageBoxButtons.OK, 
          MIMessageBox.MIMessageBoxIcon.Warning)
      End If
    End If

    ' Runs on every outcome, restoring exactly the controls disabled at start.
    btnOKtbpImport1.Enabled = True
    btnCancel.Enabled = True
    cmbCompanyMelsatix.Enabled = True
    btnExportToMelsatix.Enabled = True
    btnImportFromMelsatix.Enabled = True
  End Sub

  Private Sub ExportAllDataToMelsatix(ByRef bgwArg As System.ComponentModel.DoWorkEventArgs)

    Dim filePath As String = String.Empty

    ' The same fixed values are sent in both the login request and the document filter.
    Dim sender_email As String = "sender@mail.example"
    Dim sender_pass As String = "YOUR_PASSWORD"
    Dim company_eik As String = "YOUR_COMPANY_EIK"
    statusMessage = "Експорт на операции"

    Try
      'Client For Login
      Using client = New MelsatixClient()
        Dim requestObj As IRequestDTO
        requestObj = New AuthorizationDTO With {.Email = sender_email, .Password = sender_pass}
        ' The endpoint is chosen through RequestType before each Send on the one client.
        client.RequestType = MelsatixClient.TEndPoints.LOGIN_POST
        Dim result As RequestResult
        result = client.Send(requestObj, False)

        ' Any non-OK status ends the export, but only 401 shows an error box, and other statuses
        ' exit silently.
        If result.StatusCode <> Net.HttpStatusCode.OK Then
          If (result.StatusCode = Net.HttpStatusCode.Unauthorized) Then
            MIMessageBox.Show("Грешка при оторизация. Моля проверете данни за връзка към melsatix.bg", Resources.Dictionary.GetResource("strErrorCaption"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Error)
          End If
          ' Setting Cancel makes e.Cancelled true in the completion handler, so neither success
          ' nor warning is shown.
          If Not bgwMelsatixExport.CancellationPending Then
            bgwArg.Cancel = True
          End If
          Exit Sub
        End If

        client.RequestType = MelsatixClient.TEndPoints.GET_EXPORTED_DOCUMENTS
        ' The filter repeats the login credentials and adds company, user number and document
        ' types.
        requestObj = New GetDocumentsFilterDTO
        requestObj.Email = sender_email

        With CType(requestObj, GetDocumentsFilterDTO)
          .Email = sender_email
          requestObj.Password = sender_pass
          .CompanyEIK = company_eik
          .UserID = UserNumber
          .DocumentTypes = 0
        End With

        ' The filter is serialized to an XML string, then encoded as UTF-8 bytes for the request
        ' body.
        client.PostByteArray = System.Text.Encoding.UTF8.GetBytes(XMLSerializeUTF8(Of GetDocumentsFilterDTO)(CType(requestObj, GetDocumentsFilterDTO)))
        result = client.Send(requestObj, False)

        If result.StatusCode <> Net.HttpStatusCode.OK Then
          If (result.StatusCode = Net.HttpStatusCode.Unauthorized) Then
            MIMessageBox.Show("Грешка при оторизация. Моля проверете данни за връзка към melsatix.bg", Resources.Dictionary.GetResource("strErrorCaption"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Error)
          End If
          If Not bgwMelsatixExport.CancellationPending Then
            bgwArg.Cancel = True
          End If
          Exit Sub
        End If

      End Using

    Catch ex As Exception
      ' filePath is still empty here, so the context text ends with "()". The rethrow completes
      ' the worker with Error set.
      ErrorReport.ShowError(ex, String.Format("ImportExportOperations.ExportAllData({0})", filePath), "")
      Throw
    End Try

  End Sub

End Class
End Namespace
