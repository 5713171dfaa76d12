Namespace Controls

    ''' <summary>Tells the user of an error that a form has caught.</summary>
    Public Class ErrorReport

        ''' <summary>
        ''' Shows the message (or, without one, the error's own text) followed by the error's text,
        ''' and writes the place and the whole error to the trace listeners.
        ''' </summary>
        ''' <param name="source">Where the error was caught, e.g. "Form.Method".</param>
        Public Shared Sub ShowError(ByVal ex As Exception, ByVal source As String, Optional ByVal message As String = "")
            Diagnostics.Trace.WriteLine(source & ": " & ex.ToString())
            Dim text As String = If(String.IsNullOrEmpty(message), ex.Message, message & Environment.NewLine & ex.Message)
            MIMessageBox.Show(text, "Error", MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Error)
        End Sub

    End Class

End Namespace
