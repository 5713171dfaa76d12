Imports Telbebex.Common.CommonModule
Imports Telbebex.WarehousePro

''' <summary>
''' Stand-in for the hardware wrapper library that drives the fiscal printers, scales and customer
''' displays on the local machine. No device driver is present here: the wrapper finds no fiscal
''' printer, scale or display, prints nothing (PrintResult.Error, with the reason in Message) and
''' reads no weight, so the program runs as on a machine with no devices attached.
''' </summary>
Public Class HardwareWrapper
    Implements IDisposable

    Private ReadOnly m_Config As Setup.Configuration

    Public Sub New(ByVal cfg As Setup.Configuration)
        m_Config = cfg
    End Sub

    Public Sub New(ByVal db As Data.Database, ByVal cfg As Setup.Configuration)
        Me.New(cfg)
    End Sub

    ''' <summary>Extra text for the receipt; after a failed print, why nothing was printed.</summary>
    Public Property Message As String = String.Empty

    Public Sub InitFiscalPrinter(ByVal cfg As Setup.Configuration)
    End Sub

    Public Sub InitScale()
    End Sub

    Public Function PrintReceipt(ByVal receipt As CashReceipt, ByVal ecrData As ECRReceipt, ByVal dontPrintReceipt As Boolean) As PrintResult
        Message = Resources.Dictionary.GetResource("strNoECRConnection")
        Return PrintResult.Error
    End Function

    Public Function PrintPartialReceipt(ByVal receipt As CashReceipt, ByVal ecrData As ECRReceipt, ByVal isLastPayment As Boolean) As PrintResult
        Message = Resources.Dictionary.GetResource("strNoECRConnection")
        Return PrintResult.Error
    End Function

    Public Function IsConnectedFP() As Boolean
        Return False
    End Function

    Public Function IsKKMToolDriver() As Boolean
        Return False
    End Function

    Public Function IsMerckuryDriver() As Boolean
        Return False
    End Function

    Public Function IsPrintServerDriver() As Boolean
        Return False
    End Function

    Public Function GetFPSerial() As String
        Return String.Empty
    End Function

    Public Function GetFiscalMemory() As String
        Return String.Empty
    End Function

    ''' <summary>The weight on the scale; 0 when no scale is attached.</summary>
    Public Function GetQuantity(ByVal price As Double, ByVal description As String, ByVal groupCode As String) As Double
        Return 0
    End Function

    ''' <summary>The customer displays attached: none.</summary>
    Public Function GetAvailableDisplays() As List(Of String)
        Return New List(Of String)
    End Function

    Public Sub DisplaySendItem(ByVal name As String, ByVal price As Decimal, ByVal quantity As Decimal, ByVal discount As Decimal)
    End Sub

    Public Sub DisplaySendTotal(ByVal total As Double)
    End Sub

    Public Sub DisplaySetText(ByVal text As String)
    End Sub

    Public Sub DisplayClearText()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub
End Class
