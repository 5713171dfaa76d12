' Error page with no logic of its own; it only exposes typed access to the current request's
' profile and application object.
#Region "Namespaces"

Public Class Store_ErrorPage
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

#Region "Controls"

    Protected WithEvents Head1 As System.Web.UI.HtmlControls.HtmlHead
    Protected WithEvents form1 As System.Web.UI.HtmlControls.HtmlForm

#End Region

#Region "Profiling Information"

    Protected ReadOnly Property Profile() As Web.Profile.DefaultProfile
        Get
            ' DirectCast needs Context.Profile to actually be a DefaultProfile (or derived from
            ' it); any other type throws InvalidCastException.
            Return DirectCast(Context.Profile, Web.Profile.DefaultProfile)
        End Get
    End Property

#End Region

#Region "Page Properties"
    Protected ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return CType(Context.ApplicationInstance(), ASP.global_asax)
        End Get
    End Property

#End Region

End Class

#End Region
