''' <summary>
''' XMLファイルに保存されるデータ
''' </summary>
Public Class clsXmlFile(Of T)

    ''' <summary>XMLファイルのパス</summary>
    Private _path As String

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="path">XMLファイルのパス</param>
    Public Sub New(path As String)
        ' The path is only stored here; nothing touches the disk until Load or Save, so a missing
        ' file is not an error at construction.
        _path = path
    End Sub

    ''' <summary>
    ''' データ
    ''' </summary>
    Public Property Item As T

    ''' <summary>
    ''' XMLファイルからデータを読み込む
    ''' </summary>
    ''' <returns>読み込めなかった場合はFalse(データは変更しない)</returns>
    Public Function Load() As Boolean
        Try
            ' Any failure is caught below: a missing file, no read access, or text the
            ' XmlSerializer for T cannot turn into a T. Item is assigned only after
            ' deserialization succeeds, so a failed Load keeps the previous Item.
            Using fs As New IO.FileStream(_path, IO.FileMode.Open, IO.FileAccess.Read)
                Item = CType(New Xml.Serialization.XmlSerializer(GetType(T)).Deserialize(fs), T)
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' データをXMLファイルに保存する
    ''' </summary>
    ''' <returns>保存できなかった場合はFalse</returns>
    Public Function Save() As Boolean
        Try
            ' Creates the whole folder chain first. If a segment of it is an existing file, this
            ' throws and Save returns False.
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(_path))
            ' FileMode.Create replaces any existing file content with the new serialization.
            Using fs As New IO.FileStream(_path, IO.FileMode.Create, IO.FileAccess.Write)
                Dim xs As New Xml.Serialization.XmlSerializer(GetType(T))
                xs.Serialize(fs, Item)
            End Using
            Return True
        Catch ex As Exception
            ' The exception is dropped; callers learn only that saving failed.
            Return False
        End Try
    End Function

End Class
