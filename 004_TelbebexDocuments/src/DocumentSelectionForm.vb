' Lets the user pick a printable document or an external application, and exposes the choice
' through SelectedDocument. On load it fills the filter combos, takes a cached DataTable of
' documents, builds the documents tree through ShowDocuments, LoadDocumentsWithFilter and
' FillTree, and lists external applications from the registry on a second tab. ShowDocuments turns
' the combos, the search box and the active country into a DataView row filter. Each matching row
' is translated and added to the tree, nested by its backslash-separated group path when tree mode
' is checked. The chosen node's Tag details receive the preselected document's ID and become the
' result.
Imports Telbebex.Common
Imports Telbebex.Documents.PrintCenter
Imports Telbebex.Setup
Imports Telbebex.Controls
Imports Telbebex.Resources

Imports Microsoft.Win32

''' <summary>
''' Document selection form
''' </summary>
''' <remarks>
''' Form for selecting a printing or email document from the end user.
''' The document details could be obtained via the
''' <see cref="SelectedDocument">SelectedDocument</see>
''' property of the form.
''' </remarks>
Public Class DocumentSelectionForm
    Inherits MIForm

#Region "Constants"

    Private Const DocumentDescriptionCacheFileName As String = "DocumentDescriptionCache.xml"

#End Region

#Region "Variables"

    ''' <summary>
    ''' Details handed in through the SelectedDocument setter; only its ID and Path are read, to
    ''' preselect a node and to stamp the ID onto the result.
    ''' </summary>
    Private m_originalDocumentDetails As DocumentDetails
    ''' <summary>
    ''' Details of the node the user confirmed; stays unset unless a leaf node is accepted.
    ''' </summary>
    Private m_documentDetails As DocumentDetails
    Private m_firstLoadFlag As Boolean

    ''' <summary>
    ''' Last trimmed search text that triggered a rebuild, so edits that change only surrounding
    ''' spaces do not reload the tree.
    ''' </summary>
    Private m_filter As String

    Private m_config As Configuration

    ''' <summary>
    ''' Table of all document types, filled once by LoadDocumentsTable and filtered through a new
    ''' DataView on every ShowDocuments call.
    ''' </summary>
    Private m_documentsTable As DataTable = Nothing

    Private m_cache As DocumentDetailsCache

#End Region

#Region "Properties"

    ''' <summary>
    ''' Sets or gets the document to be opened
    ''' </summary>
    Public Property SelectedDocument() As DocumentDetails
        Get
            ' The getter returns the user's choice, not the value given to the setter.
            Return m_documentDetails
        End Get
        Set(ByVal Value As DocumentDetails)
            ' The setter only supplies the document to preselect and whose ID is carried over.
            m_originalDocumentDetails = Value
        End Set
    End Property

#End Region

#Region "Main"

    ''' <summary>
    ''' Constructor
    ''' </summary>
    Public Sub New(ByVal config As Configuration)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        Me.InitializeComponent()
        m_firstLoadFlag = False
        m_filter = String.Empty

        m_config = config

        ' The cache supplies the documents table in LoadDocumentsTable.
        m_cache = New DocumentDetailsCache()
    End Sub

    Private Sub LoadDocumentsWithFilter(ByVal filter As String)
        Dim dataView As DataView
        Dim element As DocumentDetails
        Dim rowView As DataRowView

        ' The tree is rebuilt from scratch on every filter change, so no earlier nodes or
        ' selection survive.
        Me.tvDocuments.Nodes.Clear()
        dataView = New DataView(m_documentsTable)
        dataView.RowFilter = filter
        ' When no rows match, the tree is left empty and is not sorted.
        If dataView.Count > 0 Then
            element = New DocumentDetails()
            For Each rowView In dataView
                element.Path = CStr(rowView("Path"))
                element.Name = CStr(rowView("Name"))
                element.Group = CStr(rowView("Group"))
                element.Description = CStr(rowView("Description"))
                ' The stored integer is mapped back onto the four known element types.
                Select Case CInt(rowView("DocumentType"))
                    Case CInt(TExternalElementType.CrystalDocument)
                        element.DocumentType = TExternalElementType.CrystalDocument

                    Case CInt(TExternalElementType.ExcelDocument)
                        element.DocumentType = TExternalElementType.ExcelDocument

                    Case CInt(TExternalElementType.ExternalApplication)
                        element.DocumentType = TExternalElementType.ExternalApplication

                    Case CInt(TExternalElementType.UserReportsDocument)
                        element.DocumentType = TExternalElementType.UserReportsDocument

                End Select
                element.VisualStyle = CType(CInt(rowView("VisualStyle")), Telbebex.Common.TDocStyles)
                ' Rows whose style is vsUndefined are never shown, whatever filter is active.
                If element.VisualStyle <> TDocStyles.vsUndefined Then
                    ' In flat mode (checkbox unchecked) FillTree adds every document at the root
                    ' and ignores its group.
                    Me.FillTree(Me.tvDocuments, Nothing, TranslatedDetails(element), Me.chbTreeView.Checked)
                End If
            Next

            ' Sorting happens once after all nodes are added; group and document nodes sort
            ' together by text at each level.
            Me.tvDocuments.Sort()
        End If
    End Sub

    ''' <summary>
    ''' Returns the details with display texts resolved: resource keys starting with "str" are
    ''' looked up, Group is translated segment by segment, and a bracketed style label is appended
    ''' to Name.
    ''' </summary>
    Private Function TranslatedDetails(ByVal details As DocumentDetails) As DocumentDetails
        Dim newDetails As DocumentDetails

        newDetails = details
        Try
            If newDetails.Name.StartsWith("str") Then
                newDetails.Name = Dictionary.GetResource(newDetails.Name)
            End If
            ' A name that is empty or blank after lookup falls back to Path, so every node still
            ' has a text.
            If (newDetails.Name.Trim() = String.Empty) Then
                newDetails.Name = newDetails.Path 'Path is unique (the primary key)
            End If

            If newDetails.Description.StartsWith("str") Then
                newDetails.Description = Dictionary.GetResource(newDetails.Description)
            End If

            newDetails.Group = Me.TranslateReportType(newDetails.Group)

            ' Styles without a case here, vsUndefined included, leave Name without a suffix.
            Select Case newDetails.VisualStyle
                Case TDocStyles.vsDoctor
                    newDetails.Name &= " (" & Dictionary.GetResource("strDocStyle01") & ")"

                Case TDocStyles.vsDescription
                    newDetails.Name &= " (" & Dictionary.GetResource("strDocStyle02") & ")"

                Case TDocStyles.vsCorrect
                    newDetails.Name &= " (" & Dictionary.GetResource("strDocStyle03") & ")"

                Case TDocStyles.vsOrel
                    newDetails.Name &= " (" & Dictionary.GetResource("strDocStyle04") & ")"

                Case TDocStyles.vsOrderPrinting
                    newDetails.Name &= " (" & Dictionary.GetResource("strDocStyle05") & ")"

                Case TDocStyles.vsPriceView
                    newDetails.Name &= " (" & Dictionary.GetResource("strDocStyle06") & ")"

                Case TDocStyles.vsBarLabels
                    newDetails.Name &= " (" & Dictionary.GetResource("strDocStyle07") & ")"

                Case TDocStyles.vsSpecial
                    newDetails.Name &= " (" & Dictionary.GetResource("strSpecial") & ")"

            End Select
        Catch ex As Exception
            ErrorReport.ShowError(ex, "Telbebex.Documents.DocumentSelectionForm.TranslatedDetails()", "")
        End Try

        Return newDetails
    End Function

    ''' <summary>
    ''' Translates each backslash-separated segment and rejoins them, always ending with "\".
    ''' Example: "strX\Misc" becomes the translation of strX, then "\Misc\". An empty group gives
    ''' "\", which FillTree treats as the root.
    ''' </summary>
    Private Function TranslateReportType(ByVal type As String) As String
        Dim segment As String
        Dim translated As String
        Dim sName As String
        Dim words() As String

        sName = String.Empty
        translated = String.Empty
        words = type.Split("\"c)
        For Each segment In words
            If segment.StartsWith("str") Then
                translated = Dictionary.GetResource(segment)
                ' An unknown key yields an empty lookup, and the raw key is kept as the segment
                ' text.
                If (translated = "") Then
                    translated = segment 'To preserve the old behaviour
                End If
            Else
                translated = segment
            End If
            sName = sName & translated & "\"
        Next

        Return sName
    End Function

    ''' <summary>
    ''' Fills a TreeView with documents details
    ''' </summary>
    Private Sub FillTree(ByRef tvControl As TreeView, ByVal tnBase As TreeNode, ByVal details As DocumentDetails, ByVal treeViewMode As Boolean)
        Dim newNode As New TreeNode
        Dim i As Int32
        Dim sGroup As String
        Dim tnChildren() As TreeNode

        ' The leaf branch is reached for an empty group, a lone "\" (the trailing separator left
        ' by TranslateReportType), or when tree mode is off.
        If (details.Group.Trim = "" Or details.Group.Trim = "\") Or Not treeViewMode Then

            newNode.Text = details.Name
            ' Name is set as well as Text because Nodes.Find looks nodes up by Name; a document
            ' whose name equals a group name at the same level can therefore match as a group.
            newNode.Name = details.Name
            Select Case details.DocumentType
                Case TExternalElementType.CrystalDocument
                    ' Image indices 2 to 5 mark document kinds; indices 0 and 1 are the closed and
                    ' open group icons used by the expand handler.
                    newNode.ImageIndex = 3
                Case TExternalElementType.ExcelDocument
                    newNode.ImageIndex = 2
                Case TExternalElementType.ExternalApplication
                    newNode.ImageIndex = 4
                Case TExternalElementType.UserReportsDocument
                    newNode.ImageIndex = 5
            End Select
            ' The Tag carries the full details; a non-null Tag is how every other handler tells a
            ' document from a group.
            newNode.Tag = details
            If tnBase Is Nothing Then
                tvControl.Nodes.Add(newNode)
            Else
                tnBase.Nodes.Add(newNode)
            End If

        Else
            i = details.Group.IndexOf("\")

            If i > -1 Then
                sGroup = details.Group.Substring(0, i)
                ' Group is rewritten in place, so the recursion sees only the remaining segments.
                details.Group = details.Group.Substring(i + 1)
            Else
                sGroup = details.Group
                details.Group = ""
            End If

            If tnBase Is Nothing Then
                ' Only direct children of the current level are searched; nested groups are
                ' reached through the recursion.
                tnChildren = tvControl.Nodes.Find(sGroup, False)
            Else
                tnChildren = tnBase.Nodes.Find(sGroup, False)
            End If

            If tnChildren.Length > 0 Then
                FillTree(tvControl, tnChildren(0), details, treeViewMode)
            Else
                newNode.Text = sGroup
                newNode.Name = sGroup
                newNode.ImageIndex = 0
                ' Group nodes keep a null Tag, so selecting or double-clicking them never produces
                ' a result.
                newNode.Tag = Nothing
                If tnBase Is Nothing Then
                    tvControl.Nodes.Add(newNode)
                Else
                    tnBase.Nodes.Add(newNode)
                End If
                FillTree(tvControl, newNode, details, treeViewMode)
            End If

        End If
    End Sub


    ''' <summary>
    ''' Builds the row filter from the controls and reloads the tree. Example: type index 2, search
    ''' "inv", style index 3 gives "DocumentType = &lt;Excel value&gt; AND [Name] LIKE '%inv%' AND
    ''' ([Country] = '' OR [Country] LIKE '%&lt;country&gt;%') AND [VisualStyle] = '2'".
    ''' </summary>
    Private Sub ShowDocuments()
        Dim filter As String

        filter = String.Empty
        ' Item 0 is "All"; items 1 to 3 follow the order the Load handler adds them, and any other
        ' index throws.
        Select Case Me.cmbDocumentsType.SelectedIndex
            Case -1, 0
                filter = String.Empty

            Case 1
                filter = "DocumentType = " & CInt(TExternalElementType.CrystalDocument)

            Case 2
                filter = "DocumentType = " & CInt(TExternalElementType.ExcelDocument)

            Case 3
                filter = "DocumentType = " & CInt(TExternalElementType.UserReportsDocument)

            Case Else
                Throw New Exception("Unhandled document type.")

        End Select

        If Me.tbSearch.Text.Trim <> String.Empty Then
            If Not filter = String.Empty Then
                filter &= " AND "
            End If

            ' The search text is passed through QualifyRowFilter before being put inside the LIKE
            ' pattern and its quotes.
            filter &= "[Name] LIKE '%" & _
            Common.QualifyRowFilter(Me.tbSearch.Text.Trim) & "%'"
        End If

        If Not filter = String.Empty Then
            filter &= " AND "
        End If

        ' The country clause is always appended, so documents with no country or one containing
        ' the active abbreviation are the only ones shown.
        filter &= "([Country] = '' OR [Country] LIKE '%" & m_config.ActiveCountryAbbreviation & "%')"

        If Me.cmbVisualStyle.SelectedIndex > 0 Then
            If Not filter = String.Empty Then
                filter &= " AND "
            End If

            ' The combo's item 0 is "All", so the index is shifted down by one to get the style
            ' value.
            filter &= "[VisualStyle] = '" & Me.cmbVisualStyle.SelectedIndex - 1 & "'"
        End If

        Me.LoadDocumentsWithFilter(filter)
    End Sub

    ''' <summary>
    ''' Lists external applications from a fixed key under HKEY_LOCAL_MACHINE, opened read-only:
    ''' each value name becomes the display name and its data the path. When the key is absent the
    ''' tab stays empty.
    ''' </summary>
    Private Sub LoadExternalApps()
        Dim regAppPathKey As RegistryKey
        Dim regValue As String

        Dim regValueNames() As String

        Dim newItem As DocumentDetails

        newItem = New DocumentDetails()

        Me.tvExtApplications.Nodes.Clear()

        regAppPathKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Telbebex\Warehouse Pro\Print Center", False)

        If Not regAppPathKey Is Nothing Then
            regValueNames = regAppPathKey.GetValueNames

            For Each regValue In regValueNames
                newItem.Name = regValue
                newItem.Path = CStr(regAppPathKey.GetValue(regValue))
                newItem.DocumentType = TExternalElementType.ExternalApplication
                newItem.Description = String.Empty
                newItem.Group = String.Empty

                ' External applications are always added flat, with no group.
                Me.FillTree(Me.tvExtApplications, Nothing, Me.TranslatedDetails(newItem), False)
            Next

            regAppPathKey.Close()
        End If

    End Sub

    ''' <summary>
    ''' Maps an Excel document description onto DocumentDetails with ID 0; Caption becomes Name,
    ''' FilePath becomes Path and Type becomes Group.
    ''' </summary>
    Private Function ExcelDocumentDetailsToDocumentDetails(ByVal value As ExcelDocument.ExcelDocumentsDetails) As DocumentDetails
        Return New DocumentDetails() With {.Name = value.Caption, _
            .Path = value.FilePath, _
            .Group = value.Type, _
            .Description = value.Description, _
            .DocumentType = TExternalElementType.ExcelDocument, _
            .Country = value.Country, _
            .VisualStyle = value.VisualStyle, _
            .ID = 0 _
        }
    End Function

    Private Function CrystalDocumentDetailsToDocumentDetails(ByVal value As CrystalReportsDocument.CrystalDocumentsDetails) As DocumentDetails
        Return New DocumentDetails() With {.Name = value.Caption, _
            .Path = value.FilePath, _
            .Group = value.Type, _
            .Description = value.Description, _
            .DocumentType = TExternalElementType.CrystalDocument, _
            .Country = value.Country, _
            .VisualStyle = value.VisualStyle, _
            .ID = 0 _
        }
    End Function

    ''' <summary>
    ''' Same mapping for an external program; Country and VisualStyle are not set here.
    ''' </summary>
    Private Function ExternalApplicationDetailsToDocumentDetails(ByVal value As ExternalApplication.ExternalExeDetails) As DocumentDetails
        Return New DocumentDetails() With {.Name = value.Caption, _
            .Path = value.FileName, _
            .Group = value.Type, _
            .Description = value.Description, _
            .DocumentType = TExternalElementType.ExternalApplication, _
            .ID = 0 _
        }
    End Function

    ''' <summary>
    ''' Copies the preselected document's ID onto the chosen details, so the caller receives the ID
    ''' it passed in whichever document was picked.
    ''' </summary>
    Private Function SetDocumentDetails(ByVal docDetails As DocumentDetails) As DocumentDetails
        Dim retValue As DocumentDetails

        retValue = docDetails
        retValue.ID = m_originalDocumentDetails.ID

        Return retValue
    End Function

    ''' <summary>
    ''' Runs only when the preselected ID is above -1: it switches to the tab matching the document
    ''' kind and selects the node whose Path matches. If no node matches, SelectedNode is set to
    ''' Nothing.
    ''' </summary>
    Private Sub SetActiveDocument()
        Dim tn As TreeNode

        If m_originalDocumentDetails.ID > -1 Then
            If m_originalDocumentDetails.DocumentType = TExternalElementType.ExternalApplication Then
                Me.ctrlTabDocuments.SelectedIndex = 1
                tn = Me.GetNode(m_originalDocumentDetails.Path, Me.tvExtApplications.Nodes)
                Me.tvExtApplications.SelectedNode = tn
                Me.tvExtApplications.Select()
            Else
                Me.ctrlTabDocuments.SelectedIndex = 0
                tn = Me.GetNode(m_originalDocumentDetails.Path, Me.tvDocuments.Nodes)
                Me.tvDocuments.SelectedNode = tn
                Me.tvDocuments.Select()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Depth-first search for the first node whose details have the given Path; group nodes have no
    ''' Tag and are only descended into.
    ''' </summary>
    Private Function GetNode(ByVal filePath As String, ByVal parentCollection As TreeNodeCollection) As TreeNode
        Dim foundNode As TreeNode
        Dim tn As TreeNode
        Dim dd As DocumentDetails

        foundNode = Nothing
        For Each tn In parentCollection
            If Not tn.Tag Is Nothing Then
                dd = CType(tn.Tag, DocumentDetails)
                If dd.Path = filePath Then
                    foundNode = tn
                End If
            End If
            If foundNode Is Nothing AndAlso tn.GetNodeCount(False) > 0 Then
                foundNode = Me.GetNode(filePath, tn.Nodes)
            End If
            If Not foundNode Is Nothing Then
                Exit For
            End If
        Next

        Return foundNode
    End Function

    Private Sub SetResources()
        tabDocuments.Text = Dictionary.GetResource("strDocument")
        tabEmulators.Text = Dictionary.GetResource("strExternalApplications")
    End Sub
#End Region

#Region "Event Handling"

    ''' <summary>
    ''' Form Load Event
    ''' </summary>
    Private Sub DocumentSelectionForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The busy state brackets the whole load.
        CommonModule.Busy(True)
        SetHelpKeyword(Me, Telbebex.Resources.Dictionary.GetResource("strHelpPrintController"))

        Me.cmbDocumentsType.Items.Clear()
        Me.cmbDocumentsType.Items.Add(Dictionary.GetResource("strAll"))
        Me.cmbDocumentsType.Items.Add(Dictionary.GetResource("strStandartDocuments"))
        Me.cmbDocumentsType.Items.Add(Dictionary.GetResource("tabExcelDocuments.Text"))
        Me.cmbDocumentsType.Items.Add(Dictionary.GetResource("strCustomDocuments"))
        ' Setting the index raises Combos_SelectedIndexChanged, which calls ShowDocuments while
        ' m_firstLoadFlag is False.
        Me.cmbDocumentsType.SelectedIndex = 0

        Me.cmbVisualStyle.Items.Clear()
        Me.cmbVisualStyle.Items.Add(Dictionary.GetResource("strAll"))
        Me.cmbVisualStyle.Items.Add(Dictionary.GetResource("strDocStyle00"))
        Me.cmbVisualStyle.Items.Add(Dictionary.GetResource("strDocStyle01"))
        Me.cmbVisualStyle.Items.Add(Dictionary.GetResource("strDocStyle02"))
        Me.cmbVisualStyle.Items.Add(Dictionary.GetResource("strDocStyle03"))
        Me.cmbVisualStyle.Items.Add(Dictionary.GetResource("strDocStyle04"))
        Me.cmbVisualStyle.Items.Add(Dictionary.GetResource("strDocStyle05"))
        Me.cmbVisualStyle.Items.Add(Dictionary.GetResource("strDocStyle06"))
        Me.cmbVisualStyle.Items.Add(Dictionary.GetResource("strDocStyle07"))
        Me.cmbVisualStyle.Items.Add(Dictionary.GetResource("strSpecial"))
        Me.cmbVisualStyle.SelectedIndex = 0

        Me.SetResources()

        ' The table must be loaded before ShowDocuments filters it.
        Me.LoadDocumentsTable()

        Me.ShowDocuments()
        Me.LoadExternalApps()
        Me.m_firstLoadFlag = False

        ' Restores the two combos and the tree-mode checkbox saved at the last close; this runs
        ' after the trees are built, and SetActiveDocument follows so the preselection applies to
        ' the final tree.
        Serialization.Restore("DocumentSelectionForm.dat", Me, Me.cmbDocumentsType, Me.cmbVisualStyle, Me.chbTreeView)
        Me.SetActiveDocument()
        CommonModule.Busy(False)
    End Sub

    ''' <summary>
    ''' Takes the cached table for all four element types and translates "str" resource-key names in
    ''' place, so the LIKE search on [Name] matches the texts the user sees.
    ''' </summary>
    Private Sub LoadDocumentsTable()
        Dim row As DataRow

        m_documentsTable = m_cache.CacheTable(New TExternalElementType() {TExternalElementType.CrystalDocument, TExternalElementType.ExcelDocument, TExternalElementType.UserReportsDocument, TExternalElementType.ExternalApplication})
        ' The column check keeps a table without a Name column from failing the loop.
        If m_documentsTable.Columns.Contains("Name") Then
            For Each row In m_documentsTable.Rows
                If CStr(row("Name")).StartsWith("str") Then
                    row("Name") = Dictionary.GetResource(CStr(row("Name")))
                End If
            Next
        End If

    End Sub

    Private Sub DocumentSelectionForm_Closing() Handles Me.Closing
        ' Saves the same three controls that the Load handler restores.
        Serialization.Save("DocumentSelectionForm.dat", Me, Me.cmbDocumentsType, Me.cmbVisualStyle, Me.chbTreeView)
    End Sub

    ''' <summary>
    ''' This Sub is separate handler for the two combos on the form
    '''     - it reloads the Form
    ''' </summary>
    Private Sub Combos_SelectedIndexChanged(ByVal sender As System.Object, _
                                            ByVal e As System.EventArgs) _
                                                Handles cmbDocumentsType.SelectedIndexChanged, _
                                                    cmbVisualStyle.SelectedIndexChanged
        ' Both combos and the checkbox share this guard before rebuilding the tree.
        If Not Me.m_firstLoadFlag Then
            Me.ShowDocuments()
        End If
    End Sub

    ''' <summary>
    ''' Opens or closes the node images when expanding or collapsing
    ''' </summary>
    Private Sub tvDocuments_AfterCollapseExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvDocuments.AfterCollapse, tvDocuments.AfterExpand
        ' Swaps group nodes between the open (1) and closed (0) folder icons.
        If e.Node.IsExpanded Then
            ' node is expanded
            e.Node.ImageIndex = 1
        Else
            ' node is collapsed
            e.Node.ImageIndex = 0
        End If
    End Sub


    ''' <summary>
    ''' Shows the description of a selected document and keeps its selected icon equal to its normal
    ''' icon; a group node clears the description and shows the folder icon for its state.
    ''' </summary>
    Private Sub tvDocuments_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvDocuments.AfterSelect
        Dim element As DocumentDetails

        If Not e.Node.Tag Is Nothing Then
            'this block is visualising the main tvdocument node (tabdocument)
            element = CType(e.Node.Tag, DocumentDetails)

            Me.lblDescription.Text = element.Description
            Select Case element.DocumentType
                Case TExternalElementType.CrystalDocument
                    e.Node.SelectedImageIndex = 3
                Case TExternalElementType.ExcelDocument
                    e.Node.SelectedImageIndex = 2
                Case TExternalElementType.UserReportsDocument
                    e.Node.SelectedImageIndex = 5
            End Select
        Else
            'this block is visualising the tvdocument node (treeview)
            Me.lblDescription.Text = String.Empty
            If e.Node.IsExpanded Then
                ' node is expanded
                e.Node.SelectedImageIndex = 1
            Else
                ' node is collapsed
                e.Node.SelectedImageIndex = 0
            End If
        End If

    End Sub

    Private Sub tvDocuments_NodeMouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles tvDocuments.NodeMouseDoubleClick
        ' Only document nodes accept the double-click; double-clicking a group just toggles it.
        If Not (e.Node.Tag Is Nothing) Then
            If Not Me.tvDocuments.SelectedNode Is Nothing Then
                Me.m_documentDetails = Me.SetDocumentDetails(CType(e.Node.Tag, DocumentDetails))
            End If
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub tvExtApplications_NodeMouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles tvExtApplications.NodeMouseDoubleClick
        If Not (e.Node.Tag Is Nothing) Then
            If Not Me.tvExtApplications.SelectedNode Is Nothing Then
                Me.m_documentDetails = Me.SetDocumentDetails(CType(e.Node.Tag, DocumentDetails))
            End If
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' The form always closes, but DialogResult is OK only when a document node, not a group, is
    ''' selected on the active tab.
    ''' </summary>
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLoad.Click

        If Me.ctrlTabDocuments.SelectedIndex = 0 Then
            If Not Me.tvDocuments.SelectedNode Is Nothing AndAlso _
            Not Me.tvDocuments.SelectedNode.Tag Is Nothing Then
                Me.m_documentDetails = Me.SetDocumentDetails(CType(Me.tvDocuments.SelectedNode.Tag, DocumentDetails))
                Me.DialogResult = Windows.Forms.DialogResult.OK
            End If
        Else
            If Not Me.tvExtApplications.SelectedNode Is Nothing AndAlso _
            Not Me.tvExtApplications.SelectedNode.Tag Is Nothing Then
                Me.m_documentDetails = Me.SetDocumentDetails(CType(Me.tvExtApplications.SelectedNode.Tag, DocumentDetails))
                Me.DialogResult = Windows.Forms.DialogResult.OK
            End If
        End If

        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub chbTreeView_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chbTreeView.CheckedChanged
        If Not Me.m_firstLoadFlag Then
            Me.ShowDocuments()
        End If
    End Sub

    Private Sub tbSearch_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbSearch.TextChanged
        ' Trimmed text is compared with the last search, so adding or removing spaces at either
        ' end does not rebuild the tree.
        If Me.tbSearch.Text.Trim <> Me.m_filter Then
            Me.ShowDocuments()
            Me.m_filter = Me.tbSearch.Text.Trim()
        End If
    End Sub


    ''' <summary>
    ''' Ctrl+Q or Ctrl+Shift+F8 shows the selected document's file path; AndAlso binds tighter than
    ''' Or, so each key combination is tested as a whole.
    ''' </summary>
    Private Sub DocumentSelectionForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        'Show Document information for Debugging purposes
        If e.Control AndAlso e.KeyCode = Keys.Q Or _
            e.Control AndAlso e.Shift AndAlso e.KeyCode = Keys.F8 Then
            If Me.ctrlTabDocuments.SelectedTab Is Me.tabDocuments AndAlso Not Me.tvDocuments.SelectedNode Is Nothing Then
                Dim dd As DocumentDetails

                dd = CType(Me.tvDocuments.SelectedNode.Tag, DocumentDetails)
                MIMessageBox.Show(dd.Path, "Document file path:")
            End If
        End If
    End Sub

#End Region

End Class
