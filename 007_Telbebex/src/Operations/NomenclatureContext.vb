' Keeps the view state of a goods-group list and a nomenclature list. GoodsGroupsContext wraps a
' DataView of groups and tracks the selected row and a clamped 1-based position. It also keeps an
' integer Index column on the table that sets the display order, which GetIndex and RestoreIndex
' can save as an ID-to-Index map and reapply. NomenclatureContext pairs an item view with its own
' GoodsGroupsContext, a non-negative position, a caption and a sort button.
Imports Telbebex.Controls

Namespace Operations

    Friend Class GoodsGroupsContext

        Private m_Dv As DataView
        Private m_Selected As DataRowView
        Private m_Index As Integer = 1
        Private m_PerPage As Integer
        ''' <summary>
        ''' This is recomputed only inside the Index setter, so it reflects Dv and PerPage as they
        ''' were at the last Index assignment.
        ''' </summary>
        Private m_MaxIndex As Integer = 1

        Public Property Dv() As DataView
            Get
                Return m_Dv
            End Get
            Set(ByVal Value As DataView)
                m_Dv = Value
            End Set
        End Property

        Public Property Selected() As DataRowView
            Get
                Return m_Selected
            End Get
            Set(ByVal Value As DataRowView)
                m_Selected = Value
            End Set
        End Property

        Public Property Index() As Integer
            Get
                Return m_Index
            End Get
            Set(ByVal Value As Integer)
                ' The largest start position is Count - PerPage + 2; for example, 10 rows with 4
                ' per page gives 8. Dv must be assigned and PerPage set first, since both are read
                ' here.
                m_MaxIndex = Dv.Count - m_PerPage + 2
                If m_MaxIndex < 1 Then
                    m_MaxIndex = 1
                End If

                ' Out-of-range values are clamped rather than rejected.
                If Value < 1 Then
                    Value = 1
                End If
                If Value > m_MaxIndex Then
                    Value = m_MaxIndex
                End If
                m_Index = Value
            End Set
        End Property

        Public Property PerPage() As Integer
            Get
                Return m_PerPage
            End Get
            Set(ByVal Value As Integer)
                m_PerPage = Value
            End Set
        End Property

        Public ReadOnly Property MaxIndex() As Integer
            Get
                Return m_MaxIndex
            End Get
        End Property

        ''' <summary>
        ''' Finds the first row whose Index equals index + value and gives it index, floored at 0;
        ''' for example, index 3 and value 1 moves the row at 4 to 3. Only that row changes, so the
        ''' caller must renumber the other one, and with no match nothing changes.
        ''' </summary>
        Public Sub ChangeIndex(ByVal index As Integer, ByVal value As Integer)
            Dim newIndex As Integer
            For Each drv As DataRowView In Dv
                If CInt(drv("Index")) = (index + value) Then
                    newIndex = index
                    If newIndex < 0 Then
                        newIndex = 0
                    End If
                    drv("Index") = newIndex
                    Exit Sub
                End If
            Next
        End Sub

        ''' <summary>
        ''' Unknown IDs get -1, then ReIndex renumbers every row 0..n-1 so the numbers end up
        ''' contiguous.
        ''' </summary>
        Public Sub RestoreIndex(ByRef gd As Dictionary(Of Integer, Integer))
            CreateIndex()
            If gd IsNot Nothing AndAlso Dv IsNot Nothing Then
                For Each drv As DataRowView In Dv
                    If gd.ContainsKey(CInt(drv("ID"))) Then
                        drv("Index") = gd(CInt(drv("ID")))
                    Else
                        drv("Index") = -1
                    End If
                Next
                ReIndex()
            End If
        End Sub

        ''' <summary>
        ''' Add throws if two rows share an ID; returns Nothing when no view is set.
        ''' </summary>
        Public Function GetIndex() As Dictionary(Of Integer, Integer)
            If Dv Is Nothing Then
                Return Nothing
            End If

            Dim gd As New Dictionary(Of Integer, Integer)
            For Each drv As DataRowView In Dv
                gd.Add(CInt(drv("ID")), CInt(drv("Index")))
            Next

            Return gd
        End Function

        Protected Sub CreateIndex()
            ' When the column already exists, the current numbers are kept.
            If Dv Is Nothing OrElse Dv.Table.Columns.Contains("Index") Then
                Exit Sub
            End If

            Dv.Table.Columns.Add("Index", GetType(Integer))
            ReIndex()
        End Sub


        ''' <summary>
        ''' Numbers the rows 0, 1, 2 and so on in the view's present order, then sorts the view by
        ''' that column so the display order follows the numbers. Dv must be set.
        ''' </summary>
        Protected Sub ReIndex()
            Dim i As Integer = 0
            For Each drv As DataRowView In Dv
                drv("Index") = i
                i = i + 1
            Next
            Dv.Sort = "Index ASC"
        End Sub

    End Class


    Friend Class NomenclatureContext

        Private m_Dv As DataView
        Private m_Groups As New GoodsGroupsContext
        Private m_Index As Integer
        Private m_Caption As String
        Private m_Sort As MIButton

        Public Property Dv() As DataView
            Get
                Return m_Dv
            End Get
            Set(ByVal Value As DataView)
                m_Dv = Value
            End Set
        End Property

        Public Property Groups() As GoodsGroupsContext
            Get
                Return m_Groups
            End Get
            Set(ByVal Value As GoodsGroupsContext)
                m_Groups = Value
            End Set
        End Property

        Public Property Index() As Integer
            Get
                Return m_Index
            End Get
            Set(ByVal Value As Integer)
                ' There is no upper bound here.
                If Value < 0 Then
                    Value = 0
                End If
                m_Index = Value
            End Set
        End Property

        Public Property Caption() As String
            Get
                Return m_Caption
            End Get
            Set(ByVal Value As String)
                m_Caption = Value
            End Set
        End Property

        Public Property Sort() As MIButton
            Get
                Return m_Sort
            End Get
            Set(ByVal value As MIButton)
                m_Sort = value
            End Set
        End Property

    End Class

End Namespace
