' Builds a HardwareWrapper and initializes its scale at construction, forwards quantity requests
' to it, and releases it on disposal. Callers must construct, query, then dispose, in that order.
Namespace WarehousePro
Public Class ScalesDeviceManager
    Implements IDisposable

    Private _db As Telbebex.Data.Database
    Private _cfg As Telbebex.Setup.Configuration
    Dim m_Wrapper As HardwareWrapper
    Protected disposedValue As Boolean

    Public Sub New(db As Telbebex.Data.Database, cfg As Telbebex.Setup.Configuration)
        ' Any start-up failure releases the partly built wrapper and is passed on to the caller,
        ' so no half-initialized manager is handed out.
        Try
            m_Wrapper = New HardwareWrapper(db, cfg)
            m_Wrapper.InitScale()
        Catch ex As Exception
            If m_Wrapper IsNot Nothing Then m_Wrapper.Dispose()
            m_Wrapper = Nothing
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' The wrapper computes the quantity from the price, the description and the group code; an
    ''' omitted group code is passed on as the default shown.
    ''' </summary>
    Public Function GetQuantity(price As Double, description As String, Optional groupCode As String = "") As Double
        Return m_Wrapper.GetQuantity(price, description, groupCode)
    End Function

    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
    ' The flag makes repeated Dispose calls disposing the wrapper at most once.
    If Not Me.disposedValue Then
        ' Only the disposing True path releases the wrapper.
        If disposing AndAlso Me.m_Wrapper IsNot Nothing Then
            Me.m_Wrapper.Dispose()
        End If
        Me.disposedValue = True
    End If
    End Sub

    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Me.Dispose(True)
    End Sub
End Class
End Namespace
