Imports Telbebex.Common
Imports Telbebex.Controls
Imports Telbebex.Operations.ServiceRSGE.Infrastructure
Imports Telbebex.Operations.ServiceRSGE.Helpers
Imports Telbebex.Operations.ServiceRSGE.Models
Imports Telbebex.Operations.ServiceRSGE.DTOs

Namespace Operations.ServiceRSGE.Controls

    ''' <summary>
    ''' Shows the goods of one waybill from RS.GE in the grid and marks which already exist locally.
    ''' Double-clicking a row or pressing Enter adds the selected good if it is missing.
    ''' </summary>
    Public Class GoodsControl
        ' List of goods to be displayed
        Private _listOfGoods As New List(Of GoodDTO)

        Public Sub New()
            InitializeComponent()
        End Sub
#Region "Properties"
        ' Get the GoodDTO of the selected good.
        Private ReadOnly Property SelectedGood() As GoodDTO
            Get
                ' No error checking here to ensure a good is selected
                ' because the caller checks that a row is selected first,
                ' therefore the additional checks would slow down performance
                Return DirectCast(dataGridView.SelectedRows(0).DataBoundItem, GoodDTO)
            End Get
        End Property
#End Region

#Region "Methods"
        ' Download and display goods from RS.GE, then find related local goods.
        Public Sub ShowGoodsByWaybillNumber(ByVal waybillNumber As String)
            ' Download must come first because DisplayGoods matches and shows whatever
            ' _listOfGoods holds. If the response carries an error, the list is not replaced, so
            ' the goods already held are shown again.
            DownloadGoodsByWaybillNumber(waybillNumber)
            DisplayGoods()
        End Sub

        ' Add all goods locally
        Friend Function AddAllGoodsLocally() As Boolean
            ' Check if all goods already exist,
            ' otherwise show a confirmation messagebox to add them.
            If _listOfGoods.All(Function(good As GoodDTO) good.ExistingLocally) Then
                ' An empty list also lands here, because All returns True when there are no
                ' elements.
                Return True
            Else
                ' The whole list is passed, including goods that already exist locally.
                Dim addedSuccessfully As Boolean = GoodsHelper.AddNewGoodsToDatabaseWithMessage(_listOfGoods)

                ' Display new data if added
                If addedSuccessfully Then
                    ' Re-run the local matching so newly added goods show as existing.
                    DisplayGoods()
                End If

                Return addedSuccessfully
            End If
        End Function

        ' Download goods with the waybillNumber from RS.GE.
        Private Sub DownloadGoodsByWaybillNumber(ByVal waybillNumber As String)
            Dim responseXml As String
            ' Every request sends the stored user name and password. OuterXml turns the reply into
            ' text for both the error check and the deserializer.
            responseXml = RSGEClient.Client.get_waybill_by_number(RSGEClient.User.UserName, RSGEClient.User.Password, waybillNumber).OuterXml()

            ' The error check runs before deserializing, so an error reply never reaches
            ' XMLDeserialize.
            If ErrorHelper.ContainsError(responseXml, True) Then
                Return
            End If

            Dim downloadedWaybill As Waybill = CommonModule.XMLDeserialize(Of Waybill)(responseXml)
            Dim lstOfGoods As List(Of Good) = downloadedWaybill.GoodsList.Goods

            ' Convert goods to GoodDTO 
            _listOfGoods = DataModelConverter.ConvertToGoodDTO(lstOfGoods)
        End Sub
#Region "Show"
        ' Get goods from database.
        Private Sub DisplayGoods()
            ' If a good exist in the database, copy his local name/date and add an image which state,
            ' otherwise show an image with green-light which say that this good do not exist locally.
            GoodsHelper.FindRelatedLocalGoods(_listOfGoods)

            ' Show the goods
            dataGridView.Display(_listOfGoods)
        End Sub
#End Region

        ' Add a new good to the database.
        Private Sub AddNewGoodToDatabase()
            ' Nothing to add when the grid has no selected row, for example when it is empty.
            If dataGridView.SelectedRows.Count = 0 Then
                Return
            End If

            ' SelectedGood is read twice here. Both reads take the first selected row, so the same
            ' good is checked and then saved.
            If Not SelectedGood.ExistingLocally Then
                ' The selected row is new, not existing locally.

                ' Save the new good and display the results if succesfully saved
                If GoodsHelper.AddNewGoodToDatabaseWithMessage(SelectedGood) Then
                    DisplayGoods()
                End If
            End If
        End Sub

        ' Clear goods
        Friend Sub Clear()
            ' After this, AddAllGoodsLocally returns True without asking, because the list is
            ' empty.
            _listOfGoods.Clear()
            dataGridView.Rows.Clear()
        End Sub
#End Region

#Region "Event Handlers"
        ' Add a new good to the database if selected.
        Private Sub DataGridView_CellMouseDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs) Handles dataGridView.CellMouseDoubleClick
            ' Acts on the current selection and does not look at the clicked cell in e.
            AddNewGoodToDatabase()
        End Sub

        ' Add a new good to the database if selected.
        Private Sub DataGridView_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles dataGridView.KeyDown
            If e.KeyCode = Keys.Enter Then
                AddNewGoodToDatabase()
            End If
        End Sub

        ' Load goods from database.
        Private Sub GoodsControl_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
            ' Keeps the database load from running while the control is hosted in the designer.
            If Not Me.DesignMode Then
                GoodsHelper.LoadGoodsFromDatabase()
            End If
        End Sub
#End Region
    End Class

End Namespace
