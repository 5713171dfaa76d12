' Runs two remote service calls off the UI thread with BackgroundWorker: saving a waybill XML node
' and looking up a name from a TIN string. Both workers read the credentials from RSGEClient.User
' and put the raw service reply in e.Result. The upload handles its own completion by showing the
' returned ID in the status bar. The name lookup passes completion to a handler supplied by the
' caller.
Imports System.ComponentModel

Imports System.Xml
Imports Telbebex.Operations.ServiceRSGE.Helpers

Imports Telbebex.Resources

Namespace Operations.ServiceRSGE.AsynchronousOperating
    Friend NotInheritable Class AsyncWorker
        ''' <summary>
        ''' The caller gets nothing back, because RunWorkerAsync returns at once. The user learns
        ''' the outcome only through the status message in HandleWaybillUploadedCompletion.
        ''' </summary>
        Public Shared Sub UploadWaybill(waybill As XmlNode)
            Using bw As New BackgroundWorker()
                AddHandler bw.DoWork, AddressOf WaybillUploadAsync
                AddHandler bw.RunWorkerCompleted, AddressOf HandleWaybillUploadedCompletion
                bw.RunWorkerAsync(waybill)
            End Using
        End Sub

        Private Shared Sub WaybillUploadAsync(sender As Object, e As DoWorkEventArgs)
            ' Runs on a pool thread, with e.Argument being the node given to RunWorkerAsync. The
            ' reply stored in e.Result is cast back to XmlNode in the completion handler.
            e.Result = RSGEClient.Client.save_waybill(RSGEClient.User.UserName, RSGEClient.User.Password, DirectCast(e.Argument, Xml.XmlNode))
        End Sub

        Private Shared Sub HandleWaybillUploadedCompletion(sender As Object, e As RunWorkerCompletedEventArgs)
            Dim receivedResponse As Xml.XmlNode = DirectCast(e.Result, XmlNode)

            ' A saved waybill's reply also passes ContainsError, as its STATUS is followed by its ID;
            ' an error reply has no ID.
            If ErrorHelper.ContainsError(receivedResponse.OuterXml, True) AndAlso receivedResponse.Item("ID") IsNot Nothing Then
                ' The message is the localized prefix followed directly by the ID text. No
                ' separator is added here.
                StatusBarHelper.DisplaySuccessMessage(Dictionary.GetResource("strSuccessfullyUploaded") + receivedResponse.Item("ID").InnerText)
            End If
        End Sub

        ''' <summary>
        ''' The caller's handler reads e.Result as whatever get_name_from_tin returned. When the
        ''' lookup is started from the UI thread, BackgroundWorker raises that handler back on the
        ''' UI thread.
        ''' </summary>
        Friend Shared Sub GetUserNameByTIN(text As String, ByVal handler As RunWorkerCompletedEventHandler)
            Using bw As New BackgroundWorker()
                AddHandler bw.DoWork, AddressOf DownloadUserNameFromRSGE
                AddHandler bw.RunWorkerCompleted, handler

                bw.RunWorkerAsync(text)
            End Using
        End Sub

        Private Shared Sub DownloadUserNameFromRSGE(sender As Object, e As DoWorkEventArgs)
            ' A Nothing argument makes ToString throw inside DoWork.
            e.Result = RSGEClient.Client.get_name_from_tin(RSGEClient.User.UserName, RSGEClient.User.Password, e.Argument.ToString())
        End Sub
    End Class
End Namespace
