' Holds the shared Oracle handles, connection settings and start parameters used across the
' program, the ORADYN_* option flags passed when opening dynasets, and GetMEISYOMS, which looks up
' one name description by class code and name code.
Option Strict Off
Option Explicit On
Module SBFrmChgReason
	'-----宣言部-----------------------------------------------------------------------------
	'グローバル変数を定義
	'********************************
	'Oracle関連
	'********************************
	
    Public OraDatabase As Object 'OraDatabase オブジェクトへの参照用
    Public OraSession As Object
    Public PRONESUserName As String 'ユーザー名
    Public EmpQuery As String
	Public UserName As String
    Public User_Lang As String '20180522-START
	Public Password As String
	Public DatabaseName As String
	Public StartParam As String
	Public StartParamDummy As String
	Public StartParamItem As String
	Public StartParamSeiban As String '製番
	Public StartParamQty As String '数量
	Public Connect As String
	Public ODBCConnect As String
	Public PRONESVer As String
	Public INV_FLG As String '在庫商品機能判定用
	
	
	'動的DB用 2001.11.17
	Public Const ORADYN_DEFAULT As Integer = 0
	Public Const ORADYN_NO_AUTOBIND As Integer = 1
	Public Const ORADYN_NO_BLANKSTRIP As Integer = 2
	Public Const ORADYN_READONLY As Integer = 4
	Public Const ORADYN_NOCACHE As Integer = 8 ' NOCACHE  ON??OFF
	Public Const ORADYN_ORAMODE As Integer = 16
	Public Const ORADYN_NO_REFETCH As Integer = 32
	Public Const ORADYN_NO_MOVEFIRST As Integer = 64 '20120724起動の達人対象
	Public Const ORADYN_DIRTY_WRITE As Integer = 128
	
	Public MeisyomsDynaset As Object
	Public KbnmsDynaset As Object
	Public RequiredInput As String
	
	Public KEY_KUBUNCD As String
	Public KEY_MEISYOCD As String
	Public Sub GetCommand()
	End Sub
	
	'*******************************************************************************
	'機能：KUBUNCD名称マスタから名称マスタを読込準する。
	'引数：KUBUNCD
	'戻値：名称マスタ 
	'備考：
	'総称コード取得
	'*******************************************************************************
    Sub GetMEISYOMS(ByVal KubunCd As String, ByVal NameCd As String, ByRef NameDesc As String, Optional ByRef ircode As Integer = 0)
        On Error GoTo ERROR_Renamed

        ircode = DB_NORMAL
        Dim strSQL As String
        ' This local shadows the module-level MeisyomsDynaset, which this routine never changes.
        Dim MeisyomsDynaset As Object

        'SQL文字列の設定
        strSQL = "select * from T_DESC_MS where I_CLS_CD = '" & Replace(KubunCd, "'", "''") & "' and I_NAME_CD = '" & Replace(NameCd, "'", "''") & "'"

        ' レコードセットオブジェクトを設定
        MeisyomsDynaset = Nothing

        '動的DⅡに変更010413
        MeisyomsDynaset = OraDatabase.DbCreateDynaset(strSQL, ORADYN_NO_REFETCH + ORADYN_READONLY + ORADYN_NOCACHE)

        'データがない場合、エリー
        MeisyomsDynaset.DbMoveFirst()
        If MeisyomsDynaset.EOF = True Then
            ircode = DB_EOF '該当なし
            Exit Sub
        End If

        With MeisyomsDynaset
            NameDesc = Trim(.fields("I_NAME_DESC").value)
        End With

        'レコードセットのクローズ
        MeisyomsDynaset = Nothing

        ' エラー処理

        On Error GoTo 0
        Exit Sub

ERROR_Renamed:
        ' Error number 0 shows no message; any other error is shown in a critical message box
        ' before ircode is set to DB_ERR.
        Select Case Err.Number
            '2013/10/29 error occurs by start screen item "PLS008_NAME_KANA_O" 's ubound set and getted data's length over the item limit.
            'alpha data is overed some character length except multibite data.
            Case 0
            Case Else
                MsgBox(Err.Description, MsgBoxStyle.Critical)
        End Select

        Err.Clear()
        On Error GoTo 0
        ircode = DB_ERR
    End Sub
End Module
