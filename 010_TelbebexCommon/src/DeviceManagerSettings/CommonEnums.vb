Namespace DeviceManagerSettings

    ''' <summary>The enums that the program shares with the device manager of the fiscal printers.</summary>
    Public NotInheritable Class CommonEnums

        Private Sub New()
        End Sub

        ''' <summary>
        ''' The reports a fiscal printer prints. PrintToSmartPrinter sends the number of an extended
        ''' report (ByNumber, ByBlocks, ByDates, VATReport) to the printer as it is.
        ''' </summary>
        Public Enum TReports
            X_Report = 0
            Z_Report = 1
            LastReceiptDuplicate = 2
            EJ_Report = 3
            EJ_ReportByDateShort = 4
            EJ_ReportByDateFull = 5
            EJ_ReportByNumShort = 6
            EJ_ReportByNumLong = 7
            ByNumber = 8
            ByBlocks = 9
            ByDates = 10
            VATReport = 11
        End Enum

        ''' <summary>The kinds of receipt, as stored in ecrreceipts.ReceiptType.</summary>
        ''' <remarks>Values from the callers: a fiscal receipt is 1 (AdvancePaymentForm, and
        ''' RefundParametersForm reads the receipt number of a sale with ReceiptType = 1);
        ''' DeviceManagerForm logs an extended report as 6; RefundParametersForm logs its X report as 7;
        ''' 8 is taken by the unique sale number rows that Regulation18 writes and RefundParametersForm
        ''' reads back, so Z_Report is 9.</remarks>
        Public Enum ReceiptTypes
            Fiscal = 1
            NonFiscal = 2
            Refund = 3
            PayIn = 4
            PayOut = 5
            PrintReport = 6
            X_Report = 7
            Z_Report = 9
            rtServiceReceipt = 10
            SellingUnderPriceChange = 11
        End Enum

        ''' <summary>
        ''' The countries of the device manager (PrintersDeviceManager), in the order of
        ''' Common.CommonModule.TCountry; CommonModule.GetDeviceManagerCountryID gives the number.
        ''' </summary>
        Public Enum TCountry
            Bulgaria = 0
            Romania
            Russia
            Serbia
            Ukraine
            Kazakhstan
            Belarus
            Macedonia
            Greece
            Croatia
            USA
            Kosovo
            Hungary
            Czech
            Cyprus
        End Enum

    End Class

End Namespace
