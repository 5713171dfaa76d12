Imports System.IO
Imports System.Windows.Forms
Imports Telbebex.Common
Imports Telbebex.Common.CommonModule
Imports Telbebex.Controls
Imports Telbebex.Operations
Imports Telbebex.Setup
Imports Xunit

''' <summary>
''' The draft of a new sale (DraftCreator, started by OperationsForm.ProcessDraft): written every 30 seconds to the
''' user's folder of the database and offered again when a sale is opened next.
''' </summary>
<Collection("Documents")>
Public Class DraftTests
    Implements IDisposable

    ''' <summary>
    ''' The unique number serves as the good's ID in the sale row, as the key of the nomenclatures
    ''' and config made for this test, and as the name of the draft subfolder checked below.
    ''' </summary>
    Private ReadOnly m_Key As Integer = TestData.UniqueNumber()
    Private ReadOnly m_Database As Data.Database = TestData.OpenDatabase()
    Private ReadOnly m_Messages As New List(Of String)
    Private ReadOnly m_Folder As String = TestData.NewFolder()
    ''' <summary>
    ''' The shared folder is saved before the constructor replaces it, so Dispose can put it back
    ''' for the other tests of the collection.
    ''' </summary>
    Private ReadOnly m_SerializationFolder As String = Serialization.SerializationFolder
    Private ReadOnly m_Config As Configuration

    Public Sub New()
        DocumentsTestData.AddNomenclatures(m_Database, m_Key)
        m_Config = DocumentsTestData.NewConfig(m_Database, m_Key, Configuration.TStandartPrint.Never)
        ' Both settings are set before any sale form exists, so drafts go under the test's folder,
        ' then "drafts", then the key (the path built below).
        Serialization.SerializationFolder = m_Folder
        Serialization.DatabaseName = "drafts"
    End Sub

    ''' <summary>
    ''' The folder is restored first; the rows are removed while the database is still open, and the
    ''' database is disposed last.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Serialization.SerializationFolder = m_SerializationFolder
        DocumentsTestData.Remove(m_Database, m_Key)
        Directory.Delete(m_Folder, True)
        m_Database.Dispose()
    End Sub

    <Fact>
    Public Sub NewSale_IsWrittenAsADraftEvery30Seconds_AndOfferedOnReopen()
        Dim sale As New SaleForm(New Sale(m_Database, m_Database, m_Config, TOperType.Sale))
        sale.Show()
        ' The user picks two kilograms of apples in the first line.
        sale.Operation.ModifyOperationRow(sale.Operation.OperationTable.Rows(0),
                                          New OperationData With {.GoodID = m_Key, .Name = "Apples", .Measure = "kg", .Quantity = 2, .PriceOut = 10, .VATValue = 0.2})
        Dim drafts As String = Path.Combine(m_Folder, "drafts", CStr(m_Key))
        ' Forty seconds leaves a margin over the 30-second draft interval.
        Dim deadline As Date = Date.Now.AddSeconds(40)
        While Not (Directory.Exists(drafts) AndAlso Directory.GetFiles(drafts, "Operation_*.xml").Length > 0)
            Assert.True(Date.Now < deadline, "No draft was written within 40 seconds.")
            ' Pumping the message loop lets the form's timer tick on this thread; the sleep keeps
            ' the wait from spinning.
            Application.DoEvents()
            Threading.Thread.Sleep(50)
        End While
        ' Any question shown while closing is answered Yes and its text kept; the timer stops when
        ' the block ends.
        Using answers As Timer = DocumentsTestData.Answer("Yes", m_Messages)
            sale.Close()
        End Using

        ' The next sale offers the unfinished one: Yes brings the apples back.
        Dim again As SaleForm
        Using answers As Timer = DocumentsTestData.Answer("Yes", m_Messages)
            ' The offer of the unfinished sale appears while the new form opens, so the Yes answer
            ' must already be running.
            again = New SaleForm(New Sale(m_Database, m_Database, m_Config, TOperType.Sale))
            again.Show()
            ' A first row holding the key as its good means the draft was loaded.
            DocumentsTestData.WaitUntil(Function() CInt(again.Operation.OperationTable.Rows(0)("GoodID")) = m_Key)
        End Using
        Assert.Equal(2.0, CDbl(again.Operation.OperationTable.Rows(0)("Quantity")))
        Assert.NotEmpty(m_Messages)
        Using answers As Timer = DocumentsTestData.Answer("Yes", m_Messages)
            again.Close()
        End Using
    End Sub

End Class
