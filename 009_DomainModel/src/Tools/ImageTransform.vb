' Scales an image down to fit within WebCommon.ImageWidth by WebCommon.ImageHeight while keeping
' its aspect ratio. An image already within both bounds is returned as the same object, unscaled.
Imports System
Imports System.Drawing
Imports System.Drawing.Imaging
Imports Microsoft.VisualBasic

Namespace Tools
Public Class ImageTransform

    Public Function GetImageThumbnail(ByVal img As Image) As Image
        Dim oThumbNail As Image

        If (img.Width <= WebCommon.ImageWidth And img.Height <= WebCommon.ImageHeight) Then
            oThumbNail = img
        Else

            Dim height As Integer
            Dim width As Integer

            If img.Height > img.Width Then
                ' In VB the / operator yields a Double, so the ratio is not truncated. With bounds
                ' 200 by 150, a 300 by 600 image gets width Ceiling(150 * 0.5) = 75 and height
                ' 150.
                width = CInt(Math.Ceiling(WebCommon.ImageHeight * (img.Width / img.Height)))
                height = WebCommon.ImageHeight
                If width > WebCommon.ImageWidth Then
                    width = WebCommon.ImageWidth
                    height = CInt(Math.Ceiling(WebCommon.ImageWidth / (img.Width / img.Height)))
                End If
                oThumbNail = img.GetThumbnailImage(width, height, Nothing, IntPtr.Zero)
            ElseIf img.Height = img.Width Then
                ' A square image uses the smaller of ImageWidth and ImageHeight for both sides.
                oThumbNail = img.GetThumbnailImage(Math.Min(WebCommon.ImageWidth, WebCommon.ImageHeight), Math.Min(WebCommon.ImageWidth, WebCommon.ImageHeight), Nothing, IntPtr.Zero)
            Else
                width = WebCommon.ImageWidth
                height = CInt(Math.Ceiling(WebCommon.ImageWidth / (img.Width / img.Height)))
                ' With bounds 200 by 100, a 300 by 200 image first gets height Ceiling(200 / 1.5)
                ' = 134, which is too tall, so height becomes 100 and width becomes 150.
                If height > WebCommon.ImageHeight Then
                    height = WebCommon.ImageHeight
                    width = CInt(Math.Ceiling(WebCommon.ImageHeight * (img.Width / img.Height)))
                End If
                oThumbNail = img.GetThumbnailImage(width, height, Nothing, IntPtr.Zero)
            End If
        End If

        Return oThumbNail
    End Function

End Class
End Namespace
