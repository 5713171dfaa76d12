Imports System.Globalization

Namespace Operations
''' <summary>
''' Warranty card entry form. Totals, the note button, the Note and Currency columns and two
''' context-menu columns are switched off. A row can be split into one row per unit with rising
''' serial numbers.
''' </summary>
Public Class WarrantyForm
    Dim m_warranty As Warranty

#Region "Constructors"
    Public Sub New(ByVal opWarranty As Warranty)
        MyBase.New(opWarranty)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        m_warranty = opWarranty
    End Sub
#End Region

    Private Sub ConsignationSaleForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        InitWarrantyCardControls()
    End Sub

    Private Sub InitWarrantyCardControls()
        btnNote.Enabled = False
        lblTotalSum.Visible = False
        lblTotalVAT.Visible = False
        lblTotalValue.Visible = False
    End Sub

#Region "Add goods in a operation"
    ''' <summary>
    ''' Adding the selected goods in the operation
    ''' </summary>
    ''' <param name="goodsRows">Collection of TGood objects, which represent the selected goods in the FindForm</param>
    ''' <remarks>Both the single goods selection from the cells and multiple selection from the multi-column lists are supported.
    ''' </remarks>
    Protected Overrides Sub AddSelectedGoods(ByVal goodsRows As System.Collections.ArrayList, Optional ByVal qtty As Double = Nothing)
        ' Goods fill rows from the current row downward, and once the index passes the last grid
        ' row the rest are appended. With 5 rows and row 3 current, 4 goods overwrite rows 3 and 4
        ' and add two rows.
        Dim modifyRowIndex As Integer
        ' One instance is reused for every good, and only the fields assigned inside the loop
        ' change between goods.
        Dim opData As New WarrantyOperationData
        ' Set the new data to append in the operation table

        modifyRowIndex = dgView.CurrentRow.Index

        For Each item In goodsRows
            Dim currentItem As Common.CommonModule.TGood = CType(item, Common.CommonModule.TGood)

            opData.GoodID = currentItem.ID
            opData.Code = currentItem.Code
            opData.Barcode1 = currentItem.BarCode1
            opData.Catalog1 = currentItem.Catalog1
            opData.Name = currentItem.Name
            opData.Measure = currentItem.Measure1
            ' Every selected good gets the same quantity. When the argument is omitted it is 0.
            opData.Quantity = qtty
            opData.StoreQuantity = currentItem.Qtty
            opData.PriceIn = currentItem.PriceIn
            opData.PriceOut = currentItem.PriceOut
            opData.VATValue = currentItem.VATValue
            opData.Discount = 0
            opData.Currency = Nomenclatures.Currency.DefaultCurrency.Currency
            opData.CurrencyID = Nomenclatures.Currency.DefaultCurrency.ID
            opData.ItemRatio = currentItem.Ratio
            ' Serial number and period start blank here, replacing the single-space period set by
            ' the constructor.
            opData.SerialNo = String.Empty
            opData.Period = String.Empty

            ' Update or Add row has different approaches
            If modifyRowIndex <= dgView.Rows.Count - 1 Then
                ' Insert data in appropriate row index
                m_warranty.ModifyOperationRow(CType(dgView.Rows(modifyRowIndex).DataBoundItem, DataRowView).Row, opData)
                Me.BindingSourceOperations.ResetBindings(False) ' the row takes input: its cells were read-only as the empty entry line's
            Else
                m_warranty.AddOperationRow(opData)
            End If

            modifyRowIndex += 1
        Next


        ' A new row is allowed only when the last row already holds a good. A last row with GoodID
        ' 0 is the still-empty entry row, and no further new row is allowed while it exists.
        dgView.AllowNewRow = If(dgView.RowCount > 0 AndAlso CInt(CType(dgView.Rows(dgView.RowCount - 1).DataBoundItem, DataRowView)("GoodID")) = 0, False, True)
        ' Enable or disable capability to paste the goods in the empty row
        If dgView.AllowNewRow Then
            RestoreInvalidRow()
        Else
            DisableInvalidRow()
        End If

        FocusOnCell("Quantity")
    End Sub
    ''' <summary>
    ''' Add data from 2D barcode in the operation table
    ''' </summary>
    ''' <param name="itemDetails">Object of type BarcodeItemDetails</param>
    ''' <param name="qtty">Quantity from the 2D barcode</param>
    Protected Overrides Sub AddGoodsFromBarcode(ByVal itemDetails As Nomenclatures.BarcodeItemDetails, ByVal qtty As Double?)

        Dim opData As New WarrantyOperationData
        Dim quantity As Double
        Dim priceOut As Double

        ' An explicit quantity overrides the one read from the barcode.
        If Not qtty Is Nothing Then
            quantity = CDbl(qtty)
        Else
            quantity = itemDetails.qtty
        End If

        ' The store quantity, recipe flag, fixed price and type below come from m_goods.Good, so
        ' the lookup has to run first.
        m_goods.Find(itemDetails.goodID)

        ' A price barcode carries its own sell price and always sets the quantity to 1, even when
        ' a quantity was passed in.
        If itemDetails.IsPriceBarcode Then
            priceOut = itemDetails.priceOut1
            quantity = 1
        Else
            priceOut = m_goods.Good.PriceOut
        End If


        opData.GoodID = itemDetails.goodID
        opData.Code = itemDetails.code
        opData.Name = itemDetails.goodName
        opData.Measure = itemDetails.measure
        opData.Quantity = quantity
        opData.StoreQuantity = m_goods.Good.Qtty
        opData.PriceIn = itemDetails.priceIn
        opData.PriceOut = priceOut
        opData.VATValue = itemDetails.vatValue
        opData.CurrencyID = Nomenclatures.Currency.DefaultCurrency.ID
        opData.CurrencyRate = Nomenclatures.Currency.DefaultCurrency.ExchangeRate
        opData.Currency = Nomenclatures.Currency.DefaultCurrency.Currency
        opData.IsRecipe = m_goods.Good.IsRecipe
        opData.FixedPrice = m_goods.Good.PriceOut2
        opData.ItemRatio = itemDetails.ratio
        opData.IsFixedPrice = m_goods.Good.Type = Common.CommonModule.GoodType.FixedPrice
        opData.GoodType = m_goods.Good.Type
        opData.SerialNo = itemDetails.serialNumber

        ' The barcode always fills the current row. Nothing is appended here.
        m_warranty.ModifyOperationRow(CType(dgView.CurrentRow.DataBoundItem, DataRowView).Row, opData)
        RestoreInvalidRow()
    End Sub
#End Region

    Protected Overrides Sub FocusOnDataGridView()
        ' A header field's Leave as an edit in a line of a good ends (Mono passes the focus through it) keeps the cell the user is on.
        If ActiveControl Is dgView AndAlso dgView.CurrentRow IsNot Nothing AndAlso CInt(CType(dgView.CurrentRow.DataBoundItem, DataRowView)("GoodID")) <> 0 Then Return
        MyBase.FocusOnDataGridView()
    End Sub

    ''' <summary>
    ''' Left empty so no totals are calculated. The total labels are hidden on load.
    ''' </summary>
    Protected Overrides Sub ShowTotals()
        ' ShowTotals will NOT be executed in this form
    End Sub

    ''' <summary>
    ''' Splits the current row into one row per whole unit, each with quantity 1. The first copy
    ''' overwrites the current row and the rest are appended, so a quantity of 3 gives 3 rows in
    ''' total.
    ''' </summary>
    Protected Overrides Sub DuplicateOperationRow()
        Dim isFirstProcessed As Boolean = True ' variable to manage the rows duplication

        ' Commits the pending cell edit, so the quantity and serial number just typed are the ones
        ' read.
        dgView.EndEdit()

        ' Get the quantity from the selected row for generating new row
        Dim quantity As Integer = CInt(Int(CDbl(dgView.CurrentRow.Cells("Quantity").Value)))

        '  Declare an instance of type WarrantyOperationData and initiate it from the current selected row
        Dim opData As New WarrantyOperationData
        Dim currentRow As Integer = 0
        Dim currentRowView As DataRowView = CType(dgView.CurrentRow.DataBoundItem, DataRowView)

        ' Variables for increasing SerialNumber by 1
        Dim serialNumber As String = currentRowView.Item("SerialNo")
        Dim serialNumCheck As Boolean
        Dim parsedSerial As Int64
        Dim parsedValue As Int64
        Dim positionCounter As Integer
        Dim snPrefix As String = String.Empty

        ' Finds the longest tail of the serial that parses as Int64, starting with the whole
        ' string. "AB0099" gives prefix "AB" and number 99. An empty serial, or one with no
        ' numeric tail, is copied unchanged to every row.
        If Not String.IsNullOrEmpty(serialNumber) Then
            ' Loop to check the numeric part of SerialNumber from the end of the string
            Do
                ' Tail of the string, checked as the numeric part of SerialNumber
                Dim reversedPart As String = serialNumber.Substring(positionCounter)
                ' NumberStyle for parsing
                Dim validNumber As NumberStyles = NumberStyles.Any

                parsedValue = Nothing
                ' NumberStyles.Any also accepts signs, spaces and separators, so a tail such as
                ' "-5" counts as numeric.
                If Int64.TryParse(reversedPart, validNumber, CultureInfo.InvariantCulture, parsedValue) Then
                    serialNumCheck = True
                    snPrefix = serialNumber.Substring(0, positionCounter)
                    parsedSerial = CLng(serialNumber.Substring(positionCounter))
                End If
                positionCounter += 1
            Loop Until positionCounter = CStr(currentRowView.Item("SerialNo")).Length OrElse serialNumCheck = True
        End If

        Common.CommonModule.Busy(True)

        ' The quantity was truncated to a whole number, so 3.7 gives 3 rows. A zero or negative
        ' quantity skips the loop and leaves the row as it is.
        For repeatTime As Integer = 1 To quantity
            ' Fill the WarrantyOperationData object
            opData.GoodID = currentRowView.Item("GoodID")
            opData.Code = currentRowView.Item("Code")
            opData.Barcode1 = currentRowView.Item("Barcode1")
            opData.Catalog1 = currentRowView.Item("Catalog1")
            opData.Name = currentRowView.Item("Name")
            opData.Measure = currentRowView.Item("Measure")
            opData.Quantity = 1
            opData.StoreQuantity = currentRowView.Item("StoreQuantity")
            opData.PriceIn = currentRowView.Item("PriceIn")
            opData.PriceOut = currentRowView.Item("PriceOut")
            opData.VATValue = currentRowView.Item("VATValue")
            opData.Discount = currentRowView.Item("Discount")
            opData.Currency = currentRowView.Item("Currency")
            opData.CurrencyID = currentRowView.Item("CurrencyID")
            opData.Period = currentRowView.Item("Period")

            ' If SerialNumber presented as numeric value, increase it by 1
            If serialNumCheck Then
                ' The offset starts at 0, so the first row keeps the original number. Leading
                ' zeros are not kept: "AB0099" becomes "AB99", "AB100", "AB101".
                opData.SerialNo = snPrefix + (parsedSerial + (currentRow)).ToString
                currentRow += 1
            Else
                opData.SerialNo = currentRowView.Item("SerialNo")
            End If

            If isFirstProcessed Then
                ' The first row updates the current row, the next ones are added
                m_warranty.ModifyOperationRow(CType(dgView.CurrentRow.DataBoundItem, DataRowView).Row, opData)
                isFirstProcessed = False ' disable the duplication
            Else
                m_warranty.AddOperationRow(opData)
            End If

        Next

        Common.CommonModule.Busy(False)
    End Sub

    ''' <summary>
    ''' Heading2 and AllowZero are not offered in this form's column context menu.
    ''' </summary>
    Protected Overrides Sub ExcludeContextMenuColumn(ByRef acDictionary As System.Collections.Generic.Dictionary(Of Telbebex.Setup.Configuration.TAdditionalColumns, String))
        If acDictionary.ContainsKey(Setup.Configuration.TAdditionalColumns.acStdNote) Then
            acDictionary.Remove(Setup.Configuration.TAdditionalColumns.acStdNote)
        End If
        If acDictionary.ContainsKey(Setup.Configuration.TAdditionalColumns.acStdCurrency) Then
            acDictionary.Remove(Setup.Configuration.TAdditionalColumns.acStdCurrency)
        End If
    End Sub

    ''' <summary>
    ''' The Note and Currency columns are not shown. The note button is also disabled on load.
    ''' </summary>
    Protected Overrides Sub ExcludeAdditionalColumn(ByRef acList As System.Collections.Generic.List(Of String))
        If acList.Contains("Note") Then
            acList.Remove("Note")
        End If

        If acList.Contains("Currency") Then
            acList.Remove("Currency")
        End If
    End Sub
End Class

''' <summary>
''' Provides data fields for manipulate with warranty data
''' </summary>
Public Class WarrantyOperationData : Inherits OperationData

#Region "Properties"
    ' Warranty period of the good
    Public Property Period() As String
        Get
            Return _Period
        End Get
        Set(ByVal value As String)
            _Period = value
        End Set
    End Property
    Dim _Period As String

#End Region

    ''' <summary>
    ''' The period defaults to a single space. Rows added from selected goods set it to String.Empty
    ''' instead.
    ''' </summary>
    Public Sub New()
        Period = " "
    End Sub

End Class
End Namespace
