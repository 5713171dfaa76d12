Imports System.Web
Imports System.Drawing.Imaging
Imports System.IO

''' <summary>
''' The captcha image (~/CaptchaImage.ashx) that Controls_Captcha checks against: each request draws
''' a new random code as a PNG and keeps it in the session under the key that the control reads
''' (SessionKeyCaptchaCode, "CaptchaCode" unless the request names another with ?key=).
''' </summary>
Public Class CaptchaImage
    Implements IHttpHandler, IRequiresSessionState

    ''' <summary>
    ''' The 32 characters leave out I, O, 0 and 1. Five of them give 32^5 = 33,554,432 possible
    ''' codes.
    ''' </summary>
    Private Const CODE_CHARACTERS As String = "ABCDEFGHJKLMNPQRSTUVWXYZ23456789"
    Private Const CODE_LENGTH As Integer = 5
    ''' <summary>
    ''' Shared by every request and seeded once.
    ''' </summary>
    Private Shared ReadOnly m_random As New Random()

    Public ReadOnly Property IsReusable() As Boolean Implements IHttpHandler.IsReusable
        Get
            ' False means ASP.NET does not reuse an instance across requests.
            Return False
        End Get
    End Property

    Public Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
        ' With no key, or an empty one, in the query string, the code goes under "CaptchaCode".
        Dim sessionKey As String = context.Request.QueryString("key")
        If String.IsNullOrEmpty(sessionKey) Then sessionKey = "CaptchaCode"

        Dim code As New StringBuilder()
        ' A Random instance is not thread-safe, so drawing the code's characters holds its lock.
        SyncLock m_random
            For i As Integer = 1 To CODE_LENGTH
                code.Append(CODE_CHARACTERS(m_random.Next(CODE_CHARACTERS.Length)))
            Next
        End SyncLock
        ' Stored before drawing, so each request replaces any earlier code under that key.
        context.Session(sessionKey) = code.ToString()

        Using image As New Bitmap(130, 40)
            Using g As Graphics = Graphics.FromImage(image)
                g.Clear(Color.WhiteSmoke)
                Using pen As New Pen(Color.LightGray)
                    ' Seven light gray lines at random points across the 130 x 40 image.
                    For i As Integer = 0 To 6
                        g.DrawLine(pen, m_random.Next(130), m_random.Next(40), m_random.Next(130), m_random.Next(40))
                    Next
                End Using
                Using font As New Font(FontFamily.GenericMonospace, 20, FontStyle.Bold)
                    g.DrawString(code.ToString(), font, Brushes.DarkSlateGray, 8, 5)
                End Using
            End Using
            Using buffer As New MemoryStream()
                image.Save(buffer, ImageFormat.Png)
                context.Response.ContentType = "image/png"
                ' No caching, so each load draws a new code and image rather than showing a stale
                ' one.
                context.Response.Cache.SetCacheability(HttpCacheability.NoCache)
                buffer.WriteTo(context.Response.OutputStream)
            End Using
        End Using
    End Sub

End Class
