Imports System.IO
Imports System.Resources

Namespace Resources

    ''' <summary>
    ''' The texts of the program, read from the resource file shipped with the library
    ''' (Resources/Dictionary.resx, English). A text is found by its key; a form's controls take the
    ''' texts whose keys are their names followed by ".Text" (or ".HeaderText" for grid columns).
    ''' </summary>
    Public Module Dictionary

        Private ReadOnly s_texts As Dictionary(Of String, String) = LoadTexts()

        ''' <summary>The text stored under key; a key the file does not hold is given back as it is.</summary>
        Public Function GetResource(ByVal key As String) As String
            Dim text As String = Nothing
            If key IsNot Nothing AndAlso s_texts.TryGetValue(key, text) Then Return text
            Return key
        End Function

        ''' <summary>The text stored under key, its {0}, {1}... filled with the values.</summary>
        Public Function GetResource(ByVal key As String, ByVal ParamArray values() As Object) As String
            Return Common.CommonModule.GetResStringWithParams(GetResource(key), values)
        End Function

        ''' <summary>
        ''' Sets the texts of a form and of everything on it that has a text in the file: controls,
        ''' menus, tool strip items and grid column headers. What has no text in the file keeps the text
        ''' of the designer. The Text of a box the user types or chooses in is data, not a caption, and
        ''' stays as it is.
        ''' </summary>
        Public Sub ApplyResources(ByVal control As Control)
            If Not (TypeOf control Is TextBoxBase OrElse TypeOf control Is ListControl OrElse
                    TypeOf control Is UpDownBase OrElse TypeOf control Is DateTimePicker) Then
                ApplyText(control.Name & ".Text", Sub(text) control.Text = text)
            End If

            If TypeOf control Is Form AndAlso DirectCast(control, Form).Menu IsNot Nothing Then
                ApplyMenu(DirectCast(control, Form).Menu)
            End If
            If control.ContextMenu IsNot Nothing Then ApplyMenu(control.ContextMenu)
            If control.ContextMenuStrip IsNot Nothing Then ApplyItems(control.ContextMenuStrip.Items)
            If TypeOf control Is ToolStrip Then ApplyItems(DirectCast(control, ToolStrip).Items)
            If TypeOf control Is DataGridView Then
                For Each column As DataGridViewColumn In DirectCast(control, DataGridView).Columns
                    Dim gridColumn As DataGridViewColumn = column
                    ApplyText(column.Name & ".HeaderText", Sub(text) gridColumn.HeaderText = text)
                Next
            End If

            For Each child As Control In control.Controls
                ApplyResources(child)
            Next
        End Sub

        Private Sub ApplyMenu(ByVal menu As Menu)
            For Each item As MenuItem In menu.MenuItems
                Dim menuItem As MenuItem = item
                ApplyText(item.Name & ".Text", Sub(text) menuItem.Text = text)
                ApplyMenu(item)
            Next
        End Sub

        Private Sub ApplyItems(ByVal items As ToolStripItemCollection)
            For Each item As ToolStripItem In items
                Dim stripItem As ToolStripItem = item
                ApplyText(item.Name & ".Text", Sub(text) stripItem.Text = text)
                If TypeOf item Is ToolStripDropDownItem Then ApplyItems(DirectCast(item, ToolStripDropDownItem).DropDownItems)
            Next
        End Sub

        Private Sub ApplyText(ByVal key As String, ByVal apply As Action(Of String))
            Dim text As String = Nothing
            If s_texts.TryGetValue(key, text) Then apply(text)
        End Sub

        Private Function LoadTexts() As Dictionary(Of String, String)
            Dim texts As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            Dim library As Reflection.Assembly = GetType(MILocalizableForm).Assembly
            For Each name As String In library.GetManifestResourceNames()
                If Not name.EndsWith("Dictionary.resources", StringComparison.OrdinalIgnoreCase) Then Continue For
                Using stream As Stream = library.GetManifestResourceStream(name), reader As New ResourceReader(stream)
                    For Each entry As DictionaryEntry In reader
                        texts(CStr(entry.Key)) = CStr(entry.Value)
                    Next
                End Using
            Next
            Return texts
        End Function

    End Module

End Namespace
