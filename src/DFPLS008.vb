''' <summary>
''' Module fields live for the whole process, so results from an earlier lookup stay until
''' overwritten.
''' </summary>
Module DFPLS008

    ''*******************************************************************************
    ''　機能：メンテナンスデータフォーム共有データ定義（ＰＬＳ００８）
    ''　引数：なし
    ''　戻値：なし
    ''*******************************************************************************

    Public PLS008_KubunNo_I As String                ' 区分
    Public PLS008_KubunNo_O As String                ' 区分
    Public PLS008_KubunName_O As String              ' 区分名称
    Public PLS008_KubunKana_O As String              ' 区分カナ
    Public PLS008_Select As String                  ' 選択区分
    ''' <summary>
    ''' Holds blanks, or "INV" when the division has no names.
    ''' </summary>
    Public PLS008_Invalid As String                 ' 無効区分(0:有効データ 1:無効データ)

    Public PLS00801_Cmp As Comp

End Module
