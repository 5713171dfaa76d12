Imports System.IO
Imports Telbebex.Controls
Imports Telbebex.Data
Imports Telbebex.Resources.Dictionary
Imports Telbebex.Setup

Namespace Global.Telbebex.Reports.UsersReports

    ''' <summary>
    ''' A user report definition: a DataSet file (.xml, or encrypted .mur) whose "Report" table holds the
    ''' caption and the report's SQL. The SQL names its filter values as @Name tokens; the "Filter" table
    ''' gives each token's Name and Caption. The optional "Column" and "Command" tables list the result's
    ''' columns and the commands offered on it.
    ''' </summary>
    Public Class MetaDocument

        Private m_definition As New DataSet

        Public Sub New(ByVal filePath As String, ByVal config As Configuration)
            If filePath.EndsWith("mur", StringComparison.OrdinalIgnoreCase) Then
                Dim data As Byte() = Telbebex.Common.Crypto.DecryptArray(File.ReadAllBytes(filePath))
                m_definition.ReadXml(New MemoryStream(data))
            Else
                m_definition.ReadXml(filePath)
            End If
        End Sub

        Private ReadOnly Property Report() As DataRow
            Get
                Return m_definition.Tables("Report").Rows(0)
            End Get
        End Property

        Public ReadOnly Property Caption() As String
            Get
                Return Report("Caption").ToString()
            End Get
        End Property

        Public ReadOnly Property SQL() As String
            Get
                If Not Report.Table.Columns.Contains("SQL") Then Return String.Empty
                Return Report("SQL").ToString()
            End Get
        End Property

        Public ReadOnly Property Filters() As DataTable
            Get
                Return m_definition.Tables("Filter")
            End Get
        End Property

        Public ReadOnly Property Columns() As DataTable
            Get
                Return m_definition.Tables("Column")
            End Get
        End Property

        Public ReadOnly Property DynamicCommands() As DataTable
            Get
                Return m_definition.Tables("Command")
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Asks for the filter values of a user report and gives its SQL with them filled in
    ''' (ExecutedSQL); a token left empty matches everything as '%' for LIKE filters or stays empty.
    ''' </summary>
    Public Class UsersReportsFilterForm
        Inherits MIForm

        Private m_dbApp As Database
        Private m_metaDocument As MetaDocument
        Private m_executedSQL As String = String.Empty
        Private WithEvents dgFilters As New DataGridView()
        Private WithEvents btnOK As New Button()
        Private WithEvents btnCancel As New Button()
        Private m_values As New DataTable("Filters")

        Public Sub New(ByVal dbApp As Database, ByVal dbReplication As Database, ByVal config As Configuration)
            m_dbApp = dbApp
            Me.Width = 480
            Me.Height = 320
            Me.StartPosition = FormStartPosition.CenterParent
            m_values.Columns.Add("Name", GetType(String))
            m_values.Columns.Add("Caption", GetType(String))
            m_values.Columns.Add("Value", GetType(String))
            dgFilters.Dock = DockStyle.Fill
            dgFilters.AllowUserToAddRows = False
            dgFilters.AllowUserToDeleteRows = False
            Dim buttons As New FlowLayoutPanel() With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft, .Height = 36}
            btnCancel.Text = GetResource("btnCancel.Text")
            btnCancel.DialogResult = DialogResult.Cancel
            btnOK.Text = GetResource("btnOK.Text")
            buttons.Controls.Add(btnCancel)
            buttons.Controls.Add(btnOK)
            Me.Controls.Add(dgFilters)
            Me.Controls.Add(buttons)
            Me.AcceptButton = btnOK
            Me.CancelButton = btnCancel
        End Sub

        ''' <summary>The report file, which the report is known by.</summary>
        Public Property ReportID() As String

        Public Property TaskPaneResultCommands() As DataTable

        Public Property DynamicColumns() As DataTable

        Public Property MetaDocument() As MetaDocument
            Get
                Return m_metaDocument
            End Get
            Set(ByVal value As MetaDocument)
                m_metaDocument = value
                Me.Text = value.Caption
                m_values.Rows.Clear()
                If value.Filters IsNot Nothing Then
                    For Each filter As DataRow In value.Filters.Rows
                        m_values.Rows.Add(filter("Name").ToString(), filter("Caption").ToString(), String.Empty)
                    Next
                End If
                dgFilters.DataSource = m_values
            End Set
        End Property

        ''' <summary>The report's SQL with the values entered; empty until OK is pressed.</summary>
        Public ReadOnly Property ExecutedSQL() As String
            Get
                Return m_executedSQL
            End Get
        End Property

        ''' <summary>Each @Name token gets its value as a quoted literal; longer names go first.</summary>
        Public Function BuildSQL() As String
            Dim sql As String = m_metaDocument.SQL
            Dim rows As DataRow() = m_values.Select(String.Empty, "Name DESC")
            For Each row As DataRow In rows
                sql = sql.Replace("@" & row("Name").ToString(), m_dbApp.ParseInputParameter(row("Value").ToString(), True))
            Next
            Return sql
        End Function

        Private Sub dgFilters_DataBindingComplete(ByVal sender As Object, ByVal e As DataGridViewBindingCompleteEventArgs) Handles dgFilters.DataBindingComplete
            dgFilters.Columns("Name").Visible = False
            dgFilters.Columns("Caption").ReadOnly = True
        End Sub

        Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
            dgFilters.EndEdit()
            m_executedSQL = BuildSQL()
            Me.DialogResult = DialogResult.OK
            Me.Close()
        End Sub

    End Class

End Namespace
