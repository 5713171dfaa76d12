Imports System.Globalization
Imports System.Resources

Namespace Resources

    ''' <summary>
    ''' The store's texts (Dictionary.resx, embedded as Resources.Dictionary.resources), one read-only
    ''' property a text, looked up in the current UI culture.
    ''' </summary>
    Public Class Dictionary

        ''' <summary>
        ''' Built on the first read of ResourceManager and kept for the life of the app domain.
        ''' Being Shared, one manager serves every request and every culture, since the culture is
        ''' chosen at each lookup and not by the manager.
        ''' </summary>
        Private Shared m_resourceManager As ResourceManager

        ''' <summary>
        ''' Creates the manager lazily from the base name Resources.Dictionary in the assembly that
        ''' holds this class. The embedded resources must keep that name, or every text getter
        ''' throws a MissingManifestResourceException at its first lookup, even though this property
        ''' itself returns normally.
        ''' </summary>
        Public Shared ReadOnly Property ResourceManager() As ResourceManager
            Get
                ' Nothing only until the first read; every later read returns the same manager.
                If m_resourceManager Is Nothing Then
                    m_resourceManager = New ResourceManager("Resources.Dictionary", GetType(Dictionary).Assembly)
                End If
                Return m_resourceManager
            End Get
        End Property

        ''' <summary>
        ''' Nothing unless it is set. GetString given Nothing uses the calling thread's
        ''' CurrentUICulture, so by default each request gets the texts of its own UI culture.
        ''' Because the property is Shared, a value set here applies to every request in the app
        ''' domain, not only to the one that set it.
        ''' </summary>
        Public Shared Property Culture() As CultureInfo

        ''' <summary>
        ''' Every getter looks its key up again on each read, so one text read under two different
        ''' UI cultures can differ. A culture's resources fall back through its parent cultures to
        ''' the neutral ones, and a key found in none of them returns Nothing rather than throwing.
        ''' </summary>
        Public Shared ReadOnly Property Clear() As String
            Get
                ' The string literal is the resource key, not the property name. It must match the
                ' name of the .resx entry, case included, because the default lookup is
                ' case-sensitive.
                Return ResourceManager.GetString("Clear", Culture)
            End Get
        End Property

        Public Shared ReadOnly Property Code() As String
            Get
                Return ResourceManager.GetString("Code", Culture)
            End Get
        End Property

        Public Shared ReadOnly Property Delete() As String
            Get
                Return ResourceManager.GetString("Delete", Culture)
            End Get
        End Property

        Public Shared ReadOnly Property Description() As String
            Get
                Return ResourceManager.GetString("Description", Culture)
            End Get
        End Property

        Public Shared ReadOnly Property Email() As String
            Get
                Return ResourceManager.GetString("Email", Culture)
            End Get
        End Property

        Public Shared ReadOnly Property Good() As String
            Get
                Return ResourceManager.GetString("Good", Culture)
            End Get
        End Property

        Public Shared ReadOnly Property Name() As String
            Get
                Return ResourceManager.GetString("Name", Culture)
            End Get
        End Property

        Public Shared ReadOnly Property NoResults() As String
            Get
                Return ResourceManager.GetString("NoResults", Culture)
            End Get
        End Property

        Public Shared ReadOnly Property Telephone() As String
            Get
                Return ResourceManager.GetString("Telephone", Culture)
            End Get
        End Property

        ''' <summary>
        ''' The sign-in page puts this text in its alert label when no user row with Deleted = 0
        ''' matches the entered name and the encrypted password.
        ''' </summary>
        Public Shared ReadOnly Property invalidUser() As String
            Get
                ' This key keeps the lowercase first letter of its property, unlike the keys
                ' above. Renaming only one of the two makes the lookup find nothing and return
                ' Nothing, which a label shows as empty.
                Return ResourceManager.GetString("invalidUser", Culture)
            End Get
        End Property

        Public Shared ReadOnly Property noConnection() As String
            Get
                Return ResourceManager.GetString("noConnection", Culture)
            End Get
        End Property

        ''' <summary>
        ''' The text is returned exactly as it is stored. This getter does no encoding, so any
        ''' markup in the entry reaches the caller as it is.
        ''' </summary>
        Public Shared ReadOnly Property paymentTypesHtml() As String
            Get
                Return ResourceManager.GetString("paymentTypesHtml", Culture)
            End Get
        End Property

        Public Shared ReadOnly Property strAboutStoreImages() As String
            Get
                Return ResourceManager.GetString("strAboutStoreImages", Culture)
            End Get
        End Property

        Public Shared ReadOnly Property strAlertBannerSaveOperationFailed() As String
            Get
                Return ResourceManager.GetString("strAlertBannerSaveOperationFailed", Culture)
            End Get
        End Property

        Public Shared ReadOnly Property strAlertCredSend() As String
            Get
                Return ResourceManager.GetString("strAlertCredSend", Culture)
            End Get
        End Property

        Public Shared ReadOnly Property strAlertDefaultGroup() As String
            Get
                Return ResourceManager.GetString("strAlertDefaultGroup", Culture)
            End Get
        End Property

        Public Shared ReadOnly Property strAlertDemo() As String
            Get
                Return ResourceManager.GetString("strAlertDemo", Culture)
            End Get
        End Property

        Public Shared ReadOnly Property strAlertEmailIsUsed() As String
            Get
                Return ResourceManager.GetString("strAlertEmailIsUsed", Culture)
            End Get
        End Property

        Public Shared ReadOnly Property strAlertEmailNotExists() As String
            Get
                Return ResourceManager.GetString("strAlertEmailNotExists", Culture)
            End Get
        End Property

        Public Shared ReadOnly Property strAlertForgottenPasswordSendError() As String
            Get
                Return ResourceManager.GetString("strAlertForgottenPasswordSendError", Culture)
            End Get
        End Property

        Public Shared ReadOnly Property strAlertLicenceFailed() As String
            Get
                Return ResourceManager.GetString("strAlertLicenceFailed", Culture)
            End Get
        End Property

        Public Shared ReadOnly Property strAlertLicenceSuccessful() As String
            Get
                Return ResourceManager.GetString("strAlertLicenceSuccessful", Culture)
            End Get
        End Property

        Public Shared ReadOnly Property strAlertNewUserRegEmailMessageCompany() As String
            Get
                Return ResourceManager.GetString("strAlertNewUserRegEmailMessageCompany", Culture)
            End Get
        End Property

        Public Shared ReadOnly Property strAlertNewUserRegEmailMessagePerson() As String
            Get
                Return ResourceManager.GetString("strAlertNewUserRegEmailMessagePerson", Culture)
            End Get
        End Property

        Public Shared ReadOnly Property strAlertPageSubmitSuccessfully() As String
            Get
                Return ResourceManager.GetString("strAlertPageSubmitSuccessfully", Culture)
            End Get
        End Property

        Public Shared ReadOnly Property strAlertProvideUsernameAndPassword() As String
            Get
                Return ResourceManager.GetString("strAlertProvideUsernameAndPassword", Culture)
            End Get
        End Property

        Public Shared ReadOnly Property strAlertStoreConfigSuccessful() As String
            Get
                Return ResourceManager.GetString("strAlertStoreConfigSuccessful", Culture)
            End Get
        End Property

        Public Shared ReadOnly Property strAlertStoreImageFile() As String
            Get
                Return ResourceManager.GetString("strAlertStoreImageFile", Culture)
            End Get
        End Property

        Public Shared ReadOnly Property strAlertUserProfileUpdateFailed() As String
            Get
                Return ResourceManager.GetString("strAlertUserProfileUpdateFailed", Culture)
            End Get
        End Property

        Public Shared ReadOnly Property strAlertUsernameIsUsed() As String
            Get
                Return ResourceManager.GetString("strAlertUsernameIsUsed", Culture)
            End Get
        End Property

        Public Shared ReadOnly Property strConfirm() As String
            Get
                Return ResourceManager.GetString("strConfirm", Culture)
            End Get
        End Property

        Public Shared ReadOnly Property strCreate() As String
            Get
                Return ResourceManager.GetString("strCreate", Culture)
            End Get
        End Property

        Public Shared ReadOnly Property strDeliveryPrice() As String
            Get
                Return ResourceManager.GetString("strDeliveryPrice", Culture)
            End Get
        End Property

        Public Shared ReadOnly Property strEdit() As String
            Get
                Return ResourceManager.GetString("strEdit", Culture)
            End Get
        End Property

        Public Shared ReadOnly Property strEditPageContent() As String
            Get
                Return ResourceManager.GetString("strEditPageContent", Culture)
            End Get
        End Property

        Public Shared ReadOnly Property strFeedBack() As String
            Get
                Return ResourceManager.GetString("strFeedBack", Culture)
            End Get
        End Property

        Public Shared ReadOnly Property strForgottenPassword() As String
            Get
                Return ResourceManager.GetString("strForgottenPassword", Culture)
            End Get
        End Property

        Public Shared ReadOnly Property strGallery() As String
            Get
                Return ResourceManager.GetString("strGallery", Culture)
            End Get
        End Property

        Public Shared ReadOnly Property strInStock() As String
            Get
                Return ResourceManager.GetString("strInStock", Culture)
            End Get
        End Property

        Public Shared ReadOnly Property strInstallMessageInstalationFailed() As String
            Get
                Return ResourceManager.GetString("strInstallMessageInstalationFailed", Culture)
            End Get
        End Property

        Public Shared ReadOnly Property strInvalidImageCode() As String
            Get
                Return ResourceManager.GetString("strInvalidImageCode", Culture)
            End Get
        End Property

        Public Shared ReadOnly Property strMenuEdit() As String
            Get
                Return ResourceManager.GetString("strMenuEdit", Culture)
            End Get
        End Property

        Public Shared ReadOnly Property strMessageFailed() As String
            Get
                Return ResourceManager.GetString("strMessageFailed", Culture)
            End Get
        End Property

        Public Shared ReadOnly Property strMessageForgottenPassword() As String
            Get
                Return ResourceManager.GetString("strMessageForgottenPassword", Culture)
            End Get
        End Property

        Public Shared ReadOnly Property strMessageSent() As String
            Get
                Return ResourceManager.GetString("strMessageSent", Culture)
            End Get
        End Property

        Public Shared ReadOnly Property strNewEntry() As String
            Get
                Return ResourceManager.GetString("strNewEntry", Culture)
            End Get
        End Property

        Public Shared ReadOnly Property strOutOfStock() As String
            Get
                Return ResourceManager.GetString("strOutOfStock", Culture)
            End Get
        End Property

        Public Shared ReadOnly Property strPaymentTypes() As String
            Get
                Return ResourceManager.GetString("strPaymentTypes", Culture)
            End Get
        End Property

        Public Shared ReadOnly Property strPosition() As String
            Get
                Return ResourceManager.GetString("strPosition", Culture)
            End Get
        End Property

        Public Shared ReadOnly Property strPost() As String
            Get
                Return ResourceManager.GetString("strPost", Culture)
            End Get
        End Property

        Public Shared ReadOnly Property strRegister() As String
            Get
                Return ResourceManager.GetString("strRegister", Culture)
            End Get
        End Property

        Public Shared ReadOnly Property strSearchInstructions() As String
            Get
                Return ResourceManager.GetString("strSearchInstructions", Culture)
            End Get
        End Property

        Public Shared ReadOnly Property strTotal() As String
            Get
                Return ResourceManager.GetString("strTotal", Culture)
            End Get
        End Property

        Public Shared ReadOnly Property strUpload() As String
            Get
                Return ResourceManager.GetString("strUpload", Culture)
            End Get
        End Property

        Public Shared ReadOnly Property strUploadFailed() As String
            Get
                Return ResourceManager.GetString("strUploadFailed", Culture)
            End Get
        End Property

        Public Shared ReadOnly Property strUploadFile() As String
            Get
                Return ResourceManager.GetString("strUploadFile", Culture)
            End Get
        End Property

        Public Shared ReadOnly Property strUserProfileUpdateTitle() As String
            Get
                Return ResourceManager.GetString("strUserProfileUpdateTitle", Culture)
            End Get
        End Property

        ''' <summary>
        ''' A new text needs both an entry in Dictionary.resx and a getter here with the same key. A
        ''' getter without an entry still compiles, but at run time it returns Nothing in every
        ''' culture.
        ''' </summary>
        Public Shared ReadOnly Property wrongDBVersion() As String
            Get
                Return ResourceManager.GetString("wrongDBVersion", Culture)
            End Get
        End Property

    End Class

End Namespace
