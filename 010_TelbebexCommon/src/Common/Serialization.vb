Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary

Namespace Common

    ''' <summary>
    ''' Keeps the state of a form and its controls between sessions, one file per caller. The files
    ''' sit in SerializationFolder\DatabaseName\SerializationIndex (OperationsForm builds the same
    ''' tree for its drafts). Each element is stored under its name, so Save and Restore may list the
    ''' controls in any order (NoteForm does); an element without a name is stored under its place
    ''' among the controls of the list (TouchScreenNewForm passes new Buttons that only carry a Tag).
    ''' A value in the list that is not a control, such as the locked object ID that
    ''' TouchScreenNewForm passes first, is not kept and takes no place.
    ''' </summary>
    ''' <remarks>What is kept: a form's size, place and window state; the Text and Tag of a text box; the
    ''' chosen item of a combo box (its SelectedValue when the combo is bound, else its index); the
    ''' Checked state of check boxes, radio buttons and menu items; the chosen page of a tab control;
    ''' and the Tag of any other control, such as a grid, where the callers leave a Hashtable of
    ''' column weights, or a button.</remarks>
    Public Module Serialization

        ''' <summary>The root folder of the state files. The main window may point it elsewhere.</summary>
        Public Property SerializationFolder As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Telbebex")

        ''' <summary>The database the program works with, so each database keeps its own files.</summary>
        Public Property DatabaseName As String = String.Empty

        ''' <summary>The folder of the active user within the database folder.</summary>
        Public Property SerializationIndex As Integer

        ''' <summary>Writes the state of the given elements (a form and its controls) to fileName.</summary>
        Public Sub Save(ByVal fileName As String, ByVal ParamArray elements() As Object)
            Dim state As New Hashtable
            Dim position As Integer = 0
            For Each element As Object In elements
                Dim key As String = ElementKey(element, position)
                If key Is Nothing Then Continue For
                WriteElement(state, key, element)
                position += 1
            Next

            Dim filePath As String = GetFilePath(fileName)
            Directory.CreateDirectory(Path.GetDirectoryName(filePath))
            Using stream As New FileStream(filePath, FileMode.Create)
                Dim formatter As New BinaryFormatter
                formatter.Serialize(stream, state)
            End Using
        End Sub

        ''' <summary>
        ''' Puts back the state written by Save. A missing file leaves the elements as they are, and so
        ''' does an element that the file does not hold.
        ''' </summary>
        Public Sub Restore(ByVal fileName As String, ByVal ParamArray elements() As Object)
            Dim filePath As String = GetFilePath(fileName)
            If Not File.Exists(filePath) Then Exit Sub

            Dim state As Hashtable
            Using stream As New FileStream(filePath, FileMode.Open, FileAccess.Read)
                Dim formatter As New BinaryFormatter
                state = DirectCast(formatter.Deserialize(stream), Hashtable)
            End Using

            Dim position As Integer = 0
            For Each element As Object In elements
                Dim key As String = ElementKey(element, position)
                If key Is Nothing Then Continue For
                ReadElement(state, key, element)
                position += 1
            Next
        End Sub

        ''' <summary>Removes a state file written by Save.</summary>
        Public Sub Delete(ByVal fileName As String)
            Dim filePath As String = GetFilePath(fileName)
            If File.Exists(filePath) Then File.Delete(filePath)
        End Sub

        Private Function GetFilePath(ByVal fileName As String) As String
            Return Path.Combine(Path.Combine(Path.Combine(SerializationFolder, DatabaseName), CStr(SerializationIndex)), fileName)
        End Function

        ''' <summary>The name of a control, or its place among the controls; Nothing for any other value.</summary>
        Private Function ElementKey(ByVal element As Object, ByVal position As Integer) As String
            Dim name As String
            If TypeOf element Is Control Then
                name = DirectCast(element, Control).Name
            ElseIf TypeOf element Is Menu Then
                name = DirectCast(element, Menu).Name
            ElseIf TypeOf element Is ToolStripItem Then
                name = DirectCast(element, ToolStripItem).Name
            Else
                Return Nothing
            End If
            Return If(String.IsNullOrEmpty(name), "#" & position, name)
        End Function

        Private Sub WriteElement(ByVal state As Hashtable, ByVal key As String, ByVal element As Object)
            If TypeOf element Is Form Then
                Dim form As Form = DirectCast(element, Form)
                ' A maximized or minimized form keeps the size and place it had before.
                Dim bounds As Rectangle = If(form.WindowState = FormWindowState.Normal, form.Bounds, form.RestoreBounds)
                state(key & ".Bounds") = bounds
                If form.WindowState <> FormWindowState.Minimized Then state(key & ".WindowState") = form.WindowState
            ElseIf TypeOf element Is ComboBox Then
                Dim combo As ComboBox = DirectCast(element, ComboBox)
                If combo.DataSource IsNot Nothing AndAlso Not String.IsNullOrEmpty(combo.ValueMember) AndAlso
                        CanBeWritten(combo.SelectedValue) Then
                    state(key & ".SelectedValue") = combo.SelectedValue
                Else
                    state(key & ".SelectedIndex") = combo.SelectedIndex
                End If
            ElseIf TypeOf element Is TextBoxBase Then
                state(key & ".Text") = DirectCast(element, TextBoxBase).Text
                ' A date box shows its date in Text and holds it in Tag, where the forms read it.
                If CanBeWritten(DirectCast(element, TextBoxBase).Tag) Then state(key & ".Tag") = DirectCast(element, TextBoxBase).Tag
            ElseIf TypeOf element Is CheckBox Then
                state(key & ".Checked") = DirectCast(element, CheckBox).Checked
            ElseIf TypeOf element Is RadioButton Then
                state(key & ".Checked") = DirectCast(element, RadioButton).Checked
            ElseIf TypeOf element Is MenuItem Then
                state(key & ".Checked") = DirectCast(element, MenuItem).Checked
            ElseIf TypeOf element Is ToolStripMenuItem Then
                state(key & ".Checked") = DirectCast(element, ToolStripMenuItem).Checked
            ElseIf TypeOf element Is TabControl Then
                state(key & ".SelectedIndex") = DirectCast(element, TabControl).SelectedIndex
            ElseIf TypeOf element Is Control Then
                Dim tag As Object = DirectCast(element, Control).Tag
                If CanBeWritten(tag) Then state(key & ".Tag") = tag
            End If
        End Sub

        ''' <summary>Whether a value can go into the file; a Tag that holds something else is left out.</summary>
        Private Function CanBeWritten(ByVal value As Object) As Boolean
            If value Is Nothing OrElse Not value.GetType().IsSerializable Then Return False
            Try
                Using stream As New MemoryStream
                    Dim formatter As New BinaryFormatter
                    formatter.Serialize(stream, value)
                End Using
                Return True
            Catch ex As Runtime.Serialization.SerializationException
                Return False
            End Try
        End Function

        Private Sub ReadElement(ByVal state As Hashtable, ByVal key As String, ByVal element As Object)
            If TypeOf element Is Form Then
                Dim form As Form = DirectCast(element, Form)
                If state.ContainsKey(key & ".Bounds") Then
                    form.StartPosition = FormStartPosition.Manual
                    form.Bounds = DirectCast(state(key & ".Bounds"), Rectangle)
                End If
                If state.ContainsKey(key & ".WindowState") Then form.WindowState = DirectCast(state(key & ".WindowState"), FormWindowState)
            ElseIf TypeOf element Is ComboBox Then
                Dim combo As ComboBox = DirectCast(element, ComboBox)
                If state.ContainsKey(key & ".SelectedValue") Then
                    combo.SelectedValue = state(key & ".SelectedValue")
                ElseIf state.ContainsKey(key & ".SelectedIndex") Then
                    Dim index As Integer = CInt(state(key & ".SelectedIndex"))
                    ' The list may have become shorter since the state was saved.
                    If index < combo.Items.Count Then combo.SelectedIndex = index
                End If
            ElseIf TypeOf element Is TextBoxBase Then
                If state.ContainsKey(key & ".Text") Then DirectCast(element, TextBoxBase).Text = CStr(state(key & ".Text"))
                If state.ContainsKey(key & ".Tag") Then DirectCast(element, TextBoxBase).Tag = state(key & ".Tag")
            ElseIf TypeOf element Is CheckBox Then
                If state.ContainsKey(key & ".Checked") Then DirectCast(element, CheckBox).Checked = CBool(state(key & ".Checked"))
            ElseIf TypeOf element Is RadioButton Then
                If state.ContainsKey(key & ".Checked") Then DirectCast(element, RadioButton).Checked = CBool(state(key & ".Checked"))
            ElseIf TypeOf element Is MenuItem Then
                If state.ContainsKey(key & ".Checked") Then DirectCast(element, MenuItem).Checked = CBool(state(key & ".Checked"))
            ElseIf TypeOf element Is ToolStripMenuItem Then
                If state.ContainsKey(key & ".Checked") Then DirectCast(element, ToolStripMenuItem).Checked = CBool(state(key & ".Checked"))
            ElseIf TypeOf element Is TabControl Then
                Dim tabs As TabControl = DirectCast(element, TabControl)
                If state.ContainsKey(key & ".SelectedIndex") Then
                    Dim index As Integer = CInt(state(key & ".SelectedIndex"))
                    If index < tabs.TabCount Then tabs.SelectedIndex = index
                End If
            ElseIf TypeOf element Is Control Then
                If state.ContainsKey(key & ".Tag") Then DirectCast(element, Control).Tag = state(key & ".Tag")
            End If
        End Sub

    End Module

End Namespace
