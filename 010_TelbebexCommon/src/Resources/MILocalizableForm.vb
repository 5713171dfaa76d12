Namespace Resources

    ''' <summary>
    ''' A form whose texts come from the Dictionary. Culture names the language the designer texts of
    ''' the form are written in.
    ''' </summary>
    Public Class MILocalizableForm
        Inherits Form

        ''' <summary>The languages a form's designer texts can be written in.</summary>
        Public Enum SupportedCultures
            [Default] = 0
            Bulgarian
            English
            Romanian
            Russian
            Belarusian
        End Enum

        ''' <summary>The language of the designer texts of the form.</summary>
        <System.ComponentModel.DefaultValue(GetType(SupportedCultures), "Default")>
        Public Property Culture As SupportedCultures = SupportedCultures.Default

    End Class

End Namespace
