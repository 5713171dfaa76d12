''' <summary>
''' Provides a spinning loading indicator, a grid cell and column that draw a recognition status as
''' a colored dot, and plain property classes for document, accounting and uploaded-file data.
''' LoadingCircle keeps a rotation angle that its timer advances and its paint routine reads, so
''' each tick redraws twelve fading dots one slot further round. StatusDataGridViewColumn installs
''' StatusDataGridViewCell as its template, so every cell in that column paints its
''' RecognitionStatus value as a haloed dot instead of text. The data classes hold no logic and keep
''' most amounts and quantities as strings.
''' </summary>
Public Class LoadingCircle
    Inherits Control

    ''' <summary>
    ''' Rotation in degrees, kept in 0 to 330 by the tick handler and read by OnPaint as the
    ''' position of the darkest dot.
    ''' </summary>
    Private angle As Single = 0
    Private WithEvents animationTimer As Timer

    Public Sub New()
        ' Enable double buffering to reduce flicker
        SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
        SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        SetStyle(ControlStyles.UserPaint, True)
        BackColor = Color.Transparent
        DoubleBuffered = True

        ' Initialize and start the animation timer
        animationTimer = New Timer()
        ' At 50 ms per tick and 30 degrees per step, the pattern completes a full turn every 12
        ' ticks, about 600 ms.
        animationTimer.Interval = 50 ' Adjust speed as needed (in milliseconds)
        animationTimer.Start()
    End Sub

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)
        Dim g As Graphics = e.Graphics
        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

        ' Calculate the center of the control
        Dim radius As Integer = CInt(Math.Min(Width, Height) / 2) - 10
        ' Example: a 100x80 control gives radius 80/2 - 10 = 30 and center (50,40), so dot centers
        ' sit 30 px out and the 10 px dots stay inside the bounds.
        Dim center As New Point(CInt(Width / 2), CInt(Height / 2))
        Dim circleRect As New Rectangle(center.X - radius, center.Y - radius, radius * 2, radius * 2)

        ' Draw small circles with varying opacity
        For i As Integer = 0 To 11
            ' Opacity falls from 255 at i = 0 to CInt(255 * 1 / 12) = 21 at i = 11, giving the
            ' fading tail behind the leading dot.
            Dim alpha As Integer = CInt(255 * (12 - i) / 12)
            Using brush As New SolidBrush(Color.FromArgb(alpha, Color.Black))
                ' Twelve dots at 30 degree spacing cover the full circle, and adding angle rotates
                ' the whole ring.
                Dim smallCircleAngle As Single = angle + (i * 30)
                Dim smallX As Integer = center.X + CInt(radius * Math.Cos(smallCircleAngle * Math.PI / 180))
                Dim smallY As Integer = center.Y + CInt(radius * Math.Sin(smallCircleAngle * Math.PI / 180))
                ' Offsets of 5 center each 10 px dot on its computed point.
                g.FillEllipse(brush, smallX - 5, smallY - 5, 10, 10)
            End Using
        Next
    End Sub

    Private Sub OnAnimationTimerTick(sender As Object, e As EventArgs) Handles animationTimer.Tick
        ' Update the angle and invalidate the control to trigger repaint
        angle += 30
        ' Angle steps by exactly one dot spacing, so wrapping at 360 keeps the value small without
        ' a visible jump.
        If angle >= 360 Then
            angle = 0
        End If
        Invalidate() ' Force a repaint
    End Sub


End Class

#Region "Recognize Status Cell And Column"

Public Class StatusDataGridViewCell
    Inherits DataGridViewTextBoxCell

    Public Sub New()
        MyBase.New()
    End Sub


    ''' <summary>
    ''' Draws the cell background and borders first, then overlays a status dot sized from the
    ''' cell's shorter side.
    ''' </summary>
    Protected Overrides Sub Paint(ByVal graphics As Graphics, ByVal clipBounds As Rectangle, ByVal cellBounds As Rectangle, ByVal rowIndex As Integer, ByVal elementState As DataGridViewElementStates, ByVal value As Object, ByVal formattedValue As Object, ByVal errorText As String, ByVal cellStyle As DataGridViewCellStyle, ByVal advancedBorderStyle As DataGridViewAdvancedBorderStyle, ByVal paintParts As DataGridViewPaintParts)
        ' Value and formatted value are passed as Nothing so the base paint draws no text under
        ' the dot.
        MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, elementState, Nothing, Nothing, errorText, cellStyle, advancedBorderStyle, paintParts)

        If Not IsNothing(value) AndAlso TypeOf value Is RecognitionStatus Then
            Dim status = CType(value, RecognitionStatus)

            Dim cellColor As Color

            Select Case status
                Case RecognitionStatus.Recognized
                    cellColor = Color.Blue
                Case RecognitionStatus.RecognizedAndFound
                    cellColor = Color.Green
                Case RecognitionStatus.RecognizedButNotFound
                    cellColor = Color.Orange
                Case RecognitionStatus.NotRecognized
                    cellColor = Color.Red
                Case Else
                    ' A value outside the four handled statuses takes the cell's back color, so
                    ' the dot blends into the background.
                    cellColor = cellStyle.BackColor
            End Select

            ' Despite the name this is a diameter: a 100x22 cell gives 22 - 10 = 12 px.
            Dim shadowSideRadius = Math.Min(cellBounds.Width, cellBounds.Height) - 10

            ' Centers the dot: for that 100x22 cell the left is X + (100 - 12) / 2 = X + 44 and
            ' the top is Y + 5.
            Dim shadowLeft = CInt(cellBounds.X + (cellBounds.Width - shadowSideRadius) / 2)
            Dim shadowTop = CInt(cellBounds.Y + (cellBounds.Height - shadowSideRadius) / 2)

            Dim shadowColor = Color.FromArgb(50, cellColor)

            ' The halo is 4 px wider and shifted 2 px up and left, leaving a 2 px ring of the same
            ' color at alpha 50 around the solid dot.
            Dim side = shadowSideRadius + 4
            Dim left = shadowLeft - 2
            Dim top = shadowTop - 2

            Using brush As New SolidBrush(shadowColor)
                graphics.FillEllipse(brush, left, top, side, side)
            End Using

            Using brush As New SolidBrush(cellColor)
                graphics.FillEllipse(brush, shadowLeft, shadowTop, shadowSideRadius, shadowSideRadius)
            End Using

        End If
    End Sub

End Class

Public Class StatusDataGridViewColumn
    Inherits Telbebex.Controls.MIDataGridViewTextBoxColumn
    Public Sub New()
        ' Every new cell in this column is cloned from this template, so it paints with the status
        ' dot.
        CellTemplate = New StatusDataGridViewCell()
    End Sub
End Class

#End Region

#Region "Esend Dtos"

''' <summary>
''' Quantity, amounts and VAT values are strings, so callers must parse them before any arithmetic.
''' </summary>
Public Class Documentdetail
    Public Property ServiceGood As Servicegood
    Public Property Qtty As String
    Public Property Amount As String
    Public Property Reference As String
    Public Property Measure As String
    Public Property VatAmount As String
    Public Property TotalVatAmount As String
End Class

Public Class Servicegood
    Public Property Name As String
    Public Property Code As String
    Public Property Price As String
    Public Property FixPrice As String
    Public Property EcoTax As String
    Public Property Measure As String
    Public Property Barcode As String
    Public Property Reference As Object
    Public Property VatRate As String
    Public Property UploadedBy As String
    Public Property DownloadedBy As List(Of Object)
    Public Property VatTermId As Object
End Class

Public Class Accounting
    Public Property Id As Integer
    Public Property Number As Object
    Public Property AccountingDate As Object
    Public Property ViesMonth As Object
    Public Property DueDate As Object
    Public Property Term As Object
    Public Property Reference As Object
    Public Property OptionalReference As Object
    Public Property Vies As Object
    Public Property AccountingDetails As List(Of Accountingdetail)
    Public Property Company As Object
    Public Property Document As Object
End Class
Public Class Accountingdetail
    Public Property VatTermId As String
    Public Property Direction As String
    Public Property Amount As String
    Public Property AccountNumber As String
    Public Property VatTerm As String
    Public Property AccountingMaterialDetail As Object
    Public Property AccountingCurrencyDetail As Object
End Class

#End Region

#Region "File Upload"

Public Class LastFileDto
    Public Property id As Integer
    Public Property fileName As String
    Public Property partnerName As String
    Public Property extension As String
    Public Property fileSize As String
    Public Property dataFiles As String
    Public Property uploadDate As DateTime
    Public Property companyId As Integer
    Public Property senderEmail As String
    Public Property uploadedFileAdditionalData As UploadedFileAdditionalData
End Class

''' <summary>
''' Carries only identifiers and a numeric status code for changing the state of an uploaded file.
''' </summary>
Public Class UpdateFileRequest
    Public Property companyId As Integer
    Public Property fileId As Integer
    Public Property fileStatus As Integer
End Class

Public Class UploadedFileAdditionalData
    Public Property id As Integer
    Public Property description As String
    Public Property documentTypeId As Integer
    Public Property paymentTypeId As Integer
End Class

#End Region
