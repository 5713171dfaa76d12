' Forwards item, total, text and clear requests to customer displays through a HardwareWrapper,
' but only when the configuration enables client display info and the wrapper reports at least one
' available display. That check runs once in the constructor and is cached in m_SendInfoToDisplay,
' so every send method is otherwise a silent no-op. Disposing releases the wrapper.
Namespace WarehousePro
Public Class DisplaysDeviceManager
    Implements IDisposable

    Private m_cfg As Telbebex.Setup.Configuration
    Private m_SendInfoToDisplay As Boolean = False
    Private m_Wrapper As HardwareWrapper

    ''' <summary>
    ''' Leaves the configuration and wrapper unset, so the flag stays False and every Send and Clear
    ''' call does nothing.
    ''' </summary>
    Public Sub New()

    End Sub

    Public Sub New(ByVal cfg As Telbebex.Setup.Configuration)
        m_cfg = cfg
        If m_cfg.ClientDisplayInfo Then
            m_Wrapper = New HardwareWrapper(m_cfg)
            ' Displays are counted only here, so a display that appears after construction is not
            ' used by this instance.
            If m_Wrapper.GetAvailableDisplays.Count > 0 Then
                m_SendInfoToDisplay = True
            End If
        End If
    End Sub

    Public Sub SendItem(ByVal Name As String, ByVal Price As Decimal, ByVal Quantity As Decimal, ByVal discount As Decimal)
        If m_SendInfoToDisplay Then
            m_Wrapper.DisplaySendItem(Name, Price, Quantity, discount)
        End If
    End Sub

    Public Sub SendTotal(ByVal Total As Double)
        If m_SendInfoToDisplay Then
            m_Wrapper.DisplaySendTotal(Total)
        End If
    End Sub

    Public Sub SendText(ByVal text As String)
        If m_SendInfoToDisplay Then
            m_Wrapper.DisplaySetText(text)
        End If
    End Sub

    Public Sub Clear()
        If m_SendInfoToDisplay Then
            m_Wrapper.DisplayClearText()
        End If
    End Sub

#Region "IDisposable Support"
    Protected disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' The guard makes repeated Dispose calls release the wrapper only once.
        If Not Me.disposedValue Then
            If disposing Then
                If Me.m_Wrapper IsNot Nothing Then Me.m_Wrapper.Dispose()
                Me.m_Wrapper = Nothing
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
    End Sub
#End Region

End Class
End Namespace
