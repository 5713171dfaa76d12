Imports System.Windows.Forms
Imports Telbebex.Controls
Imports Telbebex.Common.CommonModule
Imports Telbebex.Operations
Imports Telbebex.Setup
Imports Xunit

''' <summary>
''' The documents the main window's Documents menu opens and saves again: a saved delivery reopened by Edit delivery
''' (the chooser, then the delivery window) and a refund, each saved with the window's Save. Two goods of the test at
''' 20 % VAT (DocumentsTestData: apples and pears) in a location of the test.
''' </summary>
<Collection("Documents")>
Public Class DocumentEditTests
    Implements IDisposable

    Private ReadOnly m_Key As Integer = TestData.UniqueNumber()
    Private ReadOnly m_Database As Data.Database = TestData.OpenDatabase()
    Private ReadOnly m_Messages As New List(Of String)
    Private ReadOnly m_Main As MainForm
    Private ReadOnly m_Culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture

    Public Sub New()
        ' The program's culture (Program sets it at start): the chooser filters its dates in it.
        Threading.Thread.CurrentThread.CurrentCulture = SetCultureBG()
        DocumentsTestData.AddNomenclatures(m_Database, m_Key)
        m_Database.ExecuteNonQuery("INSERT INTO store (ObjectID, GoodID, Qtty, Price) VALUES (?, ?, 10, 10), (?, ?, 10, 5)", m_Key, m_Key, m_Key, m_Key + 1)
        m_Main = TestData.OpenMainWindow(m_Key)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Using DocumentsTestData.CloseMessages(m_Messages)
            m_Main.Dispose()
        End Using
        For Each document As DataRow In m_Database.ExecuteDataset("SELECT DISTINCT OperType, Acct FROM operations WHERE PartnerID = ?", m_Key).Tables(0).Rows
            m_Database.ExecuteNonQuery("DELETE FROM nextacct WHERE NextAcct LIKE ?", "%" & CStr(document("Acct")))
        Next
        m_Database.ExecuteNonQuery("DELETE FROM payments WHERE PartnerID = ?", m_Key)
        m_Database.ExecuteNonQuery("DELETE FROM store WHERE GoodID IN (?, ?)", m_Key, m_Key + 1)
        m_Database.ExecuteNonQuery("DELETE FROM operations WHERE PartnerID = ?", m_Key)
        DocumentsTestData.Remove(m_Database, m_Key)
        m_Database.Dispose()
        Threading.Thread.CurrentThread.CurrentCulture = m_Culture
    End Sub

    ''' <summary>Clicks the entry of the main window's Documents menu.</summary>
    Private Sub Open(ByVal caption As String)
        Dim documents As ToolStripMenuItem = m_Main.MainMenuStrip.Items.OfType(Of ToolStripMenuItem)().First(Function(menu) menu.Text = "&Documents")
        documents.DropDownItems.OfType(Of ToolStripMenuItem)().First(Function(item) item.Text = caption).PerformClick()
    End Sub

    ''' <summary>Apples 1 x 10 and pears 1 x 5 (prices without VAT, 20 % VAT) in the document's rows.</summary>
    Private Sub AddRows(ByVal document As Operations.operations)
        document.PartnerID = m_Key
        document.ObjectID = m_Key
        document.OperatorID = m_Key
        For Each good As Object() In {New Object() {m_Key, "Apples", 10.0}, New Object() {m_Key + 1, "Pears", 5.0}}
            document.AddOperationRow(New OperationData With {.GoodID = CInt(good(0)), .Name = CStr(good(1)), .Measure = "kg", .Quantity = 1,
                                                             .PriceIn = CDbl(good(2)), .PriceOut = CDbl(good(2)), .VATValue = 0.2})
        Next
    End Sub

    ''' <summary>
    ''' Saves the document's window with its Save button, as the user does: confirms the payment window of the type
    ''' (its caption given back) and answers No to the questions (print the document?).
    ''' </summary>
    Private Function Save(Of T As Form)(ByVal window As OperationsForm) As String
        Dim payment As String = Nothing
        Using answers As New Timer() With {.Interval = 50}
            AddHandler answers.Tick,
                Sub()
                    For Each box As MessageForm In Application.OpenForms.OfType(Of MessageForm)().Where(Function(f) f.Visible).ToList()
                        m_Messages.Add(String.Join(" ", box.Controls.Cast(Of Control)().Select(Function(c) c.Text)))
                        Dim no As Control = box.Controls("btnNo")
                        If no IsNot Nothing Then DirectCast(no, Button).PerformClick() Else box.Close()
                    Next
                    Dim dialog As T = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(f) f.Visible)
                    If dialog Is Nothing OrElse payment IsNot Nothing Then Return
                    payment = String.Join(" ", dialog.Controls.Find("lblOperation", True).Select(Function(c) c.Text))
                    DocumentsTestData.Find(Of Button)(dialog, "btnOK").PerformClick()
                End Sub
            answers.Start()
            DocumentsTestData.Find(Of Button)(window, "btnSave").PerformClick()
        End Using
        Return payment
    End Function

    <Fact>
    Public Sub EditDelivery_FromTheMainWindow_KeepsItsVATNumberAndOnePayment()
        ' A delivery saved as its window saves it: 15.00 and 3.00 VAT, its debt and payment.
        Dim delivery As New Delivery(m_Main.DatabaseApplication, m_Main.DatabaseReplication, m_Main.Config) With {.DocDate = Date.Today}
        AddRows(delivery)
        Assert.True(delivery.Validate(), delivery.InvalidData.Message)
        delivery.InitPayment(True, delivery.GetSupposedNextAcct())
        Assert.True(delivery.Save())
        Dim acct As Integer = delivery.DocNumber

        ' Documents > Edit delivery: the user clicks the delivery's cell in the chooser and confirms.
        Using chooser As New Timer() With {.Interval = 50}
            AddHandler chooser.Tick,
                Sub()
                    Dim form As ChooseDocumentForm = Application.OpenForms.OfType(Of ChooseDocumentForm)().FirstOrDefault()
                    If form Is Nothing Then Return
                    Dim grid As DataGridView = DocumentsTestData.Find(Of DataGridView)(form, "dgView")
                    Dim row As DataGridViewRow = grid.Rows.Cast(Of DataGridViewRow)().FirstOrDefault(Function(r) CStr(r.Cells("DocumentNo").Value) = CStr(acct))
                    If row Is Nothing Then Return
                    chooser.Stop()
                    grid.CurrentCell = row.Cells("DocumentNo")
                    DocumentsTestData.Find(Of Button)(form, "btnOK").PerformClick()
                End Sub
            chooser.Start()
            Open("Edit delivery")
        End Using
        Dim edited As DeliveryForm = Assert.Single(m_Main.MdiChildren.OfType(Of DeliveryForm)())
        Assert.Equal(TOperationState.Edit, edited.Operation.OperState)
        Assert.Empty(m_Messages)
        Assert.Equal(18.0, edited.Operation.TotalSum, 6)

        ' Saved again: the list of its payments names the delivery, its VAT stays, one pair of payment rows.
        Dim payment As String = Save(Of PaymentsListForm)(edited)
        Assert.Contains(acct.ToString("0000000000"), payment)
        Assert.Equal(3.0, CDbl(m_Database.ExecuteScalar("SELECT SUM(Qtty * VATIn) FROM operations WHERE OperType = ? AND Acct = ?", CInt(TOperType.Delivery), acct)), 6)
        Assert.Equal(2L, CLng(m_Database.ExecuteScalar("SELECT COUNT(*) FROM payments WHERE OperType = ? AND Acct = ? AND PartnerID = ?", CInt(TOperType.Delivery), acct, m_Key)))
    End Sub

    <Fact>
    Public Sub Refund_FromTheMainWindow_GivesBackTheVAT()
        ' Documents > Refund: apples 1 and pears 1 of a sale at 20 % VAT in the refund the window holds, saved as the
        ' window saves it.
        Open("Refund")
        Dim refund As Refund = DirectCast(Assert.Single(m_Main.MdiChildren.OfType(Of RefundForm)()).Operation, Refund)
        AddRows(refund)
        refund.DocDate = Date.Today
        Assert.Equal(18.0, refund.TotalSum, 6)
        Assert.True(refund.Validate(), refund.InvalidData.Message)
        refund.InitPayment(True, refund.GetSupposedNextAcct())
        Assert.True(refund.Save())

        Assert.Equal(3.0, CDbl(m_Database.ExecuteScalar("SELECT SUM(Qtty * VATOut) FROM operations WHERE OperType = ? AND Acct = ?", CInt(TOperType.Refund), refund.DocNumber)), 6)
    End Sub

    <Fact>
    Public Sub Delete_InTheChooserOfSalesToMerge_LeavesTheSale()
        ' A sale in the chooser of the sales to merge, a list that deletes no document; its Delete handler runs.
        DocumentsTestData.AddDocument(m_Database, m_Key, m_Key, Date.Today)
        Using form As New ChooseDocumentForm(m_Main.DatabaseApplication, m_Main.DatabaseReplication, m_Main.Config) With {.ChosenDocumentType = DocumentType.UnionSales}
            form.Show()
            Dim grid As DataGridView = DocumentsTestData.Find(Of DataGridView)(form, "dgView")
            Dim sale As Func(Of DataGridViewRow) = Function() grid.Rows.Cast(Of DataGridViewRow)().FirstOrDefault(Function(r) CStr(r.Cells("DocumentNo").Value) = CStr(m_Key))
            DocumentsTestData.WaitUntil(Function() sale() IsNot Nothing)
            grid.CurrentCell = sale().Cells("DocumentNo")
            GetType(Button).GetMethod("OnClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(DocumentsTestData.Find(Of Button)(form, "btnDeleteDoc"), New Object() {EventArgs.Empty})
        End Using
        Assert.Equal(2, CInt(m_Database.ExecuteScalar("SELECT COUNT(*) FROM operations WHERE OperType = ? AND Acct = ?", CInt(TOperType.Sale), m_Key)))
    End Sub

End Class
