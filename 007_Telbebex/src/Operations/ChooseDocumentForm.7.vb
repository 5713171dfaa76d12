' Builds the grid columns of a document-picking form from the chosen document type and a Romania
' delivery flag, and builds the row filter for the consignment-union document types.
' InitDataGridViewColumns appends columns in a fixed order and takes each sized column's fill
' weight from persisted state through GetColumnWeight. When every weight is 30, 40 or 60, it then
' sets minimum widths from the header words. GetFilter writes the incoming filter into viewData,
' strips the consignment-quantity clause, and re-adds it or drops the rest depending on chbFilter
' and chbOption.
Imports Telbebex.Common
Imports Telbebex.Controls
Imports Telbebex.Resources.Dictionary
Imports System.Drawing
Imports System.Collections.Generic
Imports System.Windows.Forms

Namespace Operations
Partial Public Class ChooseDocumentForm
    Inherits MIForm

#Region "Initializations"
    ''' <summary>
    ''' Columns are appended in the order they appear here, so the display order depends on which
    ''' blocks run for m_ChosenDocumentType and isDeliveryForRomania. Several blocks test
    ''' complementary conditions, so exactly one of each pair is added.
    ''' </summary>
    Private Sub InitDataGridViewColumns()
        Dim columnDocumentNum As New MIDataGridViewTextBoxColumn
        With columnDocumentNum
            .HeaderText = GetResource("strHeaderTextDocument")
            .SortMode = DataGridViewColumnSortMode.Programmatic
            .Name = "DocumentNo"
            .DataPropertyName = "Document"
            ' The persistence key is the data name, not the column Name, for example "Document"
            ' here for the column named "DocumentNo".
            .FillWeight = GetColumnWeight("Document", 30)
            ' For a numeric value the format pads to ten digits, so 123 is shown as 0000000123.
            .DefaultCellStyle.Format = "0000000000"
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            ' The header gets its own right-aligned style so the caption lines up with the
            ' right-aligned cell values.
            Dim cs As New DataGridViewCellStyle
            cs.Alignment = DataGridViewContentAlignment.MiddleRight

            .HeaderCell.Style = cs
        End With
        dgView.Columns.Add(columnDocumentNum)

        ' This column is always added and always hidden, so OperType stays readable from each row
        ' without being displayed.
        Dim columnOperType As New MIDataGridViewTextBoxColumn
        With columnOperType
            .SortMode = DataGridViewColumnSortMode.Programmatic
            .Name = "OperType"
            .DataPropertyName = "OperType"
            .Visible = False
        End With
        dgView.Columns.Add(columnOperType)

        ' For DeliveryForInputControl the date column named "DocumentDate" binds to DocumentDate
        ' and sits right after OperType. For every other type a column with the same name binds to
        ' DocDate and is added further down, so only one of the two ever exists.
        If m_ChosenDocumentType = DocumentType.DeliveryForInputControl Then

            Dim columnDocDate As New MIDataGridViewTextBoxColumn
            With columnDocDate
                .SortMode = DataGridViewColumnSortMode.Programmatic
                .Name = "DocumentDate"
                ' Both the provider and the pattern come from SystemDTFI, so dates render in that
                ' short date form.
                .DefaultCellStyle.FormatProvider = SystemDTFI()
                .DefaultCellStyle.Format = SystemDTFI.ShortDatePattern
                .DataPropertyName = "DocumentDate"
                .FillWeight = GetColumnWeight("DocumentDate", 30)
                .HeaderText = GetResource("strDateOfDocument")
            End With
            dgView.Columns.Add(columnDocDate)

        End If

        ' The hidden DocumentType column is added only for these four invoice and credit-note
        ' types.
        If m_ChosenDocumentType = DocumentType.EditInvoice _
        Or m_ChosenDocumentType = DocumentType.InvoicePublishCancel _
         Or m_ChosenDocumentType = DocumentType.PrintAgainCreditNote _
          Or m_ChosenDocumentType = DocumentType.CreditNoteCancel Then

            Dim columnDocumentType As New MIDataGridViewTextBoxColumn
            With columnDocumentType
                .SortMode = DataGridViewColumnSortMode.Programmatic
                .Name = "DocumentType"
                .DataPropertyName = "DocumentType"
                .Visible = False
            End With
            dgView.Columns.Add(columnDocumentType)

        End If

        ' InvoiceNumber appears for DeliveryForInputControl or when isDeliveryForRomania is set,
        ' and either condition alone is enough. InvoiceDate below needs DeliveryForInputControl.
        If m_ChosenDocumentType = DocumentType.DeliveryForInputControl OrElse isDeliveryForRomania Then
            Dim colInvoiceNumber As New MIDataGridViewTextBoxColumn

            With colInvoiceNumber
                .HeaderText = GetResource("strInvoiceNumber")
                .Name = "InvoiceNumber"
                .DataPropertyName = "InvoiceNumber"
                .FillWeight = GetColumnWeight("InvoiceNo", 40)
                .DefaultCellStyle.Format = "0000000000"
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                .SortMode = DataGridViewColumnSortMode.Programmatic
            End With

            dgView.Columns.Add(colInvoiceNumber)

        End If

        If m_ChosenDocumentType = DocumentType.DeliveryForInputControl Then

            Dim columnInvoiceDate As New MIDataGridViewTextBoxColumn
            With columnInvoiceDate
                .HeaderText = GetResource("strDateOfInvoice")
                .SortMode = DataGridViewColumnSortMode.Programmatic
                .Name = "InvoiceDate"
                .DataPropertyName = "InvoiceDate"
                .FillWeight = GetColumnWeight("InvoiceDate", 30)
                .DefaultCellStyle.FormatProvider = SystemDTFI()
                .DefaultCellStyle.Format = SystemDTFI.ShortDatePattern
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            End With
            dgView.Columns.Add(columnInvoiceDate)

        End If

        ' The header text is a fixed literal, not a resource, and the weight key
        ' "ExternalInvoiceNo" differs from the column Name.
        If isDeliveryForRomania Then
            Dim column As New MIDataGridViewTextBoxColumn
            With column
                .HeaderText = "Nr fact de baza"
                .Name = "ExternalInvoiceNumber"
                .DataPropertyName = "ExternalInvoiceNumber"
                .FillWeight = GetColumnWeight("ExternalInvoiceNo", 40)
                .DefaultCellStyle.Format = "0000000000"
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                .SortMode = DataGridViewColumnSortMode.Programmatic
            End With

            dgView.Columns.Add(column)
        End If

        ' The partner column is left out for these eight transfer, revision, waste, production and
        ' refund types, and added for all other types.
        If Not (m_ChosenDocumentType = DocumentType.EditTransfer _
            Or m_ChosenDocumentType = DocumentType.EditRevision _
            Or m_ChosenDocumentType = DocumentType.EditWaste _
            Or m_ChosenDocumentType = DocumentType.PrintAgainWaste _
            Or m_ChosenDocumentType = DocumentType.PrintAgainProduction _
            Or m_ChosenDocumentType = DocumentType.PrintAgainRevision _
            Or m_ChosenDocumentType = DocumentType.PrintAgainTransfer _
            Or m_ChosenDocumentType = DocumentType.PrintAgainRefund) Then
            Dim columnCompanyName As New MIDataGridViewTextBoxColumn
            With columnCompanyName
                .HeaderText = GetResource("strHeaderTextPartner")
                .SortMode = DataGridViewColumnSortMode.Programmatic
                .Name = "CompanyName"
                ' The column keeps the Name "CompanyName" in both cases. Its data property and
                ' persisted weight key are Partner for DeliveryForInputControl and Company
                ' otherwise.
                If m_ChosenDocumentType = DocumentType.DeliveryForInputControl Then
                    .DataPropertyName = "Partner"
                    .FillWeight = GetColumnWeight("Partner", 60)
                Else
                    .DataPropertyName = "Company"
                    .FillWeight = GetColumnWeight("Company", 60)
                End If
            End With
            Me.dgView.Columns.Add(columnCompanyName)
        End If

        ' Object, document date and operator columns are all skipped for DeliveryForInputControl,
        ' which shows its own date and partner columns instead.
        If m_ChosenDocumentType <> DocumentType.DeliveryForInputControl Then
            Dim columnObjectName As New MIDataGridViewTextBoxColumn
            With columnObjectName
                .HeaderText = GetResource("strObject")
                .SortMode = DataGridViewColumnSortMode.Programmatic
                .Name = "ObjectName"
                .DataPropertyName = "ObjectName"
                .FillWeight = GetColumnWeight("ObjectName", 40)
            End With
            dgView.Columns.Add(columnObjectName)
        End If

        If m_ChosenDocumentType <> DocumentType.DeliveryForInputControl Then
            Dim columnDocDate As New MIDataGridViewTextBoxColumn
            With columnDocDate
                .SortMode = DataGridViewColumnSortMode.Programmatic
                .Name = "DocumentDate"
                .DefaultCellStyle.FormatProvider = SystemDTFI()
                .DefaultCellStyle.Format = SystemDTFI.ShortDatePattern
                .DataPropertyName = "DocDate"
                .FillWeight = GetColumnWeight("DocDate", 30)
                .HeaderText = GetResource("strHeaderTextDate")
            End With
            dgView.Columns.Add(columnDocDate)

        End If

        If m_ChosenDocumentType <> DocumentType.DeliveryForInputControl Then
            Dim columnOperatorName As New MIDataGridViewTextBoxColumn
            With columnOperatorName
                .HeaderText = GetResource("strOperator")
                .SortMode = DataGridViewColumnSortMode.Programmatic
                .Name = "OperatorName"
                .DataPropertyName = "OperatorName"
                .FillWeight = GetColumnWeight("OperatorName", 30)
            End With
            dgView.Columns.Add(columnOperatorName)

        End If


        If (ShowSumColumn()) Then
            Dim columnDocTotal As New MIDataGridViewTextBoxColumn
            With columnDocTotal
                .HeaderText = GetResource("strRPTSum")
                .SortMode = DataGridViewColumnSortMode.Programmatic
                .Name = "DocTotal"
                .DataPropertyName = "DocTotal"
                .FillWeight = GetColumnWeight("DocTotal", 30)
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                ' This second SortMode assignment overrides the Programmatic one above, so the sum
                ' column cannot be sorted.
                .SortMode = DataGridViewColumnSortMode.NotSortable
                ' The number format for the sum comes from the configured country.
                .DefaultCellStyle.Format = CommonModule.GetSumFormatByCountry(m_Config.Country)
            End With
            dgView.Columns.Add(columnDocTotal)
        End If

        dgView.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize

        ' widthBefore keeps each column's fill weight by index so it can be written back after the
        ' minimum widths are changed.
        Dim isDefaultWeight As Boolean = True
        Dim widthBefore As New List(Of Single)

        For Each col As DataGridViewColumn In dgView.Columns
            widthBefore.Add(col.FillWeight)
            ' Any single weight outside 30, 40 and 60 cancels the minimum-width pass for the whole
            ' grid.
            If col.FillWeight <> 30 AndAlso col.FillWeight <> 40 AndAlso col.FillWeight <> 60 Then isDefaultWeight = False
        Next

        ' Splitting on spaces lets a header wrap between words under the AutoSize header height,
        ' while the widest single word still fits.
        If isDefaultWeight Then
            Dim width As Integer
            Dim max As Integer
            For Each col As DataGridViewColumn In dgView.Columns
                max = 0
                For Each st As String In col.HeaderText.Split(" "c)
                    ' The 13 pixels are added to the measured text width. For example, if
                    ' "invoice" measures 44.7, CInt gives 45 and MinimumWidth becomes 58 unless
                    ' another word is wider.
                    width = CInt(GraphicsHelper.MeasureString(st, dgView.ColumnHeadersDefaultCellStyle.Font).Width) + 13
                    If width > max Then
                        max = width
                    End If
                Next
                col.MinimumWidth = max
            Next
            Dim index As Integer = 0
            For Each col As DataGridViewColumn In dgView.Columns
                ' The weights recorded before MinimumWidth was set are restored by position, so
                ' the fill weights after this step match those read from state.
                col.FillWeight = widthBefore.Item(index)
                index += 1
            Next
        End If


    End Sub

#End Region

    ''' <summary>
    ''' Get the fill weight of the specified column
    ''' </summary>
    ''' <param name="columnName">The name of the column</param>
    ''' <param name="defaultWeight">The default weight of the column</param>
    ''' <returns>Current column's fill weight</returns>

    Private Function GetColumnWeight(ByVal columnName As String, ByVal defaultWeight As Single) As Single
        ' ReadState receives defaultWeight along with the key and the "FillWeight" property name,
        ' and its result is converted to Single with CSng.
        Return CSng(_statePersistency.ReadState(columnName, "FillWeight", defaultWeight))
    End Function

    ''' <summary>
    ''' Returns oldFilter unchanged for every type except the two UnionConsignations types.
    ''' </summary>
    Friend Function GetFilter(oldFilter As String) As String
        Dim strFilter As String = String.Empty
        If m_ChosenDocumentType = DocumentType.UnionConsignations OrElse _
            m_ChosenDocumentType = DocumentType.UnionConsignationsBySupplier Then
            ' Assigning the old filter to viewData applies it to the view immediately, and its
            ' RowFilter is then read back as the base string.
            viewData.RowFilter = oldFilter
            ' The " AND" form is removed before the bare clause. Otherwise the bare replacement
            ' would leave a dangling " AND" behind. For example, "Supplier = 5 AND ConsigQtty >
            ' 0.0000001" becomes "Supplier = 5".
            strFilter = viewData.RowFilter.Replace(" AND ConsigQtty > 0.0000001", "")
            strFilter = strFilter.Replace("ConsigQtty > 0.0000001", "")
            strFilter = strFilter.Trim()
            ' With chbFilter checked, the remaining conditions are kept, and the quantity clause
            ' is appended only when chbOption is checked. The small threshold excludes zero
            ' quantities and values a tiny amount above zero.
            If (chbFilter.Checked) Then
                If (chbOption.Checked) Then
                    If strFilter <> String.Empty Then
                        strFilter = strFilter & " AND ConsigQtty > 0.0000001"
                    Else
                        strFilter = "ConsigQtty > 0.0000001"
                    End If
                End If
            Else
                ' With chbFilter unchecked, all other conditions are discarded, and the result is
                ' either the quantity clause alone or an empty filter.
                If (chbOption.Checked = True) Then
                    strFilter = "ConsigQtty > 0.0000001"
                Else
                    strFilter = String.Empty
                End If
            End If
        Else
            strFilter = oldFilter
        End If
        Return strFilter
    End Function


End Class
End Namespace
