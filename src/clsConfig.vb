''' <summary>
''' スクリーンセーバーの設定データ
''' </summary>
Public Class clsConfig

    ''' <summary>ディスプレイ毎に設定する(False:ディスプレイ全体として設定する)</summary>
    Public Property EveryDisplay As Boolean = True

    ''' <summary>ディスプレイ毎の設定</summary>
    Public Property DisplayList As New List(Of clsDisplayInfo)

End Class

''' <summary>
''' ディスプレイ単位の設定データ
''' </summary>
Public Class clsDisplayInfo

    ''' <summary>ディスプレイ番号(-1:ディスプレイ全体)</summary>
    Public Property Index As Integer

    ''' <summary>画面分割数</summary>
    Public Property Divide As DIVIDE_SCREEN_MODE

    ''' <summary>各領域のスクリーンセーバー</summary>
    Public Property Saver As clsSSList

End Class
