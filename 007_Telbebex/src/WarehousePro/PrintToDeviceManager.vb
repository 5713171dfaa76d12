' Sends fiscal work to two helpers built in the constructor: receipts, partial receipts, driver
' checks, connection state, serial number and fiscal memory go through the HardwareWrapper, while
' reports, pay-ins and pay-outs go through the PrintersDeviceManager. Each public member first
' checks its own helper for Nothing and then returns False, Nothing or simply stops. A receipt the
' wrapper reports as Printed is saved through SaveReceiptInDatabase. An error is written to the
' application log. Dispose releases the wrapper before the base class disposes.
Imports Telbebex.Common.CommonModule
Imports Telbebex.Data
Imports Telbebex.DeviceManagerSettings
Imports Telbebex.Resources
Imports Telbebex.Resources.Dictionary
Imports Telbebex.Setup
Imports Telbebex.Controls
Imports Telbebex.WarehousePro

Namespace WarehousePro
Public Class PrintToDeviceManager
  Inherits PrintToFiscalPrinterBase

  ''' <summary>
  ''' Used only by ExecuteReport, ExecutePayIn and ExecutePayOut; the constructor builds it last.
  ''' </summary>
  Private printManager As PrintersDeviceManager
  ''' <summary>
  ''' Owned by this class: Dispose disposes it and sets it to Nothing.
  ''' </summary>
  Private m_Wrapper As HardwareWrapper

  ''' <summary>
  ''' Kept from the constructor so ExecuteReport can look up the active user without going through
  ''' the base class.
  ''' </summary>
  Private m_Config As Configuration
  Private m_dbApp As Database

#Region "Constructor"
  Public Sub New(dbApp As Database, currentConfig As Configuration)
    MyBase.New(dbApp, currentConfig)

    m_Config = currentConfig
    m_dbApp = dbApp

    ' Failures are shown to the user, not thrown, so the object is still created. Any field
    ' assigned after the failing step stays Nothing, and the members below then print nothing
    ' (a receipt returns False).
    Try
      m_Wrapper = New HardwareWrapper(dbApp, currentConfig)
      ' The wrapper is assigned before this call, so if initialisation throws, the receipt members
      ' still find a wrapper, but printManager stays Nothing.
      m_Wrapper.InitFiscalPrinter(currentConfig)
      ' The configured country is turned into the device manager's own ID and cast to TCountry.
      printManager = New PrintersDeviceManager(CType(GetDeviceManagerCountryID(currentConfig.Country), CommonEnums.TCountry))
    Catch ex As Exception
      ErrorReport.ShowError(ex, "PrintToDeviceManager.ctor", "")
    End Try
  End Sub
#End Region

#Region "PrintReceipt"
  Public Overrides Function PrintReceipt(receipt As CashReceipt, ecrData As ECRReceipt, Optional ByVal dontPrintReceipt As Boolean = False) As Boolean

    If m_Wrapper Is Nothing Then Return False
    ' Copied on every call, so the wrapper always prints the base class's current Message.
    m_Wrapper.Message = Message
    Dim printingResult As PrintResult = m_Wrapper.PrintReceipt(receipt, ecrData, dontPrintReceipt)

    ' Only Error gives False. Printed saves the receipt data. Any other result returns True
    ' without saving.
    Select Case printingResult
      Case PrintResult.Error
        dbApplication.ApplicationLog(GetResource("strPrintError"), config.ActiveUserID)
        Return False

      Case PrintResult.Printed
        SaveReceiptInDatabase(ecrData)
        Return True

      Case Else
        Return True
    End Select

  End Function
#End Region

  ''' <summary>
  ''' Follows PrintReceipt step for step; isLastPayment is passed to the wrapper unchanged.
  ''' </summary>
  Public Overrides Function PrintPartialReceipt(receipt As CashReceipt, ecrData As ECRReceipt, ByVal isLastPayment As Boolean) As Boolean

    If m_Wrapper Is Nothing Then Return False
    m_Wrapper.Message = Message
    Dim printingResult As PrintResult = m_Wrapper.PrintPartialReceipt(receipt, ecrData, isLastPayment)

    Select Case printingResult
      Case PrintResult.Error
        dbApplication.ApplicationLog(GetResource("strPrintError"), config.ActiveUserID)
        Return False

      Case PrintResult.Printed
        SaveReceiptInDatabase(ecrData)
        Return True

      Case Else
        Return True
    End Select

  End Function

  ''' <summary>
  ''' Cuts digits toward zero instead of rounding: 12.3456 with 2 digits gives a multiplier of 100,
  ''' then 1234.56, then 1234, then 12.34, and -1.239 becomes -1.23.
  ''' </summary>
  Private Function Truncate(value As Double, ByVal NumDigitsAfterDecimal As Integer) As Double
    Dim multiplier = CInt(10 ^ NumDigitsAfterDecimal)
    Truncate = CType(Math.Truncate(CType(value * multiplier, Decimal)) / multiplier, Double)
  End Function

  ''' <summary>
  ''' These checks return False when the wrapper could not be created.
  ''' </summary>
  Public Function IsKKMToolDriver() As Boolean
    Return m_Wrapper IsNot Nothing AndAlso m_Wrapper.IsKKMToolDriver()
  End Function

  Public Function IsMerckuryDriver() As Boolean
    Return m_Wrapper IsNot Nothing AndAlso m_Wrapper.IsMerckuryDriver()
  End Function

  Public Function IsPrintServerDriver() As Boolean
    Return m_Wrapper IsNot Nothing AndAlso m_Wrapper.IsPrintServerDriver()
  End Function

  Public Overrides Function IsConnected() As Boolean
    Return m_Wrapper IsNot Nothing AndAlso m_Wrapper.IsConnectedFP()
  End Function

  Public Overrides Function GetFPSerial() As String
    If m_Wrapper Is Nothing Then Return Nothing
    Return m_Wrapper.GetFPSerial()
  End Function

  Public Overrides Function GetFiscalMemory() As String
    If m_Wrapper Is Nothing Then Return Nothing
    Return m_Wrapper.GetFiscalMemory()
  End Function

#Region "Method PrintReport()"
  Public Overrides Sub ExecuteReport(ByVal reportType As CommonEnums.TReports, ByVal from As String, ByVal [to] As String)

    If printManager Is Nothing Then Return
    ' There is no return after the reprint, so the code still looks up the operator and calls
    ' PrintReport with the same type.
    If reportType = CommonEnums.TReports.LastReceiptDuplicate Then
      printManager.PrintAgainLastReceipt()
    End If

    ' The ? parameter is bound to ActiveUserID. TOP 1 limits the loop to at most one pass. If no
    ' user matches, the operator name and code on printManager are left unchanged.
    Dim SQL As String = "SELECT TOP 1 u.Name as UName, u.Code AS UCode " +
                        "FROM users u WHERE u.ID = ? "
    Dim dataReader = m_dbApp.ExecuteReader(SQL, m_Config.ActiveUserID)
    Try
      While dataReader.Read()
        printManager.OperatorName = dataReader("UName").ToString().Trim()
        printManager.OperatorCode = dataReader("UCode").ToString().Trim()
      End While
    Finally
      ' Finally closes the reader even if a read or an assignment throws.
      dataReader.Close()
    End Try

    printManager.PrintReport(reportType, from, [to])
  End Sub
#End Region

#Region "Method PrintPayIn()"
  Public Overrides Sub ExecutePayIn(ByVal sum As Double)
    If printManager Is Nothing Then Return
    printManager.PayIn(sum)
  End Sub
#End Region

#Region "Method PrintPayOut()"
  Public Overrides Sub ExecutePayOut(ByVal sum As Double)
    If printManager Is Nothing Then Return
    printManager.PayOut(sum)
  End Sub
#End Region

#Region "IDisposable Support"
  ''' <summary>
  ''' disposedValue keeps the wrapper from being disposed twice. The base Dispose runs on every
  ''' call, whatever disposing is.
  ''' </summary>
  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    If Not disposedValue Then
      If disposing Then
        If m_Wrapper IsNot Nothing Then m_Wrapper.Dispose()
        m_Wrapper = Nothing
      End If
    End If

    MyBase.Dispose(disposing)
  End Sub
#End Region

End Class
End Namespace
