' Holds a serializable snapshot of an operation's table together with its partner ID and document
' note, so the operation can be set aside and restored later.
Namespace Operations

    <Serializable()> _
    Public Class SuspendedOperation

        Private m_OperationTable As DataTable
        Private m_PartnerID As Integer
        Private m_DocNote As String

        ''' <summary>
        ''' The table is stored as a Copy with both structure and data, so later edits to the
        ''' caller's table leave the snapshot unchanged.
        ''' </summary>
        Public Sub New(ByRef operationTable As DataTable, ByVal partnerID As Integer, ByRef note As String)
            m_OperationTable = New DataTable
            m_OperationTable = operationTable.Copy
            m_PartnerID = partnerID
            m_DocNote = note
        End Sub

        Public Property OperationTable() As DataTable
            Get
                Return m_OperationTable
            End Get
            Set(ByVal Value As DataTable)
                ' Unlike the constructor, this setter keeps the assigned table itself, not a copy.
                m_OperationTable = Value
            End Set
        End Property

        Public Property PartnerID() As Integer
            Get
                Return m_PartnerID
            End Get
            Set(ByVal Value As Integer)
                m_PartnerID = Value
            End Set
        End Property

        Public Property DocNote() As String
            Get
                Return m_DocNote
            End Get
            Set(ByVal Value As String)
                m_DocNote = Value
            End Set
        End Property

    End Class

End Namespace
