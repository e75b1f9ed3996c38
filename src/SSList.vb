Imports System
Imports System.Runtime.InteropServices

''' <summary>
''' スクリーンセーバーの画面分割数を表します。
''' </summary>
<Serializable()> _
Public Enum DIVIDE_SCREEN_MODE
    ''' <summary>
    ''' 分割しないことを表します。
    ''' </summary>
    ZERO = 0
    ''' <summary>
    ''' 分割しないことを表します。
    ''' </summary>
    ONE = 1
    ''' <summary>
    ''' 画面を２分割することを表します。
    ''' </summary>
    TWO = 2
    ''' <summary>
    ''' 画面を４分割することを表します。
    ''' </summary>
    FOUR = 4
    ''' <summary>
    ''' 画面を６分割することを表します。
    ''' </summary>
    SIX = 6
    ''' <summary>
    ''' 画面を９分割することを表します。
    ''' </summary>
    NINE = 9
    ''' <summary>
    ''' 画面を１３分割することを表します。
    ''' </summary>
    THIRTEEN = 13
    ''' <summary>
    ''' 画面を１6分割することを表します。
    ''' </summary>
    SIXTEEN = 16
End Enum

''' <summary>
''' スクリーンセーバーの実行モードを表します。
''' </summary>
Public Enum SS_MODE
    ''' <summary>
    ''' 設定
    ''' </summary>
    CONFIG = 0
    ''' <summary>
    ''' スクリーンセーバー実行
    ''' </summary>
    SCREEN_SAVER
    ''' <summary>
    ''' プレビュー
    ''' </summary>
    PREVIEW
    ''' <summary>
    ''' テスト
    ''' </summary>
    TEST
End Enum

''' <summary>
''' スクリーンセーバーの一覧を表します。
''' </summary>
Public Class clsSSList

    ''' <summary>スクリーンセーバーの一覧</summary>
    Public Property List As New List(Of clsSSInfo)

    ''' <summary>
    ''' 環境変数PATHのフォルダにあるスクリーンセーバー(*.scr)を一覧に追加します。
    ''' </summary>
    Public Sub GetScreenSavers()
        For Each dir As String In Environment.GetEnvironmentVariable("PATH").Split(IO.Path.PathSeparator)
            If IO.Directory.Exists(dir) Then
                For Each f As String In IO.Directory.GetFiles(dir, "*.scr")
                    List.Add(New clsSSInfo With {.FilePath = f, .Name = IO.Path.GetFileNameWithoutExtension(f)})
                Next
            End If
        Next
    End Sub

End Class

''' <summary>
''' スクリーンセーバーのプログラムを表します。
''' </summary>
Public Class clsSSInfo

    ''' <summary>実行中のスクリーンセーバーのプロセス</summary>
    Private _proc As Process = Nothing

    ''' <summary>スクリーンセーバーのファイルパス</summary>
    Public Property FilePath As String

    ''' <summary>スクリーンセーバーの名前</summary>
    Public Property Name As String

    Public Overrides Function ToString() As String
        Return Name
    End Function

    ''' <summary>
    ''' 指定のウィンドウ内でプレビューを実行します。
    ''' </summary>
    Public Sub Preview(h As IntPtr)
        Start("/p " & h.ToString())
    End Sub

    ''' <summary>
    ''' 指定のウィンドウを親として設定ダイアログを表示します。
    ''' </summary>
    Public Sub Config(h As IntPtr)
        Start("/c:" & h.ToString())
    End Sub

    ''' <summary>
    ''' スクリーンセーバーを実行します。
    ''' </summary>
    Public Sub ScreenSaver()
        Start("/s")
    End Sub

    Private Sub Start(args As String)
        Dim psi As New ProcessStartInfo(FilePath, args)
        psi.UseShellExecute = False
        _proc = Process.Start(psi)
    End Sub

    ''' <summary>
    ''' スクリーンセーバーのプロセスが実行中かどうか
    ''' </summary>
    Public Function IsWindow() As Boolean
        Return Not IsNothing(_proc) AndAlso Not _proc.HasExited
    End Function

    ''' <summary>
    ''' スクリーンセーバーのプロセスを終了します。
    ''' </summary>
    ''' <param name="sec">終了を待つ時間（単位：秒）。過ぎたら強制終了します。</param>
    Public Sub Close(sec As Integer)
        If IsWindow() Then
            _proc.CloseMainWindow()
            If Not _proc.WaitForExit(sec * 1000) Then
                _proc.Kill()
            End If
        End If
    End Sub

End Class
