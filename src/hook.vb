' Runs a screen saver from its command line: after the options are checked, MainProc shows a
' settings dialog or message box, or passes control to the full-screen, preview or test entry
' point of the ssBase form. The host window handle kept in _handle has two uses: ssWin32Form wraps
' it as the owner of the settings UI, and it is the parent window for preview. GetTotalScreenRect
' supplies the rectangle that ssBase uses to cover every monitor.
Imports System.Runtime.InteropServices

Partial Public Class ssMain
#Region "コンストラクタ"
    ''' <summary>
    ''' Either argument may be Nothing. MainProc then skips the matching mode, or shows a no-options
    ''' message when the settings form is missing.
    ''' </summary>
    Public Sub New(ByVal ss As ssBase, ByVal cnf As Form)
        _ss = ss
        _cnf = cnf
    End Sub
#End Region
#Region "フィールド定義"
    ''' <summary>
    ''' Stays CONFIG unless it is changed before the Select in MainProc, so settings handling is the
    ''' fallback mode.
    ''' </summary>
    Private _ssm As SS_MODE = SS_MODE.CONFIG    'スクリーンセーバーの動作モード
    Private _handle As IntPtr = IntPtr.Zero     '設定ダイアログを表示するときの親ウィンドウ
    Private _ss As ssBase = Nothing
    Private _cnf As Form = Nothing
#End Region
#Region "スクリーンセーバーのメイン処理"
    ''' <summary>
    ''' Returns 255 when option checking fails and 0 otherwise, whichever mode ran.
    ''' </summary>
    Public Function MainProc(argc As Integer, argv() As String) As Integer
        Dim tit As String
        Dim msg As String

        If CheckOpt(argc, argv) = False Then
            Return 255
        End If

        Select Case _ssm
            Case SS_MODE.CONFIG
                Dim win32 As ssWin32Form
                ' A zero handle means there is no owner window, so the dialog or message box is
                ' shown unowned.
                If _handle <> IntPtr.Zero Then
                    win32 = New ssWin32Form(_handle)
                Else
                    win32 = Nothing
                End If
                If IsNothing(_cnf) = False Then
                    If IsNothing(win32) = False Then
                        _cnf.ShowDialog(win32)
                    Else
                        _cnf.ShowDialog()
                    End If
                    ' The settings form is disposed after its modal run, so it cannot be shown
                    ' again through this object.
                    _cnf.Dispose()
                Else
                    Dim asminfo As Microsoft.VisualBasic.ApplicationServices.AssemblyInfo
                    asminfo = My.Application.Info
                    ' When the assembly title is empty, the title falls back to the assembly name
                    ' without its extension.
                    If asminfo.Title <> "" Then
                        tit = asminfo.Title
                    Else
                        tit = System.IO.Path.GetFileNameWithoutExtension(asminfo.AssemblyName)
                    End If
                    tit = tit & " スクリーン セーバー"
                    msg = "オプションなし" & vbCrLf & vbCrLf & "このスクリーンセーバーには、設定できるオプションはありません。"
                    If IsNothing(win32) = False Then
                        MessageBox.Show(win32, msg, tit, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else
                        MessageBox.Show(msg, tit, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If
            Case SS_MODE.SCREEN_SAVER
                If IsNothing(_ss) = False Then
                    _ss.ScreenSaver()
                End If
            Case SS_MODE.PREVIEW
                If IsNothing(_ss) = False Then
                    _ss.Preview(_handle)
                End If
            Case SS_MODE.TEST
                If IsNothing(_ss) = False Then
                    _ss.Test()
                End If
        End Select
        Return 0
    End Function
#End Region
#Region "スクリーン全体の表示領域"
    Public Shared Function GetTotalScreenRect() As Rectangle
        'http://www.pinvoke.net/default.aspx/Enums.EnumDisplayMonitors
        Dim minX As Integer = 0
        ' The bounds start at zero, so the origin is always inside the result. With monitors at
        ' (-1280,0) sized 1280x1024 and (0,0) sized 1920x1080, the loop gives minX -1280, maxX
        ' 1920, minY 0 and maxY 1080. The result is a rectangle at (-1280,0) sized 3200x1080.
        Dim maxX As Integer = 0
        Dim minY As Integer = 0
        Dim maxY As Integer = 0

        For Each scr As Screen In System.Windows.Forms.Screen.AllScreens
            minX = Math.Min(minX, scr.Bounds.Left)
            minY = Math.Min(minY, scr.Bounds.Top)
            maxX = Math.Max(maxX, scr.Bounds.Right)
            maxY = Math.Max(maxY, scr.Bounds.Bottom)
        Next

        Return New Rectangle(minX, minY, maxX - minX, maxY - minY)
    End Function
#End Region
#Region "文字列関数(Visual Basic 6)の再現"
    ''' <summary>
    ''' Returns an empty string instead of throwing when index or length is negative or the range
    ''' runs past the end. StrMid("abcdef", 2, 3) gives "cde", but StrMid("abc", 2, 5) gives an
    ''' empty string because 3 &lt; 7.
    ''' </summary>
    Private Function StrMid(ByVal strbuff As String, index As Integer, length As Integer) As String

        If index < 0 Or length < 0 Then
            Return String.Empty
        End If

        If strbuff.Length < index + length Then
            Return String.Empty
        End If

        Return strbuff.Substring(index, length)
    End Function

    Private Function StrMid(ByVal strbuff As String, index As Integer) As String
        ' An index past the end makes the length negative, which the three-argument form turns
        ' into an empty string.
        Return StrMid(strbuff, index, strbuff.Length - index)
    End Function
#End Region
End Class

#Region "設定画面出せるように"
''' <summary>
''' Wraps a raw window handle as an IWin32Window so it can be passed as the owner to ShowDialog and
''' MessageBox.Show.
''' </summary>
Public NotInheritable Class ssWin32Form
    Implements System.Windows.Forms.IWin32Window

    Public Sub New(ByVal h As IntPtr)
        _handle = h
    End Sub

    Private _handle As IntPtr
    Public ReadOnly Property Handle As IntPtr Implements System.Windows.Forms.IWin32Window.Handle
        Get
            Return _handle
        End Get
    End Property
End Class
#End Region
