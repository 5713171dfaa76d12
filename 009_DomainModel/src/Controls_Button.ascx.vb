' Wraps a LinkButton and a separate text element into one reusable button, passing each property
' straight through to the inner controls so that nothing is stored here. The LinkButton's
' server-side click is re-raised as the parameterless Click event.
Imports System.Web.UI.WebControls

Partial Public Class Controls_Button
    Inherits System.Web.UI.UserControl

    ''' <summary>
    ''' Exposes the inner LinkButton itself, for settings that are not passed through below.
    ''' </summary>
    Public ReadOnly Property customLinkButton() As LinkButton
        Get
            customLinkButton = mainButton
        End Get
    End Property

    ''' <summary>
    ''' The caption is held by mainButtonText, not by the LinkButton's own Text.
    ''' </summary>
    Public Property Text() As String
        Get
            Text = mainButtonText.InnerText
        End Get
        Set(ByVal value As String)
            mainButtonText.InnerText = value
        End Set
    End Property

    Public Property ValidationGroup() As String
        Get
            ValidationGroup = mainButton.ValidationGroup
        End Get
        Set(ByVal value As String)
            mainButton.ValidationGroup = value
        End Set
    End Property

    Public Property CausesValidation() As Boolean
        Get
            CausesValidation = mainButton.CausesValidation
        End Get
        Set(ByVal value As Boolean)
            mainButton.CausesValidation = value
        End Set
    End Property

    Public Property CssClass() As String
        Get
            CssClass = mainButton.CssClass
        End Get
        Set(ByVal value As String)
            mainButton.CssClass = value
        End Set
    End Property

    Public Property PostBackUrl() As String
        Get
            PostBackUrl = mainButton.PostBackUrl
        End Get
        Set(ByVal value As String)
            mainButton.PostBackUrl = value
        End Set
    End Property

    Public Property Enabled() As Boolean
        Get
            Enabled = mainButton.Enabled
        End Get
        Set(ByVal value As Boolean)
            mainButton.Enabled = value
        End Set
    End Property

    ''' <summary>
    ''' Script that runs in the browser before the postback; if it returns false, the postback is
    ''' skipped.
    ''' </summary>
    Public Property OnClientClick() As String
        Get
            OnClientClick = mainButton.OnClientClick
        End Get
        Set(ByVal value As String)
            mainButton.OnClientClick = value
        End Set
    End Property

    ''' <summary>
    ''' Carries no sender or arguments, so a handler shared by several buttons cannot tell which one
    ''' fired.
    ''' </summary>
    Public Event Click()

    Protected Sub mainButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mainButton.Click
        RaiseEvent Click()
    End Sub
End Class
