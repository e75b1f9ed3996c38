' A per-display settings control that lists the screen savers clsSSList finds in lstAll, lets the
' user copy chosen ones into lstScreens, reorder or remove them, and pick a split count in
' cboScreens. DisplayInfo gathers the display index, split count and lstScreens contents into a
' clsDisplayInfo and restores them from one. The control tracks at most one preview process in
' _sspvw. Selecting a lstScreens item starts that preview. Deleting, configuring, running full
' screen or moving focus away first closes it, waiting up to 5 seconds before killing it.
Imports System.Windows.Forms.Screen

''' <summary>
''' Display毎の設定を行う
''' </summary>
''' <remarks></remarks>
Public Class ucConfig
    ''' <summary>
    ''' The clsSSInfo whose preview currently runs inside picPreview, or Nothing when no preview is
    ''' tracked.
    ''' </summary>
    Private _sspvw As clsSSInfo
    ''' <summary>
    ''' Display index shown in lblScreenInfo; -1 stands for all displays combined.
    ''' </summary>
    Private _scridx As Integer

    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        _sspvw = Nothing
        ' Set on the field, not through DisplayIndex, so lblScreenInfo is not updated until
        ' DisplayIndex is assigned.
        _scridx = -1


        '前のプレビューを終了する
        If IsNothing(_sspvw) = False Then
            _sspvw.Close(5)
            _sspvw = Nothing
        End If


        ' cboScreens に分割数の選択候補を設定する
        With cboScreens.Items
            ' Items are stored as enum values rather than text: cboScreens_Format turns each into
            ' its label, and Divide casts SelectedItem back. ZERO is never added, so it only means
            ' "nothing selected".
            .Add(DIVIDE_SCREEN_MODE.ONE)
            .Add(DIVIDE_SCREEN_MODE.TWO)

            'ver.1.01
            '△４分割：2×2
            .Add(DIVIDE_SCREEN_MODE.FOUR)

            .Add(DIVIDE_SCREEN_MODE.SIX)

            '△９分割：3×3
            .Add(DIVIDE_SCREEN_MODE.NINE)

            '△１３分割：4×4
            .Add(DIVIDE_SCREEN_MODE.THIRTEEN)

            '△１６分割：4×4
            .Add(DIVIDE_SCREEN_MODE.SIXTEEN)

        End With

        'lstAll にスクリーンセーバーの一覧を設定する
        Dim ssList As New clsSSList
        ' Every folder in PATH is scanned for *.scr, so a saver present in two folders appears
        ' twice with the same Name.
        ssList.GetScreenSavers()
        With lstAll.Items
            .Clear()
            ' The ListBox holds the clsSSInfo objects themselves and shows each through ToString,
            ' which returns Name.
            .AddRange(ssList.List.ToArray)
        End With

        'lstScreens - クリア
        With lstScreens.Items
            .Clear()
        End With

    End Sub


    ''' <summary>
    ''' ディスプレイ単位設定
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property DisplayInfo() As clsDisplayInfo
        Get
            ' Builds a new snapshot from the controls on each call; changing the returned object
            ' does not change the control.
            Dim info As New clsDisplayInfo

            info.Index = Me.DisplayIndex
            info.Divide = Me.Divide
            info.Saver = Me.List

            '---
            Return info
        End Get
        Set(ByVal info As clsDisplayInfo)
            ' Nothing resets to the all-displays state: index -1, no split selected and an empty
            ' lstScreens.
            If IsNothing(info) = False Then

                DisplayIndex = info.Index
                Divide = info.Divide
                List = info.Saver

            Else
                DisplayIndex = -1
                Divide = DIVIDE_SCREEN_MODE.ZERO
                List = Nothing

            End If
        End Set
    End Property
    Public Property DisplayIndex() As Integer
        Get
            Return _scridx
        End Get
        Set(ByVal value As Integer)
            Dim rc As System.Drawing.Rectangle

            _scridx = value
            ' With two monitors, index 1 shows "ディスプレイ2:" and the bounds of AllScreens(1), because
            ' the label shows index + 1; -1 uses the combined rectangle, and anything else, such
            ' as 2, shows no display.
            If _scridx >= 0 And _scridx < Screen.AllScreens.Count Then
                rc = Screen.AllScreens(_scridx).Bounds
                lblScreenInfo.Text = String.Format("ディスプレイ{0}:{1} × {2}", _scridx + 1, rc.Width, rc.Height)
            ElseIf _scridx = -1 Then
                rc = ssMain.GetTotalScreenRect()
                lblScreenInfo.Text = String.Format("ディスプレイ全体:{0} × {1}", rc.Width, rc.Height)
            Else
                lblScreenInfo.Text = "ディスプレイなし"
            End If
        End Set
    End Property

    ''' <summary>
    ''' 分割指定
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Divide() As DIVIDE_SCREEN_MODE
        Get
            ' No selection maps to ZERO, which is why the setter maps ZERO back to clearing the
            ' selection.
            If IsNothing(cboScreens.SelectedItem) = True Then
                Return DIVIDE_SCREEN_MODE.ZERO
            Else
                Return CType(cboScreens.SelectedItem, DIVIDE_SCREEN_MODE)
            End If
        End Get
        Set(ByVal value As DIVIDE_SCREEN_MODE)
            If value = DIVIDE_SCREEN_MODE.ZERO Then
                cboScreens.SelectedItem = Nothing
            Else
                cboScreens.SelectedItem = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' スクリーンセーバーファイル一覧
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property List() As clsSSList
        Get
            ' Returns a new clsSSList whose List holds the same clsSSInfo objects as lstScreens,
            ' in the order they are shown.
            Dim ssList As New clsSSList

            ssList.List.Clear()
            For Each item As clsSSInfo In lstScreens.Items
                ssList.List.Add(item)
            Next

            '---
            Return ssList
        End Get
        Set(ByVal value As clsSSList)
            ' Clearing first means a Nothing value, or one whose List is Nothing, leaves
            ' lstScreens empty.
            With lstScreens.Items
                .Clear()
                If IsNothing(value) = False Then
                    If IsNothing(value.List) = False Then
                        .AddRange(value.List.ToArray)
                    End If
                End If
            End With
        End Set
    End Property

    ''' <summary>
    ''' ダイアログを閉じるに際する処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ucConfig_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Leave
        '前のプレビューを終了する
        If IsNothing(_sspvw) = False Then
            ' Leave fires when focus moves out of this control, so its preview process does not
            ' keep running after that.
            _sspvw.Close(5)
            _sspvw = Nothing
        End If
    End Sub

    ''' <summary>
    ''' 分割数のセレクトボックス用表示変換処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cboScreens_Format(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ListControlConvertEventArgs) Handles cboScreens.Format
        ' Raised for each item displayed; for example SIX becomes "6分割" and ONE becomes "分割しない".
        Dim m As DIVIDE_SCREEN_MODE
        m = CType(e.ListItem, DIVIDE_SCREEN_MODE)

        Select Case m
            Case DIVIDE_SCREEN_MODE.ONE
                e.Value = "分割しない"
            Case Else
                e.Value = String.Format("{0}分割", CInt(m))
        End Select
    End Sub

    ''' <summary>
    ''' 追加ボタン処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmdAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdd.Click
        ' Adds the same object references, so an entry in lstScreens shares its process field with
        ' its lstAll entry, and one saver can be added more than once.
        For Each item As clsSSInfo In lstAll.SelectedItems
            lstScreens.Items.Add(item)
        Next
    End Sub

    ''' <summary>
    ''' 削除ボタン処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmdDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDelete.Click
        Dim i As Integer

        '前のプレビューを終了する
        If IsNothing(_sspvw) = False Then
            ' Stops the preview before removal, since _sspvw may point at an item about to
            ' disappear from the list.
            _sspvw.Close(5)
            _sspvw = Nothing
        End If

        With lstScreens
            ' Walks backwards so RemoveAt does not shift items not yet checked; with items 1 and 2
            ' of four selected, 2 is removed first and index 1 still points at the right item.
            For i = .Items.Count - 1 To 0 Step -1
                If .GetSelected(i) = True Then
                    .Items.RemoveAt(i)
                End If
            Next
        End With
    End Sub

    ''' <summary>
    ''' 上へボタン処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmdUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUp.Click
        Dim i As Integer
        Dim item As clsSSInfo

        With lstScreens
            ' Only the item at SelectedIndex moves. With A,B,C and B selected (i = 1), A is
            ' removed to give B,C and then reinserted at 1, giving B,A,C.
            i = .SelectedIndex
            With .Items
                If i > 0 And i < .Count Then
                    item = CType(.Item(i - 1), clsSSInfo)
                    .RemoveAt(i - 1)

                    .Insert(i, item)

                End If
            End With
        End With
    End Sub

    ''' <summary>
    ''' 下へボタン処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmdDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDown.Click
        Dim i As Integer
        Dim item As clsSSInfo

        With lstScreens
            i = .SelectedIndex
            With .Items
                ' Mirror of cmdUp_Click: with A,B,C and A selected (i = 0), B is removed to give
                ' A,C and reinserted at 0, giving B,A,C.
                If i >= 0 And i < .Count - 1 Then
                    item = CType(.Item(i + 1), clsSSInfo)
                    .RemoveAt(i + 1)

                    .Insert(i, item)

                End If
            End With
        End With
    End Sub

    ''' <summary>
    ''' スクリーンセーバーのプレビュー
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub lstScreens_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstScreens.SelectedIndexChanged
        Dim i As Integer
        Dim info As clsSSInfo

        With lstScreens
            i = .SelectedIndex
            With .Items
                ' The preview runs with picPreview's handle passed as "/p <handle>". Reselecting
                ' an item with the same Name as the running preview leaves it alone instead of
                ' restarting it; the comparison is by Name, not by object.
                If i >= 0 And i < .Count Then
                    info = CType(.Item(i), clsSSInfo)
                    If IsNothing(_sspvw) = True Then
                        _sspvw = info
                        _sspvw.Preview(picPreview.Handle)
                    Else
                        If info.Name <> _sspvw.Name Then
                            ' The old preview is closed before the new one starts, since
                            ' picPreview hosts one preview at a time.
                            _sspvw.Close(5)
                            _sspvw = info
                            _sspvw.Preview(picPreview.Handle)
                        End If
                    End If
                End If
            End With
        End With
    End Sub

    ''' <summary>
    ''' 設定ボタン処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmdConfig_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdConfig.Click
        Dim i As Integer
        Dim info As clsSSInfo

        '前のプレビューを終了する
        If IsNothing(_sspvw) = False Then
            ' The preview is stopped so it does not run alongside the settings dialog, which is
            ' opened with this control's handle after "/c:".
            _sspvw.Close(5)
            _sspvw = Nothing
        End If

        With lstScreens
            i = .SelectedIndex
            With .Items
                If i >= 0 And i < .Count Then
                    info = CType(.Item(i), clsSSInfo)
                    info.Config(Me.Handle)
                End If
            End With
        End With
    End Sub

    ''' <summary>
    ''' プレビューボタン処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmdPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPreview.Click
        Dim i As Integer
        Dim info As clsSSInfo

        '前のプレビューを終了する
        If IsNothing(_sspvw) = False Then
            _sspvw.Close(5)
            _sspvw = Nothing
        End If

        With lstScreens
            i = .SelectedIndex
            With .Items
                If i >= 0 And i < .Count Then
                    info = CType(.Item(i), clsSSInfo)
                    ' Runs the saver with "/s". _sspvw stays Nothing here, so this control does
                    ' not close that process later.
                    info.ScreenSaver()
                End If
            End With
        End With
    End Sub
End Class
