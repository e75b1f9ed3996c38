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
