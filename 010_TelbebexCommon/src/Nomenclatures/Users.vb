Imports Telbebex.Common
Imports Telbebex.Common.CommonModule
Imports Telbebex.Data
Imports Telbebex.Setup

Namespace Nomenclatures

    ''' <summary>The users (operators: table users, groups usersgroups); User is the current one.</summary>
    Public Class Users
        Inherits Nomenclature

        Private m_user As TUser
        Private m_activeUserID As Long

        Public Sub New(ByVal dbApp As Database, ByVal dbRepl As Database, ByVal config As Configuration)
            MyBase.New(dbApp, dbRepl, config, "users", "usersgroups")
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
                Return m_user
            End Get
            Set(ByVal value As Object)
                m_user = DirectCast(value, TUser)
            End Set
        End Property

        Public Property User() As TUser
            Get
                Return m_user
            End Get
            Set(ByVal value As TUser)
                m_user = value
            End Set
        End Property

        ''' <summary>The user who works with the program (given to Load).</summary>
        Public ReadOnly Property ActiveUserID() As Long
            Get
                Return m_activeUserID
            End Get
        End Property

        ''' <summary>Loads the users and makes the active user the current one.</summary>
        Public Overloads Sub Load(ByVal activeUserID As Long)
            m_activeUserID = activeUserID
            Load()
            Find(activeUserID)
        End Sub

        ''' <summary>A password as the users table keeps it (Telbebex.Common.Crypto): never the plain text.</summary>
        Public Shared Function EncryptText(ByVal text As String) As String
            Return Crypto.EncryptText(text)
        End Function

    End Class

End Namespace
