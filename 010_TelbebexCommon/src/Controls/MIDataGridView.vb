Namespace Controls

    ''' <summary>
    ''' The grid of the program's forms. Besides the plain DataGridView it raises OwnKeyDown for
    ''' the keys pressed in it (Enter too, which the plain grid keeps to itself), shows a context
    ''' menu on its column headers and keeps the settings of the program's grid look.
    ''' </summary>
    Public Class MIDataGridView
        Inherits DataGridView

        ''' <summary>
        ''' The kind of grid a form asks for (the names the forms use). The plain grid draws them
        ''' all alike.
        ''' </summary>
        Public Enum DataGridViewType
            Standard
            Standart
            Normal
            [Default]
            DefaultControl
            DefaultControlWithResize
            Simple
            Full
            All
            None
            [ReadOnly]
            List
            Selection
            Desktop
            Documents
            Operations
            dgvOperations
            OperPos
            Reports
            ReportsListTable
            DetachedView
            BindingSource
            ComboBoxDataGridView
            PartnerControl
            iTableType
            Bank
            TypeA
            TypeB
        End Enum

        ''' <summary>
        ''' A key pressed in the grid: any key while the grid has the focus, and Enter and Ctrl+F (the scale) also while a
        ''' cell is being edited (the editing text can then still be read from EditingControl).
        ''' </summary>
        Public Event OwnKeyDown As KeyEventHandler

        Private m_enterRaised As Boolean
        Private m_inDialogKey As Boolean

        Public Property Type As DataGridViewType
        Public Property IsActiveLinkColumns As Boolean
        ''' <summary>The columns shown as links, by name.</summary>
        Public Property LinkColumnsName As Dictionary(Of String, String)
        Public Property ReaderModeEnabled As Boolean
        Public Property IsBackgroundImage As Boolean
        Public Property BackgroundImageOpacity As Single

        ''' <summary>The menu shown on a right click on the column headers; an empty one until items are added.</summary>
        Public Property HeaderContextMenu As ContextMenuStrip
            Get
                If m_headerContextMenu Is Nothing Then m_headerContextMenu = New ContextMenuStrip()
                Return m_headerContextMenu
            End Get
            Set(ByVal value As ContextMenuStrip)
                m_headerContextMenu = value
            End Set
        End Property
        Private m_headerContextMenu As ContextMenuStrip

        Public ReadOnly Property IsHorizontalScrollBar As Boolean
            Get
                Return HorizontalScrollBar.Visible
            End Get
        End Property

        Public ReadOnly Property HorizontalScrollBarHeight As Integer
            Get
                Return HorizontalScrollBar.Height
            End Get
        End Property

        ''' <summary>Lets a form hand a dialog key (Enter, Tab ...) to the grid.</summary>
        Public Function ProcessDgvDialogKey(ByVal keyData As Keys) As Boolean
            Return ProcessDialogKey(keyData)
        End Function

        Protected Overridable Sub OnOwnKeyDown(ByVal e As KeyEventArgs)
            RaiseEvent OwnKeyDown(Me, e)
        End Sub

        ''' <summary>Called before the grid moves on from a row with Enter or Down.</summary>
        Protected Overridable Sub OnMovingToNextRow()
        End Sub

        ''' <summary>
        ''' Puts the current cell back on the row a key was pressed on: a change to the grid's list (an edit ended, a row
        ''' added) leaves it on the first row under Mono, and Enter or Down goes on from the row the user was on.
        ''' </summary>
        Private Sub ReturnToRow(ByVal row As Integer)
            If row > 0 AndAlso row < RowCount AndAlso CurrentCell IsNot Nothing AndAlso CurrentCell.RowIndex = 0 Then CurrentCell = Rows(row).Cells(CurrentCell.ColumnIndex)
        End Sub

        Protected Overrides Function ProcessDialogKey(ByVal keyData As Keys) As Boolean
            Dim row As Integer = If(CurrentCell Is Nothing, -1, CurrentCell.RowIndex)
            If (keyData And Keys.KeyCode) = Keys.Enter OrElse keyData = (Keys.Control Or Keys.F) Then
                Dim e As New KeyEventArgs(keyData)
                OnOwnKeyDown(e)
                m_enterRaised = True
                If e.Handled OrElse e.KeyCode = Keys.F Then Return True
            End If
            ReturnToRow(row)
            If keyData = Keys.Enter OrElse keyData = Keys.Down Then OnMovingToNextRow()
            ReturnToRow(row)
            m_inDialogKey = True
            Try
                Return MyBase.ProcessDialogKey(keyData)
            Finally
                m_inDialogKey = False
            End Try
        End Function

        Protected Overrides Function ProcessDataGridViewKey(ByVal e As KeyEventArgs) As Boolean
            If e.KeyData = Keys.Down AndAlso Not m_inDialogKey Then OnMovingToNextRow()
            Dim processed As Boolean = MyBase.ProcessDataGridViewKey(e)
            ' Escape ends an edit and leaves the focus with no control under Mono (F9 then reaches no form): the grid takes it.
            If e.KeyData = Keys.Escape AndAlso Not Focused Then Focus()
            Return processed
        End Function

        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            If e.KeyCode = Keys.Enter AndAlso m_enterRaised Then
                ' Already raised when the key went through ProcessDialogKey.
                m_enterRaised = False
            Else
                OnOwnKeyDown(e)
            End If
            If Not e.Handled Then MyBase.OnKeyDown(e)
        End Sub

        ''' <summary>A child rows grid (DataMember "Table.Relation") leaves a cell of a row its new parent row has not.</summary>
        Protected Overrides Sub OnCellLeave(ByVal e As DataGridViewCellEventArgs)
            If e.RowIndex < RowCount Then MyBase.OnCellLeave(e)
        End Sub

        ''' <summary>A read-only grid offers no new row to add (as under .NET), so Enter on its last row adds none.</summary>
        Protected Overrides Sub OnReadOnlyChanged(ByVal e As EventArgs)
            If [ReadOnly] Then AllowUserToAddRows = False
            MyBase.OnReadOnlyChanged(e)
        End Sub

        ''' <summary>A row header click makes its row the current one (in the current column), as under .NET.</summary>
        Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            Dim hit As HitTestInfo = HitTest(e.X, e.Y)
            If hit.Type = DataGridViewHitTestType.RowHeader AndAlso ModifierKeys = Keys.None AndAlso CurrentCell IsNot Nothing AndAlso CurrentCell.RowIndex <> hit.RowIndex Then
                CurrentCell = Rows(hit.RowIndex).Cells(CurrentCell.ColumnIndex)
            End If
        End Sub

        Protected Overrides Sub OnKeyUp(ByVal e As KeyEventArgs)
            m_enterRaised = False
            MyBase.OnKeyUp(e)
        End Sub

        ''' <summary>A right click on a column header shows the header menu (and does not sort); Mono raises no cell click for a header.</summary>
        Protected Overrides Sub OnColumnHeaderMouseClick(ByVal e As DataGridViewCellMouseEventArgs)
            If e.Button = MouseButtons.Right AndAlso HeaderContextMenu.Items.Count > 0 Then
                HeaderContextMenu.Show(Me, PointToClient(Cursor.Position))
            Else
                MyBase.OnColumnHeaderMouseClick(e)
            End If
        End Sub
    End Class

    ''' <summary>
    ''' The grid of the rows of an operation (document). When the user moves on from the last row
    ''' with Enter or Down while AllowNewRow is set, it raises AddNewRow, where the form adds the
    ''' next empty row; the forms set AllowNewRow once the last row holds an item.
    ''' </summary>
    Public Class MIDataGridViewOperations
        Inherits MIDataGridView

        Public Event AddNewRow As EventHandler

        Public Property AllowNewRow As Boolean

        Protected Overrides Sub OnMovingToNextRow()
            If Not AllowNewRow OrElse CurrentCell Is Nothing Then Return
            Dim lastRow As Integer = RowCount - If(NewRowIndex >= 0, 2, 1)
            If CurrentCell.RowIndex <> lastRow Then Return
            If IsCurrentCellInEditMode Then EndEdit()
            OnAddNewRow(EventArgs.Empty)
        End Sub

        Protected Overridable Sub OnAddNewRow(ByVal e As EventArgs)
            RaiseEvent AddNewRow(Me, e)
        End Sub
    End Class

End Namespace
