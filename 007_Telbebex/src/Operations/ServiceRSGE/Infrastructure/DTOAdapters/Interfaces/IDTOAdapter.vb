' Column-customizing contract for DataGridView adapters; ByRef lets implementations replace the
' collection itself.
Namespace Operations.ServiceRSGE.Infrastructure.DTOAdapters.Interfaces

    Friend Interface IDTOAdapter
        Sub ApplyCustomAttribute(ByRef columns As DataGridViewColumnCollection)
    End Interface

End Namespace
