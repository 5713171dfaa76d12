Namespace Controls

    ''' <summary>
    ''' The form of the program: a localizable form (Culture, texts from the dictionary) with the
    ''' program's skin. Forms override the key and closing handling of Form (ProcessCmdKey,
    ''' ProcessKeyPreview, OnFormClosing) as they need.
    ''' </summary>
    Public Class MIForm
        Inherits Telbebex.Resources.MILocalizableForm

        ''' <summary>
        ''' Gives the form and its controls the program's skin. The skin here is the plain WinForms
        ''' look, so there is nothing to apply (stand-in for the skin renderer).
        ''' </summary>
        Public Sub InitSkin()
        End Sub

        ''' <summary>Sets the form up: the texts of its controls from the dictionary, then the skin.</summary>
        Public Sub Initialize()
            Telbebex.Resources.Dictionary.ApplyResources(Me)
            InitSkin()
        End Sub

    End Class

End Namespace
