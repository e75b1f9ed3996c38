''' <summary>
''' Serves as the program entry point: it loads the user's settings from a per-user path into
''' gSetting, falling back to a new clsConfig, then passes the arguments to ssMain and returns its
''' result as the process exit code.
''' </summary>
Module mdlMain

    ' 設定ダイアログに受け渡すためのみのデータ
    Public gSetting As clsXmlFile(Of clsConfig)

    ' エラーメッセージボックスのタイトル
    Const MSG_TTL_ERROR As String = "エラー"

    <STAThread()> _
    Sub Main(args() As String)
        Application.EnableVisualStyles()

        Dim cnt As Integer = args.Count
        Dim pth As String = ""
        Dim fMain As ssMain = Nothing

        pth = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData),
                              "ssMulti\user.config")
        ' Settings are loaded before anything else because frmMulti's constructor reads
        ' gSetting.Item.
        gSetting = New clsXmlFile(Of clsConfig)(pth)
        If Not gSetting.Load() Then
            gSetting.Item = New clsConfig()
        End If

        fMain = New ssMain(frmMulti, frmConfig)
        Environment.ExitCode = fMain.MainProc(cnt, args)

    End Sub

    Public Function ErrorMsgBox(msg As String) As DialogResult
        Return MessageBox.Show(msg, MSG_TTL_ERROR, MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Function

End Module
