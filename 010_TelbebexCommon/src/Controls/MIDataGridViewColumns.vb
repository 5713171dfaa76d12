Imports System.Globalization

Namespace Controls

    ''' <summary>The choice made in the combo box of a ComboBoxCell.</summary>
    Public Class ComboBoxEventArgs
        Inherits EventArgs

        Public Sub New(ByVal comboItem As String, ByVal comboValue As Object)
            Me.ComboItem = comboItem
            Me.ComboValue = comboValue
        End Sub

        ''' <summary>The text of the chosen item.</summary>
        Public ReadOnly Property ComboItem As String
        ''' <summary>The value of the chosen item (by ValueMember, else the item itself).</summary>
        Public ReadOnly Property ComboValue As Object
    End Class

    ''' <summary>
    ''' A text column of the program's grids. A numbers column (New(True)) takes digits and one
    ''' decimal separator in its cells, no separator when IsWholeNumber is set, and with
    ''' PerformCalculation also a sum such as 2*3.5+1, which is worked out when the cell is left.
    ''' </summary>
    Public Class MIDataGridViewTextBoxColumn
        Inherits DataGridViewTextBoxColumn

        Public Sub New()
            MyBase.New()
            CellTemplate = New TextBoxCell()
        End Sub

        Public Sub New(ByVal numbersOnly As Boolean)
            Me.New()
            Me.NumbersOnly = numbersOnly
        End Sub

        Public Property NumbersOnly As Boolean
        Public Property IsWholeNumber As Boolean
        Public Property PerformCalculation As Boolean
        ''' <summary>Marks a column whose text the user may fill freely (such as a note).</summary>
        Public Property IsCustomizable As Boolean

        Public Overrides Function Clone() As Object
            Dim column As MIDataGridViewTextBoxColumn = DirectCast(MyBase.Clone(), MIDataGridViewTextBoxColumn)
            column.NumbersOnly = NumbersOnly
            column.IsWholeNumber = IsWholeNumber
            column.PerformCalculation = PerformCalculation
            column.IsCustomizable = IsCustomizable
            ' A header cell of its own, as under .NET (Mono's clone shares it: the copy's header text was the original's too).
            column.HeaderCell = DirectCast(HeaderCell.Clone(), DataGridViewColumnHeaderCell)
            Return column
        End Function
    End Class

    ''' <summary>The text column of the item (name) of an operation row.</summary>
    Public Class MIDataGridViewOperationsTextBoxColumn
        Inherits MIDataGridViewTextBoxColumn

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal maxInputLength As Integer)
            MyBase.New()
            Me.MaxInputLength = maxInputLength
        End Sub
    End Class

    ''' <summary>A column of dates, shown as short dates.</summary>
    Public Class MIDataGridViewDateTextBoxColumn
        Inherits MIDataGridViewTextBoxColumn

        Public Sub New()
            MyBase.New()
            DefaultCellStyle.Format = "d"
        End Sub
    End Class

    ''' <summary>The combo box column of an operation row (measure, currency, VAT).</summary>
    Public Class MIDataGridViewOperationsComboBoxColumn
        Inherits DataGridViewComboBoxColumn

        Public Sub New()
            MyBase.New()
            CellTemplate = New ComboBoxCell()
        End Sub
    End Class

    ''' <summary>
    ''' The text cell of the program's grids. Keys pressed while it is edited are raised as
    ''' OwnKeyDown, with the editing text box as the sender.
    ''' </summary>
    Public Class TextBoxCell
        Inherits DataGridViewTextBoxCell

        Public Event OwnKeyDown As KeyEventHandler

        Public Overrides ReadOnly Property EditType As Type
            Get
                Return GetType(TextBoxCellEditingControl)
            End Get
        End Property

        Friend Sub RaiseOwnKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
            RaiseEvent OwnKeyDown(sender, e)
        End Sub

        Public Overrides Function ParseFormattedValue(ByVal formattedValue As Object, ByVal cellStyle As DataGridViewCellStyle,
                                                      ByVal formattedValueTypeConverter As ComponentModel.TypeConverter,
                                                      ByVal valueTypeConverter As ComponentModel.TypeConverter) As Object
            Dim column As MIDataGridViewTextBoxColumn = TryCast(OwningColumn, MIDataGridViewTextBoxColumn)
            Dim text As String = TryCast(formattedValue, String)
            ' The cell's null text (an empty cell) is the source's null value, as WinForms reads it on .NET; Mono's base
            ' would parse it as a number and throw.
            If text IsNot Nothing AndAlso cellStyle IsNot Nothing AndAlso Object.Equals(text, cellStyle.NullValue) Then Return cellStyle.DataSourceNullValue
            If column IsNot Nothing AndAlso column.PerformCalculation AndAlso text IsNot Nothing AndAlso IsSum(text) Then
                Dim result As Object = New DataTable().Compute(text.Replace(","c, "."c), Nothing)
                formattedValue = Convert.ToString(Convert.ToDecimal(result, CultureInfo.InvariantCulture), CultureInfo.CurrentCulture)
            End If
            Return MyBase.ParseFormattedValue(formattedValue, cellStyle, formattedValueTypeConverter, valueTypeConverter)
        End Function

        ''' <summary>Whether the text is a sum to work out rather than a number (a leading sign aside).</summary>
        Private Shared Function IsSum(ByVal text As String) As Boolean
            Return text.Trim().TrimStart("-"c, "+"c).IndexOfAny("+-*/()".ToCharArray()) >= 0
        End Function
    End Class

    ''' <summary>The text box a TextBoxCell is edited in.</summary>
    Public Class TextBoxCellEditingControl
        Inherits DataGridViewTextBoxEditingControl

        Private ReadOnly Property CurrentCell As DataGridViewCell
            Get
                If EditingControlDataGridView Is Nothing Then Return Nothing
                Return EditingControlDataGridView.CurrentCell
            End Get
        End Property

        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            Dim cell As TextBoxCell = TryCast(CurrentCell, TextBoxCell)
            If cell IsNot Nothing Then cell.RaiseOwnKeyDown(Me, e)
            If Not e.Handled Then MyBase.OnKeyDown(e)
        End Sub

        Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
            MyBase.OnKeyPress(e)
            Dim cell As DataGridViewCell = CurrentCell
            Dim column As MIDataGridViewTextBoxColumn = If(cell Is Nothing, Nothing, TryCast(cell.OwningColumn, MIDataGridViewTextBoxColumn))
            If column Is Nothing OrElse Not (column.NumbersOnly OrElse column.PerformCalculation) Then Return
            Dim c As Char = e.KeyChar
            If Char.IsControl(c) OrElse Char.IsDigit(c) Then Return
            If column.PerformCalculation AndAlso "+-*/() .,".IndexOf(c) >= 0 Then Return
            If Not column.IsWholeNumber AndAlso (c = "."c OrElse c = ","c OrElse CStr(c) = CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator) Then
                Dim rest As String = Text.Remove(SelectionStart, SelectionLength)
                If rest.IndexOfAny(New Char() {"."c, ","c}) < 0 Then Return
            End If
            If c = "-"c AndAlso SelectionStart = 0 Then Return
            e.Handled = True
        End Sub
    End Class

    ''' <summary>
    ''' The combo box cell of the program's grids. A choice made in its combo box is raised as
    ''' SelectedIndexChanged with the text and value chosen. A value that is not in its list is
    ''' shown as it is.
    ''' </summary>
    Public Class ComboBoxCell
        Inherits DataGridViewComboBoxCell

        Public Event SelectedIndexChanged(ByVal sender As Object, ByVal e As ComboBoxEventArgs)

        Private m_initializing As Boolean

        Public Overrides Sub InitializeEditingControl(ByVal rowIndex As Integer, ByVal initialFormattedValue As Object,
                                                      ByVal dataGridViewCellStyle As DataGridViewCellStyle)
            m_initializing = True
            Try
                MyBase.InitializeEditingControl(rowIndex, initialFormattedValue, dataGridViewCellStyle)
            Finally
                m_initializing = False
            End Try
            ' The grid hands one combo box to each combo cell it edits: the handler finds the cell
            ' being edited when it runs.
            Dim combo As ComboBox = TryCast(DataGridView.EditingControl, ComboBox)
            If combo IsNot Nothing Then
                RemoveHandler combo.SelectedIndexChanged, AddressOf EditingControl_SelectedIndexChanged
                AddHandler combo.SelectedIndexChanged, AddressOf EditingControl_SelectedIndexChanged
            End If
        End Sub

        Private Shared Sub EditingControl_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
            Dim combo As ComboBox = DirectCast(sender, ComboBox)
            Dim editing As IDataGridViewEditingControl = TryCast(sender, IDataGridViewEditingControl)
            If editing Is Nothing OrElse editing.EditingControlDataGridView Is Nothing OrElse combo.SelectedIndex < 0 Then Return
            Dim cell As ComboBoxCell = TryCast(editing.EditingControlDataGridView.CurrentCell, ComboBoxCell)
            If cell Is Nothing OrElse cell.m_initializing Then Return
            Dim value As Object = If(String.IsNullOrEmpty(combo.ValueMember), combo.SelectedItem, combo.SelectedValue)
            cell.OnSelectedIndexChanged(New ComboBoxEventArgs(combo.GetItemText(combo.SelectedItem), value))
        End Sub

        Protected Overridable Sub OnSelectedIndexChanged(ByVal e As ComboBoxEventArgs)
            RaiseEvent SelectedIndexChanged(Me, e)
        End Sub

        Protected Overrides Function GetFormattedValue(ByVal value As Object, ByVal rowIndex As Integer, ByRef cellStyle As DataGridViewCellStyle,
                                                       ByVal valueTypeConverter As ComponentModel.TypeConverter,
                                                       ByVal formattedValueTypeConverter As ComponentModel.TypeConverter,
                                                       ByVal context As DataGridViewDataErrorContexts) As Object
            Try
                Return MyBase.GetFormattedValue(value, rowIndex, cellStyle, valueTypeConverter, formattedValueTypeConverter, context)
            Catch ex As ArgumentException
                ' The list is given to the cell only while it is edited (the forms set it when the
                ' cell is entered), so other rows show their value as text.
                Return If(value Is Nothing OrElse IsDBNull(value), String.Empty, value.ToString())
            End Try
        End Function
    End Class

End Namespace
