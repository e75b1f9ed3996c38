Partial Public Class ssMain
#Region "コマンドラインの解析"
    ''' <summary>
    ''' コマンドラインから動作モードと親ウィンドウを取得する
    ''' </summary>
    ''' <returns>不正なコマンドラインの場合はFalse</returns>
    Private Function CheckOpt(argc As Integer, argv() As String) As Boolean
        Dim opt As String
        Dim h As Long

        '/c、/c:<hwnd>、/s、/p <hwnd>、/p:<hwnd>、/t
        If argc = 0 Then
            _ssm = SS_MODE.CONFIG
            Return True
        End If
        opt = argv(0).ToLower()
        ' A separate handle argument is folded into the colon form so both spellings share the
        ' parsing below: "/p", "4242" becomes "/p:4242". A bare "/p" stays two characters and
        ' fails the colon check.
        If opt = "/p" And argc > 1 Then
            opt = opt & ":" & argv(1)
        End If
        Select Case StrMid(opt, 0, 2)
            Case "/c"
                _ssm = SS_MODE.CONFIG
                ' A bare "/c" is accepted, while "/c:<hwnd>" falls through to the handle parsing.
                If opt.Length = 2 Then
                    Return True
                End If
            Case "/p"
                _ssm = SS_MODE.PREVIEW
            Case "/s"
                _ssm = SS_MODE.SCREEN_SAVER
                ' "/s" and "/t" accept nothing after the two letters, so "/sx" returns False even
                ' though the mode was already set.
                Return opt.Length = 2
            Case "/t"
                _ssm = SS_MODE.TEST
                Return opt.Length = 2
            Case Else
                Return False
        End Select

        ' 親ウィンドウのハンドル(10進数)
        If StrMid(opt, 2, 1) <> ":" OrElse Not Long.TryParse(StrMid(opt, 3), h) Then
            Return False
        End If
        _handle = New IntPtr(h)
        Return True
    End Function
#End Region
End Class
