Namespace Controls

    ''' <summary>
    ''' The message box of the program: a message, an icon, a set of buttons and, on request, a
    ''' "don't ask again" check box whose state is read after the box closes (CheckBoxChecked).
    ''' </summary>
    Public Class MIMessageBox

        ''' <summary>
        ''' ButtonResults turns each of these sets into the button results in their order;
        ''' OKCancelCheckBox gives the same two buttons as OKCancel, and ShowBox then always shows a
        ''' check box for it.
        ''' </summary>
        Public Enum MIMessageBoxButtons
            OK
            OKCancel
            AbortRetryIgnore
            YesNoCancel
            YesNo
            ''' <summary>OK and Cancel with the check box.</summary>
            OKCancelCheckBox
        End Enum

        ''' <summary>
        ''' IconOf folds these names into the system's error, question, warning and information
        ''' icons; None gives no picture, and the message then starts 12 pixels from the left
        ''' instead of 56.
        ''' </summary>
        Public Enum MIMessageBoxIcon
            None
            Hand
            [Stop]
            [Error]
            Question
            Exclamation
            Warning
            Asterisk
            Information
        End Enum

        ''' <summary>
        ''' The value is the index of the button among the set's buttons; an index past the end of a
        ''' smaller set, such as Button3 with YesNo, makes the first button the accept button.
        ''' </summary>
        Public Enum MessageBoxDefaultButtonEx
            Button1
            Button2
            Button3
        End Enum

        ''' <summary>
        ''' The button the box was closed with. The numbers are those of
        ''' System.Windows.Forms.DialogResult, so the two compare alike.
        ''' </summary>
        Public Enum DialogResult
            ''' <summary>
            ''' None is also the box's result while it has neither a Cancel button nor a single
            ''' button, which keeps it from closing until a button is clicked.
            ''' </summary>
            None = 0
            OK = 1
            Cancel = 2
            Abort = 3
            Retry = 4
            Ignore = 5
            Yes = 6
            No = 7
        End Enum

        ''' <summary>
        ''' The box's check-box state is shared by every box: ShowBox sets it to False before each
        ''' box, so after a box without a check box it reads False.
        ''' </summary>
        Private Shared s_checkBoxChecked As Boolean

        ''' <summary>Whether the check box of the last message box was ticked when it closed.</summary>
        Public Shared ReadOnly Property CheckBoxChecked As Boolean
            Get
                Return s_checkBoxChecked
            End Get
        End Property

        ''' <summary>
        ''' These overloads pass Nothing as the check box text, so a check box appears only when the
        ''' buttons are OKCancelCheckBox.
        ''' </summary>
        Public Shared Function Show(ByVal text As String, ByVal caption As String) As DialogResult
            Return ShowBox(text, caption, MIMessageBoxButtons.OK, MIMessageBoxIcon.None, MessageBoxDefaultButtonEx.Button1, Nothing, False)
        End Function

        Public Shared Function Show(ByVal text As String, ByVal caption As String, ByVal buttons As MIMessageBoxButtons) As DialogResult
            Return ShowBox(text, caption, buttons, MIMessageBoxIcon.None, MessageBoxDefaultButtonEx.Button1, Nothing, False)
        End Function

        Public Shared Function Show(ByVal text As String, ByVal caption As String, ByVal buttons As MIMessageBoxButtons,
                                    ByVal icon As MIMessageBoxIcon) As DialogResult
            Return ShowBox(text, caption, buttons, icon, MessageBoxDefaultButtonEx.Button1, Nothing, False)
        End Function

        Public Shared Function Show(ByVal text As String, ByVal caption As String, ByVal buttons As MIMessageBoxButtons,
                                    ByVal icon As MIMessageBoxIcon, ByVal defaultButton As MessageBoxDefaultButtonEx) As DialogResult
            Return ShowBox(text, caption, buttons, icon, defaultButton, Nothing, False)
        End Function

        ''' <summary>Shows the box with a check box of the given text and starting state.</summary>
        Public Shared Function Show(ByVal text As String, ByVal caption As String, ByVal buttons As MIMessageBoxButtons,
                                    ByVal icon As MIMessageBoxIcon, ByVal checkBoxText As String, ByVal checkBoxChecked As Boolean) As DialogResult
            ' A null check box text becomes empty, so this overload always shows a check box, even
            ' one with no text.
            Return ShowBox(text, caption, buttons, icon, MessageBoxDefaultButtonEx.Button1, If(checkBoxText, String.Empty), checkBoxChecked)
        End Function

        ''' <summary>The results of the buttons of a set, in the order they stand.</summary>
        Friend Shared Function ButtonResults(ByVal buttons As MIMessageBoxButtons) As DialogResult()
            ' Case Else covers OK and any number outside the enum, which get a single OK button.
            Select Case buttons
                Case MIMessageBoxButtons.OKCancel, MIMessageBoxButtons.OKCancelCheckBox
                    Return New DialogResult() {DialogResult.OK, DialogResult.Cancel}
                Case MIMessageBoxButtons.AbortRetryIgnore
                    Return New DialogResult() {DialogResult.Abort, DialogResult.Retry, DialogResult.Ignore}
                Case MIMessageBoxButtons.YesNoCancel
                    Return New DialogResult() {DialogResult.Yes, DialogResult.No, DialogResult.Cancel}
                Case MIMessageBoxButtons.YesNo
                    Return New DialogResult() {DialogResult.Yes, DialogResult.No}
                Case Else
                    Return New DialogResult() {DialogResult.OK}
            End Select
        End Function

        Private Shared Function ShowBox(ByVal text As String, ByVal caption As String, ByVal buttons As MIMessageBoxButtons,
                                        ByVal icon As MIMessageBoxIcon, ByVal defaultButton As MessageBoxDefaultButtonEx,
                                        ByVal checkBoxText As String, ByVal checkBoxChecked As Boolean) As DialogResult
            ' Nothing means no check box; OKCancelCheckBox still gets one, with empty text.
            If checkBoxText Is Nothing AndAlso buttons = MIMessageBoxButtons.OKCancelCheckBox Then checkBoxText = String.Empty
            ' The state is cleared before the box is built, so if building or showing it throws,
            ' the last box's state is not read again.
            s_checkBoxChecked = False
            Using box As New MessageForm(text, caption, ButtonResults(buttons), icon, defaultButton, checkBoxText, checkBoxChecked)
                box.ShowDialog()
                s_checkBoxChecked = box.IsChecked
                ' The result is the button clicked, or the Cancel or single-button result set in
                ' advance when the box is closed by Escape or its close box.
                Return box.Result
            End Using
        End Function

    End Class

    ''' <summary>The window of MIMessageBox.</summary>
    Public Class MessageForm
        Inherits Form

        ''' <summary>
        ''' The message wraps at this width; the label is made 4 pixels wider than the measured
        ''' text.
        ''' </summary>
        Private Const MaxTextWidth As Integer = 420
        Private ReadOnly m_checkBox As CheckBox
        Private m_result As MIMessageBox.DialogResult

        Friend Sub New(ByVal text As String, ByVal caption As String, ByVal results As MIMessageBox.DialogResult(),
                       ByVal icon As MIMessageBox.MIMessageBoxIcon, ByVal defaultButton As MIMessageBox.MessageBoxDefaultButtonEx,
                       ByVal checkBoxText As String, ByVal checkBoxChecked As Boolean)
            Me.Text = caption
            FormBorderStyle = FormBorderStyle.FixedDialog
            StartPosition = FormStartPosition.CenterParent
            MinimizeBox = False
            MaximizeBox = False
            ShowInTaskbar = False

            Dim left As Integer = 12
            Dim image As Icon = IconOf(icon)
            If image IsNot Nothing Then
                Controls.Add(New PictureBox() With {.Image = image.ToBitmap(), .Location = New Point(12, 12), .Size = New Size(32, 32)})
                ' 56 is the 12-pixel margin, the 32-pixel icon and a 12-pixel gap.
                left = 56
            End If

            ' Measuring with a height of 0 and WordBreak gives the wrapped text's size at no more
            ' than MaxTextWidth; the label is at least 32 high, so it is never shorter than the
            ' icon.
            Dim textSize As Size = TextRenderer.MeasureText(If(text, String.Empty), Font, New Size(MaxTextWidth, 0), TextFormatFlags.WordBreak)
            Dim message As New Label() With {.Name = "lblMessage", .Text = text, .Location = New Point(left, 12),
                                             .Size = New Size(textSize.Width + 4, Math.Max(textSize.Height, 32))}
            Controls.Add(message)
            Dim bottom As Integer = message.Bottom + 12

            ' An empty text still adds a check box; only Nothing leaves it out, and IsChecked then
            ' reads False.
            If checkBoxText IsNot Nothing Then
                m_checkBox = New CheckBox() With {.Name = "chkMessage", .Text = checkBoxText, .Checked = checkBoxChecked,
                                                  .AutoSize = True, .Location = New Point(left, bottom)}
                Controls.Add(m_checkBox)
                bottom = m_checkBox.Bottom + 12
            End If

            Const buttonWidth As Integer = 80, buttonGap As Integer = 6
            ' The buttons' row width is, for three buttons, 3 * 80 + 2 * 6 = 252 pixels.
            Dim buttonsWidth As Integer = results.Length * buttonWidth + (results.Length - 1) * buttonGap
            ' The box is as wide as the widest of the message, the buttons and the check box, plus
            ' a 12-pixel margin, and never less than 200; its height leaves room for the 23-pixel
            ' buttons and a 12-pixel margin.
            Dim width As Integer = Math.Max(message.Right, buttonsWidth) + 12
            If m_checkBox IsNot Nothing Then width = Math.Max(width, m_checkBox.Right + 12)
            ClientSize = New Size(Math.Max(width, 200), bottom + 23 + 12)

            ' The buttons are right-aligned: with a 300-pixel box and 252 pixels of buttons, the
            ' first starts at 300 - 12 - 252 = 36.
            Dim x As Integer = ClientSize.Width - 12 - buttonsWidth
            For i As Integer = 0 To results.Length - 1
                Dim result As MIMessageBox.DialogResult = results(i)
                Dim button As New Button() With {.Name = "btn" & result.ToString(), .Text = result.ToString(), .TabIndex = i,
                                                 .Location = New Point(x, bottom), .Size = New Size(buttonWidth, 23)}
                ' result is declared inside the loop, so each lambda keeps its own button's
                ' result.
                AddHandler button.Click, Sub(sender As Object, e As EventArgs) Answer(result)
                Controls.Add(button)
                If i = CInt(defaultButton) Then AcceptButton = button
                x += buttonWidth + buttonGap
            Next
            ' The buttons are named "btn" plus their result, so when defaultButton matches no
            ' index the first button is found by that name.
            If AcceptButton Is Nothing Then AcceptButton = DirectCast(Controls("btn" & results(0).ToString()), IButtonControl)
            ActiveControl = DirectCast(AcceptButton, Control)

            ' Escape and the close box give Cancel where the box has one, or the only button.
            m_result = If(Array.IndexOf(results, MIMessageBox.DialogResult.Cancel) >= 0, MIMessageBox.DialogResult.Cancel,
                          If(results.Length = 1, results(0), MIMessageBox.DialogResult.None))
            ' Without a Cancel button and with more than one button, such as YesNo, the close box
            ' is hidden, and ProcessDialogKey ignores Escape.
            ControlBox = m_result <> MIMessageBox.DialogResult.None
        End Sub

        ''' <summary>The button the box was closed with.</summary>
        Public ReadOnly Property Result As MIMessageBox.DialogResult
            Get
                Return m_result
            End Get
        End Property

        Public ReadOnly Property IsChecked As Boolean
            Get
                Return m_checkBox IsNot Nothing AndAlso m_checkBox.Checked
            End Get
        End Property

        ''' <summary>
        ''' The form's DialogResult is set by a plain cast, which holds because
        ''' MIMessageBox.DialogResult uses the same numbers as the WinForms enum.
        ''' </summary>
        Private Sub Answer(ByVal result As MIMessageBox.DialogResult)
            m_result = result
            DialogResult = CType(result, System.Windows.Forms.DialogResult)
            Close()
        End Sub

        Protected Overrides Function ProcessDialogKey(ByVal keyData As Keys) As Boolean
            ' Escape closes only where the close box is shown, and the result is then the Cancel
            ' or single-button value set in the constructor.
            If keyData = Keys.Escape AndAlso ControlBox Then
                Close()
                Return True
            End If
            Return MyBase.ProcessDialogKey(keyData)
        End Function

        ''' <summary>
        ''' Answer sets m_result before it closes, so a button click always gets through; any close
        ''' while m_result is still None is cancelled.
        ''' </summary>
        Protected Overrides Sub OnFormClosing(ByVal e As FormClosingEventArgs)
            ' Without a Cancel button, the box closes through its buttons only.
            If m_result = MIMessageBox.DialogResult.None Then e.Cancel = True
            MyBase.OnFormClosing(e)
        End Sub

        ''' <summary>
        ''' Nothing here means the box is built without a picture.
        ''' </summary>
        Private Shared Function IconOf(ByVal icon As MIMessageBox.MIMessageBoxIcon) As Icon
            Select Case icon
                Case MIMessageBox.MIMessageBoxIcon.Hand, MIMessageBox.MIMessageBoxIcon.Stop, MIMessageBox.MIMessageBoxIcon.Error
                    Return SystemIcons.Error
                Case MIMessageBox.MIMessageBoxIcon.Question
                    Return SystemIcons.Question
                Case MIMessageBox.MIMessageBoxIcon.Exclamation, MIMessageBox.MIMessageBoxIcon.Warning
                    Return SystemIcons.Warning
                Case MIMessageBox.MIMessageBoxIcon.Asterisk, MIMessageBox.MIMessageBoxIcon.Information
                    Return SystemIcons.Information
                Case Else
                    Return Nothing
            End Select
        End Function
    End Class

End Namespace
