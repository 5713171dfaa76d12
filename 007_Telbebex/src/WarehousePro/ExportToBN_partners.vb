' Exports the partner list to a pipe-separated text file in Windows-1251. ExportData reads every
' partner joined to its group into the in-memory partner table. It then writes one line per row: a
' running number, then the ten columns in the order InitPartnersTable declares them. Office and
' GroupCode are rewritten to codes picked by the name of the partner's root group.
' GetRootGroupName looks that name up and keeps it in partnersCodesCache, so each group code is
' queried successfully at most once per instance.
Imports System.IO
Namespace WarehousePro
Public Class ExportToBN_partners
    Implements IAccountingExport
#Region "Declarations"
    ''' <summary>
    ''' Database used both for the partner query and for the root-group name lookups.
    ''' </summary>
    Private dbApplication As Data.Database
    ''' <summary>
    ''' Staging table filled by ExportData; its column order is the field order of every output line
    ''' after the sequence number, so adding or moving a column changes the file layout.
    ''' </summary>
    Private tablePartners As DataTable
    ''' <summary>
    ''' Separator placed after the sequence number and between columns, never after the last column.
    ''' </summary>
    Private Const fieldSplitter As String = "|"

    ''' <summary>
    ''' Кешира вече изчислените групи в НАП
    ''' </summary>
    ''' <remarks>Key = groupCode, value = the name of the root group of the group</remarks>
    Private partnersCodesCache As New Hashtable

    ''' <summary>
    ''' Backing field for ExportFileName; holds a bare file name, which the StreamWriter resolves
    ''' against the current working directory.
    ''' </summary>
    Private fileName As String
#End Region


    Public Sub New(ByVal db As Data.Database)
        dbApplication = db
        ExportFileName = "KONTRAG.TXT"
        ' The table must exist before ExportData adds rows, so it is built here, once per
        ' instance.
        InitPartnersTable()
    End Sub

#Region "InternalFunctionality"

    Private Sub InitPartnersTable()

        tablePartners = New DataTable("Partners")

        tablePartners.Columns.Add("CompanyName", GetType(String))
        tablePartners.Columns.Add("VatId", GetType(String))
        tablePartners.Columns.Add("Bulstat", GetType(String))
        tablePartners.Columns.Add("City", GetType(String))
        tablePartners.Columns.Add("Address", GetType(String))
        tablePartners.Columns.Add("ContactName", GetType(String))
        tablePartners.Columns.Add("PartnerType", GetType(String))
        tablePartners.Columns.Add("Office", GetType(String))
        tablePartners.Columns.Add("GroupCode", GetType(String))
        tablePartners.Columns.Add("Country", GetType(String))

    End Sub

    ''' <summary>
    ''' Returns the name of the root group for a partner group code, where the root is the group
    ''' whose code is the first three characters of the given code; for example, code "012005"
    ''' resolves through root code "012". The code "-1" and any query error both give "ПАРТНЬОРИ",
    ''' which ExportData maps to 1100 and 11.
    ''' </summary>
    Private Function GetRootGroupName(ByVal groupCode As String) As String
        If groupCode = "-1" Then
            Return "ПАРТНЬОРИ"
        End If

        Dim name As String
        If Not partnersCodesCache.Contains(groupCode) Then
            Dim queryGroupName As String = "SELECT Name FROM partnersgroups WHERE Code = (SELECT SUBSTRING(Code, 1, 3) FROM partnersgroups WHERE Code = ?)"

            Try
                name = CStr(dbApplication.ExecuteScalar(queryGroupName, groupCode))
                ' A result that converts to Nothing is cached as an empty string, which
                ' ExportData's Case Else turns into an empty field.
                If name Is Nothing Then name = String.Empty
                partnersCodesCache.Add(groupCode, name)
            Catch ex As Exception
                ' Errors are not cached, so the same code is queried again on its next use.
                Return "ПАРТНЬОРИ"
            End Try
        Else
            name = CStr(partnersCodesCache(groupCode))
        End If

        Return name
    End Function

#End Region


#Region "IAccountingExport Members"

    Public Sub ExportData() Implements IAccountingExport.ExportData
        ' Office and GroupCode both start as the group's code and are replaced while writing;
        ' PartnerType and Country are the constants GRO and BG inserted by String.Format. The join
        ' uses ABS(p.GroupID), so a partner with a negative group ID still matches the group whose
        ' ID is its absolute value.
        Dim queryPartnerInfo As String = String.Format("SELECT " & _
                        "p.Company AS Name, " & _
                        "p.TaxNo AS VatId, " & _
                        "p.Bulstat AS Bulstat, " & _
                        "p.City AS City, " & _
                        "p.Address2 AS Address, " & _
                        "p.MOL AS ContactName, " & _
                        "'{0}' AS PartnerType, " & _
                        "pp.Code AS Office, " & _
                        "pp.Code AS GroupCode, " & _
                        "'{1}' AS Country " & _
                     "FROM partners p, partnersgroups pp WHERE ABS(p.GroupID) = pp.ID", "GRO", "BG")

        Dim thisRow As DataRow

        Dim readerPartnerInfo As IDataReader
        readerPartnerInfo = dbApplication.ExecuteReader(queryPartnerInfo)

        ' Each reader row is copied into tablePartners, and the reader is closed before the output
        ' file is opened.
        Do While readerPartnerInfo.Read

            thisRow = tablePartners.NewRow

            thisRow("CompanyName") = readerPartnerInfo("Name")
            thisRow("VatId") = readerPartnerInfo("VatId")
            thisRow("Bulstat") = readerPartnerInfo("Bulstat")
            thisRow("City") = readerPartnerInfo("City")
            thisRow("Address") = readerPartnerInfo("Address")
            thisRow("ContactName") = readerPartnerInfo("ContactName")
            thisRow("PartnerType") = readerPartnerInfo("PartnerType")
            thisRow("Office") = readerPartnerInfo("Office")
            thisRow("GroupCode") = readerPartnerInfo("GroupCode")
            thisRow("Country") = readerPartnerInfo("Country")

            tablePartners.Rows.Add(thisRow)
        Loop

        readerPartnerInfo.Close()

        Dim windows1251 As Text.Encoding = System.Text.Encoding.GetEncoding(1251)
        ' False overwrites any existing file; the path is relative, so the file lands in the
        ' current working directory.
        Using fileWriter As New IO.StreamWriter(ExportFileName, False, windows1251)

        Dim fieldValue As String

        ' Sequence number written first on each line, starting at 1, so every line has eleven
        ' fields.
        Dim i As Integer = 1
        For Each rowData As DataRow In tablePartners.Rows
            fileWriter.Write(i.ToString & fieldSplitter)

            For j As Integer = 0 To tablePartners.Columns.Count - 1
                ' Convert.ToString turns DBNull into an empty string, so null columns are written
                ' as empty fields.
                fieldValue = Convert.ToString(rowData(j))

                ' Модифициране на полетата
                ' Kod Firma - Office
                Select Case tablePartners.Columns(j).ColumnName
                    ' Each Office code is the matching GroupCode followed by "00"; for example,
                    ' root group Варна, upper-cased to ВАРНА, gives Office 1200 and GroupCode 12.
                    ' The two Select blocks must therefore be changed together, and root names not
                    ' listed, including an empty name, give an empty field.
                    Case "Office"
                        Select Case GetRootGroupName(fieldValue).ToUpperInvariant
                            Case "СОФИЯ", "СЛУЖИТЕЛИ", "ДОСТАВЧИЦИ", "ПАРТНЬОРИ"
                                fieldValue = "1100"
                            Case "БУРГАС"
                                fieldValue = "2300"
                            Case "ВАРНА"
                                fieldValue = "1200"
                            Case "ПЛЕВЕН"
                                fieldValue = "1400"
                            Case "ПЛОВДИВ"
                                fieldValue = "2200"
                            Case "РУСЕ"
                                fieldValue = "1300"
                            Case Else
                                ' не знам кое е
                                fieldValue = String.Empty
                        End Select
                    Case "GroupCode"
                        ' Looks up the same group code as Office, so this call is answered from
                        ' partnersCodesCache unless the Office lookup failed.
                        Select Case GetRootGroupName(fieldValue).ToUpperInvariant
                            Case "СОФИЯ", "СЛУЖИТЕЛИ", "ДОСТАВЧИЦИ", "ПАРТНЬОРИ"
                                fieldValue = "11"
                            Case "БУРГАС"
                                fieldValue = "23"
                            Case "ВАРНА"
                                fieldValue = "12"
                            Case "ПЛЕВЕН"
                                fieldValue = "14"
                            Case "ПЛОВДИВ"
                                fieldValue = "22"
                            Case "РУСЕ"
                                fieldValue = "13"
                            Case Else
                                ' не знам кое е
                                fieldValue = String.Empty
                        End Select
                End Select

                ' Запис на полето
                If j = tablePartners.Columns.Count - 1 Then
                    ' да не се добавя разделител и новия ред за най-десните колони
                    fileWriter.Write(fieldValue)

                Else
                    fileWriter.Write(fieldValue & fieldSplitter)

                End If
            Next

            ' Ends the line with the writer's NewLine, which defaults to Environment.NewLine.
            fileWriter.WriteLine()
            i += 1
        Next

        fileWriter.Close()
        End Using
    End Sub

    ''' <Summary>
    ''' Името на експорт файла, който ще бъде създаден. Това е кратко име без пълен път
    ''' </Summary>
    Public Property ExportFileName As String Implements IAccountingExport.ExportFileName
        Get
            Return fileName
        End Get
        Set(ByVal value As String)
            fileName = value
        End Set
    End Property

    ''' <summary>
    ''' The document-filling overloads, by date range or by document number, take no action in this
    ''' class; only ExportData gathers and writes data.
    ''' </summary>
    Public Sub FillCreditNoteData(ByVal dateFrom As Date, ByVal dateTo As Date, Optional ByVal objID As Integer = 0) Implements IAccountingExport.FillCreditNoteData

    End Sub

    Public Sub FillCreditNoteData(ByVal docNoFrom As Integer, ByVal docNoTo As Integer, Optional ByVal objID As Integer = 0) Implements IAccountingExport.FillCreditNoteData

    End Sub

    Public Sub FillDebitNoteData(ByVal dateFrom As Date, ByVal dateTo As Date, Optional ByVal objID As Integer = 0) Implements IAccountingExport.FillDebitNoteData

    End Sub

    Public Sub FillDebitNoteData(ByVal docNoFrom As Integer, ByVal docNoTo As Integer, Optional ByVal objID As Integer = 0) Implements IAccountingExport.FillDebitNoteData

    End Sub

    Public Sub FillPurchaseInvoiceData(ByVal dateFrom As Date, ByVal dateTo As Date, Optional ByVal objID As Integer = 0) Implements IAccountingExport.FillPurchaseInvoiceData

    End Sub

    Public Sub FillPurchaseInvoiceData(ByVal docNoFrom As Integer, ByVal docNoTo As Integer, Optional ByVal objID As Integer = 0) Implements IAccountingExport.FillPurchaseInvoiceData

    End Sub

    Public Sub FillPurchaseReceiptData(ByVal dateFrom As Date, ByVal dateTo As Date) Implements IAccountingExport.FillPurchaseReceiptData

    End Sub

    Public Sub FillPurchaseReceiptData(ByVal docNoFrom As Integer, ByVal docNoTo As Integer) Implements IAccountingExport.FillPurchaseReceiptData

    End Sub

    Public Sub FillSaleInvoiceData(ByVal dateFrom As Date, ByVal dateTo As Date, Optional ByVal objID As Integer = 0) Implements IAccountingExport.FillSaleInvoiceData

    End Sub

    Public Sub FillSaleInvoiceData(ByVal docNoFrom As Integer, ByVal docNoTo As Integer, Optional ByVal objID As Integer = 0) Implements IAccountingExport.FillSaleInvoiceData

    End Sub

    Public Sub FillSaleReceiptData(ByVal dateFrom As Date, ByVal dateTo As Date) Implements IAccountingExport.FillSaleReceiptData

    End Sub

    Public Sub FillSaleReceiptData(ByVal docNoFrom As Integer, ByVal docNoTo As Integer) Implements IAccountingExport.FillSaleReceiptData

    End Sub

    Public Sub FillReceivedCreditNoteData(ByVal dateFrom As Date, ByVal dateTo As Date) Implements IAccountingExport.FillReceivedCreditNoteData

    End Sub

    Public Sub FillReceivedCreditNoteData(ByVal docNoFrom As Integer, ByVal docNoTo As Integer) Implements IAccountingExport.FillReceivedCreditNoteData

    End Sub

    Public Sub FillReceivedDebitNoteData(ByVal dateFrom As Date, ByVal dateTo As Date) Implements IAccountingExport.FillReceivedDebitNoteData

    End Sub

    Public Sub FillReceivedDebitNoteData(ByVal docNoFrom As Integer, ByVal docNoTo As Integer) Implements IAccountingExport.FillReceivedDebitNoteData

    End Sub

#End Region
End Class
End Namespace
