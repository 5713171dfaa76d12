' Builds a navigation hierarchy from a DataView and shows it as a tree view or as a dynamic menu,
' depending on ViewMode. The host sets the data source, field names, hidden groups and selected
' value, then calls DataBind. DataBind sorts the rows by the build field and passes them to one of
' two parallel recursive fill routines. Each row's build code gives its depth in blocks of three
' characters, and a row is placed under the row whose code is its own minus the last block. Tree
' nodes are then sorted by text at every level, and the inner controls' events are re-raised
' without arguments.
Imports System.Web.UI.WebControls

Namespace eCommerceControls
Partial Class Controls_Menu
    Inherits System.Web.UI.UserControl

#Region "Events"
    Public Event SelectedNodeChanged()
    Public Event MenuItemClick()
#End Region

#Region "Declarations"
    Private m_datasource As DataView
    Private m_dataTextField As String
    Private m_dataValueField As String
    ''' <summary>
    ''' Column whose code values decide nesting; it defaults to the column named Code.
    ''' </summary>
    Private m_dataBuildField As String = "Code"
    ''' <summary>
    ''' Row cursor shared by every recursion level of RecursiveFillNodes, so each row is read once
    ''' across all calls.
    ''' </summary>
    Private loadCounter As Integer = 0
    Private m_hiddenGoodGroups As New ArrayList
    Private m_selectedValue As String
    ''' <summary>
    ''' Characters per level in a build code: a 6-character code is level 2, and its parent's code
    ''' is its first 3 characters.
    ''' </summary>
    Private Const MaxTreeLen As Integer = 3
    Private m_viewmode As ViewModeOptions
#End Region

#Region "Properties"
    ' Build Tree based on the level of code 
    Public Property buildField() As String
        Get
            Return m_dataBuildField
        End Get
        Set(ByVal Value As String)
            m_dataBuildField = Value
        End Set
    End Property
    Public Property dataValueField() As String
        Get
            Return m_dataValueField
        End Get
        Set(ByVal Value As String)
            m_dataValueField = Value
        End Set
    End Property

    Public Property dataTextField() As String
        Get
            Return m_dataTextField
        End Get
        Set(ByVal Value As String)
            m_dataTextField = Value
        End Set
    End Property

    Public Property dataSource() As DataView
        Get
            Return m_datasource
        End Get
        Set(ByVal Value As DataView)
            m_datasource = Value
        End Set
    End Property

    Public ReadOnly Property treeView() As TreeView
        Get
            Return Me.treeMenu
        End Get
    End Property

    Public ReadOnly Property Menu() As Menu
        Get
            Return Me.dynamicMenu
        End Get
    End Property

    Public ReadOnly Property SelectedItem() As MenuItem
        Get
            ' In tree mode a new MenuItem is made from the selected node's text and value, so a
            ' node must be selected.
            If m_viewmode = ViewModeOptions.Menu Then
                Return Me.dynamicMenu.SelectedItem
            Else
                Return New MenuItem(treeMenu.SelectedNode.Text, treeMenu.SelectedNode.Value)
            End If
        End Get
    End Property

    Public ReadOnly Property SelectedNode() As TreeNode
        Get
            Return Me.treeMenu.SelectedNode
        End Get
    End Property

    Public WriteOnly Property SelectedValue() As String
        Set(ByVal value As String)
            ' The incoming string is compared with the number -1, so a value of -1 is stored as 1.
            If value = -1 Then
                value = 1
            End If
            m_selectedValue = value
        End Set
    End Property

    Public WriteOnly Property HiddenGoodGroups() As ArrayList
        Set(ByVal value As ArrayList)
            m_hiddenGoodGroups = value
        End Set
    End Property

    Public Property ViewMode() As ViewModeOptions
        Get
            Return m_viewmode
        End Get
        Set(ByVal Value As ViewModeOptions)
            m_viewmode = Value
        End Set
    End Property
#End Region

#Region "Protected Methods"
    ''' <summary>
    ''' Reads rows from loadCounter onward and places each under the right node. prevLevel and
    ''' prevCode are ByRef, so the level and code of the last placed row carry back to the caller.
    ''' Each placed row starts a deeper call that keeps reading the shared rows, so outer frames
    ''' usually find the rows used up when they resume.
    ''' </summary>
    Private Sub RecursiveFillNodes(ByVal tTreeView As TreeView, ByVal node As TreeNode, _
    ByRef prevLevel As Byte, ByRef prevCode As String)
        While loadCounter < m_datasource.Count
            loadCounter += 1
            ' A field that cannot be cast to String, such as DBNull, throws InvalidCastException,
            ' and that row is skipped silently.
            Try
                Dim tcode As String = CType(m_datasource(loadCounter - 1)(m_dataBuildField), String)
                Dim tText As String = CType(m_datasource(loadCounter - 1)(m_dataTextField), String)
                Dim tNode As New TreeNode(tText)

                tNode.SelectAction = TreeNodeSelectAction.SelectExpand
                tNode.Value = CType(m_datasource(loadCounter - 1)(m_dataValueField), String)

                ' If group is hidden by buyer, do nothing
                If m_hiddenGoodGroups.Contains(tNode.Value) Then Continue While

                If m_selectedValue = tNode.Value Then
                    tNode.Selected = True
                End If

                ' The row is deeper than the last placed row. It becomes that row's child only if
                ' its code minus the last block equals prevCode, e.g. 001002 under 001. Otherwise
                ' it is dropped, and prevLevel and prevCode stay unchanged.
                If prevLevel < tcode.Length / MaxTreeLen Then
                    If prevCode = tcode.Substring(0, tcode.Length - MaxTreeLen) Then
                        node.ChildNodes.Add(tNode)
                        prevLevel = CType(tcode.Length / MaxTreeLen, Byte)
                        prevCode = CType(m_datasource(loadCounter - 1)(m_dataBuildField), String)
                        Me.RecursiveFillNodes(tTreeView, tNode, prevLevel, prevCode)
                    End If
                Else
                    If IsNothing(node.Parent) Then
                        tTreeView.Nodes.Add(tNode)
                    Else
                        ' Climbs from the last placed node one step per level, from this row's
                        ' level up to prevLevel, and stops at a root node. Tracing 001, 001002,
                        ' then 002: the loop runs for levels 1 to 2, moves from 001002 up to 001,
                        ' then stays because 001 has no parent, so 002 goes to the top level.
                        For j As Integer = tcode.Length / MaxTreeLen To prevLevel
                            If Not IsNothing(node.Parent) Then
                                node = node.Parent
                            End If
                        Next
                        ' Only a level-1 row goes to the control's top-level collection; a deeper
                        ' row lands under the node the climb reached.
                        If IsNothing(node.Parent) And tcode.Length / MaxTreeLen = 1 Then
                            tTreeView.Nodes.Add(tNode)
                        Else
                            node.ChildNodes.Add(tNode)
                        End If
                    End If
                    prevLevel = CType(tcode.Length / MaxTreeLen, Byte)
                    prevCode = CType(m_datasource(loadCounter - 1)(m_dataBuildField), String)
                    Me.RecursiveFillNodes(tTreeView, tNode, prevLevel, prevCode)
                End If
            Catch ex As InvalidCastException
            End Try
        End While
    End Sub

    ''' <summary>
    ''' Same algorithm as the TreeView overload, but it builds MenuItem objects under the Menu
    ''' control; any change to placement rules must be made in both.
    ''' </summary>
    Private Sub RecursiveFillNodes(ByVal menuCtrl As Menu, ByVal node As MenuItem, _
   ByRef prevLevel As Byte, ByRef prevCode As String)
        While loadCounter < m_datasource.Count
            loadCounter += 1
            Try
                Dim tcode As String = CType(m_datasource(loadCounter - 1)(m_dataBuildField), String)
                Dim tText As String = CType(m_datasource(loadCounter - 1)(m_dataTextField), String)
                Dim tNode As New MenuItem(tText)

                tNode.Value = CType(m_datasource(loadCounter - 1)(m_dataValueField), String)

                ' If group is hidden by buyer, do nothing
                If m_hiddenGoodGroups.Contains(tNode.Value) Then Continue While

                If m_selectedValue = tNode.Value Then
                    tNode.Selected = True
                End If

                If prevLevel < tcode.Length / MaxTreeLen Then
                    If prevCode = tcode.Substring(0, tcode.Length - MaxTreeLen) Then
                        node.ChildItems.Add(tNode)
                        prevLevel = CType(tcode.Length / MaxTreeLen, Byte)
                        prevCode = CType(m_datasource(loadCounter - 1)(m_dataBuildField), String)
                        Me.RecursiveFillNodes(menuCtrl, tNode, prevLevel, prevCode)
                    End If
                Else
                    If IsNothing(node.Parent) Then
                        menuCtrl.Items.Add(tNode)
                    Else
                        For j As Integer = tcode.Length / MaxTreeLen To prevLevel
                            If Not IsNothing(node.Parent) Then
                                node = node.Parent
                            End If
                        Next
                        If IsNothing(node.Parent) And tcode.Length / MaxTreeLen = 1 Then
                            menuCtrl.Items.Add(tNode)
                        Else
                            node.ChildItems.Add(tNode)
                        End If
                    End If
                    prevLevel = CType(tcode.Length / MaxTreeLen, Byte)
                    prevCode = CType(m_datasource(loadCounter - 1)(m_dataBuildField), String)
                    Me.RecursiveFillNodes(menuCtrl, tNode, prevLevel, prevCode)
                End If
            Catch ex As InvalidCastException
            End Try
        End While
    End Sub
#End Region

#Region "Overrided Methods"
    Protected Overrides Sub DataBind(ByVal raiseOnDataBinding As Boolean)
        ' Placeholder root for the first call. Its Parent is Nothing, so level-1 rows go straight
        ' to the control's own collection, and the placeholder has no children when it is removed.
        Dim node As New TreeNode
        Dim initItem As New MenuItem

        ' Sorting by the build field puts parents before children, which the recursion depends on.
        m_datasource.Sort = m_dataBuildField

        Select Case m_viewmode
            Case ViewModeOptions.Menu
                dynamicMenu.Items.Add(initItem)
                ' Starts at level 1 with prevCode -1, which no code prefix equals, so a first row
                ' deeper than level 1 is dropped.
                RecursiveFillNodes(dynamicMenu, dynamicMenu.Items(0), 1, "-1")
                dynamicMenu.Items.RemoveAt(0)
            Case Else
                treeMenu.Nodes.Add(node)
                RecursiveFillNodes(treeMenu, treeMenu.Nodes(0), 1, "-1")
                treeMenu.Nodes.RemoveAt(0)
        End Select

        ' Only treeMenu is sorted, in both view modes; menu items keep the build-code order.
        SortMenuItems()
        MyBase.DataBind(raiseOnDataBinding)
    End Sub

    ''' <summary>
    ''' Orders top-level tree nodes by text using the default string comparer, sorting each node's
    ''' children as it goes. Sibling nodes with equal text make SortedList.Add throw
    ''' ArgumentException.
    ''' </summary>
    Private Sub SortMenuItems()
        ' sort first level
        Dim tSortedList As New SortedList(Of String, TreeNode)
        Dim tpair As KeyValuePair(Of String, TreeNode)
        Dim tNode As TreeNode
        For Each tNode In treeMenu.Nodes
            tSortedList.Add(tNode.Text, tNode)
            If tNode.ChildNodes.Count > 0 Then
                SortNextLevel(tNode)
            End If
        Next
        treeMenu.Nodes.Clear()
        For Each tpair In tSortedList
            treeMenu.Nodes.Add(tpair.Value)
        Next
    End Sub

    ''' <summary>
    ''' Same sort for one node's children, applied depth-first so every level ends up ordered.
    ''' </summary>
    Private Sub SortNextLevel(ByVal node As TreeNode)
        Dim tSortedList As New SortedList(Of String, TreeNode)
        Dim tpair As KeyValuePair(Of String, TreeNode)
        Dim tNode As TreeNode
        For Each tNode In node.ChildNodes
            tSortedList.Add(tNode.Text, tNode)
            If tNode.ChildNodes.Count > 0 Then
                SortNextLevel(tNode)
            End If
        Next
        node.ChildNodes.Clear()
        For Each tpair In tSortedList
            node.ChildNodes.Add(tpair.Value)
        Next
    End Sub
#End Region

#Region "Events"
    Protected Sub tree_SelectedNodeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles treeMenu.SelectedNodeChanged
        RaiseEvent SelectedNodeChanged()
    End Sub

    Protected Sub dynamicMenu_MenuItemClick(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.MenuEventArgs) Handles dynamicMenu.MenuItemClick
        RaiseEvent MenuItemClick()
    End Sub
#End Region

#Region "Public Methods"
    ''' <summary>
    ''' TreeView.FindNode looks up a value path, so a nested node needs its ancestors' values joined
    ''' by the tree's path separator.
    ''' </summary>
    Public Function FindNode(ByVal value As String) As TreeNode
        Return treeMenu.FindNode(value)
    End Function
    Public Sub CollapseAll()
        treeMenu.CollapseAll()
    End Sub
    Public Sub ExpandAll()
        treeMenu.ExpandAll()
    End Sub
#End Region
End Class
End Namespace
