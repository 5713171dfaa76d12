' Exposes a print-again flag, which the form keeps in step with its document, and a write-only
' transaction-commit flag.
Namespace Operations
Partial Public Class TaxDocumentForm
    Inherits Telbebex.Controls.MIForm

#Region "Fields"

#End Region

#Region "Properties"

    Public Property PrintAgain As Boolean
        Get
            Return m_PrintAgain
        End Get
        Set(value As Boolean)
            m_PrintAgain = value
            ' Setting the flag also updates m_Document, but the getter reads only m_PrintAgain.
            m_Document.PrintAgain = value
        End Set
    End Property

    ''' <summary>
    ''' There is no getter, so the value can only be set from outside.
    ''' </summary>
    Public WriteOnly Property IsCommitTransaction As Boolean
        Set(value As Boolean)
            m_isCommitTransaction = value
        End Set
    End Property
#End Region

End Class
End Namespace
