' Supports an input-control operation whose grid rows carry a serial number, location and document
' type alongside the usual goods fields. InputControlOperationData holds one row's values.
' InputControlForm fills it from goods picked in a list, from a scanned barcode, or from the
' current row when duplicating. It then hands the row to the InputControl operation's
' ModifyOperationRow or AddOperationRow. Both fill paths look up the serial number and location of
' the lot used by the good's most recent operation of type 40. The form also keeps totals hidden
' and strips the note column from its menus and extra columns.
Imports Telbebex.Common
Imports Telbebex.Data
Imports Telbebex.Nomenclatures
Imports Telbebex.Resources
Imports Telbebex.Setup

Namespace Operations

    ''' <summary>
    ''' Contains data for item in InputControl operation's child DataGridView
    ''' </summary>
    Public Class InputControlOperationData
        Inherits OperationData

        ''' <summary>
        ''' Defaults to a single space rather than an empty string, as m_DocType below does.
        ''' </summary>
        Private m_Manufacturer As String = " "

        Public Property Manufacturer() As String
            Get
                Return m_Manufacturer
            End Get
            Set(ByVal value As String)
                m_Manufacturer = value
            End Set
        End Property

        Private m_DocType As String = " "
        Public Property DocType() As String
            Get
                Return m_DocType
            End Get
            Set(ByVal value As String)
                m_DocType = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' UI, interacting to the user
    ''' </summary>
    Public Class InputControlForm
        Inherits OperationsForm
        ''' <summary>
        ''' Typed reference to the same operation the base class holds, kept so the form can reach
        ''' DocType and the InputControl row methods directly.
        ''' </summary>
        Private m_inputControl As InputControl

        Public Sub New(ByVal opInputControl As InputControl)
            ' The base constructor takes the general operations type, so the input-control
            ' operation is passed to it widened.
            MyBase.New(CType(opInputControl, operations))
            InitializeComponent()

            m_inputControl = opInputControl
        End Sub

        Private Sub InputControlForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
            InitInputControlControls()
        End Sub

        ''' <summary>
        ''' Disables the note, partner and object fields and hides the three total labels;
        ''' ShowTotals is empty, so nothing refills those labels later.
        ''' </summary>
        Private Sub InitInputControlControls()
            btnNote.Enabled = False
            tbPartner.Enabled = False
            tbObject.Enabled = False

            lblTotalSum.Visible = False
            lblTotalVAT.Visible = False
            lblTotalValue.Visible = False
        End Sub
        ''' <summary>
        ''' Writes the selected goods into the grid starting at the current row. Existing rows from
        ''' there down are overwritten in order, and any goods left over are appended. For example,
        ''' with 5 rows (indices 0 to 4), the cursor on index 3 and three goods selected, rows 3 and
        ''' 4 are modified and the third good becomes a new row. Every row gets quantity qtty, zero
        ''' discount, the default currency and no lot name.
        ''' </summary>
        Protected Overrides Sub AddSelectedGoods(ByVal goodsRows As System.Collections.ArrayList, Optional ByVal qtty As Double = 0)
            ' One instance is refilled on each pass of the loop rather than created per good.
            Dim inputGoods As InputControlOperationData = New InputControlOperationData()
            Dim index As Integer = dgView.CurrentRow.Index
            Dim serial As Object
            Dim location As Object

            For Each item As TGood In goodsRows
                ' Takes last Serial No and Location from Input Control operations
                If m_operation.DatabaseApplication.DatabaseType = Database.DatabaseTypes.MySQL Then
                    ' The subquery picks the lot of the good's operation of type 40 with the
                    ' highest ID. MySQL needs LIMIT 1 where the other dialect uses TOP 1, so each
                    ' query appears twice with the same parameters.
                    serial = m_operation.DatabaseApplication.ExecuteScalar("SELECT l.SerialNo AS SerialNo FROM lots l WHERE l.ID = (SELECT o.LotID FROM operations o WHERE o.OperType = ? AND o.GoodID = ? ORDER BY o.ID DESC LIMIT 1)", 40, item.ID)
                    location = m_operation.DatabaseApplication.ExecuteScalar("SELECT l.Location AS Location FROM lots l WHERE l.ID = (SELECT o.LotID FROM operations o WHERE o.OperType = ? AND o.GoodID = ? ORDER BY o.ID DESC LIMIT 1)", 40, item.ID)
                Else
                    serial = m_operation.DatabaseApplication.ExecuteScalar("SELECT l.SerialNo AS SerialNo FROM lots l WHERE l.ID = (SELECT TOP 1 o.LotID FROM operations o WHERE o.OperType = ? AND o.GoodID = ? ORDER BY o.ID DESC)", 40, item.ID)
                    location = m_operation.DatabaseApplication.ExecuteScalar("SELECT l.Location AS Location FROM lots l WHERE l.ID = (SELECT TOP 1 o.LotID FROM operations o WHERE o.OperType = ? AND o.GoodID = ? ORDER BY o.ID DESC)", 40, item.ID)
                End If
                inputGoods.GoodID = item.ID
                inputGoods.Code = item.Code
                inputGoods.Barcode1 = item.BarCode1
                inputGoods.Catalog1 = item.Catalog1
                inputGoods.Name = item.Name
                inputGoods.Measure = item.Measure1
                inputGoods.Quantity = qtty
                inputGoods.StoreQuantity = item.Qtty
                inputGoods.PriceIn = item.PriceIn
                inputGoods.PriceOut = item.PriceOut
                inputGoods.VATValue = item.VATValue
                inputGoods.Discount = 0
                inputGoods.Currency = Currency.DefaultCurrency.Currency
                inputGoods.CurrencyID = Currency.DefaultCurrency.ID
                inputGoods.ItemRatio = item.Ratio
                inputGoods.Lot = String.Empty
                ' Checks for null database value
                inputGoods.SerialNo = If(IsDBNull(serial), String.Empty, CStr(serial))
                inputGoods.Location = If(IsDBNull(location), String.Empty, CStr(location))
                ' Every row takes the document type currently set on the operation, not one stored
                ' for the good.
                inputGoods.DocType = m_inputControl.DocType

                ' This holds while index still points at an existing row.
                If index <= dgView.Rows.Count - 1 Then
                    m_inputControl.ModifyOperationRow(CType(dgView.Rows(index).DataBoundItem, DataRowView).Row, inputGoods)
                Else
                    m_inputControl.AddOperationRow(inputGoods)
                End If
                ' Advancing the index makes each next good target the row below, until it passes
                ' the last row and rows start being appended.
                index = index + 1
            Next

            ' New rows stay disallowed while the last grid row is still an unfilled placeholder,
            ' recognised by GoodID 0; otherwise new-row entry is restored.
            dgView.AllowNewRow = If(dgView.RowCount > 0 AndAlso CInt(CType(dgView.Rows(dgView.RowCount - 1).DataBoundItem, DataRowView)("GoodID")) = 0, False, True)
            If dgView.AllowNewRow Then
                RestoreInvalidRow()
            Else
                DisableInvalidRow()
            End If
            FocusOnCell("Quantity")
        End Sub

        ''' <summary>
        ''' Fills the current grid row from a scanned barcode and never appends. A quantity passed
        ''' in overrides the barcode's own quantity. Price barcodes instead force quantity 1 and use
        ''' the price encoded in the barcode rather than the good's stored selling price.
        ''' </summary>
        Protected Overrides Sub AddGoodsFromBarcode(ByVal itemDetails As BarcodeItemDetails, ByVal qtty As Nullable(Of Double))
            Dim inputGoods As InputControlOperationData = New InputControlOperationData()

            Dim serial As Object
            Dim location As Object
            Dim curQty As Double
            Dim curPriceOut As Double

            If qtty.HasValue Then
                curQty = qtty.Value
            Else
                curQty = itemDetails.qtty
            End If
            ' Positions m_goods on the scanned good; the later reads of m_goods.Good rely on this
            ' call coming first.
            m_goods.Find(itemDetails.goodID)

            ' Takes last Serial No and Location from Input Control operations
            If m_operation.DatabaseApplication.DatabaseType = Database.DatabaseTypes.MySQL Then
                serial = m_operation.DatabaseApplication.ExecuteScalar("SELECT l.SerialNo AS SerialNo FROM lots l WHERE l.ID = (SELECT o.LotID FROM operations o WHERE o.OperType = ? AND o.GoodID = ? ORDER BY o.ID DESC LIMIT 1)", 40, itemDetails.goodID)
                location = m_operation.DatabaseApplication.ExecuteScalar("SELECT l.Location AS Location FROM lots l WHERE l.ID = (SELECT o.LotID FROM operations o WHERE o.OperType = ? AND o.GoodID = ? ORDER BY o.ID DESC LIMIT 1)", 40, itemDetails.goodID)
            Else
                serial = m_operation.DatabaseApplication.ExecuteScalar("SELECT l.SerialNo AS SerialNo FROM lots l WHERE l.ID = (SELECT TOP 1 o.LotID FROM operations o WHERE o.OperType = ? AND o.GoodID = ? ORDER BY o.ID DESC)", 40, itemDetails.goodID)
                location = m_operation.DatabaseApplication.ExecuteScalar("SELECT l.Location AS Location FROM lots l WHERE l.ID = (SELECT TOP 1 o.LotID FROM operations o WHERE o.OperType = ? AND o.GoodID = ? ORDER BY o.ID DESC)", 40, itemDetails.goodID)
            End If
            If itemDetails.IsPriceBarcode Then
                curPriceOut = itemDetails.priceOut1
                curQty = 1
            Else
                curPriceOut = m_goods.Good.PriceOut
            End If
            inputGoods.GoodID = itemDetails.goodID
            inputGoods.Code = itemDetails.code
            inputGoods.Name = itemDetails.goodName
            inputGoods.Measure = itemDetails.measure
            inputGoods.Quantity = curQty
            inputGoods.StoreQuantity = m_goods.Good.Qtty
            inputGoods.PriceIn = itemDetails.priceIn
            inputGoods.PriceOut = curPriceOut
            inputGoods.VATValue = itemDetails.vatValue
            inputGoods.CurrencyID = Currency.DefaultCurrency.ID
            inputGoods.CurrencyRate = Currency.DefaultCurrency.ExchangeRate
            inputGoods.Currency = Currency.DefaultCurrency.Currency
            inputGoods.IsRecipe = m_goods.Good.IsRecipe
            inputGoods.FixedPrice = m_goods.Good.PriceOut2
            inputGoods.ItemRatio = itemDetails.ratio
            ' A good counts as fixed-price only when its type is GoodType.FixedPrice, while
            ' FixedPrice itself is filled from PriceOut2 regardless.
            inputGoods.IsFixedPrice = (m_goods.Good.Type = GoodType.FixedPrice)
            inputGoods.GoodType = m_goods.Good.Type
            inputGoods.Lot = itemDetails.lot
            inputGoods.EndDate = itemDetails.expiryDate
            ' Checks for null database value
            inputGoods.SerialNo = If(IsDBNull(serial), String.Empty, CStr(serial))
            inputGoods.Location = If(IsDBNull(location), String.Empty, CStr(location))
            inputGoods.DocType = m_inputControl.DocType

            m_inputControl.ModifyOperationRow(CType(dgView.CurrentRow.DataBoundItem, DataRowView).Row, inputGoods)
            ' Re-enables new-row entry once the row is filled.
            Me.RestoreInvalidRow()
        End Sub

        ''' <summary>
        ''' Empty override, so no totals are computed for this form.
        ''' </summary>
        Protected Overrides Sub ShowTotals()
        End Sub

        ''' <summary>
        ''' Splits the current row into single units. The floor of its Quantity gives the number of
        ''' rows; the current row is rewritten with quantity 1 and the rest are appended as copies.
        ''' For example, Quantity 3.7 gives 3, so the row becomes quantity 1 and two more rows of
        ''' quantity 1 follow. A quantity below 1 leaves the grid unchanged.
        ''' </summary>
        Protected Overrides Sub DuplicateOperationRow()
            Dim beforeModify As Boolean = True
            Dim duplicateTimes As Integer

            ' Commits any pending cell edit, so the quantity read next is the value just typed.
            dgView.EndEdit()
            duplicateTimes = CInt(Math.Floor(CDbl(dgView.CurrentRow.Cells("Quantity").Value)))

            Dim opGoods As New InputControlOperationData()
            Dim rowView As DataRowView

            rowView = CType(dgView.CurrentRow.DataBoundItem, DataRowView)
            CommonModule.Busy(True)
            For i As Integer = 1 To duplicateTimes
                opGoods.GoodID = CInt(rowView("GoodID"))
                opGoods.Code = CStr(rowView("Code"))
                opGoods.Barcode1 = CStr(rowView("Barcode1"))
                opGoods.Catalog1 = CStr(rowView("Catalog1"))
                opGoods.Name = CStr(rowView("Name"))
                opGoods.Measure = CStr(rowView("Measure"))
                opGoods.Quantity = 1
                opGoods.StoreQuantity = CDbl(rowView("StoreQuantity"))
                opGoods.PriceIn = CDbl(rowView("PriceIn"))
                opGoods.PriceOut = CDbl(rowView("PriceOut"))
                opGoods.VATValue = CDbl(rowView("VATValue"))
                opGoods.Discount = CDbl(rowView("Discount"))
                opGoods.Currency = CStr(rowView("Currency"))
                opGoods.CurrencyID = CInt(rowView("CurrencyID"))
                ' Copies take the lot, expiry date, serial number, location and document type from
                ' the source row, so they stay tied to the same lot.
                opGoods.Lot = CStr(rowView("LotName"))
                opGoods.EndDate = CDate(rowView("EndDate"))
                opGoods.SerialNo = CStr(rowView("SerialNo"))
                opGoods.Location = CStr(rowView("Location"))
                opGoods.DocType = CStr(rowView("DocType"))
                ' Only the first pass modifies the source row; after that the flag is false and
                ' each pass appends.
                If beforeModify Then
                    m_inputControl.ModifyOperationRow(CType(dgView.CurrentRow.DataBoundItem, DataRowView).Row, opGoods)
                    beforeModify = False
                Else
                    m_inputControl.AddOperationRow(opGoods)
                End If
            Next
            CommonModule.Busy(False)
        End Sub

        ''' <summary>
        ''' Removes the standard note column from the context-menu choices, in line with the
        ''' disabled note button; the dictionary is changed in place.
        ''' </summary>
        Protected Overrides Sub ExcludeContextMenuColumn(ByRef acDictionary As System.Collections.Generic.Dictionary(Of Configuration.TAdditionalColumns, String))
            If acDictionary.ContainsKey(Configuration.TAdditionalColumns.acStdNote) Then
                acDictionary.Remove(Configuration.TAdditionalColumns.acStdNote)
            End If
        End Sub

        ''' <summary>
        ''' Likewise drops "Note" from the additional grid columns; a list without it is left as is.
        ''' </summary>
        Protected Overrides Sub ExcludeAdditionalColumn(ByRef acList As List(Of String))
            If acList.Contains("Note") Then
                acList.Remove("Note")
            End If
        End Sub
    End Class

End Namespace
