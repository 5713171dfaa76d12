Imports Telbebex.Data
Imports Telbebex.Setup

Namespace Nomenclatures

    ''' <summary>A VAT group of the vatgroups table.</summary>
    Public Structure TVATGroup
        Public ID As Integer
        Public Code As String
        Public Name As String
        ''' <summary>The rate as a fraction (0.2 for 20%).</summary>
        Public VATValue As Double
    End Structure

    ''' <summary>The VAT groups (table vatgroups).</summary>
    Public Class VATGroup
        Inherits Nomenclature

        Private m_group As TVATGroup

        Public Sub New(ByVal dbApp As Database, ByVal dbRepl As Database, ByVal config As Configuration)
            ' Nothing is passed as the group table because the VAT groups have no group table.
            ' Users, by contrast, passes "usersgroups".
            MyBase.New(dbApp, dbRepl, config, "vatgroups", Nothing)
        End Sub

        Protected Overrides ReadOnly Property KeyColumns() As String()
            Get
                ' Code and Name are handed to the base class as the key columns of a VAT group.
                Return New String() {"Code", "Name"}
            End Get
        End Property

        Protected Overrides ReadOnly Property NameColumn() As String
            Get
                Return "Name"
            End Get
        End Property

        Protected Overrides Property Current() As Object
            Get
                Return m_group
            End Get
            Set(ByVal value As Object)
                ' A boxed value of any type other than TVATGroup throws InvalidCastException.
                ' Nothing unboxes to a TVATGroup whose fields all hold their defaults.
                m_group = DirectCast(value, TVATGroup)
            End Set
        End Property

        Public ReadOnly Property Group() As TVATGroup
            Get
                ' TVATGroup is a structure, so callers get a copy. Changing the copy's fields
                ' leaves m_group unchanged.
                Return m_group
            End Get
        End Property

        Protected Overrides Function SelectStatement() As String
            ' The statement has no WHERE clause, so it reads every column of every row of
            ' vatgroups.
            Return "SELECT * FROM vatgroups"
        End Function

    End Class

End Namespace
