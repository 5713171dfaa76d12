' Extends the credit note operation so each line carries an OSS VAT percent and name, and pairs it
' with the form that edits and issues it. When the partner changes, the partner's Note2 picks a
' country whose VAT groups fill OSSVATGroups, or every row of VATGroups when that country has
' none. Every existing line is then reset to the first group in that view. Lines read back from
' the table or loaded for an existing document take VATValue from the OSS percent. The form hides
' several print and mail menus and issues the tax document through a modal TaxDocumentForm.
Imports Spire.Pdf
Imports Telbebex.Common.CommonModule
Imports Telbebex.Common
Imports Telbebex.Resources
Imports Telbebex.Security


Namespace Operations

#Region "Class Advanced Credit Note"

    ''' <summary>
    ''' Represents the operation for issuing Advanced Credit Note.
    ''' </summary>
    Public Class AdvancedCreditNote
        Inherits CreditNote

#Region "Constructors"
        ''' <summary>
        ''' Sets the operation type to AdvancedCreditNote once the base constructor has run, and
        ''' only then calls InitOSS.
        ''' </summary>
        Public Sub New(ByVal dbApp As Data.Database, ByVal dbRepl As Data.Database, ByVal currentConfig As Setup.Configuration, ByVal isBySum As Boolean)
            MyBase.New(dbApp, dbRepl, currentConfig, isBySum)
            m_operType = TOperType.AdvancedCreditNote
            InitOSS()
        End Sub
#End Region

#Region "Data retrieving"

        ''' <summary>
        ''' Returns the columns specific to this operation; OSSVATName is one of the two columns
        ''' that InitOperationTables adds.
        ''' </summary>
        Public Overrides Function GetSpecificColumns() As String()
            Return New String() {"PriceIn", "PriceOut", "Discount", "OSSVATName"}
        End Function

        ''' <summary>
        ''' Line sum in base currency with the percent discount applied, e.g. Quantity 2,
        ''' CurrencyRate 1.5, PriceOut 10, Discount 20 gives 2 * 1.5 * (10 - 2) = 24.
        ''' </summary>
        Protected Overrides Function GetExpressionRowSum() As String
            Dim sReturn As String

            sReturn = "Quantity * CurrencyRate * (PriceOut - (PriceOut * (Discount / 100)))"

            Return sReturn
        End Function

        ''' <summary>
        ''' Same discounted price as the row sum but without CurrencyRate, so the same line displays
        ''' 2 * (10 - 2) = 16.
        ''' </summary>
        Protected Overrides Function GetExpressionDisplaySum() As String
            Dim sReturn As String

            Dim sPriceOut As String = "PriceOut"

            sReturn = String.Format("Quantity * ({0} - ({0} * (Discount / 100)))", sPriceOut)

            Return sReturn
        End Function

#End Region

#Region "Table specification"

        ''' <summary>
        ''' Initializes operation and details tables
        ''' </summary>
        Protected Overrides Sub InitOperationTables()
            ' The base tables must exist first, because the two OSS columns are appended to the
            ' OperationTable built there.
            MyBase.InitOperationTables()

            ' OSS VAT
            Dim columnOSSVATPercent As New DataColumn("OSSVATPercent", GetType(Double))
            ' New rows hold 0 percent and an empty name until a partner change or a data load
            ' assigns a group.
            columnOSSVATPercent.DefaultValue = 0
            OperationTable.Columns.Add(columnOSSVATPercent)

            Dim columnOSSVATName As New DataColumn("OSSVATName", GetType(String))
            columnOSSVATName.DefaultValue = String.Empty
            OperationTable.Columns.Add(columnOSSVATName)
        End Sub

        ''' <summary>
        ''' Copies the OSS fields from OperationData into the row; GetOperationRow reads them back
        ''' out.
        ''' </summary>
        Protected Overrides Sub FillSpecificDataInOperationRow(ByRef dr As DataRow, ByVal opData As OperationData)
            dr("OSSVATPercent") = opData.OSSVATPercent
            dr("OSSVATName") = opData.OSSVATName
        End Sub

        ''' <summary>
        ''' Ends the row's pending edit before CalculateTotal recomputes the totals.
        ''' </summary>
        Protected Overrides Sub OperationTable_OnColumnChanged(ByVal sender As Object, ByVal e As System.Data.DataColumnChangeEventArgs)
            e.Row.EndEdit()
            CalculateTotal()
        End Sub

        Protected Overrides Sub OnPartnerChanged(ByVal partnerID As Integer)
            ' Convert.ToString turns a DBNull Note2 into an empty string, so the regex below
            ' always receives a string.
            Dim ISOCode As String = Convert.ToString(dbOperations.ExecuteScalar("SELECT Note2 FROM partners WHERE ID = ?", partnerID))
            ISOCode = IIf(ISOCode Is Nothing, String.Empty, ISOCode)
            Dim countryFromNote2 As String = ""
            ' One line of Note2 must be exactly "OSS=" followed by two word characters. Group 2 is the
            ' country code, e.g. "OSS=DE" gives "DE". Without such a line the code stays empty.
            If System.Text.RegularExpressions.Regex.IsMatch(ISOCode, "^(OSS=(\w\w))\r?$", Text.RegularExpressions.RegexOptions.Multiline) Then
                countryFromNote2 = _
                     Text.RegularExpressions.Regex.Matches(ISOCode, "^(OSS=(\w\w))\r?$", Text.RegularExpressions.RegexOptions.Multiline)(0).Result("$2")
            End If
            ' Clears any earlier filter on the shared default view, then copies only this
            ' country's rows to a new table, so later filters on OSSVATGroups leave
            ' VATGroupsByCountries untouched.
            Dim dv As DataView = VATGroupsByCountries.DefaultView
            dv.RowFilter = String.Empty
            dv.RowFilter = String.Format("ISOCode = '{0}'", countryFromNote2)
            Dim dt As DataTable = dv.ToTable.Copy
            ' With no group for the country, every row of VATGroups is used instead and named from
            ' its percent, e.g. 20 gives "20%". The fallback therefore has the same VATPercent and
            ' Name columns as the country table.
            If dt.Rows.Count = 0 Then
                dt = dbOperations.ExecuteDataset("SELECT VATValue AS VATPercent FROM VATGroups").Tables(0)
                dt.Columns.Add("Name")
                For Each row As DataRow In dt.Rows
                    row("Name") = CStr(row("VATPercent")) & "%"
                Next
            End If
            ' Every existing line moves to the first group of the new view. For example,
            ' VATPercent 20 stores 20 in OSSVATPercent, the group name in OSSVATName and 0.2 in
            ' VATValue, and ModifyOperationRow writes this back to the row.
            OSSVATGroups = dt.DefaultView
            For Each loopDataRow As DataRow In OperationTable.Rows
                Dim opData As OperationData = GetOperationRow(loopDataRow)
                opData.VATValue = CDbl(OSSVATGroups(0)("VATPercent")) / 100
                opData.OSSVATPercent = CDbl(OSSVATGroups(0)("VATPercent"))
                opData.OSSVATName = CStr(OSSVATGroups(0)("Name"))
                ModifyOperationRow(opData, loopDataRow)
            Next

        End Sub

#Region "OperationData Retrieval"
        ''' <summary>
        ''' Reads the row through the base and adds the OSS fields. VATValue is replaced by
        ''' OSSVATPercent / 100, e.g. 9 gives 0.09, and a DBNull percent gives 0.
        ''' </summary>
        Public Overrides Function GetOperationRow(ByVal rowToGet As DataRow) As OperationData
            Dim returnValue As OperationData
            returnValue = MyBase.GetOperationRow(rowToGet)

            returnValue.OSSVATPercent = IIf(IsDBNull(rowToGet("OSSVATPercent")), 0, rowToGet("OSSVATPercent"))
            returnValue.OSSVATName = IIf(IsDBNull(rowToGet("OSSVATName")), String.Empty, rowToGet("OSSVATName"))

            returnValue.VATValue = CDbl(IIf(IsDBNull(rowToGet("OSSVATPercent")), 0, rowToGet("OSSVATPercent"))) / 100
            Return returnValue
        End Function

        ''' <summary>
        ''' After the base loads an existing document's lines, each line's VATValue is matched to a
        ''' group, e.g. 0.07 becomes the filter VATPercent = '7'. With no match the filter is
        ''' cleared and the first group of the whole view is taken, then VATValue is rebuilt from
        ''' the chosen percent. Clearing the filter at the end of each pass lets other readers of
        ''' OSSVATGroups(0) see the full list.
        ''' </summary>
        Protected Overrides Function GetDataForOperation(ByVal operType As TOperType, ByVal acct As Integer) As ArrayList
            Dim al As ArrayList = MyBase.GetDataForOperation(operType, acct)
            For Each opData As OperationData In al
                OSSVATGroups.RowFilter = String.Format("VATPercent = '{0}'", Math.Round(opData.VATValue * 100, 2))
                If OSSVATGroups.Count = 0 Then OSSVATGroups.RowFilter = String.Empty
                opData.OSSVATPercent = CDbl(OSSVATGroups(0)("VATPercent"))
                opData.OSSVATName = CStr(OSSVATGroups(0)("Name"))
                opData.VATValue = opData.OSSVATPercent / 100
                OSSVATGroups.RowFilter = String.Empty
            Next
            Return al
        End Function


        ''' <summary>
        ''' Unlike GetOperationRow, this keeps the base VATValue and only adds the OSS percent and
        ''' name, using 0 and an empty string for DBNull.
        ''' </summary>
        Public Overrides Function GetOperationData(ByVal rowToGet As DataRow) As OperationData
            Dim returnValue As OperationData
            returnValue = MyBase.GetOperationData(rowToGet)

            returnValue.OSSVATPercent = IIf(IsDBNull(rowToGet("OSSVATPercent")), 0, rowToGet("OSSVATPercent"))
            returnValue.OSSVATName = IIf(IsDBNull(rowToGet("OSSVATName")), String.Empty, rowToGet("OSSVATName"))

            Return returnValue

        End Function
#End Region

#End Region

#Region "UI-dependent code"

        ''' <summary>
        ''' In Edit state the caption adds the document number padded to ten digits (42 gives
        ''' 0000000042) and the date in short form. Every other state shows the plain title.
        ''' </summary>
        Public Overrides Function GetCaptionText() As String
            Dim returnValue As String

            Select Case OperState
                Case TOperationState.New, TOperationState.New
                    returnValue = Dictionary.GetResource("strAdvancedCreditNote")
                Case TOperationState.Edit
                    returnValue = Dictionary.GetResource("strEditAdvancedCreditNote") + " " + Dictionary.GetResource("strNo") + Format(m_docNumber, "0000000000") + " / " + m_docDate.ToString("d", SystemDTFI)
                Case Else
                    returnValue = Dictionary.GetResource("strAdvancedCreditNote")
            End Select
            Return returnValue
        End Function

        Public Overrides Function GetOperationIcon() As Icon
            Return DirectCast(RM.GetObject("IconAdvanced", System.Globalization.CultureInfo.InvariantCulture), Icon)
        End Function

        Friend Overrides Function GetSerializationFileName() As String
            Return "AdvancedCreditNoteForm"
        End Function

        ''' <summary>
        ''' Edit state yields the edit keyword; every other state yields the plain operation
        ''' keyword.
        ''' </summary>
        Public Overrides Function GetHelpKeyword() As String
            Dim sReturn As String

            Select Case OperState
                Case TOperationState.New, TOperationState.New
                    sReturn = Dictionary.GetResource("strAdvancedCreditNote")
                Case TOperationState.Edit
                    sReturn = Dictionary.GetResource("strEditAdvancedCreditNote")
                Case Else
                    sReturn = Dictionary.GetResource("strAdvancedCreditNote")
            End Select

            Return sReturn
        End Function
#End Region

    End Class
#End Region

#Region "Class Advanced Credit Note Form"

    ''' <summary>
    ''' Represents the form for advanced credit note operation.
    ''' </summary>
    Partial Public Class AdvancedCreditNoteForm

#Region "Constructor - Destructor"
        Public Sub New(ByVal opNote As operations)
            MyBase.New(opNote)

            'This call is required by the Windows Form Designer.
            InitializeComponent()

        End Sub
#End Region

#Region "Helper Functions"

        ''' <summary>
        ''' This form has no print action.
        ''' </summary>
        Protected Overrides Sub SetPrintAction()
            PrintAction = PrintAction.None
        End Sub

        ''' <summary>
        ''' Runs the base load first, then overrides its menu state. The options button is shown in
        ''' every state except Edit, and the receipt, barcode, price-by-VAT and e-mail items are
        ''' hidden.
        ''' </summary>
        Protected Overrides Sub OnOperationsFormLoad()
            MyBase.OnOperationsFormLoad()
            If m_operation.OperState <> TOperationState.Edit Then
                btnOptions.Visible = True
            End If
            mnuPrintReceipt.Visible = False
            mnuPrintReceipt.Enabled = False
            mnuPrintReceipt.Checked = False
            mnuPrintBarcodes.Visible = False
            mnuCaluclatePriceByVAT.Visible = False
            mnuSendDocByEMail.Visible = False

            ' Include VAT is enabled only when the configuration has VAT registration and the
            ' user's setting for this menu under the mnuOperSales prefix is Available. A disabled
            ' item is also unchecked, so it is never left checked while unusable.
            mnuIncludeVAT.Enabled = CType(m_operation.Config, Setup.Configuration).VATRegistration AndAlso _
                UserSecurity.Security.GetControlSetting("mnuOperSales" + mnuIncludeVAT.Name) = PermisionType.Available
            If Not mnuIncludeVAT.Enabled Then mnuIncludeVAT.Checked = False

        End Sub

        ''' <summary>
        ''' New lines start on the first OSS VAT group, the same group OnPartnerChanged applies to
        ''' existing lines, with VATValue set to the percent / 100.
        ''' </summary>
        Protected Overrides Sub SetSpecificOperationDataValues(ByRef opData As OperationData)
            opData.OSSVATName = CStr(m_operation.OSSVATGroups(0)("Name"))
            opData.OSSVATPercent = CDbl(m_operation.OSSVATGroups(0)("VATPercent"))
            opData.VATValue = CDbl(m_operation.OSSVATGroups(0)("VATPercent")) / 100
        End Sub


        ''' <summary>
        ''' Returns zero-indexed data source of OSS-VAT groups by country
        ''' </summary>
        Protected Overrides Function OSSVATDataSource() As DataView
            Return m_operation.OSSVATGroups
        End Function

        Protected Overrides Sub SetPrintReceiptFlag()
            MustPrintReceipt = Nothing
        End Sub

        ''' <summary>
        ''' Builds credit-note details for the current operation and shows them in a modal
        ''' TaxDocumentForm; both objects are disposed by their Using blocks.
        ''' </summary>
        Protected Overrides Sub IssueInvoice()
            Using doc = New TaxDocument(CType(m_operation.DatabaseApplication, Data.Database), _
                                        CType(m_operation.DatabaseReplication, Data.Database), _
                                        CType(m_operation.Config, Setup.Configuration), _
                                        m_operation.OperType)
                Dim tmpDoc As TaxDocument.DocumentDetails
                tmpDoc.Acct = m_operation.DocNumber
                tmpDoc.OperType = m_operation.OperType
                tmpDoc.PartnerID = m_operation.PartnerID
                ' The payment type comes from the first payment row whose Mode is 1.
                tmpDoc.PaymentTypeID = CInt(m_operation.Payment.PaymentTable.Select("Mode = 1")(0)("Type"))
                tmpDoc.DealPlace = String.Empty
                tmpDoc.Description = String.Empty
                tmpDoc.EGN = String.Empty
                tmpDoc.ExternalInvoiceNo = String.Empty
                tmpDoc.Number = String.Empty
                tmpDoc.Provider = String.Empty
                tmpDoc.Reason = String.Empty
                tmpDoc.Recipient = String.Empty
                tmpDoc.PaymentTypeName = String.Empty
                tmpDoc.Type = TDocumentType.CreditNote

                doc.Details = tmpDoc

                Using docForm = New TaxDocumentForm(doc)
                    ' Commits unless isRegulation18 is set and the operation is an advanced or
                    ' plain credit note. For this form, isRegulation18 True gives False and
                    ' isRegulation18 False gives True.
                    docForm.IsCommitTransaction = _
                        Not m_operation.Config.isRegulation18 OrElse _
                        (m_operation.OperType <> TOperType.AdvancedCreditNote AndAlso _
                         m_operation.OperType <> TOperType.CreditNote)
                    docForm.ShowDialog()
                End Using

                ' Read after the dialog closes and before End Using disposes the document.
                m_operation.BONCreated = doc.PrintBonFile
            End Using
        End Sub

#End Region

    End Class
#End Region


End Namespace
