Imports Telbebex.Data
Imports Telbebex.Setup

Namespace WarehousePro

    ''' <summary>
    ''' Stand-in for the fiscal printer server back ends (the FP manager service and the old FP
    ''' server) that the program reaches outside itself. No such server runs here: the back end
    ''' reports that no device is connected, prints nothing and says so in Message. The receipt
    ''' records in the database (PrintToFiscalPrinterBase) work as usual.
    ''' </summary>
    Public MustInherit Class PrintToFPServerStandIn
        Inherits PrintToFiscalPrinterBase

        Protected Sub New(ByVal dbApp As Database, ByVal currentConfig As Configuration)
            MyBase.New(dbApp, currentConfig)
        End Sub

        Private Function NoDevice() As Boolean
            m_Message = Resources.Dictionary.GetResource("strNoECRConnection")
            Return False
        End Function

        Public Overrides Function PrintReceipt(ByVal receipt As CashReceipt, ByVal ecrData As ECRReceipt, Optional ByVal dontPrintReceipt As Boolean = False) As Boolean
            Return NoDevice()
        End Function

        Public Overrides Function PrintPartialReceipt(ByVal receipt As CashReceipt, ByVal ecrData As ECRReceipt, ByVal isLastPayment As Boolean) As Boolean
            Return NoDevice()
        End Function

        Public Overrides Function IsConnected() As Boolean
            Return False
        End Function

        Public Overrides Function GetFPSerial() As String
            Return String.Empty
        End Function

        Public Overrides Function GetFiscalMemory() As String
            Return String.Empty
        End Function

        Public Overrides Sub ExecuteReport(ByVal reportType As DeviceManagerSettings.CommonEnums.TReports, ByVal from As String, ByVal [to] As String)
            NoDevice()
        End Sub

        Public Overrides Sub ExecutePayIn(ByVal sum As Double)
            NoDevice()
        End Sub

        Public Overrides Sub ExecutePayOut(ByVal sum As Double)
            NoDevice()
        End Sub
    End Class

    ''' <summary>Stand-in for the FP manager service back end (see PrintToFPServerStandIn).</summary>
    Public Class PrintToFPManagerNew
        Inherits PrintToFPServerStandIn

        Public Sub New(ByVal dbApp As Database, ByVal currentConfig As Configuration)
            MyBase.New(dbApp, currentConfig)
        End Sub
    End Class

    ''' <summary>Stand-in for the old FP server back end (see PrintToFPServerStandIn).</summary>
    Public Class PrintToFPServerOld
        Inherits PrintToFPServerStandIn

        Public Sub New(ByVal dbApp As Database, ByVal currentConfig As Configuration)
            MyBase.New(dbApp, currentConfig)
        End Sub
    End Class

End Namespace
