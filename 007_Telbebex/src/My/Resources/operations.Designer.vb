Option Strict On
Option Explicit On


Namespace My.Resources

    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Friend Class operations

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        Friend Sub New()
            MyBase.New()
        End Sub

        '<summary>
        '  Returns the cached ResourceManager instance used by this class.
        '</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("operations", GetType(operations).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '<summary>
        '  Overrides the current thread's CurrentUICulture property for all
        '  resource lookups using this strongly typed resource class.
        '</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        '<summary>
        '  Looks up a localized resource of type System.Drawing.Bitmap.
        '</summary>
        Friend Shared ReadOnly Property accept() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("accept", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '<summary>
        '  Looks up a localized resource of type System.Drawing.Bitmap.
        '</summary>
        Friend Shared ReadOnly Property current() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("current", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '<summary>
        '  Looks up a localized resource of type System.Drawing.Icon.
        '</summary>
        Friend Shared ReadOnly Property IconAdvancedPurchase() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("IconAdvancedPurchase", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        '<summary>
        '  Looks up a localized resource of type System.Drawing.Icon.
        '</summary>
        Friend Shared ReadOnly Property IconApp() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("IconApp", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        '<summary>
        '  Looks up a localized resource of type System.Drawing.Icon.
        '</summary>
        Friend Shared ReadOnly Property IconConsign() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("IconConsign", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        '<summary>
        '  Looks up a localized resource of type System.Drawing.Icon.
        '</summary>
        Friend Shared ReadOnly Property IconConsignationReturn() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("IconConsignationReturn", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        '<summary>
        '  Looks up a localized resource of type System.Drawing.Icon.
        '</summary>
        Friend Shared ReadOnly Property IconConsignationSale() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("IconConsignationSale", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        '<summary>
        '  Looks up a localized resource of type System.Drawing.Icon.
        '</summary>
        Friend Shared ReadOnly Property IconDelivery() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("IconDelivery", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        '<summary>
        '  Looks up a localized resource of type System.Drawing.Icon.
        '</summary>
        Friend Shared ReadOnly Property IconOffer() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("IconOffer", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        '<summary>
        '  Looks up a localized resource of type System.Drawing.Icon.
        '</summary>
        Friend Shared ReadOnly Property IconOrder() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("IconOrder", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        '<summary>
        '  Looks up a localized resource of type System.Drawing.Icon.
        '</summary>
        Friend Shared ReadOnly Property IconProduction() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("IconProduction", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        '<summary>
        '  Looks up a localized resource of type System.Drawing.Icon.
        '</summary>
        Friend Shared ReadOnly Property IconProductionComplex() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("IconProductionComplex", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        '<summary>
        '  Looks up a localized resource of type System.Drawing.Icon.
        '</summary>
        Friend Shared ReadOnly Property IconProformaInvoice() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("IconProformaInvoice", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        '<summary>
        '  Looks up a localized resource of type System.Drawing.Icon.
        '</summary>
        Friend Shared ReadOnly Property IconRequest() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("IconRequest", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        '<summary>
        '  Looks up a localized resource of type System.Drawing.Icon.
        '</summary>
        Friend Shared ReadOnly Property IconRevision() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("IconRevision", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        '<summary>
        '  Looks up a localized resource of type System.Drawing.Icon.
        '</summary>
        Friend Shared ReadOnly Property IconSale() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("IconSale", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        '<summary>
        '  Looks up a localized resource of type System.Drawing.Icon.
        '</summary>
        Friend Shared ReadOnly Property IconTradeShop() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("IconTradeShop", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        '<summary>
        '  Looks up a localized resource of type System.Drawing.Icon.
        '</summary>
        Friend Shared ReadOnly Property IconTransfer() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("IconTransfer", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        '<summary>
        '  Looks up a localized resource of type System.Drawing.Icon.
        '</summary>
        Friend Shared ReadOnly Property IconWarrantyCard() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("IconWarrantyCard", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        '<summary>
        '  Looks up a localized resource of type System.Drawing.Icon.
        '</summary>
        Friend Shared ReadOnly Property IconWaste() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("IconWaste", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        '<summary>
        '  Looks up a localized resource of type System.Drawing.Bitmap.
        '</summary>
        Friend Shared ReadOnly Property refresh() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("refresh", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend Shared ReadOnly Property strBusinessNavigatorExportSuccessful() As String
            Get
                Return ResourceManager.GetString("strBusinessNavigatorExportSuccessful", resourceCulture)
            End Get
        End Property

        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend Shared ReadOnly Property strDeltaExpErr() As String
            Get
                Return ResourceManager.GetString("strDeltaExpErr", resourceCulture)
            End Get
        End Property

        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend Shared ReadOnly Property strDeltaExpOK() As String
            Get
                Return ResourceManager.GetString("strDeltaExpOK", resourceCulture)
            End Get
        End Property

        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend Shared ReadOnly Property strEDKExportSuccessful() As String
            Get
                Return ResourceManager.GetString("strEDKExportSuccessful", resourceCulture)
            End Get
        End Property

        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend Shared ReadOnly Property strEndDateLessStar() As String
            Get
                Return ResourceManager.GetString("strEndDateLessStar", resourceCulture)
            End Get
        End Property

        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend Shared ReadOnly Property strFatalError() As String
            Get
                Return ResourceManager.GetString("strFatalError", resourceCulture)
            End Get
        End Property

        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend Shared ReadOnly Property strGeneratingDocError() As String
            Get
                Return ResourceManager.GetString("strGeneratingDocError", resourceCulture)
            End Get
        End Property

        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend Shared ReadOnly Property strHelpDeltaExp() As String
            Get
                Return ResourceManager.GetString("strHelpDeltaExp", resourceCulture)
            End Get
        End Property

        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend Shared ReadOnly Property strNotSelectedDocType() As String
            Get
                Return ResourceManager.GetString("strNotSelectedDocType", resourceCulture)
            End Get
        End Property

        '<summary>
        '  Looks up a localized string.
        '</summary>
        Friend Shared ReadOnly Property strNotValidDate() As String
            Get
                Return ResourceManager.GetString("strNotValidDate", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
