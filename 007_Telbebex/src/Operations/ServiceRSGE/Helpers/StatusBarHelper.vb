' Forwards status messages to a display callback with a colour: black for plain text and for
' clearing, red for errors and green for success.
Imports System.Drawing

Namespace Operations.ServiceRSGE.Helpers

    Friend NotInheritable Class StatusBarHelper

        Private Shared displayMessageCallback As DisplayMessageDelegate

        ''' <summary>
        ''' Must run before any Display or Clear call, since each of them calls the stored callback.
        ''' </summary>
        Friend Shared Sub Initialize(displayMessageHandler As DisplayMessageDelegate)
            displayMessageCallback = displayMessageHandler
        End Sub

        Friend Shared Sub DisplayMessage(message As String)
            displayMessageCallback(message, Color.Black)
        End Sub

        Friend Shared Sub DisplayErrorMessage(message As String)
            displayMessageCallback(message, Color.Red)
        End Sub

        Friend Shared Sub DisplaySuccessMessage(message As String)
            displayMessageCallback(message, Color.Green)
        End Sub

        Friend Shared Sub Clear()
            displayMessageCallback(String.Empty, Color.Black)
        End Sub
    End Class
End Namespace
