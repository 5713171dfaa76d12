' A form that edits a price rule's name and script. The caller sets Script and RuleName before
' showing it. Load copies them into the text boxes and adds a templates drop-down built from an
' embedded XML resource. Save writes the trimmed text back into the same fields so the caller can
' read them after closing, while Cancel leaves them as passed in.
Imports Telbebex.Resources

Namespace Operations.PriceRules
Public Class PriceRulesAdvancedEdit

#Region "Constructors"

    Public Sub New()
        Me.InitializeComponent()
        Dictionary.ApplyResources(Me)
    End Sub

#End Region

#Region "Properties"
    Private m_Script As String
    ''' <summary>
    ''' Script to save for the rule
    ''' </summary>
    Public Property Script() As String
        Get
            Return m_Script
        End Get
        Set(ByVal value As String)
            m_Script = value
        End Set
    End Property

    Private m_Name As String
    ''' <summary>
    ''' Rule name
    ''' </summary>
    Public Property RuleName() As String
        Get
            Return m_Name
        End Get
        Set(ByVal value As String)
            m_Name = value
        End Set
    End Property

#End Region


#Region "Other methods"

    Private Sub LoadTemplates()
        Dim ds As DataSet = New DataSet
        ' The resource name must match exactly, since GetManifestResourceStream returns Nothing
        ' when no resource has that name.
        Using stream As System.IO.Stream = Me.GetType().Assembly.GetManifestResourceStream("PriceRulesTemplates.xml")
            ds.ReadXml(stream)
        End Using

        Dim ddb As ToolStripDropDownButton = New ToolStripDropDownButton
        Dim ddDown As ToolStripDropDown = New ToolStripDropDown
        Dim ruleName As String = String.Empty

        ' Only the first table is read, and each row must have Name and Value columns.
        For Each row As DataRow In ds.Tables(0).Rows()
            ruleName = row("Name").ToString
            ' Names starting with "str" are treated as resource keys and swapped for their
            ' localized text; any other name is shown as written.
            If ruleName.StartsWith("str") Then
                ruleName = Dictionary.GetResource(ruleName)
            End If
            AddToolStripButton(ddDown, ruleName, row("Value").ToString)
        Next

        ddb.Text = Dictionary.GetResource("strPriceRulesTemplates")
        ddb.DropDown = ddDown
        tsMain.Items.Add(ddb)

    End Sub

    Private Sub AddToolStripButton(ByVal tsDropDown As ToolStripDropDown, ByVal btnText As String, ByVal sqlQuery As String)

        Dim tsButton As ToolStripItem = tsDropDown.Items.Add(btnText)
        ' The tooltip also stores the template's script, which DropDownButton_Click reads back.
        tsButton.ToolTipText = sqlQuery

        AddHandler tsButton.Click, AddressOf DropDownButton_Click

    End Sub

    Private Sub DropDownButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' The template items are what Items.Add(String) makes on a plain ToolStripDropDown: a
        ' ToolStripButton under .NET, a ToolStripMenuItem under Mono; both are ToolStripItems.
        Dim tsButton As ToolStripItem = CType(sender, ToolStripItem)
        ' This replaces whatever script is in the box.
        tbRuleScript.Text = tsButton.ToolTipText
    End Sub

    Private Sub PriceRulesAdvancedEdit_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        tbRuleScript.Text = m_Script
        tbName.Text = m_Name
        LoadTemplates()
    End Sub

    Private Sub BtnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
        ' The properties change only here, so closing any other way keeps the caller's original
        ' values.
        m_Script = tbRuleScript.Text.Trim()
        m_Name = tbName.Text.Trim()
        Me.Close()
    End Sub

    Private Sub BtnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

#End Region

End Class
End Namespace
