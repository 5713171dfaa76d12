Imports System.Runtime.InteropServices

Namespace Operations

''' <summary>
''' The Windows calls with which the touch screen shows and hides the on-screen keyboard (TabTip, or
''' osk where TabTip is not installed).
''' </summary>
Friend NotInheritable Class NativeMethodsHelper

    Private Sub New()
    End Sub

    <DllImport("user32.dll", CharSet:=CharSet.Auto, SetLastError:=True)>
    Public Shared Function FindWindow(ByVal lpClassName As String, ByVal lpWindowName As String) As IntPtr
    End Function

    <DllImport("user32.dll")>
    Public Shared Function IsWindowEnabled(ByVal hWnd As IntPtr) As <MarshalAs(UnmanagedType.Bool)> Boolean
    End Function

    <DllImport("user32.dll")>
    Public Shared Function IsIconic(ByVal hWnd As IntPtr) As <MarshalAs(UnmanagedType.Bool)> Boolean
    End Function

    <DllImport("user32.dll", CharSet:=CharSet.Auto, SetLastError:=True)>
    Public Shared Function PostMessage(ByVal hWnd As IntPtr, ByVal msg As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As <MarshalAs(UnmanagedType.Bool)> Boolean
    End Function

    <DllImport("user32.dll")>
    Private Shared Function GetDesktopWindow() As IntPtr
    End Function

    ''' <summary>The TabTip keyboard's own switch (the UIHostNoLaunch object of TabTip).</summary>
    <ComImport, Guid("37c994e7-432b-4834-a2f7-dce1f13b834b"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)>
    Private Interface ITipInvocation
        Sub Toggle(ByVal hwnd As IntPtr)
    End Interface

    ''' <summary>Shows the running TabTip keyboard when it is hidden and hides it when it is shown.</summary>
    Public Shared Sub ToggleVisibility()
        Dim tip As Object = Activator.CreateInstance(Type.GetTypeFromCLSID(New Guid("4ce576fa-83dc-4f88-951c-9d0782b4e376")))
        Try
            DirectCast(tip, ITipInvocation).Toggle(GetDesktopWindow())
        Finally
            Marshal.ReleaseComObject(tip)
        End Try
    End Sub

End Class

End Namespace
