' Installs a global low-level mouse hook through SetWindowsHookEx and turns hooked button, move
' and wheel messages into .NET mouse events. One shared instance, reached through GetInstance,
' owns the hook handle and the callback delegate. Setting Enabled, or calling Start and Quit,
' installs or removes the hook. Windows calls LLMouseHookProc, which copies MSLLHOOKSTRUCT out of
' lParam, raises the matching event and then forwards the message with CallNextHookEx. The
' constructor creates the delegate through Initialize, so it exists before AddHook hands it to
' Windows.
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.Drawing

''' <summary>
''' 低レベルなマウスフッククラス(singleton)
''' </summary>
Public Class LLMouseHook

#Region " API宣言 "
    ' low level mouse hook
    Private Const WH_MOUSE_LL As Integer = 14

    ' hook codes
    Private Const HC_ACTION As Integer = 0

    ' low level mouse hook notifications
    Private Const WM_MOUSEMOVE As Integer = &H200
    Private Const WM_LBUTTONDOWN As Integer = &H201
    Private Const WM_LBUTTONUP As Integer = &H202
    Private Const WM_RBUTTONDOWN As Integer = &H204
    Private Const WM_RBUTTONUP As Integer = &H205
    Private Const WM_MBUTTONDOWN As Integer = &H207
    Private Const WM_MBUTTONUP As Integer = &H208
    Private Const WM_MOUSEWHEEL As Integer = &H20A

    ' hook handle
    Private hhk As IntPtr = IntPtr.Zero

    ' mouse hook callback
    Private lowLevelMouseHookProc As HookProc

    ''' <summary>
    ''' Matches the native hook procedure signature: the hook code, the message identifier in wParam
    ''' and a pointer to MSLLHOOKSTRUCT in lParam.
    ''' </summary>
    Private Delegate Function HookProc(ByVal code As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr

    ' MSLLHOOKSTRUCT
    <StructLayout(LayoutKind.Sequential)> _
    Private Structure MSLLHOOKSTRUCT
        ''' <summary>
        ''' Field order and sizes must mirror the native MSLLHOOKSTRUCT, because PtrToStructure
        ''' copies fields in declaration order; Point holds two Int32 values, matching the native
        ''' POINT, which carries screen coordinates.
        ''' </summary>
        Public pt As Point
        Public mouseData As Integer
        Public flags As Integer
        Public time As Integer
        Public dwExtraInfo As IntPtr
    End Structure

    Private Declare Function CallNextHookEx Lib "User32" Alias "CallNextHookEx" _
    (hhk As IntPtr, nCode As Integer, wParam As IntPtr, lParam As IntPtr) As IntPtr

    Private Declare Function GetModuleHandle Lib "Kernel32" Alias "GetModuleHandle" _
    (moduleName As String) As IntPtr

    Private Declare Function SetWindowsHookEx Lib "User32" Alias "SetWindowsHookEx" _
    (id As Integer, lpfn As HookProc, hmod As IntPtr, threadId As Integer) As IntPtr

    Private Declare Function UnhookWindowsHookEx Lib "User32" Alias "UnhookWindowsHookEx" _
    (hhk As IntPtr) As Boolean
#End Region

#Region " Singleton "

    ''' <summary>
    ''' The shared initializer creates the single instance before GetInstance first returns, and the
    ''' Protected constructor stops outside code from making a second hook owner.
    ''' </summary>
    Private Shared _core As New LLMouseHook

    Protected Sub New()
        Initialize()
    End Sub

    Public Shared Function GetInstance() As LLMouseHook
        Return _core
    End Function
#End Region

#Region " Property "
    Private _Enabled As Boolean = False
    Public Property Enabled() As Boolean
        Get
            Return _Enabled
        End Get
        Set
            ' Returning early on an unchanged value means repeated Start calls install no second
            ' hook and repeated Quit calls do not unhook twice.
            If _Enabled = Value Then Exit Property
            If Value Then
                AddHook()
            Else
                RemoveHook()
            End If
            _Enabled = Value
        End Set
    End Property
#End Region

#Region " Event "

    Public Event MouseDown As MouseEventHandler
    Protected Overridable Sub OnMouseDown(e As MouseEventArgs)
        RaiseEvent MouseDown(Me, e)
    End Sub

    Public Event MouseUp As MouseEventHandler
    Protected Overridable Sub OnMouseUp(e As MouseEventArgs)
        RaiseEvent MouseUp(Me, e)
    End Sub

    Public Event MouseMove As MouseEventHandler
    Protected Overridable Sub OnMouseMove(e As MouseEventArgs)
        RaiseEvent MouseMove(Me, e)
    End Sub

    Public Event MouseWheel As MouseEventHandler
    Protected Overridable Sub OnMouseWheel(e As MouseEventArgs)
        RaiseEvent MouseWheel(Me, e)
    End Sub
#End Region

#Region " Function "

    Public Sub Start()
        Enabled = True
    End Sub

    Public Sub Quit()
        Enabled = False
    End Sub

    Private Sub Initialize()
        ' The delegate is kept in a field so it stays reachable while the instance lives; Windows
        ' holds only a native pointer to it, and a collected delegate would leave the hook calling
        ' into freed code.
        lowLevelMouseHookProc = New HookProc(AddressOf LLMouseHookProc)
    End Sub

    Private Sub AddHook()
        If hhk = IntPtr.Zero Then
            ' A thread id of 0 hooks every thread on the desktop; Windows calls a low-level hook
            ' on the thread that installed it, so that thread must keep pumping messages, and
            ' every event is raised on it.
            hhk = SetWindowsHookEx( _
                WH_MOUSE_LL, _
                lowLevelMouseHookProc, _
                GetModuleHandle( _
                Process.GetCurrentProcess.MainModule.ModuleName), _
                0 _
                )
        End If
    End Sub

    Private Sub RemoveHook()
        If hhk <> IntPtr.Zero Then
            ' The handle is copied and the field cleared before unhooking, so hhk already reads
            ' zero while UnhookWindowsHookEx runs, and a later AddHook installs afresh.
            Dim result As IntPtr = hhk
            hhk = IntPtr.Zero
            UnhookWindowsHookEx(result)
        End If
    End Sub

    Private Function LLMouseHookProc(code As Integer, _
        wParam As IntPtr, lParam As IntPtr) As IntPtr

        ' Only HC_ACTION comes with a readable structure in lParam; any other code skips decoding
        ' and goes straight to CallNextHookEx.
        If code = HC_ACTION Then
            Dim mhs As MSLLHOOKSTRUCT = _
                Marshal.PtrToStructure(lParam, GetType(MSLLHOOKSTRUCT))
            ' Messages not listed, such as horizontal wheel or extra buttons, raise no event but
            ' are still forwarded below.
            Select Case wParam.ToInt32()
                Case WM_MOUSEMOVE
                    OnMouseMove(New MouseEventArgs( _
                                MouseButtons.None, _
                                0, _
                                mhs.pt.X, _
                                mhs.pt.Y, _
                                0 _
                                ))
                ' Button events report one click at the screen position; move and wheel events
                ' report zero clicks.
                Case WM_LBUTTONDOWN
                    OnMouseDown(New MouseEventArgs( _
                                MouseButtons.Left, _
                                1, _
                                mhs.pt.X, _
                                mhs.pt.Y, _
                                0 _
                                ))
                Case WM_LBUTTONUP
                    OnMouseUp(New MouseEventArgs( _
                                MouseButtons.Left, _
                                1, _
                                mhs.pt.X, _
                                mhs.pt.Y, _
                                0 _
                                ))
                Case WM_RBUTTONDOWN
                    OnMouseDown(New MouseEventArgs( _
                                MouseButtons.Right, _
                                1, _
                                mhs.pt.X, _
                                mhs.pt.Y, _
                                0 _
                                ))
                Case WM_RBUTTONUP
                    OnMouseUp(New MouseEventArgs( _
                                MouseButtons.Right, _
                                1, _
                                mhs.pt.X, _
                                mhs.pt.Y, _
                                0 _
                                ))
                Case WM_MBUTTONDOWN
                    OnMouseDown(New MouseEventArgs( _
                                MouseButtons.Middle, _
                                1, _
                                mhs.pt.X, _
                                mhs.pt.Y, _
                                0 _
                                ))
                Case WM_MBUTTONUP
                    OnMouseUp(New MouseEventArgs( _
                                MouseButtons.Middle, _
                                1, _
                                mhs.pt.X, _
                                mhs.pt.Y, _
                                0 _
                                ))
                Case WM_MOUSEWHEEL
                    OnMouseWheel(New MouseEventArgs( _
                                    MouseButtons.None, _
                                    0, _
                                    mhs.pt.X, _
                                    mhs.pt.Y, _
                                    HighValue(mhs.mouseData) _
                                    ))
            End Select
        End If
        ' Because every message is forwarded and the next hook's result is returned, handlers can
        ' watch input but never stop it from reaching other hooks and windows.
        Return CallNextHookEx(hhk, code, wParam, lParam)
    End Function

    ''' <summary>
    ''' The arithmetic shift keeps the sign of the high word: mouseData &amp;H00780000 gives 120
    ''' (one notch away from the user), and &amp;HFF880000 gives -120 (one notch toward the user).
    ''' </summary>
    Private Function HighValue(value As Integer) As Short
        Return value >> 16
    End Function

#End Region

End Class
