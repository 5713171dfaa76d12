Imports System.Drawing
Imports System.Linq
Imports Telbebex.CommonDatabase
Imports Telbebex.Common.CommonModule
Imports Telbebex.Nomenclatures
Imports Telbebex.Setup
Imports Telbebex.Controls
Imports Telbebex.Documents
Imports Telbebex.Resources
Imports xlsgen
Imports System.Resources

Namespace WarehousePro
Partial Public Class ImportFromExcelForm
    Inherits Telbebex.Controls.MIForm

#Region "Variables - Controls"
#End Region

#Region "Controls"

#End Region

#Region "Variables"

#End Region

#Region "Properties"
    ''' <summary>
    ''' Set while rows are filled, so it holds the price group of the partner of the last imported
    ''' row.
    ''' </summary>
    Public ReadOnly Property PartnerPriceGroup As GoodPriceGroup
        Get
            Return Me.m_partnerPriceGroup
        End Get
    End Property

    Public ReadOnly Property ImportTable As DataTable
        Get
            Return dtPreview
        End Get
    End Property

    ''' <summary>
    ''' Gets the operation type selected by the user from the dropdown list
    ''' </summary>
    Public ReadOnly Property OperType As TOperType
        Get
            Return m_OperType
        End Get
    End Property

    ''' <summary>
    ''' Gets a value indicating whether the selected operation is "Advanced Purchase"
    ''' </summary>
    Public ReadOnly Property IsAdvancedPurchase As Boolean
        Get
            Return m_isAdvancedPurchase
        End Get
    End Property

    ''' <summary>
    ''' Gets a value indicating whether the selected operation is "Credit Note by sum"
    ''' </summary>
    Public ReadOnly Property IsCreditNoteBySum As Boolean
        Get
            Return m_isCreditNoteBySum
        End Get
    End Property
#End Region

#Region "Nested Structures"
    Private Structure ValidationRowIndex
        Public Sheet As Integer
        Public FirstRow As Integer
        Public LastRow As Integer
        Public Barcode As Integer
        Public Catalog As Integer
        Public Code As Integer
        Public Name As Integer
        Public Measure As Integer
        Public Qtty As Integer
        Public PriceIn As Integer
        Public PriceOut As Integer
        Public Discount As Integer
        Public Currency As Integer
        Public Lot As Integer
        Public SerialNo As Integer
        Public EndDate As Integer
        Public ProductionDate As Integer
        Public Location As Integer
    End Structure
#End Region

#Region "Methods - Import Data"
    ''' <summary>
    ''' Get a row from database primarily for set default values
    ''' </summary>
    ''' <param name="curRowWorksheet">number of row in the  </param>
    ''' <param name="fields">parameters from dialog window (in dictionary like key - field name in DB table, value - Excel column)</param>
    ''' <returns>a new row for insert in Dataset</returns>
    ''' <remarks>Set values only for string and numeric fields</remarks>
    Private Function NonExistDatabaseGood(ByVal curRowWorksheet As Integer, ByVal fields As Dictionary(Of String, String)) As DataRow
        'Create a New Row for Dataset and Fill Default value for SET table
        Dim newRow As DataRow = dvGoods.ToTable.NewRow()

        If fields.Count > 0 Then
            For Each keyValue As KeyValuePair(Of String, String) In fields
                If keyValue.Value.Trim() <> String.Empty Then 'call Excel's cell by column letter
                    Select Case keyValue.Key
                        Case "Code", "Barcode1", "Catalog1", "Name"
                            newRow(keyValue.Key) = objWorksheet.Label(curRowWorksheet, GetColumnNumber(keyValue.Value))
                            Exit Select
                        Case "Measure"
                            newRow(keyValue.Key) = objWorksheet.Label(curRowWorksheet, GetColumnNumber(keyValue.Value))
                            Exit Select
                        Case "PriceIn", "PriceOut2"
                            ' CDbl throws on an empty or non-numeric cell label in a mapped price
                            ' column.
                            newRow(keyValue.Key) = CDbl(objWorksheet.Label(curRowWorksheet, GetColumnNumber(keyValue.Value)))
                            Exit Select
                    End Select
                Else 'call Excel's cell by default value
                    Select Case keyValue.Key
                        Case "Code", "Barcode1", "Catalog1", "Name"
                            newRow(keyValue.Key) = " "
                            Exit Select
                        Case "Measure"
                            newRow(keyValue.Key) = Dictionary.GetResource("strMeasureName")
                            Exit Select
                        Case "PriceIn", "PriceOut2"
                            newRow(keyValue.Key) = 0.0R
                            Exit Select
                    End Select
                End If
            Next
            ' VATValue is set only when at least one mapping is given.
            newRow("VATValue") = defaultVATValue
        End If

        Return newRow
    End Function

    ''' <summary>
    ''' Fill parameters for current row in dataset
    ''' </summary>
    ''' <param name="newPreviewTableRow">row for fill in dataset</param>
    ''' <param name="curRowWorksheet">number of row in the Excel sheet in which are stored the parameters </param>
    ''' <param name="params">parameters from dialog window (in dictionary like key - field name in DB table, value - Excel column)</param>
    ''' <param name="priceOutCol">selected value from PriceOut column in dialog window look NomenclatureSet.vb </param>
    Private Sub FillRowPreviewTable(ByRef newPreviewTableRow As DataRow, ByVal curRowWorksheet As Integer, ByRef params As Dictionary(Of String, String), ByVal priceOutCol As String)
        Dim endDate, productionDate As Date
        Dim row As DataRow = dtPreview.NewRow()
        hasData = True

        Dim defPartnerID As Integer = 1
        Dim defPartnerName As String = Dictionary.GetResource("strServicePartner")

        Select Case m_OperType
            Case TOperType.otPerOp
                row("PartnerID") = defPartnerID
                row("PartnerCompany") = defPartnerName
            Case TOperType.otExPerOp
                row("PartnerID") = cmbObjectFrom.SelectedValue
                row("PartnerCompany") = DirectCast(cmbObjectFrom.SelectedItem, DataRowView)("Name")
            Case Else
                Dim tempPartnerId As Integer = partnersInstance.Partner.ID
                Dim tempPartnerName As String
                ' An ID of 0 means no partner is selected, so the service partner with ID 1 is
                ' used instead.
                If tempPartnerId = 0 Then
                    tempPartnerId = defPartnerID
                    tempPartnerName = defPartnerName
                Else
                    tempPartnerName = partnersInstance.Partner.Company
                End If

                row("PartnerID") = tempPartnerId
                row("PartnerCompany") = tempPartnerName
        End Select

        ' This is recomputed for every imported row, so it ends up holding the price group of the
        ' last row's partner.
        Me.m_partnerPriceGroup = GetPartnerPriceGroup(CType(row("PartnerID"), Integer))

        row("ObjectID") = cmbObject.SelectedValue
        row("ObjectName") = DirectCast(cmbObject.SelectedItem, DataRowView)("Name")
        row("UserName") = DirectCast(cmbUser.SelectedItem, DataRowView)("Name")

        ' Values from the goods row and the partner discount are copied first. Mapped Excel
        ' columns below overwrite them, and an unmapped column keeps the earlier value.
        row("ID") = newPreviewTableRow("ID")
        row("Code") = newPreviewTableRow("Code")
        row("Barcode") = newPreviewTableRow("Barcode1")
        row("Catalog") = newPreviewTableRow("Catalog1")
        row("Name") = newPreviewTableRow("Name")
        'Measure
        If params("Measure").Trim() <> String.Empty Then
            row("Measure") = objWorksheet.Label(curRowWorksheet, GetColumnNumber(params("Measure")))
        Else
            row("Measure") = newPreviewTableRow("Measure")
        End If
        ''PriceIn
        row("PriceIn") = newPreviewTableRow("PriceIn")
        ' A new good (no ID) has only the sale price of the sheet (PriceOut2, NonExistDatabaseGood).
        row("PriceOut") = newPreviewTableRow(If(IsDBNull(newPreviewTableRow("ID")), "PriceOut2", priceOutCol))
        row("Discount") = partnersInstance.Partner.Discount

        'Quantity
        If params("Quantity").Trim() <> String.Empty Then
            row("Quantity") = GetCellValueDouble(GetColumnNumber(params("Quantity")), curRowWorksheet)
        End If
        'PriceIn
        If params("PriceIn").Trim() <> String.Empty Then
            row("PriceIn") = GetCellValueDouble(GetColumnNumber(params("PriceIn")), curRowWorksheet)
        End If
        'PriceOut
        If params("PriceOut2").Trim() <> String.Empty Then
            row("PriceOut") = GetCellValueDouble(GetColumnNumber(params("PriceOut2")), curRowWorksheet)
        End If

        'Discount
        If params("Discount").Trim() <> String.Empty Then
            row("Discount") = GetCellValueDouble(GetColumnNumber(params("Discount")), curRowWorksheet)
        End If

        'Currency
        row("Currency") = curr.Currency.Currency

        If m_Config.Lot Then
            If params("Lot").Trim() <> String.Empty Then
                row("Lot") = objWorksheet.Label(curRowWorksheet, GetColumnNumber(params("Lot")))
            Else
                ' With lots enabled but no lot column mapped, every row gets the lot "NA".
                row("Lot") = "NA"
            End If

            If params("EndDate").Trim() <> String.Empty Then
                Call SetDateField(curRowWorksheet, params("EndDate"), endDate)
            End If
            If params("ProductionDate").Trim() <> String.Empty Then
                Call SetDateField(curRowWorksheet, params("ProductionDate"), productionDate)
            End If

            'SerialNo
            If params("SerialNo").Trim() <> String.Empty Then
                row("SerialNo") = objWorksheet.Label(curRowWorksheet, GetColumnNumber(params("SerialNo")))
            End If
            'EndDate
            If endDate <> Date.MinValue Then
                row("EndDate") = endDate
            End If
            'ProductionDate
            If productionDate <> Date.MinValue Then
                row("productionDate") = productionDate
            End If
            'Location
            If params("Location").Trim() <> String.Empty Then
                row("Location") = objWorksheet.Label(curRowWorksheet, GetColumnNumber(params("Location")))
            End If
        Else
            ' With lots disabled, the lot fields get blank placeholders and the dates get DBNull.
            row("Lot") = " "
            row("SerialNo") = " "
            row("EndDate") = DBNull.Value
            row("ProductionDate") = DBNull.Value
            row("Location") = " "
        End If
        ' for calculation of the row's VAT, the LAT setting is not important
        Dim priceIn As Double = 0.0R
        Dim priceOut As Double  'calculated values
        Dim rowVATIn, rowVATOut As Double

        'proceed with the excel values
        If row("PriceIn").GetType IsNot GetType(DBNull) AndAlso Not String.IsNullOrEmpty(CStr(row("PriceIn")).Trim()) Then
            priceIn = CDbl(row("PriceIn"))
        End If
        If row("PriceOut").GetType IsNot GetType(DBNull) AndAlso Not String.IsNullOrEmpty(CStr(row("PriceOut")).Trim()) Then
            priceOut = CDbl(row("PriceOut"))
        End If

        If m_Config.VATPrice Then
            ' Prices include VAT, so the VAT share is taken out of them. Price 120 at rate 0.2
            ' gives 120 - 100 = 20. VATValue is a fraction, not a percent.
            rowVATIn = priceIn - priceIn / (1.0 + CDbl(newPreviewTableRow("VATValue")))
            rowVATOut = priceOut - priceOut / (1.0 + CDbl(newPreviewTableRow("VATValue")))

        Else 'prices with no VAT
            ' Prices are net, so VAT is added on top. Price 100 at rate 0.2 gives 20.
            rowVATIn = priceIn * CDbl(newPreviewTableRow("VATValue"))
            rowVATOut = priceOut * CDbl(newPreviewTableRow("VATValue"))
        End If

        row("VATIn") = rowVATIn
        row("VATOut") = rowVATOut
        row("VATValue") = CDbl(newPreviewTableRow("VATValue"))

        dtPreview.Rows.Add(row)
    End Sub

    ''' <summary>
    ''' Get date from Excel. When Excel's date are not readable.
    ''' </summary>
    ''' <param name="rowIndex">index of current row</param>
    ''' <param name="parameterDate">field from Dictionary (look NomenclatureSet include Lot)</param>
    ''' <param name="fieldDate">when date is in int type</param>
    Private Sub SetDateField(ByVal rowIndex As Integer, ByVal parameterDate As String, ByRef fieldDate As Date)

        ' Text that parses as a date is used directly. Otherwise the cell is read as a whole day
        ' serial. A fractional serial such as "45000.5" fails Integer.TryParse and gives 0, so the
        ' date becomes Nothing, which callers treat as missing.
        If Not Date.TryParse(objWorksheet.Label(rowIndex, GetColumnNumber(parameterDate)), fieldDate) Then 'When date is in int type
            Dim daysNumber As Integer
            Integer.TryParse(objWorksheet.Label(rowIndex, GetColumnNumber(parameterDate)), daysNumber)
            If daysNumber = 0 Then
                fieldDate = Nothing
            Else
                ' Under the 1900 date system the serial is reduced by 2 and clamped at 0 before
                ' conversion. Serial 45000 is passed as 44998, and serial 1 is passed as 0.
                If objWorkbook.IsUsing1904Dates = 0 Then 'for time set 1900 according system date
                    ' 2 is the number of days that MS excel shifts when the 2 dates (1/1/1970 and 1/1/1900) are reconciled
                    fieldDate = NumberToDate(Math.Max(daysNumber - 2, 0), CDate("01.01.1900"))
                Else
                    ' for compatibility with Macintosh
                    fieldDate = NumberToDate(daysNumber, CDate("01.01.1904"))
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Return value of cell or empty string, if empty cell 
    ''' </summary>
    ''' <param name="currentRow">Row in current sheet</param>
    ''' <param name="paramValue">Column name of the value from a cell to be return(the column name should have been converted to the corresponding number by GetColumnNumber in advance)</param>
    Private Function GetNumberValue(ByVal paramValue As String, ByVal currentRow As Integer) As String
        Dim value As String = "0"
        Try
            ' String and numeric cells return their text. Any other cell type, and any exception,
            ' gives "0".
            Select Case objWorksheet.CellType(currentRow, GetColumnNumber(paramValue))
                Case enumDataType.XTYPE_STR, enumDataType.XTYPE_FLOAT, enumDataType.XTYPE_LONG
                    value = objWorksheet.Label(currentRow, GetColumnNumber(paramValue))
                Case Else
                    value = "0" 'default 
            End Select
            Return value
        Catch ex As Exception
            Return "0"
        End Try
    End Function

    ''' <summary>
    ''' Return value of cell or 0, if empty cell
    ''' </summary>
    ''' <param name="columnNumber">Column number of the </param>
    ''' <param name="rowNumber">Row number</param>
    Private Function GetCellValueDouble(ByVal columnNumber As Integer, ByVal rowNumber As Integer) As Double
        Dim value As Double = 0.0R
        ' An empty cell gives 0 without calling Float.
        If Not String.IsNullOrEmpty(objWorksheet.Label(rowNumber, columnNumber)) Then
            value = objWorksheet.Float(rowNumber, columnNumber)
        End If
        Return value
    End Function

    ''' <summary>
    ''' Getting column word from integer in the Latin alphabet
    ''' </summary>
    ''' <param name="colNumber">Column number of the </param>
    ''' <returns>Returns colNumber as the column name of two characters maximum</returns>
    Private Function GetColumnLetter(ByVal colNumber As Integer) As String

        'Letters from Z
        If colNumber > 26 Then
            ' Int floors the quotient, so 28 gives "AB" and 52 gives "AZ". For 1 to 702 this is
            ' the inverse of GetColumnNumber.
            Return Chr(Int((colNumber - 1) / 26) + 64) & Chr(((colNumber - 1) Mod 26) + 65)
        Else
            'Letters from A to Z
            Return Chr(colNumber + 64)
        End If

    End Function

    ''' <summary>
    ''' Gets the column index based on the column letter(s) 
    ''' </summary>
    ''' <param name="colLetter">An arbitrary string containing A-Z letters in English alphabet (with no numbers even leading!)</param>
    ''' <returns>colNumber of colLetter(s)</returns>
    Private Function GetColumnNumber(ByVal colLetter As String) As Integer
        Dim letters As String = colLetter.ToUpperInvariant()
        If colLetter.Trim() <> String.Empty Then
            ' A single letter maps to its position in the alphabet, so "C" gives 3.
            If letters.Length > 0 And letters.Length < 2 Then
                Return Asc(CChar(letters)) - 64
            Else
                ' Only the first two letters count. "AB" gives 26 * 1 + 2 = 28, "ZZ" gives 702,
                ' and a third letter is ignored.
                Return 26 * (Asc(letters.Substring(0, 1)) - 64) + (Asc(letters.Substring(1, 1)) - 64)
            End If
        Else
            ' A blank column mapping yields 0.
            Return 0
        End If

    End Function

    ''' <summary>
    ''' Set operation type, object and actor ID according the user choice from the GUI
    ''' </summary>
    Private Sub InitOperation()
        m_OperType = CType(CInt(cmbOperation.SelectedValue), TOperType)
        Dim operationRow As DataRowView = DirectCast(cmbOperation.SelectedItem, DataRowView)
        ' The purchase flag is assigned only for advanced operations. Otherwise it keeps its previous
        ' value.
        If CBool(operationRow("IsAdvanced")) Then
            m_isAdvancedPurchase = (m_OperType = TOperType.otPurchase)
        End If
        m_isCreditNoteBySum = CBool(operationRow("IsAdvanced")) AndAlso (m_OperType = TOperType.ReceivedCreditNote)

        m_objectID = CInt(cmbObject.SelectedValue)
        m_userID = CInt(cmbUser.SelectedValue)

    End Sub

#End Region

#Region "Methods - Controls"

    ''' <summary>
    ''' Control the wizard buttons according the current screen
    ''' </summary>
    Private Sub ProcessNavigationControls()

        Select Case ImportWizard.SelectedIndex
            ' This page leaves btnNext as it is. Page 3 likewise leaves btnBack unchanged.
            Case 0
                btnFinish.Enabled = False
                btnBack.Enabled = False

            Case 1
                btnFinish.Enabled = False
                btnBack.Enabled = True
                ' Next stays disabled until an operation is chosen.
                btnNext.Enabled = (cmbOperation.SelectedIndex <> -1)

            Case 2
                ' Finish is enabled only after at least one row has been filled into the preview.
                btnFinish.Enabled = hasData
                btnBack.Enabled = True
                btnNext.Enabled = (cmbOperation.SelectedIndex <> -1)

            Case 3
                btnNext.Enabled = False
                btnFinish.Enabled = hasData

        End Select

    End Sub

    ''' <summary>
    ''' Calculate the import ERP document grid summary(VAT, totals)
    ''' </summary>
    Public Sub CalculateTotal()
        Dim mTotal, mVAT As Double

        Dim vTotal As Object = dtPreview.Compute("SUM(RowSum)", "")
        Dim vVAT As Object = dtPreview.Compute("SUM(RowVATSum)", "")
        ' SUM over a table with no rows returns DBNull, which is shown as 0.
        If IsDBNull(vTotal) Then
            mTotal = 0.0R
        Else
            mTotal = CDbl(vTotal)
        End If

        If IsDBNull(vVAT) Then
            mVAT = 0.0R
        Else
            mVAT = CDbl(vVAT)
        End If

        lblVATShort.Text = (Dictionary.GetResource("strVATCaption") & mVAT.ToString("####0.00"))

        ' With VAT-inclusive prices RowSum already holds VAT, so the net total is found by
        ' subtracting it: sum 120 and VAT 20 show 100 and 120. Otherwise the gross total is found
        ' by adding it: sum 100 and VAT 20 show 100 and 120.
        If m_Config.VATPrice Then
            lblTotal.Text = (Dictionary.GetResource("strSumWithoutVAT") & (mTotal - mVAT).ToString("####0.00"))
            lblTotalVAT.Text = (Dictionary.GetResource("strSumWithVAT") & mTotal.ToString("####0.00"))
        Else
            lblTotal.Text = (Dictionary.GetResource("strSumWithoutVAT") & mTotal.ToString("####0.00"))
            lblTotalVAT.Text = (Dictionary.GetResource("strSumWithVAT") & (mTotal + mVAT).ToString("####0.00"))
        End If

        ' Realigned after the text is set, so each label ends at the grid's right edge.
        lblTotal.Left = dgPreview.Right - lblTotal.Width
        lblVATShort.Left = dgPreview.Right - lblVATShort.Width
        lblTotalVAT.Left = dgPreview.Right - lblTotalVAT.Width

    End Sub

#End Region

End Class
End Namespace
