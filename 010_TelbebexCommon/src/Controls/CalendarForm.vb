Imports System.Globalization

Namespace Controls

    ''' <summary>A calendar that gives the date chosen in it.</summary>
    Public Class MICalendar
        Inherits MonthCalendar

        Public Sub New()
            MaxSelectionCount = 1
            ' Mono draws no day in a cell lower than a line of the font: at the default 8.25 pt the day grid was blank.
            Font = New Font(Font.FontFamily, 8.0!)
        End Sub

        ''' <summary>Drawn in English (month and day names) as the program's other texts; dates and the first day of the week (where a click finds its day) as the program's.</summary>
        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            Dim culture As CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
            Dim english As CultureInfo = CType(CultureInfo.GetCultureInfo("en-US").Clone(), CultureInfo)
            english.DateTimeFormat.ShortDatePattern = culture.DateTimeFormat.ShortDatePattern
            english.DateTimeFormat.FirstDayOfWeek = culture.DateTimeFormat.FirstDayOfWeek
            Threading.Thread.CurrentThread.CurrentCulture = english
            Try
                MyBase.OnPaint(e)
            Finally
                Threading.Thread.CurrentThread.CurrentCulture = culture
            End Try
        End Sub

        ''' <summary>The chosen date.</summary>
        Public ReadOnly Property [Date] As Date
            Get
                Return SelectionStart.Date
            End Get
        End Property

        ''' <summary>The chosen date as a short date in the date format of the program (CommonModule.SystemDTFI).</summary>
        Public ReadOnly Property SystemDate As String
            Get
                Return [Date].ToString("d", CultureInfo.CurrentCulture.DateTimeFormat)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The window where a date is chosen: a click on a day or OK (Enter) closes it with OK and the
    ''' date in MyCalendar; Cancel (Escape) closes it with Cancel.
    ''' </summary>
    Public Class CalendarForm
        Inherits Form

        Private ReadOnly m_calendar As New MICalendar()

        Public Sub New()
            FormBorderStyle = FormBorderStyle.FixedToolWindow
            StartPosition = FormStartPosition.CenterParent
            ShowInTaskbar = False
            MinimizeBox = False
            MaximizeBox = False
            m_calendar.Location = New Point(6, 6)
            Controls.Add(m_calendar)
            Dim ok As New Button() With {.Name = "btnOK", .Text = "OK", .DialogResult = System.Windows.Forms.DialogResult.OK, .Size = New Size(75, 23)}
            Dim cancel As New Button() With {.Name = "btnCancel", .Text = "Cancel", .DialogResult = System.Windows.Forms.DialogResult.Cancel, .Size = New Size(75, 23)}
            Dim buttonsTop As Integer = m_calendar.Bottom + 8
            ClientSize = New Size(Math.Max(m_calendar.Right + 6, 170), buttonsTop + 23 + 8)
            cancel.Location = New Point(ClientSize.Width - 6 - cancel.Width, buttonsTop)
            ok.Location = New Point(cancel.Left - 6 - ok.Width, buttonsTop)
            Controls.Add(ok)
            Controls.Add(cancel)
            AcceptButton = ok
            CancelButton = cancel
            AddHandler m_calendar.DateSelected, Sub(sender As Object, e As DateRangeEventArgs) DialogResult = System.Windows.Forms.DialogResult.OK
        End Sub

        Public ReadOnly Property MyCalendar As MICalendar
            Get
                Return m_calendar
            End Get
        End Property
    End Class

End Namespace
