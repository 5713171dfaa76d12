' Previews how price rules affect a document's goods before the user confirms. The caller sets the
' rule parameter and the rule results through the write-only properties, then shows the form. Its
' Load event runs LoadData, which looks up object, partner and user names with GetStringFromDB and
' lists the rules that changed something. LoadData then calls LoadGoodRow for each goods row to
' work out its sum and VAT, fills a detached DataTable, binds it through MapColumns and writes the
' converted totals to the labels. Every database read goes through the replication database.
Imports Telbebex.Data
Imports Telbebex.Common
Imports Telbebex.Common.CommonModule
Imports Telbebex.Setup
Imports Telbebex.PRInterpretator
Imports Telbebex.Controls

Namespace Operations.PriceRules
Public Class PriceRulesPreview
#Region "Definitions"

    ''' <summary>
    ''' One computed display row. LoadGoodRow fills it from the catalog and the document row, and
    ''' LoadData copies it into the grid table.
    ''' </summary>
    Private Structure TGoodsRow
        Public GoodName As String
        Public Measure As String
        Public Qtty As Double
        Public PriceIn As Double
        Public PriceOut As Double
        Public Discount As Double
        Public CurrencyRate As Double
        Public Currency As String
        Public Sum As Double
        Public VAT As Double
    End Structure

#End Region

#Region "Global variables"

    'databases, configuration
    Private dbApplication As Database
    Private dbReplication As Database
    Private m_Config As Configuration
    Private m_prParameter As PriceRuleParameter
    ''' <summary>
    ''' Rule outcomes read as TResultStructure items. Only outcomes whose RuleResult is not
    ''' NotAffected reach the applied-rules list.
    ''' </summary>
    Private m_PRResults As Collection
    ''' <summary>
    ''' Picks the unit price and the visible price column. Delivery uses the purchase price; every
    ''' other operation uses the sale price.
    ''' </summary>
    Private m_OperType As CommonModule.TOperType

    ''' <summary>
    ''' Copied from the configuration in LoadData before MapColumns applies them to the quantity,
    ''' price, discount and sum columns.
    ''' </summary>
    Private qttyStringFormat As String
    Private priceStringFormat As String

#End Region

#Region "Properties"

    ''' <summary>
    ''' Read only by the Load handler, so assign it before the form is shown. If it is never
    ''' assigned, the empty parameter created in the constructor is used.
    ''' </summary>
    Public WriteOnly Property PRParameter() As PriceRuleParameter
        Set(ByVal value As PriceRuleParameter)
            m_prParameter = value
        End Set
    End Property

    ''' <summary>
    ''' Assign this before the form is shown, as with PRParameter. Without it, the applied-rules
    ''' list stays empty.
    ''' </summary>
    Public WriteOnly Property PRResults() As Collection
        Set(ByVal value As Collection)
            m_PRResults = value
        End Set
    End Property

#End Region

#Region "New"

    ''' <summary>
    ''' Stores the databases, the configuration and the operation type. Name and goods lookups in
    ''' this form go to dbRepl.
    ''' </summary>
    Public Sub New(ByVal dbApp As Database, _
                   ByVal dbRepl As Database, _
                   ByRef currentConfig As Configuration, _
                   ByVal operType As CommonModule.TOperType)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        dbApplication = dbApp
        dbReplication = dbRepl
        m_Config = currentConfig
        m_OperType = operType

        ' Defaults, so that LoadData can iterate even when the caller sets neither property.
        m_prParameter = New PriceRuleParameter
        m_PRResults = New Collection

    End Sub

#End Region

#Region "methods"

    ''' <summary>
    ''' Any lookup failure shows the fixed fallback text instead of raising an error.
    ''' </summary>
    Private Function GetResourceString(ByVal resKey As String) As String
        Try
            Return Telbebex.Resources.Dictionary.GetResource(resKey)
        Catch ex As Exception
            Return "NOT TRANSLATED"
        End Try
    End Function

    ''' <summary>
    ''' Returns one display string from the table given by Name. partners reads Company, currencies
    ''' reads Currency, and any other table reads Name. The reader loops over every row, so the last
    ''' row wins, and no row gives an empty string. On an error, the report is shown and the empty
    ''' string is returned.
    ''' </summary>
    Private Function GetStringFromDB(ByVal ID As Integer, ByVal Name As String) As String
        Dim r As String = String.Empty
        Dim rdr As IDataReader
        Dim Query As String

        Dim sColumn As String

        Select Case Name.ToLower
            Case "partners"
                sColumn = "Company"
            Case "currencies"
                sColumn = "Currency"
            Case Else
                sColumn = "Name"
        End Select

        ' For currencies the ID is ignored and the first row is taken. For example,
        ' GetStringFromDB(0, "currencies") runs "SELECT TOP 1 Currency FROM currencies".
        If Name.ToLower = "currencies" Then
            Query = "SELECT TOP 1 " + sColumn + " FROM " + Name.ToLower
        Else
            Query = "SELECT " + sColumn + " FROM " + Name.ToLower + " WHERE ID = " + CStr(ID)
        End If

        rdr = Nothing
        Try
            rdr = dbReplication.ExecuteReader(Query)
            While rdr.Read
                r = CStr(rdr.Item(sColumn))
            End While
        Catch ex As Exception
            Telbebex.Controls.ErrorReport.ShowError(ex, "PriceRulesPreview.GetStringFromDB()", "")
        Finally
            If Not (rdr Is Nothing) Then
                rdr.Close()
                rdr.Dispose()
            End If
        End Try

        Return r

    End Function

    ''' <summary>
    ''' Reads the good's name, first measure, catalog prices and the VAT rate of its tax group. It
    ''' then combines them with the document row to get the row sum and VAT under the configured
    ''' discount method.
    ''' </summary>
    Private Function LoadGoodRow(ByVal RowData As TRowData) As TGoodsRow

        Dim previewRow As New TGoodsRow
        Dim RowQueryString As String
        Dim DBParam() As Object

        Dim vatRate As Double
        Dim priceIn As Double
        Dim priceOut As Double

        RowQueryString = "SELECT goods.Name, goods.Measure1, goods.PriceIn, goods.PriceOut2, VATValue" & _
                         " FROM goods, vatgroups" & _
                         " WHERE goods.TaxGroup = vatgroups.ID" & _
                         " AND goods.ID = ?"

        DBParam = New Object() {RowData.GoodID}

        Dim rdr As IDataReader = Nothing
        Try
            rdr = dbReplication.ExecuteReader(RowQueryString, DBParam)
            While rdr.Read
                previewRow.GoodName = CStr(rdr.Item("Name"))
                previewRow.Measure = CStr(rdr.Item("Measure1"))
                vatRate = CDbl(rdr.Item("VATValue"))
                priceIn = CDbl(rdr.Item("PriceIn"))
                priceOut = CDbl(rdr.Item("PriceOut2"))
            End While

            previewRow.Qtty = RowData.Qtty

            ' A negative document price stands for "not given", and the catalog sale price is used
            ' instead. The purchase price below follows the same rule.
            If RowData.Price < 0 Then
                previewRow.PriceOut = priceOut
            Else
                previewRow.PriceOut = RowData.Price
            End If

            If RowData.PriceIn < 0 Then
                previewRow.PriceIn = priceIn
            Else
                previewRow.PriceIn = RowData.PriceIn
            End If

            previewRow.Discount = RowData.Discount

            ' Delivery values rows at the purchase price; other operations value them at the sale
            ' price.
            Dim goodPrice As Double

            'определяне на единичета цена, в зависимост от типа на операцията
            If m_OperType = CommonModule.TOperType.Delivery Then
                goodPrice = previewRow.PriceIn
            Else
                goodPrice = previewRow.PriceOut
            End If

            ' Here the discount is a plain percentage of the price. For example, qtty 2, price 10
            ' and discount 10 give Sum = 2*10*0.9 = 18.
            If m_Config.DiscountCalculation = Configuration.TDiscountMethod.dmBasedOnDocumentPriceExcludeVatIncludeDiscount Then
                'Обикновен метод
                previewRow.Sum = RowData.Qtty * goodPrice * (1 - RowData.Discount / 100)

                ' When prices include VAT, VAT is taken out of the discounted price. With a 20%
                ' rate that is 2*(9 - 9/1.2) = 3. Otherwise VAT is added on top: 2*9*0.2 = 3.6.
                If m_Config.VATPrice Then
                    previewRow.VAT = RowData.Qtty * (goodPrice - goodPrice * (RowData.Discount / 100) - _
                           (goodPrice - goodPrice * (RowData.Discount / 100)) / (1 + vatRate / 100))
                Else
                    previewRow.VAT = RowData.Qtty * ((goodPrice - goodPrice * (RowData.Discount / 100)) * (vatRate / 100))
                End If
            Else

                ' In this method the discount is taken over (100 + discount). Discount 10 gives a
                ' factor of 10/110, so price 10 becomes about 9.0909 and qtty 2 gives a Sum of
                ' about 18.18.
                previewRow.Sum = RowData.Qtty * goodPrice * (1 - RowData.Discount / (100 + RowData.Discount))

                ' The same inclusive and exclusive VAT split as above, applied to the price
                ' reduced by this method's discount factor.
                If m_Config.VATPrice Then
                    previewRow.VAT = RowData.Qtty * (goodPrice - goodPrice * (RowData.Discount / (100 + RowData.Discount)) - _
                           (goodPrice - (goodPrice) * (RowData.Discount / (100 + RowData.Discount))) / (1 + vatRate / 100))
                Else
                    previewRow.VAT = RowData.Qtty * ((goodPrice - goodPrice * (RowData.Discount / (100 + RowData.Discount))) * (vatRate / 100))
                End If
            End If

            previewRow.VAT -= 0.000000000009

        Catch ex As Exception
            ' After an error, the partly filled row is still returned, so its fields may keep
            ' default values.
            Telbebex.Controls.ErrorReport.ShowError(ex, "PriceRulesPreview.LoadGoodRow()", "")
        Finally
            If Not (rdr Is Nothing) Then
                rdr.Close()
                rdr.Dispose()
            End If
        End Try

        Return previewRow

    End Function

    ''' <summary>
    ''' Runs once from Load. It fills the header text boxes and the rule list, builds the goods
    ''' table and computes the totals in the shown currency.
    ''' </summary>
    Private Sub LoadData()
        Try
            'Дали цените са с вкл. ДДС
            Dim VATPrice As Boolean = m_Config.VATPrice
            Dim VATRegistered As Boolean = m_Config.VATRegistration

            qttyStringFormat = m_Config.StringFormatQuantity
            priceStringFormat = m_Config.StringFormatPrice

            ' Each ID is resolved against the table named in the second argument.
            tbObject.Text = GetStringFromDB(m_prParameter.ObjectID, "objects")
            tbPartner.Text = GetStringFromDB(m_prParameter.PartnerID, "partners")
            tbUser.Text = GetStringFromDB(m_prParameter.UserID, "users")

            lbAppliedRules.Items.Clear()

            Dim ruleResult As TResultStructure

            ' Each item is cast to TResultStructure, so the collection must hold only that type.
            For Each ruleResult In Me.m_PRResults

                If ruleResult.RuleResult <> Result.NotAffected Then
                    lbAppliedRules.Items.Add(ruleResult.RuleName)
                End If

            Next

            Dim totalValue As Double
            Dim totalVAT As Double

            Dim goodsTable As New DataTable("Goods")
            goodsTable.Columns.Add("RowNumber", GetType(Integer))
            goodsTable.Columns.Add("Name", GetType(String))
            goodsTable.Columns.Add("Measure", GetType(String))
            goodsTable.Columns.Add("Qtty", GetType(Double))
            goodsTable.Columns.Add("PriceIn", GetType(Double))
            goodsTable.Columns.Add("PriceOut", GetType(Double))
            goodsTable.Columns.Add("Discount", GetType(Double))
            goodsTable.Columns.Add("Currency", GetType(String))
            goodsTable.Columns.Add("Sum", GetType(Double))
            goodsTable.Columns.Add("VAT", GetType(Double))

            Dim RowData As TRowData
            Dim row As TGoodsRow
            Dim goodsRow As DataRow
            Dim rowCounter As Integer = 0

            ' Rows with GoodID 0 or less are skipped, and RowNumber counts only the rows that were
            ' added.
            For Each RowData In Me.m_prParameter.Goods
                If RowData.GoodID > 0 Then
                    row = LoadGoodRow(RowData)
                    rowCounter += 1

                    goodsRow = goodsTable.NewRow()
                    goodsRow.Item("RowNumber") = rowCounter
                    goodsRow.Item("Name") = row.GoodName
                    goodsRow.Item("Measure") = row.Measure
                    goodsRow.Item("Qtty") = row.Qtty
                    goodsRow.Item("PriceIn") = row.PriceIn
                    goodsRow.Item("PriceOut") = row.PriceOut
                    goodsRow.Item("Discount") = row.Discount
                    goodsRow.Item("Sum") = row.Sum
                    goodsRow.Item("Currency") = RowData.Currency
                    goodsRow.Item("VAT") = row.VAT

                    ' Each row's value is converted with its CurrencyRate. With VAT-inclusive
                    ' prices, a VAT-registered company subtracts VAT from the value. For example,
                    ' Sum 18, VAT 3 and rate 1 give value 15 and VAT 3. An unregistered company
                    ' counts the whole sum as value.
                    If VATPrice Then
                        'стойности за цени с вкл. ДДС
                        If VATRegistered Then
                            totalValue += (row.Sum - row.VAT) * RowData.CurrencyRate
                        Else
                            totalValue += row.Sum * RowData.CurrencyRate
                        End If
                    Else
                        'стойности за цени без включен ДДС
                        totalValue += row.Sum * RowData.CurrencyRate
                    End If

                    ' VAT is totalled only when the company is VAT-registered. Otherwise the VAT
                    ' total stays zero and the total sum equals the value.
                    If VATRegistered Then
                        totalVAT += row.VAT * RowData.CurrencyRate
                    End If

                    goodsTable.Rows.Add(goodsRow)

                End If

            Next

            ' The grid is set to a detached view before binding. Its columns are then added by
            ' MapColumns, so they must match the table's column names.
            dgView.Type = Telbebex.Controls.MIDataGridView.DataGridViewType.DetachedView
            dgView.DataSource = goodsTable

            'Map columns for separate view
            MapColumns()

            ' The currency label is the first row of the currencies table, whatever currency the
            ' goods rows carry.
            Dim formatSum As String = GetSumFormatByCountry(m_Config.Country)
            Dim sCurrency As String = GetStringFromDB(0, "currencies")

            ' Totals are rounded to two places with MIRound before formatting with the country's
            ' sum format. The resource string supplies the {0} and {1} placeholders.
            lblTotalValue.Text = String.Format(GetResourceString("strTotalValue"), _
                                               Format(MIRound(totalValue, 2), formatSum), sCurrency)

            lblTotalVAT.Text = String.Format(GetResourceString("strTotalVAT"), _
                                             Format(MIRound(totalVAT, 2), formatSum), sCurrency)

            ' The total sum is the rounded sum of value and VAT, not the sum of the two rounded
            ' labels.
            lblTotalSum.Text = String.Format(GetResourceString("strTotalSumCaption"), _
                                             Format(MIRound(totalValue + totalVAT, 2), formatSum), sCurrency)

        Catch ex As Exception
            Telbebex.Controls.ErrorReport.ShowError(ex, "PriceRulesPreview.LoadData", "")
        End Try

    End Sub

    ''' <summary>
    ''' Adds one text column per DataTable field by DataPropertyName. FillWeight sets each column's
    ''' share of the width, and cell formats come from the configuration strings loaded in LoadData.
    ''' </summary>
    Private Sub MapColumns()

        Dim column As DataGridViewColumn = Nothing

        ' Column RowNumber
        column = New Controls.MIDataGridViewTextBoxColumn
        column.DataPropertyName = "RowNumber"
        column.HeaderText = GetResourceString("strNo")

        With column
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .FillWeight = 6
        End With
        dgView.Columns.Add(column)

        ' Column Name
        column = New Controls.MIDataGridViewTextBoxColumn
        column.DataPropertyName = "Name"
        column.HeaderText = GetResourceString("strSortItem")

        With column
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            .FillWeight = 50
        End With
        dgView.Columns.Add(column)

        ' Column Measure
        column = New Controls.MIDataGridViewTextBoxColumn
        column.DataPropertyName = "Measure"
        column.HeaderText = GetResourceString("strHeaderMeasure")

        With column
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            .FillWeight = 12
        End With
        dgView.Columns.Add(column)

        ' Column Qtty
        column = New Controls.MIDataGridViewTextBoxColumn
        column.DataPropertyName = "Qtty"
        column.HeaderText = GetResourceString("strSortQtty")

        With column
            .DefaultCellStyle.Format = qttyStringFormat
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .FillWeight = 10
        End With
        dgView.Columns.Add(column)

        ' Column PriceIn
        column = New Controls.MIDataGridViewTextBoxColumn
        With column
            .DataPropertyName = "PriceIn"
            .HeaderText = GetResourceString("strColumnPriceIn")

            .DefaultCellStyle.Format = priceStringFormat
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .FillWeight = 18

            ' Purchase prices are shown only for deliveries, to match the price used in
            ' LoadGoodRow.
            If m_OperType <> TOperType.Delivery Then
                .Visible = False
            End If

        End With
        dgView.Columns.Add(column)

        ' Column PriceOut
        column = New Controls.MIDataGridViewTextBoxColumn
        column.DataPropertyName = "PriceOut"
        column.HeaderText = GetResourceString("strColumnPriceOut")

        With column
            .DefaultCellStyle.Format = priceStringFormat
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .FillWeight = 18
        End With
        dgView.Columns.Add(column)

        ' Column Discount
        column = New Controls.MIDataGridViewTextBoxColumn
        column.DataPropertyName = "Discount"
        column.HeaderText = GetResourceString("strRPTDiscountShort")

        With column
            ' The discount percentage is formatted with the price format.
            .DefaultCellStyle.Format = priceStringFormat
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .FillWeight = 10
        End With
        dgView.Columns.Add(column)

        ' Column Currency
        column = New Controls.MIDataGridViewTextBoxColumn
        column.DataPropertyName = "Currency"
        column.HeaderText = GetResourceString("strColumnNameCurrency")

        With column
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            .FillWeight = 12
        End With
        dgView.Columns.Add(column)

        ' Column Sum
        column = New Controls.MIDataGridViewTextBoxColumn
        column.DataPropertyName = "Sum"
        column.HeaderText = GetResourceString("strSortValue")

        With column
            .DefaultCellStyle.Format = priceStringFormat
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .FillWeight = 12
        End With
        dgView.Columns.Add(column)

    End Sub

#End Region

#Region "Event handlers"

    ''' <summary>
    ''' Loads names, rules and goods when the form opens, so both properties must already be set.
    ''' </summary>
    Private Sub PriceRulesPreview_Load(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles MyBase.Load
        'Load data and localization
        LoadData()

    End Sub

    ''' <summary>
    ''' Only closes the form; nothing from the preview is saved.
    ''' </summary>
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles btnOK.Click

        Me.Close()
    End Sub

    ''' <summary>
    ''' Behaves the same as OK: the form closes without any further action.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles btnCancel.Click

        Me.Close()

    End Sub

#End Region


End Class
End Namespace
