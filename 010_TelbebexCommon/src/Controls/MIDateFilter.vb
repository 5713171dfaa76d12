Imports System.Globalization

Namespace Controls

    ''' <summary>The periods of MIDateFilter, in the order of its list (DateRangeSelectedIndex).</summary>
    Public Enum TFilterByDateOption
        ''' <summary>No date limits.</summary>
        AllDates = 0
        Today = 1
        ThisWeek = 2
        ThisMonth = 3
        ThisYear = 4
        ''' <summary>The dates chosen in the two date boxes.</summary>
        ByChosenRange = 5
    End Enum

    ''' <summary>
    ''' The date filter of the lists: a period (all, today, this week, month or year, or a range of
    ''' chosen dates) and the two dates it stands for. DateFilterChanged is raised when the period
    ''' or a chosen date changes; the lists then read FormattedDateFrom and FormattedDateTo, which
    ''' are Nothing where the period sets no limit.
    ''' </summary>
    Public Class MIDateFilter
        Inherits UserControl

        Public Event DateFilterChanged As EventHandler

        Private Const DateFormatFrom As String = "yyyy-MM-dd 00:00:00"
        Private Const DateFormatTo As String = "yyyy-MM-dd 23:59:59"

        Private ReadOnly m_grpFilter As New GroupBox()
        Private ReadOnly m_lblPeriod As New Label() With {.Text = "Period", .AutoSize = False, .TextAlign = ContentAlignment.MiddleLeft}
        Private ReadOnly m_cmbPeriod As New ComboBox() With {.DropDownStyle = ComboBoxStyle.DropDownList}
        Private ReadOnly m_lblDate As New Label() With {.Text = "Date", .AutoSize = False, .TextAlign = ContentAlignment.MiddleLeft}
        Private ReadOnly m_dtpFrom As New DateTimePicker() With {.Format = DateTimePickerFormat.Short}
        Private ReadOnly m_dtpTo As New DateTimePicker() With {.Format = DateTimePickerFormat.Short}
        Private m_dateFrom As Date
        Private m_dateTo As Date
        Private m_isSidePanel As Boolean
        Private m_updating As Boolean

        Public Sub New()
            m_cmbPeriod.Items.AddRange(New Object() {"All", "Today", "This week", "This month", "This year", "Chosen dates"})
            m_grpFilter.Controls.AddRange(New Control() {m_lblPeriod, m_cmbPeriod, m_lblDate, m_dtpFrom, m_dtpTo})
            Controls.Add(m_grpFilter)
            Size = New Size(480, 65)
            m_grpFilter.Bounds = ClientRectangle
            m_grpFilter.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
            AddHandler m_cmbPeriod.SelectedIndexChanged, AddressOf Period_SelectedIndexChanged
            AddHandler m_dtpFrom.ValueChanged, AddressOf Date_ValueChanged
            AddHandler m_dtpTo.ValueChanged, AddressOf Date_ValueChanged
            EnableDates()
            LayoutFilter()
        End Sub

#Region "Parts"

        Public ReadOnly Property MyGrpFilter As GroupBox
            Get
                Return m_grpFilter
            End Get
        End Property

        Public ReadOnly Property LabelPeriod As Label
            Get
                Return m_lblPeriod
            End Get
        End Property

        Public ReadOnly Property MyCmbPeriod As ComboBox
            Get
                Return m_cmbPeriod
            End Get
        End Property

        ''' <summary>The one label of the two date boxes.</summary>
        Public ReadOnly Property LabelDate As Label
            Get
                Return m_lblDate
            End Get
        End Property

        Public ReadOnly Property DateFrom_Object As DateTimePicker
            Get
                Return m_dtpFrom
            End Get
        End Property

        Public ReadOnly Property DateTo_Object As DateTimePicker
            Get
                Return m_dtpTo
            End Get
        End Property

        ''' <summary>Lays the parts out one under another, for a narrow side panel.</summary>
        Public Property isSidePanel As Boolean
            Get
                Return m_isSidePanel
            End Get
            Set(ByVal value As Boolean)
                m_isSidePanel = value
                LayoutFilter()
            End Set
        End Property

#End Region

#Region "Period and dates"

        Public Property DateRangeSelectedIndex As Integer
            Get
                Return m_cmbPeriod.SelectedIndex
            End Get
            Set(ByVal value As Integer)
                m_cmbPeriod.SelectedIndex = value
            End Set
        End Property

        ''' <summary>The chosen period; Nothing while none is chosen.</summary>
        Public ReadOnly Property SelectedDateRange As TFilterByDateOption?
            Get
                If m_cmbPeriod.SelectedIndex < 0 Then Return Nothing
                Return CType(m_cmbPeriod.SelectedIndex, TFilterByDateOption)
            End Get
        End Property

        ''' <summary>The first day of the period; Nothing (Date.MinValue) for none.</summary>
        Public Property DateFrom As Date
            Get
                Return m_dateFrom
            End Get
            Set(ByVal value As Date)
                m_dateFrom = value.Date
                ShowDate(m_dtpFrom, m_dateFrom)
            End Set
        End Property

        ''' <summary>The last day of the period; Nothing (Date.MinValue) for none.</summary>
        Public Property DateTo As Date
            Get
                Return m_dateTo
            End Get
            Set(ByVal value As Date)
                m_dateTo = value.Date
                ShowDate(m_dtpTo, m_dateTo)
            End Set
        End Property

        ''' <summary>The start of DateFrom as SQL text (yyyy-MM-dd 00:00:00), or Nothing for no limit.</summary>
        Public ReadOnly Property FormattedDateFrom As String
            Get
                If Not HasLimits() OrElse m_dateFrom = Date.MinValue Then Return Nothing
                Return m_dateFrom.ToString(DateFormatFrom, CultureInfo.InvariantCulture)
            End Get
        End Property

        ''' <summary>The end of DateTo as SQL text (yyyy-MM-dd 23:59:59), or Nothing for no limit.</summary>
        Public ReadOnly Property FormattedDateTo As String
            Get
                If Not HasLimits() OrElse m_dateTo = Date.MinValue Then Return Nothing
                Return m_dateTo.ToString(DateFormatTo, CultureInfo.InvariantCulture)
            End Get
        End Property

        Private Function HasLimits() As Boolean
            Return m_cmbPeriod.SelectedIndex > TFilterByDateOption.AllDates
        End Function

        Private Sub Period_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
            Dim today As Date = Date.Today
            m_updating = True
            Try
                Select Case SelectedDateRange
                    Case TFilterByDateOption.Today
                        DateFrom = today
                        DateTo = today
                    Case TFilterByDateOption.ThisWeek
                        ' Weeks begin on Monday.
                        DateFrom = today.AddDays(-((CInt(today.DayOfWeek) + 6) Mod 7))
                        DateTo = DateFrom.AddDays(6)
                    Case TFilterByDateOption.ThisMonth
                        DateFrom = New Date(today.Year, today.Month, 1)
                        DateTo = DateFrom.AddMonths(1).AddDays(-1)
                    Case TFilterByDateOption.ThisYear
                        DateFrom = New Date(today.Year, 1, 1)
                        DateTo = New Date(today.Year, 12, 31)
                    Case TFilterByDateOption.ByChosenRange
                        ' The dates stay as they were, for the user to change.
                        If m_dateFrom = Date.MinValue Then DateFrom = today
                        If m_dateTo = Date.MinValue Then DateTo = today
                End Select
            Finally
                m_updating = False
            End Try
            EnableDates()
            OnDateFilterChanged(EventArgs.Empty)
        End Sub

        Private Sub Date_ValueChanged(ByVal sender As Object, ByVal e As EventArgs)
            If m_updating Then Return
            If sender Is m_dtpFrom Then m_dateFrom = m_dtpFrom.Value.Date Else m_dateTo = m_dtpTo.Value.Date
            If m_cmbPeriod.SelectedIndex = TFilterByDateOption.ByChosenRange Then OnDateFilterChanged(EventArgs.Empty)
        End Sub

        Protected Overridable Sub OnDateFilterChanged(ByVal e As EventArgs)
            RaiseEvent DateFilterChanged(Me, e)
        End Sub

        ''' <summary>Only a range of chosen dates is typed in the date boxes.</summary>
        Private Sub EnableDates()
            Dim chosen As Boolean = m_cmbPeriod.SelectedIndex = TFilterByDateOption.ByChosenRange
            m_dtpFrom.Enabled = chosen
            m_dtpTo.Enabled = chosen
        End Sub

        Private Sub ShowDate(ByVal picker As DateTimePicker, ByVal value As Date)
            Dim wasUpdating As Boolean = m_updating
            m_updating = True
            Try
                If value < picker.MinDate Then value = Date.Today
                If value > picker.MaxDate Then value = picker.MaxDate
                picker.Value = value
            Finally
                m_updating = wasUpdating
            End Try
        End Sub

#End Region

        ''' <summary>
        ''' The period on the first line and the dates on the second; in a side panel each part on a
        ''' line of its own. The fields then follow the width of the filter.
        ''' </summary>
        Private Sub LayoutFilter()
            Const labelWidth As Integer = 70, gap As Integer = 6, lineHeight As Integer = 21
            Dim top As Integer = 15
            Dim width As Integer = Math.Max(m_grpFilter.ClientSize.Width - 2 * gap, 3 * labelWidth)
            If m_isSidePanel Then
                Dim parts As Control() = {m_lblPeriod, m_cmbPeriod, m_lblDate, m_dtpFrom, m_dtpTo}
                For Each part As Control In parts
                    part.SetBounds(gap, top, width, lineHeight)
                    part.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
                    top += lineHeight + 3
                Next
            Else
                Dim fieldsLeft As Integer = gap + labelWidth
                Dim fieldWidth As Integer = width - labelWidth
                m_lblPeriod.SetBounds(gap, top, labelWidth, lineHeight)
                m_cmbPeriod.SetBounds(fieldsLeft, top, fieldWidth, lineHeight)
                top += lineHeight + 3
                m_lblDate.SetBounds(gap, top, labelWidth, lineHeight)
                m_dtpFrom.SetBounds(fieldsLeft, top, (fieldWidth - gap) \ 2, lineHeight)
                m_dtpTo.SetBounds(m_dtpFrom.Right + gap, top, (fieldWidth - gap) \ 2, lineHeight)
                m_lblPeriod.Anchor = AnchorStyles.Top Or AnchorStyles.Left
                m_lblDate.Anchor = AnchorStyles.Top Or AnchorStyles.Left
                m_cmbPeriod.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
                m_dtpFrom.Anchor = AnchorStyles.Top Or AnchorStyles.Left
                m_dtpTo.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
            End If
        End Sub
    End Class

End Namespace
