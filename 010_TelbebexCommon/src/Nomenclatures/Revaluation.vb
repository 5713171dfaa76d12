Imports Telbebex.Data
Imports Telbebex.Setup

Namespace Nomenclatures

    ''' <summary>
    ''' Keeps when the sale price of a good was last set (table revaluationdates: GoodID, Date,
    ''' and for a price set by a document its price, number and object).
    ''' </summary>
    Public Class Revaluation

        Private ReadOnly dbApplication As Database
        Private ReadOnly m_config As Configuration

        Public Sub New(ByVal dbApp As Database, ByVal config As Configuration)
            dbApplication = dbApp
            m_config = config
        End Sub

        ''' <summary>The price of a good was set now (by hand or by an import).</summary>
        Public Sub SaveRevaluationDate(ByVal goodID As Integer)
            SaveRevaluationDate(goodID, 0, 0, 0)
        End Sub

        ''' <summary>The price was set by a document: its price out, number and object.</summary>
        Public Sub SaveRevaluationDate(ByVal goodID As Integer, ByVal priceOut As Double, ByVal acct As Integer, ByVal objectID As Integer)
            dbApplication.ExecuteNonQuery("INSERT INTO revaluationdates (GoodID, PriceOut, Acct, ObjectID, Date, UserID) VALUES (?, ?, ?, ?, ?, ?)",
                                          goodID, priceOut, acct, objectID, DateTime.Now, If(m_config Is Nothing, 0, m_config.ActiveUserID))
        End Sub

        ''' <summary>The price was set now for the goods that carry one of these barcodes (empty ones are skipped).</summary>
        Public Sub SaveRevaluationDate(ByVal barcode1 As String, ByVal barcode2 As String, ByVal barcode3 As String)
            Dim ids As New HashSet(Of Integer)
            For Each barcode As String In New String() {barcode1, barcode2, barcode3}
                If String.IsNullOrEmpty(barcode) OrElse barcode.Trim() = String.Empty Then Continue For
                Using reader As IDataReader = dbApplication.ExecuteReader("SELECT ID FROM goods WHERE BarCode1 = ? OR BarCode2 = ? OR BarCode3 = ?",
                                                                          barcode.Trim(), barcode.Trim(), barcode.Trim())
                    While reader.Read()
                        ids.Add(CInt(reader(0)))
                    End While
                End Using
            Next
            For Each id As Integer In ids
                SaveRevaluationDate(id)
            Next
        End Sub

    End Class

End Namespace
