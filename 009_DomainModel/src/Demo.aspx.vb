''' <summary>
''' A page class with no members of its own; it only declares that it needs session state.
''' </summary>
Public Class Store_Demo
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

End Class
