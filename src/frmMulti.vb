' Runs several screen savers in one form by splitting it into PictureBox regions and giving each
' saver a region's window handle. On Load, DivideDisplay adds one box per screen, or one box when
' EveryDisplay is off, and DivideScreen splits each into regions by its Divide mode.
' ExecuteScreenSavers starts each saver in the region whose Tag equals its list position, and
' WaitForScreenSavers polls until the savers report windows or a timeout passes. Boxes are found
' only by integer Tag, so the numbering set while building must match the indices used to start
' savers. FormClosed asks each saver to close and disposes the boxes.
Imports System.Windows.Forms

Public Class frmMulti

#Region "定数"

    ''' <summary>エラーメッセージ：テストモードに対応していないエラー</summary>
    Private Const MSG_ERR_TEST_MODE As String = "テストモードには対応していません。"

#End Region

    '--------------------------------------------------

#Region "変数"

    ''' <summary>スクリーンセーバーの設定データ</summary>
    Private _cnf As clsConfig

#End Region

    '==================================================

#Region "コンストラクタ"

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    Public Sub New()

        ' デザイナ サポートに必要な呼び出しです。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化等の処理を追加します。
        _cnf = gSetting.Item

    End Sub

#End Region

    '--------------------------------------------------

#Region "プロパティ/メソッド/イベント"

#Region "ssBase/Previewイベントのオーバーライド"

    ''' <summary>
    ''' プレビュー動作の実行
    ''' </summary>
    ''' <param name="h">プレビュー領域のハンドル</param>
    Public Overloads Overrides Sub Preview(h As IntPtr)

        ' ダイアログを作成し、プレビュー動作を実行する
        Dim f As New frmPreview()
        ' A new frmPreview is created for each call and receives the host handle; this form's own
        ' regions play no part in preview mode.
        f.Preview(h)

    End Sub

#End Region

#Region "ssBase/Testイベントのオーバーライド"

    ''' <summary>
    ''' テスト動作の実行
    ''' </summary>
    Public Overrides Sub Test()

        ' テストモードに対応していない旨のメッセージボックスを表示する
        mdlMain.ErrorMsgBox(MSG_ERR_TEST_MODE)

    End Sub

#End Region

#Region "ssMulti機能処理"

    ''' <summary>
    ''' フォームロード動作
    ''' </summary>
    ''' <param name="sender">イベント呼び出し元</param>
    ''' <param name="e">イベント引数</param>
    Private Sub frmMulti_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' 画面を分割する
        DivideDisplay(_cnf)

        ' スクリーンセーバーの開始
        ExecuteScreenSavers(_cnf)

        ' スクリーンセーバーが動作している間待機
        WaitForScreenSavers(_cnf)

    End Sub

    ''' <summary>
    ''' フォームクローズ動作
    ''' </summary>
    ''' <param name="sender">イベント呼び出し元</param>
    ''' <param name="e">イベント引数</param>
    Private Sub frmMulti_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed

        ' 子スクリーンセーバーの終了命令発行
        For Each d As clsDisplayInfo In _cnf.DisplayList
            ' Close(5) reaches every saver in every display entry, including savers that
            ' ExecuteScreenSavers skipped because they had no box or region.
            For Each ss As clsSSInfo In d.Saver.List
                ss.Close(5)
            Next
        Next

        ' PictureBoxコントロールの破棄
        For Each oPnl As Control In Controls
            ' Only controls whose exact type is PictureBox match; the region boxes inside each
            ' display box are disposed first, then the display box itself.
            If oPnl.GetType Is GetType(PictureBox) Then
                For Each oPcb As Control In oPnl.Controls
                    If oPcb.GetType Is GetType(PictureBox) Then
                        oPcb.Dispose()
                        oPcb = Nothing
                    End If
                Next
                oPnl.Dispose()
                oPnl = Nothing
            End If
        Next

    End Sub

#Region "ディスプレイの分割"

    ''' <summary>
    ''' ディスプレイの分割
    ''' </summary>
    ''' <param name="cnf">スクリーンセーバーの設定データ</param>
    Private Sub DivideDisplay(cnf As clsConfig)

        ' ディスプレイの個数を取得
        Dim display As Integer
        ' With EveryDisplay on, one display box is made for each attached screen whatever
        ' DisplayList holds; otherwise a single box serves DisplayList(0).
        If cnf.EveryDisplay Then
            display = Screen.AllScreens.Count
        Else
            display = 1
        End If

        ' PictureBoxの作成
        Dim arrPcb(display - 1) As PictureBox
        For i = 0 To display - 1
            arrPcb(i) = New PictureBox()
            With arrPcb(i)
                ' Tag holds the display number; ExecuteScreenSavers finds the box by comparing Tag
                ' with the entry's Index, or with the position in DisplayList when EveryDisplay is off.
                .Tag = i
                .BackColor = Color.Black
                .Visible = False
            End With
            Controls.Add(arrPcb(i))
        Next
        If cnf.EveryDisplay Then
            ' For each screen index, only the first DisplayList entry whose Index equals it is
            ' used; a screen with no matching entry keeps an invisible, undivided box, and an
            ' entry whose Index is at or past the screen count is never laid out.
            For d As Integer = 0 To display - 1
                For Each dispCnf As clsDisplayInfo In cnf.DisplayList
                    If dispCnf.Index = d Then
                        With arrPcb(d)
                            ' Screen Bounds are in desktop coordinates and are used unchanged as
                            ' the box's position inside this form.
                            .Bounds = Screen.AllScreens(d).Bounds
                            .Visible = True
                        End With
                        DivideScreen(arrPcb(d), dispCnf)
                        Exit For
                    End If
                Next
            Next
        Else
            ' The single box fills the form's client area, and its regions come from
            ' DisplayList(0), so the list must hold at least one entry.
            With arrPcb(0)
                .Location = New Point(0, 0)
                .ClientSize = ClientSize
                .Visible = True
            End With
            DivideScreen(arrPcb(0), cnf.DisplayList(0))
        End If

    End Sub

    ''' <summary>
    ''' ディスプレイの分割
    ''' </summary>
    ''' <param name="display">ディスプレイを表すコントロール</param>
    ''' <param name="cnf">ディスプレイの設定データ</param>
    Private Sub DivideScreen(display As PictureBox, cnf As clsDisplayInfo)

        ' 分割されたPictureBoxコントロールの作成        
        Dim arrPcb(cnf.Divide - 1) As PictureBox
        ' Region boxes get Tags 0 to Divide-1. Divide serves both as this count and as the
        ' DIVIDE_SCREEN_MODE selector below, so each case's indices rely on the mode's value
        ' equalling its region count, for example SIXTEEN reaches index 15.
        For i = 0 To cnf.Divide - 1
            arrPcb(i) = New PictureBox()
            With arrPcb(i)
                .Tag = i
                .BackColor = Color.Black
                .Visible = False
            End With
            display.Controls.Add(arrPcb(i))
        Next

        Dim pcbSize As Size
        ' A Divide value that matches no case leaves every region box invisible.
        Select Case cnf.Divide
            Case DIVIDE_SCREEN_MODE.ONE
                ' 1分割
                With arrPcb(0)
                    .Location = New Point(0, 0)
                    .ClientSize = display.ClientSize
                    .Visible = True
                End With

            ' Box 0 fills the display, and box 1, a third of each side, sits in the bottom-right
            ' corner; BringToFront keeps it above box 0. At 1920x1080, box 1 is 640x360 at
            ' (1280,720).
            Case DIVIDE_SCREEN_MODE.TWO
                ' 2分割
                pcbSize = New Size(display.ClientSize.Width \ 3, display.ClientSize.Height \ 3)
                With arrPcb(0)
                    .Location = New Point(0, 0)
                    .ClientSize = display.ClientSize
                    .Visible = True
                End With
                With arrPcb(1)
                    .Location = New Point(pcbSize.Width * 2, pcbSize.Height * 2)
                    .ClientSize = pcbSize
                    .Visible = True
                    .BringToFront()
                End With

            ' This is a row-major 2x2 grid indexed y*2+x; at 1920x1080 each cell is 960x540 and
            ' box 3 sits at (960,540).
            Case DIVIDE_SCREEN_MODE.FOUR
                ' 4分割
                pcbSize = New Size(display.ClientSize.Width \ 2, display.ClientSize.Height \ 2)
                For y = 0 To 1
                    For x = 0 To 1
                        With arrPcb(y * 2 + x)
                            .Location = New Point(pcbSize.Width * x, pcbSize.Height * y)
                            .ClientSize = pcbSize
                            .Visible = True
                        End With
                    Next
                Next

            ' On a 3x3 grid, box 0 takes the top-left 2x2 block, boxes 1 and 2 take the upper two
            ' cells of the right column, and boxes 3 to 5 take the bottom row. At 1920x1080, box 0
            ' is 1280x720 and box 4 is at (640,720).
            Case DIVIDE_SCREEN_MODE.SIX
                ' 6分割
                pcbSize = New Size(display.ClientSize.Width \ 3, display.ClientSize.Height \ 3)
                With arrPcb(0)
                    .Location = New Point(0, 0)
                    .ClientSize = New Size(pcbSize.Width * 2, pcbSize.Height * 2)
                    .Visible = True
                End With
                With arrPcb(1)
                    .Location = New Point(pcbSize.Width * 2, 0)
                    .ClientSize = pcbSize
                    .Visible = True
                End With
                With arrPcb(2)
                    .Location = New Point(pcbSize.Width * 2, pcbSize.Height)
                    .ClientSize = pcbSize
                    .Visible = True
                End With
                With arrPcb(3)
                    .Location = New Point(0, pcbSize.Height * 2)
                    .ClientSize = pcbSize
                    .Visible = True
                End With
                With arrPcb(4)
                    .Location = New Point(pcbSize.Width, pcbSize.Height * 2)
                    .ClientSize = pcbSize
                    .Visible = True
                End With
                With arrPcb(5)
                    .Location = New Point(pcbSize.Width * 2, pcbSize.Height * 2)
                    .ClientSize = pcbSize
                    .Visible = True
                End With

            ' Integer division can leave a strip uncovered: a display 1366 pixels wide gives
            ' 455-pixel cells that cover 1365 pixels, so the black display box shows through the
            ' last column.
            Case DIVIDE_SCREEN_MODE.NINE
                ' 9分割
                pcbSize = New Size(display.ClientSize.Width \ 3, display.ClientSize.Height \ 3)
                For y = 0 To 2
                    For x = 0 To 2
                        With arrPcb(y * 3 + x)
                            .Location = New Point(pcbSize.Width * x, pcbSize.Height * y)
                            .ClientSize = pcbSize
                            .Visible = True
                        End With
                    Next
                Next

            ' On a 4x4 grid, box 0 is the central 2x2 block and boxes 1 to 12 fill the twelve
            ' border cells row by row. At 1920x1080, box 0 is 960x540 at (480,270).
            Case DIVIDE_SCREEN_MODE.THIRTEEN
                ' 13分割
                pcbSize = New Size(display.ClientSize.Width \ 4, display.ClientSize.Height \ 4)
                With arrPcb(0)
                    .Location = New Point(pcbSize.Width, pcbSize.Height)
                    .ClientSize = New Size(pcbSize.Width * 2, pcbSize.Height * 2)
                    .Visible = True
                End With
                With arrPcb(1)
                    .Location = New Point(0, 0)
                    .ClientSize = pcbSize
                    .Visible = True
                End With
                With arrPcb(2)
                    .Location = New Point(pcbSize.Width, 0)
                    .ClientSize = pcbSize
                    .Visible = True
                End With
                With arrPcb(3)
                    .Location = New Point(pcbSize.Width * 2, 0)
                    .ClientSize = pcbSize
                    .Visible = True
                End With
                With arrPcb(4)
                    .Location = New Point(pcbSize.Width * 3, 0)
                    .ClientSize = pcbSize
                    .Visible = True
                End With
                With arrPcb(5)
                    .Location = New Point(0, pcbSize.Height)
                    .ClientSize = pcbSize
                    .Visible = True
                End With
                With arrPcb(6)
                    .Location = New Point(pcbSize.Width * 3, pcbSize.Height)
                    .ClientSize = pcbSize
                    .Visible = True
                End With
                With arrPcb(7)
                    .Location = New Point(0, pcbSize.Height * 2)
                    .ClientSize = pcbSize
                    .Visible = True
                End With
                With arrPcb(8)
                    .Location = New Point(pcbSize.Width * 3, pcbSize.Height * 2)
                    .ClientSize = pcbSize
                    .Visible = True
                End With
                With arrPcb(9)
                    .Location = New Point(0, pcbSize.Height * 3)
                    .ClientSize = pcbSize
                    .Visible = True
                End With
                With arrPcb(10)
                    .Location = New Point(pcbSize.Width, pcbSize.Height * 3)
                    .ClientSize = pcbSize
                    .Visible = True
                End With
                With arrPcb(11)
                    .Location = New Point(pcbSize.Width * 2, pcbSize.Height * 3)
                    .ClientSize = pcbSize
                    .Visible = True
                End With
                With arrPcb(12)
                    .Location = New Point(pcbSize.Width * 3, pcbSize.Height * 3)
                    .ClientSize = pcbSize
                    .Visible = True
                End With

            ' This is a row-major 4x4 grid indexed y*4+x.
            Case DIVIDE_SCREEN_MODE.SIXTEEN
                ' 16分割
                pcbSize = New Size(display.ClientSize.Width \ 4, display.ClientSize.Height \ 4)
                For y = 0 To 3
                    For x = 0 To 3
                        With arrPcb(y * 4 + x)
                            .Location = New Point(pcbSize.Width * x, pcbSize.Height * y)
                            .ClientSize = pcbSize
                            .Visible = True
                        End With
                    Next
                Next

        End Select

    End Sub

#End Region

#Region "スクリーンセーバーの開始"

    ''' <summary>
    ''' スクリーンセーバーの開始
    ''' </summary>
    ''' <param name="cnf">スクリーンセーバーの設定データ</param>
    Private Sub ExecuteScreenSavers(cnf As clsConfig)

        ' 分割されたディスプレイの個数分ループ
        For d As Integer = 0 To cnf.DisplayList.Count - 1

            ' 対象のディスプレイを特定し本処理を実行
            Dim oDisplay As PictureBox = Nothing
            ' Only the form's direct children are searched, so region boxes nested inside display
            ' boxes never match here.
            For Each oPnl As Control In Me.Controls
                If oPnl.GetType Is GetType(PictureBox) AndAlso CInt(oPnl.Tag) = If(cnf.EveryDisplay, cnf.DisplayList(d).Index, d) Then
                    oDisplay = CType(oPnl, PictureBox)
                    Exit For
                End If
            Next
            ' No box for this entry, e.g. EveryDisplay off and d above 0, or an Index with no
            ' screen, so its savers are not started.
            If IsNothing(oDisplay) Then
                Continue For
            End If

            ' 分割された領域の個数分ループ
            With cnf.DisplayList(d).Saver
                ' Saver p is paired with the region whose Tag is p, so list order decides
                ' placement; for example, in SIX mode the first saver gets the large top-left
                ' block.
                For p As Integer = 0 To .List.Count - 1

                    ' 対象の領域を特定し本処理を実行
                    Dim oRegion As PictureBox = Nothing
                    For Each oPcb As Control In oDisplay.Controls
                        If oPcb.GetType Is GetType(PictureBox) AndAlso CInt(oPcb.Tag) = p Then
                            oRegion = CType(oPcb, PictureBox)
                            Exit For
                        End If
                    Next
                    ' A saver past the display's region count finds no region and is not started,
                    ' for example a fifth saver on a FOUR display.
                    If IsNothing(oRegion) Then
                        Continue For
                    End If

                    ' 該当の画面でスクリーンセーバーを実行する
                    With .List(p)
                        ' Passing the region's handle makes the saver draw as a preview inside
                        ' that region. Reading Handle creates the control's window if it has none
                        ' yet.
                        .Preview(oRegion.Handle)
                    End With

                Next
            End With

        Next

    End Sub

#End Region

#Region "スクリーンセーバーの待機"

    ''' <summary>
    ''' スクリーンセーバーの待機
    ''' </summary>
    ''' <param name="cnf">スクリーンセーバーの設定データ</param>
    ''' <param name="sec">待機時間（単位：秒）</param>
    Private Sub WaitForScreenSavers(cnf As clsConfig, Optional sec As Integer = 15)

        ' The loop polls until every saver reports IsWindow or sec seconds pass, and the caller
        ' uses the 15-second default. Because this runs inside Load, the form is not shown until
        ' the loop ends.
        Dim startTime As Date = Date.Now
        Do While (Date.Now - startTime).TotalSeconds < sec

            ' stop_f starts true and turns false at the first saver that is not yet a window,
            ' which ends both inner loops for this pass. An empty DisplayList leaves it true, so
            ' the wait returns at once.
            Dim stop_f As Boolean = True
            For Each d As clsDisplayInfo In cnf.DisplayList
                For Each ss As clsSSInfo In d.Saver.List
                    If Not ss.IsWindow() Then
                        stop_f = False
                        Exit For
                    End If
                Next
                If Not stop_f Then
                    Exit For
                End If
            Next

            If stop_f Then
                Exit Do
            End If

        Loop

    End Sub

#End Region

#End Region

#End Region

End Class
