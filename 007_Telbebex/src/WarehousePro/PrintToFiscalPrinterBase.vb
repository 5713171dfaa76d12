Imports Telbebex.Common.CommonModule
Imports Telbebex.Data
Imports Telbebex.Setup

Namespace WarehousePro

    ''' <summary>
    ''' The base of the fiscal printer back ends (PrintToDeviceManager, PrintToSmartPrinter,
    ''' PrintToFPManagerNew, PrintToFPServerOld): what every back end does with the database - the
    ''' receipt data of saved documents, the printed receipts in ecrreceipts, the owner registration
    ''' and the partner balance printed on the receipt - and the device commands each back end
    ''' implements.
    ''' </summary>
    Public MustInherit Class PrintToFiscalPrinterBase
        Implements IDisposable

        Protected dbApplication As Database
        Protected config As Configuration
        Protected m_Message As String = String.Empty
        Protected disposedValue As Boolean

        Protected Sub New(ByVal dbApp As Database, ByVal currentConfig As Configuration)
            dbApplication = dbApp
            config = currentConfig
        End Sub

        ''' <summary>Extra text printed at the end of the receipt.</summary>
        Public Property Message As String
            Get
                Return m_Message
            End Get
            Set(ByVal value As String)
                m_Message = value
            End Set
        End Property

        ''' <summary>The lists the receipt takes its partner, operator and location from.</summary>
        Public Property Partners As Nomenclatures.Partners
        Public Property Users As Nomenclatures.Users
        Public Property Locations As Nomenclatures.Objects

#Region "Device commands"
        Public MustOverride Function PrintReceipt(ByVal receipt As CashReceipt, ByVal ecrData As ECRReceipt, Optional ByVal dontPrintReceipt As Boolean = False) As Boolean
        Public MustOverride Function PrintPartialReceipt(ByVal receipt As CashReceipt, ByVal ecrData As ECRReceipt, ByVal isLastPayment As Boolean) As Boolean
        Public MustOverride Function IsConnected() As Boolean
        Public MustOverride Function GetFPSerial() As String
        Public MustOverride Function GetFiscalMemory() As String
        Public MustOverride Sub ExecuteReport(ByVal reportType As DeviceManagerSettings.CommonEnums.TReports, ByVal from As String, ByVal [to] As String)
        Public MustOverride Sub ExecutePayIn(ByVal sum As Double)
        Public MustOverride Sub ExecutePayOut(ByVal sum As Double)
#End Region

#Region "Receipt data"
        ''' <summary>
        ''' The cash receipt of saved documents: their lines, and the total when there is one
        ''' document (FiscalPrinterController.GetReceiptData).
        ''' </summary>
        Public Function GetReceiptData(ByVal operType As TOperType, ByVal docNumbers() As Long, ByVal cfg As Configuration) As CashReceipt
            Return New FiscalPrinterController(dbApplication, cfg).GetReceiptData(dbApplication, cfg, operType, docNumbers)
        End Function

        ''' <summary>
        ''' The receipt record of saved documents: one source document per number, with the total of
        ''' its lines (with VAT unless prices include it); a refund is a reversal receipt.
        ''' </summary>
        Public Function GetECRReceiptsData(ByVal operType As TOperType, ByVal docNumbers() As Long, ByVal cfg As Configuration) As ECRReceipt
            Dim result As New ECRReceipt
            Dim sumStr As String = If(cfg.VATPrice, "SUM(Qtty * PriceOut)", "SUM(Qtty * (PriceOut + VATOut))")

            If operType = TOperType.Refund Then
                result.ReceiptType = DeviceManagerSettings.CommonEnums.ReceiptTypes.Refund
            Else
                result.ReceiptType = DeviceManagerSettings.CommonEnums.ReceiptTypes.Fiscal
            End If

            For Each docNumber As Long In docNumbers
                Dim total As Object = dbApplication.ExecuteScalar(String.Format("SELECT {0} FROM operations WHERE OperType = ? AND Acct = ?", sumStr), CInt(operType), CInt(docNumber))
                Dim source As New ReceiptSource
                source.Acct = CInt(docNumber)
                source.OperType = operType
                source.Total = If(total Is Nothing OrElse IsDBNull(total), 0, CDbl(total))
                result.SourceDocs.Add(source)
            Next
            Return result
        End Function

        ''' <summary>
        ''' Records a printed receipt in ecrreceipts, one row per source document.
        ''' </summary>
        Protected Sub SaveReceiptInDatabase(ByVal ecrData As ECRReceipt)
            For Each source As ReceiptSource In ecrData.SourceDocs
                dbApplication.ExecuteNonQuery("INSERT INTO ecrreceipts (OperType, Acct, ReceiptID, ReceiptDate, ReceiptType, ECRID, Description, Total, UserID, UserRealTime) " &
                                              "VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?)",
                                              CInt(source.OperType), source.Acct, ecrData.ReceiptID, ecrData.ReceiptDate, CInt(ecrData.ReceiptType),
                                              If(ecrData.ECRID, String.Empty), If(ecrData.Description, String.Empty), source.Total, config.ActiveUserID, Now)
            Next
        End Sub

        ''' <summary>
        ''' Removes the receipt records of a document (used when the document is annulled).
        ''' </summary>
        Public Sub DeleteReceiptFromDatabase(ByVal cfg As Configuration, ByVal operType As TOperType, ByVal docNumber As Integer)
            dbApplication.ExecuteNonQuery("DELETE FROM ecrreceipts WHERE OperType = ? AND Acct = ?", CInt(operType), docNumber)
        End Sub

        ''' <summary>The company's default registration (the owner printed on the receipt).</summary>
        Public ReadOnly Property DefaultObjectRegistration As TObjectRegistration
            Get
                Dim owner As New TObjectRegistration
                Dim reader As IDataReader = dbApplication.ExecuteReader("SELECT Code, Company, MOL, City, Address, Phone, Email, Bulstat, TaxNo, Note1, Note2 FROM registration WHERE IsDefault = -1")
                Try
                    If reader.Read() Then
                        owner.Code = ReadText(reader, "Code")
                        owner.Company = ReadText(reader, "Company")
                        owner.MOL = ReadText(reader, "MOL")
                        owner.City = ReadText(reader, "City")
                        owner.Address = ReadText(reader, "Address")
                        owner.Phone = ReadText(reader, "Phone")
                        owner.email = ReadText(reader, "Email")
                        owner.Bulstat = ReadText(reader, "Bulstat")
                        owner.TaxNo = ReadText(reader, "TaxNo")
                        owner.Note1 = ReadText(reader, "Note1")
                        owner.Note2 = ReadText(reader, "Note2")
                    End If
                Finally
                    reader.Close()
                End Try
                Return owner
            End Get
        End Property

        Private Shared Function ReadText(ByVal reader As IDataReader, ByVal column As String) As String
            Return If(IsDBNull(reader(column)), String.Empty, CStr(reader(column)))
        End Function

        ''' <summary>
        ''' What the partner owes: its debts less its payments (payments rows, Mode -1 and 1).
        ''' </summary>
        Protected Function PartnerBalance(ByVal partnerID As Integer) As Double
            Dim balance As Object = dbApplication.ExecuteScalar("SELECT SUM(-Mode * Qtty) FROM payments WHERE PartnerID = ?", partnerID)
            Return If(balance Is Nothing OrElse IsDBNull(balance), 0, CDbl(balance))
        End Function

        ''' <summary>
        ''' The default currency (currencies, ID 1) as the receipt names it: its sign (lv, EUR...), or its
        ''' description when sign is False; abbreviated ends the sign with a period, as an abbreviation.
        ''' </summary>
        Protected Function GetDefaultVATAbbrevs(ByVal sign As Boolean, ByVal abbreviated As Boolean) As String
            Dim value As Object = dbApplication.ExecuteScalar(If(sign, "SELECT Currency FROM currencies WHERE ID = 1", "SELECT Description FROM currencies WHERE ID = 1"))
            Dim text As String = If(value Is Nothing OrElse IsDBNull(value), String.Empty, CStr(value).Trim())
            If abbreviated AndAlso text <> String.Empty AndAlso Not text.EndsWith(".") Then text &= "."
            Return text
        End Function

        ''' <summary>The name of an operation type, as the receipt caption shows it.</summary>
        Protected Function GetOperationDescription(ByVal operType As TOperType) As String
            Return GetOperationName(operType)
        End Function
#End Region

#Region "IDisposable Support"
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            disposedValue = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

    End Class

End Namespace
