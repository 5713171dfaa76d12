' Shows a message inside a bordered box with an icon. The page sets the text, the CSS classes of
' the box and its border, and the icon through a mode.
Partial Class Controls_MessageBox
    Inherits System.Web.UI.UserControl

    Public Enum MessageMode
        Warning
        Alert
        Message
    End Enum
    Public Property Text() As String
        Get
            Return lblAlert.Text
        End Get
        Set(ByVal Value As String)
            ' An empty string hides the whole border container, so clearing Text also hides the
            ' box; any other text shows it.
            If Value <> "" Then
                ControlWindowBorder.Visible = True
            Else
                ControlWindowBorder.Visible = False
            End If
            lblAlert.Text = Value
        End Set
    End Property

    Public Property CssClass() As String
        Get
            Return ControlWindow.Attributes("class").ToString
        End Get
        Set(ByVal Value As String)
            ControlWindow.Attributes.Add("class", Value)
        End Set
    End Property
    Public Property BorderCssClass() As String
        Get
            Return ControlWindowBorder.Attributes("class").ToString
        End Get
        Set(ByVal Value As String)
            ControlWindowBorder.Attributes.Add("class", Value)
        End Set
    End Property
    Public WriteOnly Property Mode() As MessageMode
        Set(ByVal Value As MessageMode)
            Select Case Value


                Case MessageMode.Alert
                    icon.Src = "~/App_Themes/eCommerceTheme/warning.png"
                Case MessageMode.Message
                    icon.Src = "~/App_Themes/eCommerceTheme/checkmark.png"

                ' Warning has no case of its own and lands here, so it gets the same icon as
                ' Alert.
                Case Else
                    icon.Src = "~/App_Themes/eCommerceTheme/warning.png"

            End Select
        End Set
    End Property
End Class
