Namespace Controls

    ''' <summary>
    ''' The file window of the program: opens or saves a file of the given types, starting in a
    ''' given folder. It shows the standard open or save window.
    ''' </summary>
    Public Class MIFileDialog
        Inherits Form

        Public Enum WindowType
            OpenFile
            SaveFileDialog
        End Enum

        Private ReadOnly m_windowType As WindowType
        Private ReadOnly m_initialDirectory As String

        Public Sub New(ByVal type As WindowType, ByVal title As String, ByVal initialDirectory As String)
            m_windowType = type
            Text = title
            m_initialDirectory = initialDirectory
        End Sub

        ''' <summary>The file patterns offered, e.g. {"*.txt", "*.xml"} or {"*.xls;*.xlsx"}.</summary>
        Public Property FileTypes As String()

        ''' <summary>The name the window starts with.</summary>
        Public Property DefaultFileName As String

        ''' <summary>The file chosen.</summary>
        Public Property FileName As String

        ''' <summary>Shows the window; DialogResult and FileName then hold the choice.</summary>
        Public Shadows Function ShowDialog() As System.Windows.Forms.DialogResult
            Using dialog As FileDialog = If(m_windowType = WindowType.SaveFileDialog, CType(New SaveFileDialog(), FileDialog), New OpenFileDialog())
                dialog.Title = Text
                dialog.InitialDirectory = m_initialDirectory
                dialog.FileName = DefaultFileName
                If FileTypes IsNot Nothing AndAlso FileTypes.Length > 0 Then
                    dialog.Filter = String.Join("|", FileTypes.Select(Function(pattern) pattern & "|" & pattern))
                End If
                DialogResult = dialog.ShowDialog(Form.ActiveForm)
                If DialogResult = System.Windows.Forms.DialogResult.OK Then FileName = dialog.FileName
            End Using
            Return DialogResult
        End Function
    End Class

End Namespace
