' Adds to OperationData one Boolean flag, IsSplitted, held in a private backing field and exposed
' through a read-write property.
Option Explicit On
Option Strict Off

Imports Telbebex.CommonLibrary
Imports Telbebex.CommonLibrary.Nomenclature
Imports Telbebex.DataAccessObject

Namespace Operations

    Public Class RevisionOperationData
        Inherits OperationData

        ''' <summary>
        ''' Defaults to False, so IsSplitted reads False until the setter assigns it.
        ''' </summary>
        Private _IsSplitted As Boolean

        Property IsSplitted As Boolean
            Get
                Return _IsSplitted
            End Get
            Set(ByVal value As Boolean)
                _IsSplitted = value
            End Set
        End Property

    End Class

End Namespace
