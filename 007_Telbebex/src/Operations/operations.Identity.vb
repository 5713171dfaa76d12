Imports Telbebex.Common.CommonModule
Imports Telbebex.Data

Namespace Operations
Partial Public MustInherit Class operations

    ''' <summary>
    ''' After an edit has replaced the rows of a document, gives its first row back the ID that the document had
    ''' before (oldID, read before the old rows were deleted), so that what refers to the document by that ID still
    ''' finds it. An oldID of -1 (none was found) leaves the new IDs.
    ''' </summary>
    Private Sub SaveOperationIdValue(ByVal country As TCountry, ByVal db As Database, ByVal operType As TOperType,
                                     ByVal docNumber As Integer, ByVal oldID As Integer)
        If oldID < 0 Then Return
        Dim newID As Object = db.ExecuteScalar("SELECT MIN(ID) FROM operations WHERE OperType = ? AND Acct = ?", CInt(operType), docNumber)
        If newID Is Nothing OrElse IsDBNull(newID) OrElse CInt(newID) = oldID Then Return
        db.ExecuteNonQuery("UPDATE operations SET ID = ? WHERE ID = ?", oldID, CInt(newID))
    End Sub

End Class
End Namespace
