' Lets the user tick which documents from a caller-supplied table should be printed or previewed,
' then writes the choice back into that table's Action column. On load, rows marked Choose become
' tree nodes keyed by Document_Id and tagged with their file path. The tick states and window
' position saved for the same entry ID are then restored. Print and Preview turn ticked Choose
' rows into the matching action and the other Choose rows into -1, while Cancel turns every Choose
' row into -1. On closing, the position and tick states are written to an XML file for that entry
' ID.
Option Strict On
Imports Telbebex.Common
Imports Telbebex.Common.CommonModule
Imports Telbebex.Controls
Imports Telbebex.Resources.Dictionary
Imports System.IO
Imports System.Windows.Forms
Imports System.Xml

Public Class ChooseDocumentForm

#Region "Public properties"

    ''' <summary>
    ''' The caller fills this table and reads it back after the dialog closes; the form edits the
    ''' Action column of its rows in place, so it must be set before the form loads.
    ''' </summary>
    Public Property DocumentsTable() As DataTable
        Get
            Return m_dtDocuments
        End Get
        Set(ByVal value As DataTable)
            m_dtDocuments = value
        End Set
    End Property

    ''' <summary>
    ''' Selects which XML file holds the form's saved state, so each entry ID remembers its own
    ''' ticks and position; if never set it stays 0 and all such forms share one file.
    ''' </summary>
    Public WriteOnly Property EntryID() As Integer
        Set(ByVal value As Integer)
            m_entryID = value
        End Set
    End Property

#End Region

#Region "Private methods"

    Private Sub LoadDocuments()

        For Each drDocument As DataRow In m_dtDocuments.Rows

            If CType(drDocument("Action"), Integer) = CInt(PrintCenter.TDocumentAction.Choose) Then
                Dim sDocumentName As String = String.Empty
                Dim vsDocumentStyle As TDocStyles = CType(0, TDocStyles)

                ' When the table has its own DocumentName column, that text is shown as is and the
                ' style stays 0, so no style label is added; otherwise the name comes from the
                ' cache, keyed by file path.
                If m_dtDocuments.Columns.Contains("DocumentName") Then
                    sDocumentName = CStr(drDocument("DocumentName"))
                Else
                    Dim sFilePath As String = CType(drDocument("FilePath"), String)
                    ' If the cache has no name for the path, the text stays empty and the style
                    ' stays 0, so a node with empty text is still added.
                    If m_cache.DocumentDetails(sFilePath).Name IsNot Nothing AndAlso m_cache.DocumentDetails(sFilePath).Name <> String.Empty Then
                        With m_cache.DocumentDetails(sFilePath)
                            Dim sName As String = .Name
                            vsDocumentStyle = .VisualStyle
                            sDocumentName = sName
                            ' Names beginning with "str" are treated as resource keys and replaced
                            ' by their localized text.
                            If sName <> String.Empty AndAlso sName.StartsWith("str") Then
                                sDocumentName = GetResource(sName)
                            End If

                            ' The style label is appended in parentheses, so a name with
                            ' DocumentStyle02 becomes the name, a space, and the strDocStyle02
                            ' text in brackets; styles not listed add nothing.
                            Select Case vsDocumentStyle
                                Case TDocStyles.DocumentStyle01
                                    sDocumentName += " (" & GetResource("strDocStyle01") & ")"
                                Case TDocStyles.DocumentStyle02
                                    sDocumentName += " (" & GetResource("strDocStyle02") & ")"
                                Case TDocStyles.DocumentStyle03
                                    sDocumentName += " (" & GetResource("strDocStyle03") & ")"
                                Case TDocStyles.DocumentStyle04
                                    sDocumentName += " (" & GetResource("strDocStyle04") & ")"
                                Case TDocStyles.DocumentStyle05
                                    sDocumentName += " (" & GetResource("strDocStyle05") & ")"
                                Case TDocStyles.DocumentStyle06
                                    sDocumentName += " (" & GetResource("strDocStyle06") & ")"
                                Case TDocStyles.DocumentStyle07
                                    sDocumentName += " (" & GetResource("strDocStyle07") & ")"
                                Case TDocStyles.Invisible
                                    sDocumentName += " (" & GetResource("strSpecial") & ")"
                            End Select
                        End With
                    End If
                End If
                ' A row whose cached style is 100 gets no node; IsDocumentChecked then finds
                ' nothing for it, so SaveTable marks it -1.
                If vsDocumentStyle <> CType(100, TDocStyles) Then
                    ' Type serves as both the normal and the selected image index. Name holds
                    ' Document_Id so IsDocumentChecked can find the node by key, and Tag holds the
                    ' path that Serialize and SetNodeCheckedStateByTag match on.
                    Dim nodeDoc As New TreeNode(sDocumentName, CType(drDocument("Type"), Integer), CType(drDocument("Type"), Integer))
                    nodeDoc.Name = CType(drDocument("Document_Id"), String)
                    nodeDoc.Tag = CType(drDocument("FilePath"), String)
                    tvDocuments.Nodes.Add(nodeDoc)
                End If
            End If
        Next
    End Sub

    Private Function IsDocumentChecked(ByVal id As Integer) As Boolean
        ' The id is turned into text to match the node Name set from Document_Id in LoadDocuments;
        ' an id with no node counts as unticked.
        Dim sId As String = CType(id, String)
        Dim bResult As Boolean = False
        If tvDocuments.Nodes.ContainsKey(sId) Then
            If tvDocuments.Nodes.Item(sId).Checked Then bResult = True
        End If
        Return bResult
    End Function

    ''' <summary>
    ''' Only rows still marked Choose are rewritten. Ticked ones get value and the rest
    ''' get -1, so rows that got no node in the tree also end up as -1.
    ''' </summary>
    Private Sub SaveTable(ByVal value As Integer)
        For Each drDocument As DataRow In m_dtDocuments.Rows
            If CType(drDocument("Action"), Integer) = CInt(PrintCenter.TDocumentAction.Choose) Then
                If IsDocumentChecked(CType(drDocument("Document_Id"), Integer)) Then
                    drDocument("Action") = CType(value, String)
                Else
                    drDocument("Action") = "-1"
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Used by Cancel: every row still marked Choose becomes -1, whatever is ticked.
    ''' </summary>
    Private Sub SaveTableWithEmptyDocs()
        For Each drDocument As DataRow In m_dtDocuments.Rows
            If CType(drDocument("Action"), Integer) = CInt(PrintCenter.TDocumentAction.Choose) Then
                drDocument("Action") = "-1"
            End If
        Next
    End Sub

    Private Sub Serialize()
        Try
            ' Entry 7 with index 2 gives SerializationFolder/2/ChooseDocumentForm7; Deserialize
            ' builds the same path.
            Dim sId As String = "ChooseDocumentForm" & CType(m_entryID, String)

            If Not Directory.Exists(Serialization.SerializationFolder) Then
                Directory.CreateDirectory(Serialization.SerializationFolder)
            End If

            Dim sFolder As String = CType(Serialization.SerializationIndex, String)
            If Not Directory.Exists(Serialization.SerializationFolder & "/" & sFolder) Then
                Directory.CreateDirectory(Serialization.SerializationFolder & "/" & sFolder)
            End If

            Dim sFilePath As String = Serialization.SerializationFolder & "/" & sFolder & "/" & sId
            Dim settings As XmlWriterSettings = New XmlWriterSettings
            settings.Indent = True
            settings.NewLineOnAttributes = True

            Using writer As XmlWriter = XmlWriter.Create(sFilePath, settings)
                writer.WriteStartDocument()
                writer.WriteStartElement("Form")

                writer.WriteStartElement("Location")
                writer.WriteStartAttribute("X")
                writer.WriteValue(CType(Me.Location.X, String))
                writer.WriteEndAttribute() 'X
                writer.WriteStartAttribute("Y")
                writer.WriteValue(CType(Me.Location.Y, String))
                writer.WriteEndAttribute()
                writer.WriteEndElement() 'Location

                For Each nodeDocument As TreeNode In tvDocuments.Nodes
                    writer.WriteStartElement("Document")

                    writer.WriteStartAttribute("Path")
                    writer.WriteValue(CType(nodeDocument.Tag, String))
                    writer.WriteEndAttribute()

                    writer.WriteStartAttribute("Checked")
                    ' A Boolean converts to the text True or False, which Deserialize turns back
                    ' into a Boolean with CType.
                    writer.WriteValue(CType(nodeDocument.Checked, String))
                    writer.WriteEndAttribute()

                    writer.WriteEndElement()
                Next
                writer.WriteEndElement() 'Form

                writer.WriteEndDocument()
            End Using
        Catch ex As Exception
            ' Failures are reported and swallowed, so closing the form never fails because the
            ' state could not be saved.
            Telbebex.Controls.ErrorReport.ShowError(ex, "Telbebex Warehouse.Documents.PrintCenter.ChooseDocumentForm.Serialize()", "")
        End Try
    End Sub

    Private Sub Deserialize()
        Try
            Dim sId As String = "ChooseDocumentForm" & CType(m_entryID, String)
            Dim sFolder As String = CType(Serialization.SerializationIndex, String)
            Dim sFilePath As String = Serialization.SerializationFolder & "/" & sFolder & "/" & sId

            Dim settings As XmlReaderSettings = New XmlReaderSettings
            settings.ConformanceLevel = ConformanceLevel.Fragment
            settings.IgnoreWhitespace = True
            settings.IgnoreComments = True

            ' Without a saved file the form keeps its default position and every node stays
            ' unticked.
            If System.IO.File.Exists(sFilePath) Then
                Using reader As XmlReader = XmlReader.Create(sFilePath, settings)
                    reader.ReadToFollowing("Location")
                    Dim X As Integer = CType(reader.Item("X"), Integer)
                    Dim Y As Integer = CType(reader.Item("Y"), Integer)
                    ' The saved position is used only when both coordinates are above zero, so a
                    ' saved X of 0 or below keeps the default position.
                    If X > 0 AndAlso Y > 0 Then Me.Location = New System.Drawing.Point(X, Y)

                    ' Each saved Document sets the tick of the node with that path. Paths no
                    ' longer in the tree are skipped, and nodes absent from the file keep their
                    ' state. This needs the nodes from LoadDocuments to exist already.
                    While reader.ReadToFollowing("Document")
                        Me.SetNodeCheckedStateByTag(reader.Item("Path"), CType(reader.Item("Checked"), Boolean))
                    End While
                End Using
            End If
        Catch ex As Exception
            ' A read or parse error, such as a non-numeric coordinate, is reported and swallowed,
            ' and whatever was restored before it stays.
            Telbebex.Controls.ErrorReport.ShowError(ex, "Telbebex Warehouse.Documents.PrintCenter.ChooseDocumentForm.Deserialize()", "")
        End Try
    End Sub

    ''' <summary>
    ''' Only the first node with a matching path is changed, so if two rows share a file path the
    ''' second keeps its state.
    ''' </summary>
    Private Sub SetNodeCheckedStateByTag(ByVal path As String, ByVal value As Boolean)
        For Each nodeDocument As TreeNode In tvDocuments.Nodes
            If CStr(nodeDocument.Tag) = path Then
                nodeDocument.Checked = value
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Also returns True when the tree has no nodes at all, so Print and Preview then refuse to
    ''' close.
    ''' </summary>
    Private Function NoDocumentSelection() As Boolean
        Dim bResult As Boolean = True

        For Each nodeDocument As TreeNode In tvDocuments.Nodes
            If nodeDocument.Checked Then
                bResult = False
                Exit For
            End If
        Next
        Return bResult
    End Function

#End Region

#Region "Private event handlers"

    Private Sub ChooseDocumentForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The cache must exist before LoadDocuments reads it, and Deserialize must follow
        ' LoadDocuments because it only sets nodes that already exist.
        m_cache = New DocumentDetailsCache
        LoadDocuments()
        Me.Deserialize()
    End Sub

    Private Sub ChooseDocumentForm_Closing() Handles Me.Closing
        ' Runs on every close, including after Cancel or from the title bar, so the ticks are
        ' saved even when nothing is printed.
        Me.Serialize()
    End Sub

    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        ' With nothing ticked a warning is shown and the form stays open with the table unchanged.
        If Me.NoDocumentSelection Then
            MIMessageBox.Show(GetResource("strNoSelectedDocumentsWarning"), GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
        Else
            ' Print means print directly, while Preview passes Preview.
            SaveTable(CInt(PrintCenter.TDocumentAction.Print))
            ' The table is updated before the OK result, so the caller can read the new actions as
            ' soon as the dialog returns.
            Me.DialogResult = DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub btnPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPreview.Click
        If Me.NoDocumentSelection Then
            MIMessageBox.Show(GetResource("strNoSelectedDocumentsWarning"), GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
        Else
            ' Same flow as Print, but ticked rows get the Preview action.
            SaveTable(CInt(PrintCenter.TDocumentAction.Preview))
            Me.DialogResult = DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' This runs for the Cancel button and for Esc, through CancelButton. Closing from the
        ' title bar skips it and leaves the rows marked Choose.
        SaveTableWithEmptyDocs()
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

#End Region

#Region "Private fields"

    ''' <summary>
    ''' Created anew on each load; LoadDocuments reads it only when the table has no DocumentName
    ''' column.
    ''' </summary>
    Private m_cache As DocumentDetailsCache

    Private m_dtDocuments As DataTable
    Private m_entryID As Integer

#End Region

End Class
