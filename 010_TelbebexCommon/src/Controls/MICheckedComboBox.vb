Namespace Controls

    ''' <summary>
    ''' A combo box whose list has a check box at each item. The box shows the checked items joined
    ''' by ValueSeparator. A change of the checks made by the user raises SelectedIndexChanged and
    ''' sets IsSelectedValueChanged.
    ''' </summary>
    Public Class MICheckedComboBox
        Inherits ComboBox

        Private ReadOnly m_list As New CheckedListBox() With {.BorderStyle = BorderStyle.None, .IntegralHeight = False}
        Private ReadOnly m_dropDown As New ToolStripDropDown() With {.Padding = Padding.Empty, .AutoClose = True}
        Private ReadOnly m_checked As New List(Of Object)
        Private m_valueSeparator As String = ", "
        Private m_filling As Boolean

        Public Sub New()
            Dim host As New ToolStripControlHost(m_list) With {.Padding = Padding.Empty, .Margin = Padding.Empty, .AutoSize = False}
            m_dropDown.Items.Add(host)
            AddHandler m_list.ItemCheck, AddressOf List_ItemCheck
        End Sub

        ''' <summary>A click on an item checks it at once (as in CheckedListBox).</summary>
        Public Property CheckOnClick As Boolean
            Get
                Return m_list.CheckOnClick
            End Get
            Set(ByVal value As Boolean)
                m_list.CheckOnClick = value
            End Set
        End Property

        ''' <summary>The text between the checked items shown in the box.</summary>
        Public Property ValueSeparator As String
            Get
                Return m_valueSeparator
            End Get
            Set(ByVal value As String)
                m_valueSeparator = value
                ShowChecked()
            End Set
        End Property

        ''' <summary>Whether the user has changed the checks.</summary>
        Public Property IsSelectedValueChanged As Boolean

        ''' <summary>The checked items, in the order of the list.</summary>
        Public ReadOnly Property CheckedItems As Object()
            Get
                Return Items.Cast(Of Object)().Where(Function(item) m_checked.Contains(item)).ToArray()
            End Get
        End Property

        ''' <summary>
        ''' Checks or unchecks an item. A change made from the code (initial) is not counted as a
        ''' change of the user.
        ''' </summary>
        Public Sub SetItemChecked(ByVal index As Integer, ByVal isChecked As Boolean, Optional ByVal initial As Boolean = False)
            Dim item As Object = Items(index)
            If isChecked Then
                If Not m_checked.Contains(item) Then m_checked.Add(item)
            Else
                m_checked.Remove(item)
            End If
            ShowChecked()
            If Not initial Then CheckedChanged()
        End Sub

        Private Sub CheckedChanged()
            IsSelectedValueChanged = True
            OnSelectedIndexChanged(EventArgs.Empty)
        End Sub

        Private Sub ShowChecked()
            Text = String.Join(m_valueSeparator, CheckedItems.Select(Function(item) GetItemText(item)))
        End Sub

        Protected Overrides Sub OnDropDown(ByVal e As EventArgs)
            MyBase.OnDropDown(e)
            m_filling = True
            m_list.Items.Clear()
            For Each item As Object In Items
                m_list.Items.Add(GetItemText(item), m_checked.Contains(item))
            Next
            m_filling = False
            Dim rows As Integer = Math.Max(1, Math.Min(Items.Count, MaxDropDownItems))
            m_list.Size = New Size(Width, rows * m_list.ItemHeight + 4)
            m_dropDown.Items(0).Size = m_list.Size
            BeginInvoke(New MethodInvoker(Sub()
                                              DroppedDown = False
                                              m_dropDown.Show(Me, New Point(0, Height))
                                          End Sub))
        End Sub

        Private Sub List_ItemCheck(ByVal sender As Object, ByVal e As ItemCheckEventArgs)
            If m_filling Then Return
            Dim item As Object = Items(e.Index)
            If e.NewValue = CheckState.Checked Then
                If Not m_checked.Contains(item) Then m_checked.Add(item)
            Else
                m_checked.Remove(item)
            End If
            ShowChecked()
            CheckedChanged()
        End Sub

        Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
            ' The text shows the checks; it is not typed.
            e.Handled = True
            MyBase.OnKeyPress(e)
        End Sub
    End Class

End Namespace
