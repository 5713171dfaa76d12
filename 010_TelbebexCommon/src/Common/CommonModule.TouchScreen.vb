Namespace Common

    Partial Public Module CommonModule

        ''' <summary>Pixels of the screen for a size in millimetres (the touch-screen buttons), width and height each by its own resolution.</summary>
        Public Function MillimetresToPixels(ByVal millimetres As SizeF) As SizeF
            Return New SizeF(CSng(Math.Round(millimetres.Width * ScreenDpi().Width / 25.4)),
                             CSng(Math.Round(millimetres.Height * ScreenDpi().Height / 25.4)))
        End Function

        ''' <summary>The users.Deleted flag: a user who may still sign in.</summary>
        Public Enum UserDeleted
            NotDeleted = 0
        End Enum

    End Module

End Namespace
