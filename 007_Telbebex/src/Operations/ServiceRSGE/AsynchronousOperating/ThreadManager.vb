Imports System.Threading
Imports System.Threading.Tasks

Namespace Operations.ServiceRSGE.AsynchronousOperating

	''' <summary>Class responsible for handling the asynchronous operations.</summary>
	Friend NotInheritable Class ThreadManager

		''' <summary>The cancellation token source.</summary>
		Friend Shared Property CancellationTokenSource As CancellationTokenSource = New CancellationTokenSource()

		''' <summary>The task factory.</summary>
		Private Shared ReadOnly _taskFactory As New TaskFactory(CancellationTokenSource.Token)

		''' <summary>
		'''   Starts new available thread for execution.
		''' </summary>
		''' <param name="delegateFunction">The function to be executed.</param>
		''' <param name="callbackFunction">The callback function which will be executed when the main function is completed.</param>
		Friend Shared Sub StartNew(delegateFunction As Action, callbackFunction As Action)
			' The factory keeps the token the shared source had when this class was initialized,
			' so assigning a new CancellationTokenSource later does not affect tasks started here.
			_taskFactory.StartNew(Sub()
									delegateFunction.Invoke()
									' The callback runs on the same background thread, and only if
									' the delegate returns without throwing.
									callbackFunction.Invoke()
								End Sub)
		End Sub

	End Class

End Namespace
