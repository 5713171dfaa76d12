Imports System.Collections.Generic
Imports System.Linq
Imports System.Windows.Forms
Imports Telbebex.Common
Imports Telbebex.Common.CommonModule
Imports Telbebex.Controls
Imports Telbebex.Resources.Dictionary
Imports Telbebex.Operations.ServiceRSGE.DTOs
Imports Telbebex.Operations.ServiceRSGE.Infrastructure
Imports Telbebex.Operations.ServiceRSGE.Models

Namespace Operations.ServiceRSGE.Pages
	Public Class DownloadingPage
		''' <summary>
		''' Selected waybill object, downloaded from the service.
		''' </summary>
		Private ReadOnly Property SelectedWaybill As Waybill
			Get
				' Every read of this property calls the service again and returns Nothing when the
				' response contains an error, so read it once per use.
				Dim result = RSGEClient.Client.get_waybill_by_number(RSGEClient.User.UserName, RSGEClient.User.Password, SelectedWaybillDTO.WaybillNumber).OuterXml
				If Helpers.ErrorHelper.ContainsError(result, True) = True Then Return Nothing
				Return XMLDeserialize(Of Waybill)(result)
			End Get
		End Property
		''' <summary>
		''' Selected waybill DTO object.
		''' </summary>
		Private ReadOnly Property SelectedWaybillDTO As WaybillDTO
			Get
				' Throws when no row is selected, so callers check the selection first.
				Return CType(dgvWaybills.SelectedRows(0).DataBoundItem, WaybillDTO)
			End Get
		End Property
		''' <summary>
		''' The starting point of the date selection for waybills query. <c>null</c> in case of no starting date.
		''' </summary>
		Private ReadOnly Property WaybillBeginDate As Date?
			Get
				If tbDateFrom.Tag Is Nothing Then Return Nothing
				' The tag holds the date as a short-date string, so it is parsed back with the
				' current culture.
				Return CDate(tbDateFrom.Tag)
			End Get
		End Property
		''' <summary>
		''' The ending point of the date selection for waybills query. <c>null</c> in case of no ending date.
		''' </summary>
		Private ReadOnly Property WaybillEndDate As Date?
			Get
				If tbDateTo.Tag Is Nothing Then Return Nothing
				Return CDate(tbDateTo.Tag)
			End Get
		End Property
		''' <summary>
		''' The list that must be displayed on the waybills' datagrid.
		''' </summary>
		Private _listToDisplay As New List(Of WaybillDTO)
		''' <summary>
		''' Displays all the waybills from the <see cref="_listToDisplay"/> list.
		''' </summary>
		''' <remarks>
		''' The method clears the <see cref="Helpers.StatusBarHelper"/> at the end of the execution.
		''' </remarks>
		Private Sub DisplayWaybills()
			' Invoke needs a window handle. With no waybills the grid is not touched and the
			' status bar message is left as it is.
			If IsHandleCreated = False OrElse _listToDisplay.Count < 1 Then Exit Sub
			Invoke(
				Sub() dgvWaybills.Display(_listToDisplay)
			)

			Helpers.StatusBarHelper.Clear()
		End Sub
		''' <summary>
		''' Downloads waybills from service.
		''' </summary>
		Private Sub DownloadWaybills()
			' The same date range is passed to each pair of date filters, and the TIN and number
			' boxes are sent as typed.
			Dim result = RSGEClient.Client.get_buyer_waybills(RSGEClient.User.UserName, RSGEClient.User.Password, Nothing, tbSellerTIN.Text, Nothing, Nothing, WaybillBeginDate, WaybillEndDate, WaybillBeginDate, WaybillEndDate, Nothing, WaybillBeginDate, WaybillEndDate, Nothing, tbWaybillNumber.Text, WaybillBeginDate, WaybillEndDate, Nothing, Nothing).OuterXml
			If Helpers.ErrorHelper.ContainsError(result, True) = True Then Exit Sub

			Dim waybills = XMLDeserialize(Of WaybillList)(result).Waybills
			' The list is replaced rather than filled in place, and the grid reads it later
			' through DisplayWaybills.
			_listToDisplay = Helpers.DataModelConverter.ConvertToWaybillDTO(waybills)
			waybills.Clear()
		End Sub
		''' <summary>
		''' Creates an operation from the selected waybill
		''' </summary>
		Private Sub CreateReportFromWaybill()
			' selection check
			If dgvWaybills.SelectedRows.Count < 1 Then
				Helpers.StatusBarHelper.DisplayErrorMessage(GetResource("strNoSelectedWaybill"))
				Exit Sub
			End If

			' The operation is created only after all goods of the waybill have been added
			' locally.
			If Not goodsControl.AddAllGoodsLocally Then Exit Sub

			Dim result = Helpers.DataModelConverter.ConvertToReportResult(SelectedWaybill)
			Delegates.CreateOperationFromReportResult.Invoke(result)
		End Sub
		''' <summary>
		''' Localizes the page's components
		''' </summary>
		Private Sub Localize()
			btnDownload.Text = GetResource("btnDownload.Text")
			btnRefresh.Text = GetResource("btnRefresh.Text")
			lblSellerTIN.Text = GetResource("lblSellerTIN.Text")
			lblDateFrom.Text = GetResource("lblDateFrom.Text")
			lblWaybillNumber.Text = GetResource("lblWaybillNumber.Text")
			lblDateTo.Text = GetResource("lblDateTo.Text")
		End Sub
		''' <summary>
		''' Initializes waybill downloading by first clearing the grid's datasource, then starting a new thread operation to download it
		''' </summary>
		Private Sub StartWaybillsDownloadingProcess()
			' Clearing first means a failed download leaves an empty grid, since DisplayWaybills
			' skips an empty list.
			_listToDisplay.Clear()
			dgvWaybills.Rows.Clear()
			goodsControl.Clear()
			Helpers.StatusBarHelper.DisplayMessage(GetResource("strWaybillsDownloading"))
			AsynchronousOperating.ThreadManager.StartNew(AddressOf DownloadWaybills, AddressOf DisplayWaybills)
		End Sub

		Private Sub DownloadingPage_Load(sender As Object, e As EventArgs) Handles MyBase.Load
			' Keeps the designer from localizing and calling the service.
			If DesignMode Then Exit Sub

			Localize()
			StartWaybillsDownloadingProcess()
		End Sub
		Private Sub DgvWaybills_SelectionChanged(sender As Object, e As EventArgs) Handles dgvWaybills.SelectionChanged
			' Clearing the rows can raise this event with nothing selected.
			If dgvWaybills.SelectedRows.Count < 1 Then Exit Sub

			goodsControl.ShowGoodsByWaybillNumber(SelectedWaybillDTO.WaybillNumber)
		End Sub

		Private Sub DgvWaybills_CellMouseDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs) Handles dgvWaybills.CellMouseDoubleClick
			' Header cells report an index of -1.
			If e.RowIndex < 0 Or e.ColumnIndex < 0 Then Exit Sub
			CreateReportFromWaybill()
		End Sub

		Private Sub BtnDownload_Click(sender As Object, e As EventArgs) Handles btnDownload.Click
			CreateReportFromWaybill()
		End Sub

		Private Sub OntbDateKeyDown(sender As Object, e As KeyEventArgs) Handles tbDateFrom.KeyDown, tbDateTo.KeyDown
			Dim textBox = CType(sender, MITextBox)
			Select Case e.KeyCode
				Case Keys.Enter, Keys.F4
					' set and display selected date if such is chosen on the calendar
					Dim frmCalendar = New CalendarForm
					frmCalendar.ShowDialog()
					If frmCalendar.DialogResult = DialogResult.OK Then
						' Tag keeps the date for queries, and Text shows it for display.
						textBox.Tag = frmCalendar.MyCalendar.Date.ToShortDateString
						textBox.Text = frmCalendar.MyCalendar.SystemDate
						textBox.SelectAll()
					End If
					frmCalendar.Dispose()
				Case Keys.Back, Keys.Delete
					' clear any selected date if such exists
					textBox.Text = String.Empty
					textBox.Tag = Nothing
					e.Handled = False
				' Other keys are dropped, so the date changes only through the calendar or by
				' clearing it.
				Case Else : e.SuppressKeyPress = True
			End Select
		End Sub
		Private Sub BtnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
			StartWaybillsDownloadingProcess()
		End Sub
	End Class
End Namespace
