' Keeps a cached copy of the local goods table and marks downloaded goods that already exist
' there, filling in their local name and measurement. Goods still missing can be added after the
' user answers Yes to a question. Each successful add reloads the cache so later matching sees the
' new good.
Imports Telbebex.Operations.ServiceRSGE.DTOs

Namespace Operations.ServiceRSGE.Helpers

    ''' <summary>Class for matching and adding goods to the local database.</summary>
    Friend NotInheritable Class GoodsHelper

#Region "Fields"

        ''' <summary>The goods loaded from the database.</summary>
        Private Shared _databaseGoods As New DataTable()

#End Region

#Region "Methods"

        ''' <summary>
        ''' The old table is emptied before it is replaced by a fresh load.
        ''' </summary>
        Friend Shared Sub LoadGoodsFromDatabase()
            _databaseGoods.Clear()
            _databaseGoods = DatabaseHelper.LoadGoods()
        End Sub

        ''' <summary>
        ''' Leaves a good untouched when no row matches, so ExistingLocally keeps whatever value it
        ''' had before.
        ''' </summary>
        Private Shared Sub FindGoodInDatabase(good As GoodDTO)
            ' A good with no barcode is matched by its name, as the purchase finds it (DatabaseHelper.GetGoodIdByBarcode).
            Dim byName As Boolean = String.IsNullOrEmpty(good.Barcode)
            For Each dataRow As DataRow In _databaseGoods.Rows
                ' The first matching row wins.
                If If(byName, dataRow.Field(Of String)("Name") = good.Name,
                    dataRow.Field(Of String)("BarCode1") = good.Barcode Or
                    dataRow.Field(Of String)("BarCode2") = good.Barcode Or
                    dataRow.Field(Of String)("BarCode3") = good.Barcode) Then
                    good.LocalMeasurement = dataRow.Field(Of String)("Measure1")
                    good.LocalName = dataRow.Field(Of String)("Name")
                    good.ExistingLocally = True
                    Return
                End If
            Next
        End Sub

        ''' <summary>
        ''' Asks once for the whole list; All stops at the first good that fails to be added, so
        ''' later missing goods are not attempted.
        ''' </summary>
        Friend Shared Function AddNewGoodsToDatabaseWithMessage(ByRef listOfGoods As List(Of GoodDTO)) As Boolean
            If Not QuestionsHelper.AskForNewGoodsAdding() Then
                Return False
            End If

            Return listOfGoods.Where(Function(good) Not good.ExistingLocally).All(AddressOf AddNewGoodToDatabase)
        End Function

        Friend Shared Sub FindRelatedLocalGoods(ByRef list As List(Of GoodDTO))
            If list Is Nothing Then
                Throw New ArgumentNullException(NameOf(list))
            End If

            list.ForEach(AddressOf FindGoodInDatabase)
        End Sub

        ''' <summary>
        ''' Reloading after each add keeps the cache in step with the database.
        ''' </summary>
        Private Shared Function AddNewGoodToDatabase(good As GoodDTO) As Boolean
            If good.ExistingLocally Then
                Return True
            ElseIf Not DatabaseHelper.AddNewGood(good) Then
                Return False
            Else
                LoadGoodsFromDatabase()
                Return True
            End If
        End Function

        ''' <summary>
        ''' A good that already exists returns True without asking.
        ''' </summary>
        Friend Shared Function AddNewGoodToDatabaseWithMessage(good As GoodDTO) As Boolean
            If good.ExistingLocally Then
                Return True
            ElseIf Not QuestionsHelper.AskForNewGoodsAdding() Then
                Return False
            Else
                Return AddNewGoodToDatabase(good)
            End If
        End Function

#End Region

    End Class

End Namespace
