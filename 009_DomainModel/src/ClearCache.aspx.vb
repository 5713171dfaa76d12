' For a request from the local machine, clears and abandons the session, empties the application
' cache and calls Tools.Licence.rDom on the Config folder. The outcome goes to lblAlert; remote
' requests only get a refusal message.
Public Partial Class ClearCache
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim entry As DictionaryEntry
        Dim entries As Collections.IDictionaryEnumerator
        Dim list As New ArrayList()

        If Me.Request.IsLocal Then
            Session.Clear()
            Session.Abandon()
            Try
                entries = Cache.GetEnumerator()
                While entries.MoveNext()
                    entry = CType(entries.Current(), DictionaryEntry)
                    list.Add(entry.Key.ToString())
                End While

                ' Keys are removed only after enumeration has finished. Removing them while the
                ' cache enumerator is still walking the entries would disturb that enumeration.
                For Each cachekey As String In list
                    Cache.Remove(cachekey)
                Next
            Catch ex As Exception
                lblAlert.Text = "Error while accessing cache!&nbsp;&nbsp;<a href='Default.aspx'> &gt;&gt; </a>"
                Return
            End Try
            Tools.Licence.rDom(Server.MapPath("~/Config/"))
            lblAlert.Text = "Operation was successful!&nbsp;&nbsp;<a href='Default.aspx'> &gt;&gt; </a>"
        Else
            lblAlert.Text = "This operation is allowed from localhost only!"
        End If
    End Sub

End Class
