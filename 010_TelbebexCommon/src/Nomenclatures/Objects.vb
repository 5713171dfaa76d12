Imports Telbebex.Common.CommonModule
Imports Telbebex.Data
Imports Telbebex.Setup

Namespace Nomenclatures

    ''' <summary>The objects (stores, locations: table objects, groups objectsgroups); Object is the current one.</summary>
    Public Class Objects
        Inherits Nomenclature

        Private m_object As TObject
        Private Shared s_defaultObject As TObject

        Public Sub New(ByVal dbApp As Database, ByVal dbRepl As Database, ByVal config As Configuration)
            MyBase.New(dbApp, dbRepl, config, "objects", "objectsgroups")
        End Sub

        Protected Overrides ReadOnly Property KeyColumns() As String()
            Get
                Return New String() {"Code", "Name", "Name2"}
            End Get
        End Property

        Protected Overrides ReadOnly Property NameColumn() As String
            Get
                Return "Name"
            End Get
        End Property

        Protected Overrides Property Current() As Object
            Get
                Return m_object
            End Get
            Set(ByVal value As Object)
                m_object = DirectCast(value, TObject)
            End Set
        End Property

        Public Property [Object]() As TObject
            Get
                Return m_object
            End Get
            Set(ByVal value As TObject)
                m_object = value
            End Set
        End Property

        ''' <summary>The first object of the last loaded list (the one a new document starts with).</summary>
        Public Shared ReadOnly Property DefaultObject() As TObject
            Get
                Return s_defaultObject
            End Get
        End Property

        ''' <summary>Loads the objects; the first of them becomes the current and the default object.</summary>
        Public Overrides Sub Load()
            MyBase.Load()
            Dim rows() As DataRow = Table.Select(String.Empty, "ID")
            If rows.Length > 0 Then
                SetCurrent(rows(0))
                s_defaultObject = m_object
            End If
        End Sub

    End Class

End Namespace
