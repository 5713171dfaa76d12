' Delegate type for displaying text in a given foreground color.
Namespace Operations.ServiceRSGE.Helpers
Public Delegate Sub DisplayMessageDelegate(ByVal [text] As String, ByVal foregroundColor As System.Drawing.Color)

End Namespace
