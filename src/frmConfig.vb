''' <summary>
''' Edits the screen saver's display settings held in the shared gSetting configuration. On load it
''' creates one ucConfig per connected screen plus one for all screens together, places them in tab
''' pages with default values, and then fills them from the stored clsConfig. The two radio buttons
''' choose which tab control is visible. On OK, CheckInput requires a screen-division choice on the
''' relevant controls, then SaveData copies the control values back into the same clsConfig object
''' and writes it. The form closes only when that save succeeds, and the controls built at load are
''' disposed on close.
''' </summary>
Public Class frmConfig
    Private Const MSG_ERR_SAVE_CONFIG As String = "設定ファイルを保存できませんでした。"
    Private Const MSG_ERR_MULTI_DISPLAY As String = "マルチディスプレイ対応の選択してください。"
    Private Const MSG_ERR_DIVIDE As String = "画面分割数を選択してください。"

    ''' <summary>
    ''' Holds the gSetting reference, so changes to its Item alter the shared settings object
    ''' itself, not a copy kept by the form.
    ''' </summary>
    Private _cnf As clsXmlFile(Of clsConfig)
    ''' <summary>
    ''' Read once at construction; it sets the size of _ucDisplays, the number of per-screen tabs
    ''' and whether the multi-display choice is enabled.
    ''' </summary>
    Private _displayCnt As Integer
    ''' <summary>
    ''' Element i serves screen i and tab i and is paired with DisplayList item i when loading and
    ''' saving.
    ''' </summary>
    Private _ucDisplays As ucConfig()
    ''' <summary>
    ''' Used in all-screens mode, where it is stored as the only DisplayList entry.
    ''' </summary>
    Private _ucAllDisplay As ucConfig

    '----------------------------------------------------
    ' フォーム初期処理
    '----------------------------------------------------
    Public Sub New()
        InitializeComponent()

        _cnf = gSetting
        _displayCnt = Screen.AllScreens.Count
    End Sub

    '----------------------------------------------------
    ' フォームが読み込まれる時に実行されるコード
    '----------------------------------------------------
    Private Sub frmConfig_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The upper bound is count minus one, so two screens give elements 0 and 1.
        ReDim _ucDisplays(_displayCnt - 1)
        For i = 0 To _displayCnt - 1
            _ucDisplays(i) = New ucConfig()
        Next
        _ucAllDisplay = New ucConfig()

        ' InitControls must run first, because it attaches the controls and resets them to
        ' defaults that SetConfigInfo then overwrites with stored values.
        InitControls()
        SetConfigInfo(_cnf.Item)
    End Sub

    '----------------------------------------------------
    ' フォームが閉じられた時に実行されるコード
    '----------------------------------------------------
    Private Sub frmConfig_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        ' Disposes the controls created in Load and clears the fields, with each step skipped when
        ' a reference is already Nothing.
        If Not IsNothing(_ucAllDisplay) Then
            _ucAllDisplay.Dispose()
            _ucAllDisplay = Nothing
        End If
        If Not IsNothing(_ucDisplays) Then
            For i = 0 To _ucDisplays.Count - 1
                If Not IsNothing(_ucDisplays(i)) Then
                    _ucDisplays(i).Dispose()
                    _ucDisplays(i) = Nothing
                End If
            Next
            _ucDisplays = Nothing
        End If
    End Sub

    '----------------------------------------------------
    ' 保存ボタン クリックイベント
    '----------------------------------------------------
    Private Sub cmdOk_Click(sender As Object, e As EventArgs) Handles cmdOk.Click
        ' When Save returns False the form stays open so the user can correct the input.
        If Save() = True Then
            Me.Close()
        End If
    End Sub

    '----------------------------------------------------
    ' 終了ボタン クリックイベント
    '----------------------------------------------------
    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    '----------------------------------------------------
    ' ディスプレイ全体でチェックが入った時の処理
    '----------------------------------------------------
    Private Sub radAllDisplay_CheckedChanged(sender As Object, e As EventArgs) Handles radAllDisplay.CheckedChanged
        tabctrlAllDisplay.Show()
        tabctrlDisplays.Hide()
    End Sub

    '----------------------------------------------------
    ' ディスプレイ毎にチェックが入った時の処理
    '----------------------------------------------------
    Private Sub radEveryDisplay_CheckedChanged(sender As Object, e As EventArgs) Handles radEveryDisplay.CheckedChanged
        tabctrlDisplays.Show()
        tabctrlAllDisplay.Hide()
    End Sub

    '----------------------------------------------------
    ' 各コントロール初期化
    '----------------------------------------------------
    Private Sub InitControls()
        Dim info As Microsoft.VisualBasic.ApplicationServices.AssemblyInfo = My.Application.Info
        ' Uses the assembly Title when it is not empty, otherwise the assembly name without
        ' extension, then appends the settings suffix.
        Me.Text = If(info.Title <> "", info.Title, System.IO.Path.GetFileNameWithoutExtension(info.AssemblyName)) & " スクリーン セーバー設定"

        ' With a single screen the mode group is disabled; GetConfigInfo then forces per-screen
        ' mode and CheckInput takes its Else branch.
        If _displayCnt > 1 Then
            Me.grpMultiDisplay.Enabled = True
        Else
            Me.grpMultiDisplay.Enabled = False
        End If

        With tabctrlAllDisplay.TabPages
            .Clear()

            .Add(New TabPage("ディスプレイ全体"))
            .Item(0).Controls.Add(_ucAllDisplay)
            _ucAllDisplay.Location = New Point(0, 0)
            ' -1 marks the all-screens control, while the per-screen controls get 0-based indexes
            ' below.
            _ucAllDisplay.DisplayIndex = -1
            ' ZERO is the value CheckInput rejects, so a control left at these defaults blocks
            ' saving until a division is chosen.
            _ucAllDisplay.Divide = DIVIDE_SCREEN_MODE.ZERO
            _ucAllDisplay.List = Nothing
        End With

        With tabctrlDisplays.TabPages
            .Clear()

            For i As Integer = 0 To _ucDisplays.Count - 1
                ' Captions are 1-based, so screen index 0 is labelled ディスプレイ1.
                .Add(New TabPage(String.Format("ディスプレイ{0}", i + 1)))
                .Item(i).Controls.Add(_ucDisplays(i))
                _ucDisplays(i).Location = New Point(0, 0)
                _ucDisplays(i).DisplayIndex = i
                _ucDisplays(i).Divide = DIVIDE_SCREEN_MODE.ZERO
                _ucDisplays(i).List = Nothing
            Next
        End With
    End Sub

    '----------------------------------------------------
    ' 設定情報を各コントロールに設定する
    '----------------------------------------------------
    Private Function SetConfigInfo(cnf As clsConfig) As Boolean
        Dim infCnt As Integer

        With cnf
            ' マルチディスプレイ対応の設定
            If _displayCnt > 1 Then
                If .EveryDisplay Then
                    Me.radEveryDisplay.Checked = True
                Else
                    Me.radAllDisplay.Checked = True
                End If
            Else
                ' With one screen, per-screen mode is selected whatever EveryDisplay holds.
                Me.radEveryDisplay.Checked = True
            End If

            ' 各ディスプレイ個別の情報を設定する
            If .EveryDisplay Or _displayCnt <= 1 Then
                If Not IsNothing(.DisplayList) Then
                    infCnt = .DisplayList.Count
                Else
                    infCnt = 0
                End If
                For i As Integer = 0 To _ucDisplays.Count - 1
                    If i < infCnt Then
                        _ucDisplays(i).DisplayInfo = .DisplayList.Item(i)
                        ' Setting DisplayIndex after DisplayInfo makes its final value i.
                        _ucDisplays(i).DisplayIndex = i
                    Else
                        _ucDisplays(i).DisplayIndex = i
                        _ucDisplays(i).Divide = DIVIDE_SCREEN_MODE.ZERO
                        _ucDisplays(i).List = Nothing
                    End If
                Next
            Else
                ' All-screens mode reads only the first stored entry. An empty or missing list
                ' leaves the control at the defaults.
                If Not IsNothing(.DisplayList) Then
                    infCnt = .DisplayList.Count
                Else
                    infCnt = 0
                End If
                If infCnt > 0 Then
                    _ucAllDisplay.DisplayInfo = .DisplayList.Item(0)
                Else
                    _ucAllDisplay.DisplayIndex = -1
                    _ucAllDisplay.Divide = DIVIDE_SCREEN_MODE.ZERO
                    _ucAllDisplay.List = Nothing
                End If
            End If
        End With

        ' The result is always True.
        Return True
    End Function

    '----------------------------------------------------
    ' 設定情報を各コントロールから取得する
    '----------------------------------------------------
    Private Function GetConfigInfo(cnf As clsConfig) As Boolean
        With cnf
            ' マルチディスプレイ対応の設定
            If Me.grpMultiDisplay.Enabled Then
                If Me.radEveryDisplay.Checked Then
                    .EveryDisplay = True
                ElseIf Me.radAllDisplay.Checked Then
                    .EveryDisplay = False
                Else
                    ' When neither button is checked the code falls back to all-screens mode,
                    ' though CheckInput stops that case before any save.
                    .EveryDisplay = False
                End If
            Else
                .EveryDisplay = True
            End If

            ' 各ディスプレイ個別の情報を設定する
            If .EveryDisplay Then
                ' Clear is called directly, so DisplayList must not be Nothing. The list is
                ' rebuilt with one entry per screen in screen order, matching how SetConfigInfo
                ' reads it back by index.
                .DisplayList.Clear()
                For i = 0 To _ucDisplays.Count - 1
                    .DisplayList.Add(_ucDisplays(i).DisplayInfo)
                Next
            Else
                .DisplayList.Clear()
                ' A single entry is written, which SetConfigInfo reads back as item 0.
                .DisplayList.Add(_ucAllDisplay.DisplayInfo)
            End If
        End With

        Return True
    End Function

    '----------------------------------------------------
    ' 設定情報を保存する
    '----------------------------------------------------
    Private Function Save() As Boolean
        Dim result As Boolean

        ' 入力チェック
        result = CheckInput()

        ' 対象データを更新
        If result = True Then
            ' Only a failed write shows the save error here; CheckInput reports its own errors.
            result = SaveData()
            If result = False Then
                ErrorMsgBox(MSG_ERR_SAVE_CONFIG)
            End If
        End If

        Return result
    End Function

    '----------------------------------------------------
    ' 入力チェック
    '----------------------------------------------------
    Private Function CheckInput() As Boolean
        Dim result As Boolean
        Dim i As Integer

        ' チェック
        ' マルチディスプレイ対応の設定
        If Me.grpMultiDisplay.Enabled Then
            ' This branch is reached only when the form loads with neither button checked.
            If Me.radAllDisplay.Checked = False And Me.radEveryDisplay.Checked = False Then
                ErrorMsgBox(MSG_ERR_MULTI_DISPLAY)
                Me.radAllDisplay.Focus()
                Return False
            ElseIf Me.radAllDisplay.Checked Then
                ' 各ディスプレイの設定がされているかチェック
                If _ucAllDisplay.Divide = DIVIDE_SCREEN_MODE.ZERO Then
                    ErrorMsgBox(MSG_ERR_DIVIDE)
                    _ucAllDisplay.cboScreens.Focus()
                    Return False
                End If
            ElseIf Me.radEveryDisplay.Checked Then
                ' 各ディスプレイの設定がされているかチェック
                result = True
                ' The loop stops at the first screen without a division and selects its tab, so
                ' the combo box that receives focus is visible.
                For i = 0 To _ucDisplays.Count - 1
                    If _ucDisplays(i).Divide = DIVIDE_SCREEN_MODE.ZERO Then
                        ErrorMsgBox(MSG_ERR_DIVIDE)
                        Me.tabctrlDisplays.SelectTab(i)
                        _ucDisplays(i).cboScreens.Focus()
                        result = False
                        Exit For
                    End If
                Next
                If result = False Then Return False
            End If
        Else
            ' 各ディスプレイの設定がされているかチェック
            result = True
            ' Single-screen mode performs the same check on the per-screen control or controls.
            For i = 0 To _ucDisplays.Count - 1
                If _ucDisplays(i).Divide = DIVIDE_SCREEN_MODE.ZERO Then
                    ErrorMsgBox(MSG_ERR_DIVIDE)
                    Me.tabctrlDisplays.SelectTab(i)
                    _ucDisplays(i).cboScreens.Focus()
                    result = False
                    Exit For
                End If
            Next
            If result = False Then Return False
        End If

        Return True
    End Function

    '----------------------------------------------------------------------------------------------------
    ' データを保存する
    '----------------------------------------------------------------------------------------------------
    Private Function SaveData() As Boolean
        Dim cnf As clsConfig

        ' cnf is the shared Item itself, so GetConfigInfo changes the in-memory settings before
        ' Save writes them. Those changes remain even when Save returns False.
        cnf = _cnf.Item
        GetConfigInfo(cnf)
        Return _cnf.Save()
    End Function

End Class
