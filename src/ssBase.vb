' Serves as the base form for the screen saver and runs through Application.Run in the mode chosen
' by ScreenSaver, Preview or Test. Each entry point records its mode in _ssm before the window
' handle exists, because CreateParams reads that mode when the handle is created to pick
' tool-window or child style. Only in screen-saver mode do key presses, focus loss and the mouse
' events raised by the LLMouseHook started in Load close the form. In that mode, display changes
' also resize the form to cover all monitors again.
#Region "using宣言"

Imports System
Imports System.Runtime.InteropServices
#End Region

Partial Public Class ssBase
#Region "DllImport"
    Private Declare Auto Function PostMessage Lib "user32.dll" Alias "PostMessage" (ByVal hWnd As IntPtr, ByVal Msg As UInteger, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As Boolean
    <DllImport("user32.dll", EntryPoint:="GetWindowRect")> Private Shared Function GetWindowRect(ByVal hWnd As IntPtr, ByRef lpRect As RECT) As Boolean
    End Function
    Public Declare Auto Function SetParent Lib "user32.dll" Alias "SetParent" (ByVal hWndChild As IntPtr, ByVal hWndNewParent As IntPtr) As IntPtr
#End Region
#Region "const宣言"
    Private Const WM_DISPLAYCHANGE As Integer = &H7E
    Private Const WM_APP As Integer = &H8000
    Private Const UM_DISPLAYCHANGED As Integer = WM_APP + 1
    Private Const WS_CHILD As Integer = &H40000000
    Private Const WS_POPUP As Integer = &H80000000
    Private Const WS_EX_TOOLWINDOW As Integer = &H80
#End Region

    Private _ssm As SS_MODE   'スクリーンセーバーの動作モード
    Private _oldX As Integer
    Private _oldY As Integer

    Sub New()
        ' この呼び出しは、Windws フォーム デザイナで必要です。
        InitializeComponent()
        ' InitializeComponent() 呼び出しの後で初期化を追加してください。
    End Sub

    ''' <summary>
    ''' Application.Run blocks until the form closes, so the cursor hidden here is shown again only
    ''' after the saver ends.
    ''' </summary>
    Public Overridable Sub ScreenSaver()
        _ssm = SS_MODE.SCREEN_SAVER
        Cursor.Hide()

        With Me
            .SuspendLayout()
            ' Covers the union of all monitors, which may begin at negative coordinates, and keeps
            ' the form above other windows.
            Dim r As Rectangle = ssMain.GetTotalScreenRect()
            .Location = r.Location
            .Size = r.Size
            .TopMost = True
            .ResumeLayout(False)
        End With
        Application.Run(Me)

        Cursor.Show()
    End Sub

    Public Overridable Sub Preview(ByVal h As IntPtr)
        _ssm = SS_MODE.PREVIEW

        ' Reading Me.Handle here creates the window after _ssm is set. CreateParams has therefore
        ' already added WS_CHILD before the form is parented to the preview host h.
        SetParent(Me.Handle, h)

        With Me
            .SuspendLayout()
            .Location = New Point(0, 0)
            Dim r As RECT
            ' GetWindowRect returns screen coordinates, but only the width and height are used, so
            ' the form fills the host from its top-left corner.
            GetWindowRect(h, r)
            .ClientSize = r.Size
            .ResumeLayout(False)
        End With
        Application.Run(Me)
    End Sub

    Public Overridable Sub Test()
        _ssm = SS_MODE.TEST
        Dim n As String

        With Me
            .SuspendLayout()
            If My.Application.Info.Title <> "" Then
                n = My.Application.Info.Title
            Else
                n = System.IO.Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName)
            End If
            .Text = n & " スクリーン セーバー"
            .StartPosition = FormStartPosition.WindowsDefaultLocation
            ' Opens a fixed 640x480 window with a taskbar button and no maximize box. Its title
            ' comes from the assembly title or, when that is empty, the assembly name.
            .Size = New Size(640, 480)
            .MinimizeBox = True
            .MaximizeBox = False
            .ControlBox = True
            .ShowIcon = True
            .ShowInTaskbar = True
            .FormBorderStyle = FormBorderStyle.FixedSingle
            .ResumeLayout(False)
        End With
        Application.Run(Me)
    End Sub

    'CreateParamsプロパティーのオーバーライド
    Protected Overrides ReadOnly Property CreateParams As CreateParams
        Get
            Dim p As CreateParams = MyBase.CreateParams
            ' In the designer the mode is unset, so the base parameters are returned unchanged.
            If DesignMode Then
                Return p
            End If
            Select Case _ssm
                Case SS_MODE.SCREEN_SAVER
                    ' A tool window gets no taskbar button. In preview, WS_CHILD lets the form sit
                    ' inside the host window. Test mode keeps the default style.
                    p.ExStyle = p.ExStyle Or WS_EX_TOOLWINDOW
                Case SS_MODE.PREVIEW
                    p.Style = p.Style Or WS_CHILD
            End Select
            Return p
        End Get
    End Property

    Private Sub ssBase_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' -1 marks that no pointer position is recorded yet; the first move report is compared
        ' against it.
        _oldX = -1
        _oldY = -1
        _mhook = LLMouseHook.GetInstance
        _mhook.Start()
    End Sub

    Private Sub ssBase_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        ' Pairs with the Start call in Load, whichever mode ran.
        _mhook.Quit()
    End Sub

    Private Sub ssBase_LostFocus(sender As Object, e As EventArgs) Handles MyBase.LostFocus
        ' Focus is also lost while the closed form is disposed; closing again then would recurse.
        If _ssm = SS_MODE.SCREEN_SAVER And Not Disposing Then
            Close()
        End If
    End Sub

    Private Sub ssBase_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        ' Any key closes the saver; preview and test windows ignore keys here.
        If _ssm = SS_MODE.SCREEN_SAVER Then
            Close()
        End If
    End Sub

    ''' <summary>
    ''' Raises the mouse events handled below and is assigned in Load.
    ''' </summary>
    Private WithEvents _mhook As LLMouseHook

    Private Sub _mhook_MouseDown(sender As Object, e As MouseEventArgs) Handles _mhook.MouseDown
        If _ssm = SS_MODE.SCREEN_SAVER Then
            Close()
        End If
    End Sub

    Private Sub _mhook_MouseMove(sender As Object, e As MouseEventArgs) Handles _mhook.MouseMove
        If _ssm = SS_MODE.SCREEN_SAVER Then
            ' Any change of at least one pixel on either axis since the last report closes the
            ' form. For example, a last position of (500,300) followed by (501,300) gives a
            ' difference of 1, so Close runs.
            If (Math.Abs(e.X - _oldX) > 0) Or (Math.Abs(e.Y - _oldY) > 0) Then
                Close()
            End If
            ' The position is recorded even after Close has been called.
            _oldX = e.X
            _oldY = e.Y
        End If
    End Sub

    Private Sub _mhook_MouseWheel(sender As Object, e As MouseEventArgs) Handles _mhook.MouseWheel
        If _ssm = SS_MODE.SCREEN_SAVER Then
            Close()
        End If
    End Sub

    Protected Overrides Sub WndProc(ByRef m As Message)

        Select Case m.Msg
            ' When the display layout changes, the saver is stretched over the new monitor union
            ' and the stored position is reset to -1. Every message, handled or not, still reaches
            ' the base WndProc.
            Case WM_DISPLAYCHANGE
                If _ssm = SS_MODE.SCREEN_SAVER Then
                    'スクリーン全体に表示する
                    With Me
                        .SuspendLayout()
                        Dim r As Rectangle = ssMain.GetTotalScreenRect()
                        .Location = r.Location
                        .Size = r.Size
                        .ResumeLayout(False)
                    End With
                    _oldX = -1
                    _oldY = -1
                End If
        End Select
        MyBase.WndProc(m)
    End Sub

    Public Structure RECT
        Public Left As Integer
        Public Top As Integer
        Public Right As Integer
        Public Bottom As Integer

        <System.Diagnostics.DebuggerNonUserCode()> _
        Public Function Size() As Size
            ' Derives width and height from the edges: Left 100, Top 50, Right 252 and Bottom 162
            ' give 152x112.
            Return New Size(Right - Left, Bottom - Top)
        End Function

    End Structure
End Class
