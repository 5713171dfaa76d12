Namespace Controls

    ''' <summary>
    ''' The program's skin (stand-in for the skin renderer): the program draws in the plain WinForms look (see
    ''' MIForm.InitSkin), so no skin is applied and its colours are the system ones.
    ''' </summary>
    Public NotInheritable Class SkinManager

        Private Sub New()
        End Sub

        ''' <summary>False: no skin is loaded, so forms keep their own designer images and colours.</summary>
        Public Shared ReadOnly Property ApplySkin As Boolean
            Get
                Return False
            End Get
        End Property

        Public Shared ReadOnly Property BackgroundImageColor As Color
            Get
                Return SystemColors.Control
            End Get
        End Property

        Public Shared ReadOnly Property EnabledColor As Color
            Get
                Return SystemColors.ControlText
            End Get
        End Property

        Public Shared ReadOnly Property RegObjectDefaultForeColor As Color
            Get
                Return SystemColors.WindowText
            End Get
        End Property

        Public Shared ReadOnly Property RegObjectDefaultForeColorSelected As Color
            Get
                Return SystemColors.HighlightText
            End Get
        End Property

        ''' <summary>The skin's large icon of that name; without a skin there is none (Nothing).</summary>
        Public Shared Function GetLargeIcon(ByVal name As String) As Image
            Return Nothing
        End Function

    End Class

End Namespace
