''' <summary>
''' The database could not be reached, or the connection was lost during a command. The next call
''' of the same Database opens a new connection.
''' </summary>
Public Class DatabaseConnectionException
    Inherits Exception

    Public Sub New()
        MyBase.New("No connection to the database!")
    End Sub

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub

    Public Sub New(ByVal message As String, ByVal innerException As Exception)
        MyBase.New(message, innerException)
    End Sub
End Class

''' <summary>
''' The database or its disk is full.
''' </summary>
Public Class DatabaseNoSpaceException
    Inherits Exception

    Public Sub New()
        MyBase.New("The database space is full!")
    End Sub

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub

    Public Sub New(ByVal message As String, ByVal innerException As Exception)
        MyBase.New(message, innerException)
    End Sub
End Class

''' <summary>
''' A table or index of the database is damaged.
''' </summary>
Public Class DatabaseCorruptedException
    Inherits Exception

    Public Sub New()
        MyBase.New("The database is corrupted!")
    End Sub

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub

    Public Sub New(ByVal message As String, ByVal innerException As Exception)
        MyBase.New(message, innerException)
    End Sub
End Class

''' <summary>
''' An insert on a replicated database ran out of its identity range.
''' </summary>
Public Class ReplicationIdentityRangeException
    Inherits Exception

    Public Sub New()
        MyBase.New("The identity range of the replicated table is exhausted!")
    End Sub

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub

    Public Sub New(ByVal message As String, ByVal innerException As Exception)
        MyBase.New(message, innerException)
    End Sub
End Class

''' <summary>
''' A trigger of the database refused the change; Message holds the trigger's own text, which the
''' callers show to the user.
''' </summary>
Public Class DatabaseTriggerMessageException
    Inherits Exception

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub

    Public Sub New(ByVal message As String, ByVal innerException As Exception)
        MyBase.New(message, innerException)
    End Sub
End Class

''' <summary>
''' The data changed under the caller (a row to update is gone, not enough quantity), or the
''' database chose this session as a deadlock victim.
''' </summary>
Public Class ConcurrencyException
    Inherits Exception

    Public Sub New()
        MyBase.New("The data was changed by another user!")
    End Sub

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub

    Public Sub New(ByVal message As String, ByVal innerException As Exception)
        MyBase.New(message, innerException)
    End Sub
End Class

''' <summary>
''' The server read a date in another form than the program sent it (the server's language or
''' date settings differ from the program's).
''' </summary>
Public Class DatabaseWrongLanguageException
    Inherits Exception

    Public Sub New()
        MyBase.New("The server's language settings do not fit the program!")
    End Sub

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub

    Public Sub New(ByVal message As String, ByVal innerException As Exception)
        MyBase.New(message, innerException)
    End Sub
End Class
