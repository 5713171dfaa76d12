Namespace Resources

    ''' <summary>
    ''' Imported by Order and ProformInvoice; neither calls a member of it (their texts come from
    ''' Dictionary.GetResource).
    ''' </summary>
    Public Module EnumDescription
    End Module

End Namespace
