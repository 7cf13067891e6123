' Checks whether a program may start for a user and facility, and tells the caller which program
' to jump to next. For calling points "FC", "ST" and "SG" with a facility code, it first sets the
' user's process-control rows to that facility inside a transaction. It then asks a stored
' function, through a PL/SQL block with bind parameters, for a result code and the target
' program's id and name. After a successful "P1" call it writes a print-audit row, built from the
' database clock, terminal and person tables, and a caption found in a language-specific CSV file.
' The properties at the end read and write members of SBFrmChgReason, whose dynaset option the
' lookups here also use.
Imports Microsoft.VisualBasic.Compatibility

Public Class UchkExt00
	''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	''     メインメソッド
	''     inUser      : PRONESのログイン名
	''     inFacCd     : 施設記号
	''     inPgId      : 起動プログラムID
	''     inOraSession: Access用セッションオブジェクト
	''     inOraDataBase : Access用データベースオブジェクト
	''     outCode     : リターンコード
	''     outMsg      : 展開するメッセージ(展開先で表示する場合に使用)
	''     outSakiFac  : 移行後施設記号(現在は未使用，NULLが渡ってくる)
	''     outSakiPGID : 移行後起動プログラムID(指定された処理を遷移先から実行する)
	''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	Public Sub Uchkext00(ByVal inUser As String, ByVal inFacCd As String, ByVal inPgId As String, _
                  ByVal inOraSession As Object, ByVal inOraDataBase As Object, ByVal CallingPoint As String, _
                  ByRef outCode As String, ByRef outMsg As String, ByRef outSakiFac As String, _
                  ByRef outSakiPGID As String, ByRef outSakiPGNM As String)

		Dim RetCode As Integer
		' The id gains ".EXE", for example "ABC01" becomes "ABC01.EXE"; UpdProcessCtl strips it
		' again and matches both forms.
		Dim PgName As String = inPgId & ".EXE"

		' An "ST" call with a blank or all-space facility returns "0000" at once, skipping both
		' the process-control update and the startup check.
		If CallingPoint = "ST" And Trim(inFacCd) = "" Then
			outCode = "0000"
			Exit Sub
		ElseIf (CallingPoint = "FC" Or CallingPoint = "ST" Or CallingPoint = "SG") And Not Trim(inFacCd) = "" Then
			'プロセスコントロールの施設記号更新
			'PRONESのプロセスコントロールテーブルをログイン施設に合わせる
			'これをしないとプロセスを貫通させた場合，施設選択の画面が出てしまう
			'2011/02/09追加-->
			inOraSession.DbBeginTrans()
			' UpdProcessCtl catches its own exceptions, so the commit runs even when the update
			' failed.
			UpdProcessCtl(inOraDataBase, inUser, inFacCd, PgName)
			inOraSession.DbCommitTrans()
			'<--2011/02/09追加
		End If

		'プログラム起動時
		'PRONESかRM//Xかを判断し，）
		'①PRONESの場合，常に起動チェックを行い，
		'不可なら管理者に問い合わせるメッセージを表示してプロセスを終了
		'移行できても何もしない

		'②RM//Xの場合，
		' １)起動時の無条件実行チェックにおいて常に起動チェックを行い，
		'不可の場合，PRONES起動チェック同様メッセージを表示してプロセス終了。
		' ２）それ以降施設遷移時にRM//X連動機能をONにしていてかつプログラムIDを指定されれば
		'自動的に移行先施設でのプログラムIDジャンプを行う
        RetCode = CheckExecutable(inOraSession, inOraDataBase, inUser, inFacCd, PgName, outSakiFac, outSakiPGID, outSakiPGNM, outMsg)
		' The integer result becomes a four-digit string, 0 giving "0000" and 12 giving "0012";
		' the tests below compare these strings.
		outCode = VB6.Format(RetCode, "0000")
		' CheckExecutable never assigns outSakiFac, so this only trims what the caller passed in.
		outSakiFac = Trim(outSakiFac)
		outSakiPGID = Trim(outSakiPGID)
		outSakiPGNM = Trim(outSakiPGNM)
		outMsg = Trim(outMsg)


		'P1
		If CallingPoint = "P1" And outCode = "0000" Then
			' The bare program id without ".EXE" is passed here, so the audit row and the caption
			' lookup use that form.
			PutPrintAudit(inOraDataBase, inUser, inFacCd, inPgId, RetCode)
		End If

		'「戻る」
		If CallingPoint = "U1" And outCode = "0000" Then
		End If

		If outCode = "0012" Then
			Exit Sub
		End If

	End Sub

	''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	''     起動チェック(UCHK00U1呼び出し)
	''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	Private Function CheckExecutable(ByVal OraSession As Object, ByVal OraDataBase As Object, _
                              ByVal inUser As String, ByVal inFacCd As String, _
	                          ByVal inPgId As String, _
                              ByRef outSakiFac As String, _
                              ByRef outSakiPGID As String, _
                              ByRef outSakiPGNM As String, _
                              ByRef OutMsg As String) As Integer
		Dim txtSQL As String

		Try
			' The bind parameters are added to the database object itself, so each one is removed
			' once its value is read, leaving the object as it was for the next call.
			OraDataBase.Parameters.Add("outVal", 0, &H2S)                         '戻り値
	        OraDataBase.Parameters("outVal").ServerType = &H2S                    '2002/02/12
			OraDataBase.Parameters.Add("outSakiPGID", 0, &H2S)
	        OraDataBase.Parameters("outSakiPGID").ServerType = &H1S               '2002/02/12
			OraDataBase.Parameters.Add("outSakiPGNM", 0, &H2S)
	        OraDataBase.Parameters("outSakiPGNM").ServerType = &H1S               '2002/02/12

			txtSQL = "DECLARE "
			txtSQL = txtSQL & "FC_STA NUMBER; "
			txtSQL = txtSQL & "BEGIN "
			' Single quotes in user, facility and program id are doubled so they stay inside the
			' string literals; the two outputs bind by name and the function's return goes through
			' FC_STA into :outVal.
			txtSQL = txtSQL & "FC_STA := UCHK00.UCHK00U1('" & _
					  Replace(inUser, "'", "''") & "','" & _
					  Replace(inFacCd, "'", "''") & "','" & _
					  Replace(inPgId, "'", "''") & "',"
			txtSQL = txtSQL & ":outSakiPGID,:outSakiPGNM);"
			txtSQL = txtSQL & ":outVal := FC_STA;"
			txtSQL = txtSQL & "END;"
	        OraDataBase.DbExecuteSQL(txtSQL)
			CheckExecutable = OraDataBase.Parameters("outVal").Value
			OraDataBase.Parameters.Remove("outVal")

			' A null output becomes an empty string, so the Trim calls in Uchkext00 get a string.
			outSakiPGID = IIf(IsDBNull(OraDataBase.Parameters("outSakiPGID").Value) = True, "", OraDataBase.Parameters("outSakiPGID").Value)
			OraDataBase.Parameters.Remove("outSakiPGID")

			outSakiPGNM = IIf(IsDBNull(OraDataBase.Parameters("outSakiPGNM").Value) = True, "", OraDataBase.Parameters("outSakiPGNM").Value)
			OraDataBase.Parameters.Remove("outSakiPGNM")

		Catch ex As Exception
			' The message joins the VB error text and the server's last error text with a carriage
			' return; 12 makes the caller's outCode "0012".
			OutMsg = Err.Description & Chr(13) & OraSession.LastServerErrText()
			CheckExecutable = 12
			' Removing a parameter that was never added (outSakiFac) or is already gone raises an
			' error, so each removal is tried alone and the rest still go.
			Try : OraDataBase.Parameters.Remove("outVal") : Catch : End Try
			Try : OraDataBase.Parameters.Remove("outSakiFac") : Catch : End Try
			Try : OraDataBase.Parameters.Remove("outSakiPGID") : Catch : End Try
			Try : OraDataBase.Parameters.Remove("outSakiPGNM") : Catch : End Try
		End Try
	End Function

	Private Sub PutPrintAudit(ByVal inOraDataBase As Object, ByVal inUser As String, ByVal inFacCd As String, _
				  ByVal inPgId As String, ByRef ircode As Integer)
		Dim DBDateTime As String
		Dim txtSQL As String

		DBDateTime = GetDBDateTime(inOraDataBase)

		' The row gets a fixed process class "01", the terminal number unquoted because it is
		' numeric, and the host name in upper case.
		txtSQL = "insert into T_PRINT_AUDIT(I_FAC_CD,I_PRCS_CLS,I_TERM_NO,I_TERM_NAME,I_OPERATOR_CD,I_OPERATOR_DESC,I_PRCS_DATE,I_PRCS_TIME,I_EXE_NAME,I_EXE_CAPTION) "
		txtSQL = txtSQL & "values("
		txtSQL = txtSQL & "'" & Replace(inFacCd, "'", "''") & "',"
		txtSQL = txtSQL & "'" & "01" & "',"
		txtSQL = txtSQL & GetTermNo(inOraDataBase, inUser) & ","
		txtSQL = txtSQL & "'" & StrConv(System.Net.Dns.GetHostName(), VbStrConv.Uppercase) & "',"
		txtSQL = txtSQL & "'" & Replace(inUser, "'", "''") & "',"
		txtSQL = txtSQL & "'" & Replace(GetUserName(inOraDataBase, inUser), "'", "''") & "',"
		' DBDateTime has the form YYYYMMDDHH24MISS, so characters 1 to 8 give the date and
		' characters 9 to 14, for example "093012", become the time "09:30:12".
		txtSQL = txtSQL & "TO_DATE('" & Mid(DBDateTime, 1, 8) & "','YYYYMMDD'),"
		txtSQL = txtSQL & "'" & Mid(DBDateTime, 9, 2) & ":" & Mid(DBDateTime, 11, 2) & ":" & Mid(DBDateTime, 13, 2) & "',"
		txtSQL = txtSQL & "'" & Replace(inPgId, "'", "''") & "',"
		txtSQL = txtSQL & "'" & Replace(GetPGCaption(inOraDataBase, inPgId), "'", "''") & "'"
		txtSQL = txtSQL & ")"
		inOraDataBase.DbExecuteSQL(txtSQL)

	End Sub
	Private Sub UpdProcessCtl(ByVal OraDataBase As Object, ByVal inUser As String, ByVal inFacCd As String, _
								  ByVal inPgId As String)
		Dim PgName As String
		Dim ret As Integer

		Dim txtSQL As String = ""
		' The trimmed id is upper-cased before the search, so "abc01.exe" gives ret 6 and PgName
		' "ABC01"; with no extension PgName keeps its original case and spacing.
		ret = InStr(StrConv(Trim(inPgId), VbStrConv.Uppercase), ".EXE", vbBinaryCompare)
		'EXE拡張子以外をPgNameに格納
		If ret Then
			PgName = Mid(StrConv(Trim(inPgId), VbStrConv.Uppercase), 1, ret - 1)
		Else
			PgName = inPgId
		End If
		Try
			'プロセスコントロールの施設記号更新
			txtSQL = "UPDATE T_PROCESS_CTL_MS "
			txtSQL = txtSQL & "SET I_FAC_CD='" & Replace(inFacCd, "'", "''") & "' "
			txtSQL = txtSQL & "WHERE I_USER_ID='" & Replace(Trim(inUser), "'", "''") & "' "
			' Rows match with or without ".EXE" in the stored name, so a single update covers both
			' ways the name may be kept.
			txtSQL = txtSQL & "AND (I_EXE_NAME='" & Replace(Trim(PgName), "'", "''") & ".EXE' OR I_EXE_NAME='" & Replace(PgName, "'", "''") & "')"
			OraDataBase.ExecuteSQL(txtSQL)
		Catch ex As Exception
			' A failed update is dropped without a message; the caller goes on to the startup
			' check either way.
			Exit Sub
		End Try

	End Sub
	Private Function GetUserName(ByVal OraDataBase As Object, ByVal USERID As String) As String
		Dim txtSQL As String
		Dim ODS As Object
		txtSQL = "select /*+FIRST_ROWS ORDERED */ ps.I_PERSON_DESC I_PERSON_DESC from t_id_ctrl_ms id,t_person_ms ps where id.I_PERSON_CD=ps.I_PERSON_CD and id.I_USER_ID='" & Replace(USERID, "'", "''") & "'"

		' Only the first row of the join is used; a user with no matching person gives "No Name".
		ODS = OraDataBase.DbCreateDynaset(txtSQL, SBFrmChgReason.ORADYN_DEFAULT)

		ODS.DbMoveFirst()
		If ODS.EOF = True Then
			GetUserName = "No Name"
		Else
			GetUserName = ODS.Fields("I_PERSON_DESC").Value
		End If
		ODS = Nothing

	End Function

	''' <summary>
	''' A login with no terminal row gives 0, which still fits the numeric column of the audit
	''' insert.
	''' </summary>
	Private Function GetTermNo(ByVal OraDataBase As Object, ByVal USERID As String) As Integer
		Dim txtSQL As String
		Dim ODS As Object
		txtSQL = "select I_TERM_NO from t_term_ms where I_LOGIN_ID='" & Replace(USERID, "'", "''") & "'"

		ODS = OraDataBase.DbCreateDynaset(txtSQL, SBFrmChgReason.ORADYN_DEFAULT)

		ODS.DbMoveFirst()
		If ODS.EOF = True Then
			GetTermNo = 0
		Else
			GetTermNo = ODS.Fields("I_TERM_NO").Value
		End If
		ODS = Nothing

	End Function


	Private Function GetDBDateTime(ByVal OraDataBase As Object) As String
		Dim txtSQL As String
		Dim ODS As Object

		' The time comes from the database server, not from this machine, so audit rows from
		' different terminals share one clock.
		txtSQL = "select to_char(sysdate,'YYYYMMDDHH24MISS') DATETIME from dual"

		ODS = OraDataBase.DbCreateDynaset(txtSQL, SBFrmChgReason.ORADYN_DEFAULT)

		ODS.DbMoveFirst()
		GetDBDateTime = ODS.Fields("DATETIME").Value
		ODS = Nothing

	End Function

	Private Function GetPGCaption(ByVal OraDataBase As Object, ByVal inPgId As String) As String

		Dim INTbuff(20) As String
		Dim FCount As Short
		Dim Delimit As String
		Dim FileName As String
		Dim Stmp As String

		Delimit = ","
		' The file lives under the application folder in LANG\<code>, where the code comes from
		' GetLang, and it is read as UTF-16 text.
		FileName = VB6.GetPath() & "\LANG\" & GetLang(OraDataBase) & "\PronesButtonAE.inf"

		Dim objReader As New System.IO.StreamReader(New System.IO.FileStream(FileName, IO.FileMode.Open, IO.FileAccess.Read), System.Text.Encoding.GetEncoding("Unicode"))
		Dim Line As String
		' The first line is read and thrown away, so it is never matched.
		Line = objReader.ReadLine()
		Do While True
			Line = objReader.ReadLine()
			' In VB a Nothing string equals vbNullString and so does "", so the scan stops at end
			' of file and also at the first blank line.
			If Line = vbNullString Then Exit Do
			CSVInput(Line, INTbuff, FCount, Delimit)
			Stmp = StrConv(INTbuff(4), VbStrConv.Uppercase)
			' A substring match on field 4, ignoring case: the first line whose field 4 contains
			' the id supplies field 3 as the caption, with fields counted from 1 as CSVInput fills
			' them.
			If InStr(Stmp, StrConv(inPgId, VbStrConv.Uppercase)) Then
				GetPGCaption = INTbuff(3)
				objReader.Close()
				Exit Function
			End If
		Loop

		objReader.Close()

		' Reached when no line matched before the end or before a blank line.
		GetPGCaption = "No Name"
	End Function

	Private Function GetLang(ByVal OraDataBase As Object) As String
		Dim txtSQL As String
		Dim ODS As Object
		Dim tmpLang As String
		txtSQL = "select I_NAT_LANG_CLS from T_COMPANY_CONDITION_MS where I_CONDITION_CD='000001'"

		ODS = OraDataBase.DbCreateDynaset(txtSQL, SBFrmChgReason.ORADYN_DEFAULT)

		ODS.DbMoveFirst()

		' No condition row means Japanese ("JA"); an unlisted code gives "??", which becomes part
		' of the file path in GetPGCaption.
		If ODS.EOF = True Then
			GetLang = "JA"
		Else
			tmpLang = ODS.Fields("I_NAT_LANG_CLS").Value
			Select Case tmpLang
				Case "00"
					GetLang = "JA"  '日本語
				Case "01"
					GetLang = "US"  '英語
				Case "02"
					GetLang = "CN"  '大陸中国
				Case "03"
					GetLang = "TW"  '台湾
				Case "04"
					GetLang = "KR"  '韓国
				Case Else
					GetLang = "??"
			End Select

		End If
		ODS = Nothing

	End Function

	''' <summary>
	''' Splits one line into inputbuff from index 1 and sets FieldCount. FlgNext False means the
	''' current character starts a field or follows a closing quote, and flgQuote marks text inside
	''' quotes. For example, a,"b,c","""" gives a, then b,c, then a single double quote.
	''' </summary>
	Private Sub CSVInput(ByRef TextLine As String, ByRef inputbuff() As String, ByRef FieldCount As Short, ByRef DELIMITER As String)

		Dim I As Short
		Dim FlgNext As Boolean
		Dim flgQuote As Boolean
		Dim CurrentChar As VB6.FixedLengthString
		CurrentChar = New VB6.FixedLengthString(1)
		Dim blnSkipped As Boolean
		'FieldCountの初期化
		FieldCount = 0
		inputbuff(1) = ""
		FlgNext = False
		flgQuote = False
		blnSkipped = False
		Dim LineLength As Short
		LineLength = Len(TextLine)
		For I = 1 To LineLength
			'次の文字をチェック  トラブルを起こしている場合１文字先に
			If blnSkipped Then
				blnSkipped = False
			Else
				CurrentChar.Value = Mid(TextLine, I, 1)

				If FlgNext = False Then
					' The first character always opens field 1, even when it is a delimiter, which
					' then opens field 2 and leaves field 1 empty.
					If I = 1 Then
						FieldCount = FieldCount + 1
						inputbuff(FieldCount) = ""
					End If
					If CurrentChar.Value = DELIMITER Then
						FieldCount = FieldCount + 1
						inputbuff(FieldCount) = ""
						FlgNext = True
						flgQuote = False
					ElseIf CurrentChar.Value = """" Then
						FlgNext = True
						flgQuote = True
					Else
						inputbuff(FieldCount) = CurrentChar.Value
						FlgNext = True
						flgQuote = False
					End If
				Else
					If CurrentChar.Value = DELIMITER And flgQuote = True Then
						inputbuff(FieldCount) = inputbuff(FieldCount) & CurrentChar.Value
					ElseIf CurrentChar.Value = DELIMITER And flgQuote = False Then
						FlgNext = True
						FieldCount = FieldCount + 1
						inputbuff(FieldCount) = ""
					ElseIf CurrentChar.Value = """" And flgQuote = False Then
						' Outside quotes, a quote only opens quoting when the field is still
						' empty; in a field that already has text it is dropped.
						If Len(inputbuff(FieldCount)) > 0 Then
						Else
							flgQuote = True
						End If
					ElseIf CurrentChar.Value = """" And flgQuote = True Then
						' Two quotes in a row inside quotes add one quote; a single quote closes
						' quoting, and a quote that is the last character is dropped.
						If I < Len(TextLine) Then
							If Mid(TextLine, I + 1, 1) = """" Then
								inputbuff(FieldCount) = inputbuff(FieldCount) & CurrentChar.Value
								blnSkipped = True
							Else
								FlgNext = False
							End If
						End If
					Else
						inputbuff(FieldCount) = inputbuff(FieldCount) & CurrentChar.Value
					End If
				End If
			End If
		Next I

	End Sub


#Region "公開プロパティ"
	''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	'   起動時に必要なプロパティをセット
	'   (1)OraSession
	'   (2)OraDataBase
	'   (3)PRONESで表示するユーザ名
	'   (4)PRONESの言語情報
	'   (5)共通入力チェック（必須項目）
	''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	'   OaraSessionオブジェクトをセット
	Public Property SetOraSession() As Object
		Get
			'追加
			SetOraSession = SBFrmChgReason.OraSession
		End Get
		Set(ByVal Value As Object)
			' Each property only reads or writes the matching member of SBFrmChgReason, so the
			' value lives there and not on this instance.
			SBFrmChgReason.OraSession = Value
		End Set
	End Property

	'   OraDataBaseオブジェクトをセット
	Public Property SetOraDatabase() As Object
		Get
			'追加
			SetOraDatabase = SBFrmChgReason.OraDatabase
		End Get
		Set(ByVal Value As Object)
			SBFrmChgReason.OraDatabase = Value
		End Set
	End Property
	'   PRONESで表示するユーザー名をセット
	Public Property SetPronesUser() As String
		Get
			'追加
			SetPronesUser = SBFrmChgReason.PRONESUserName
		End Get
		Set(ByVal Value As String)
			SBFrmChgReason.PRONESUserName = Value
		End Set
	End Property
	'   国際化用言語情報をセット
	Public Property SetUserLang() As String
		Get
			'追加
			SetUserLang = SBFrmChgReason.User_Lang
		End Get
		Set(ByVal Value As String)
			SBFrmChgReason.User_Lang = Value
		End Set
	End Property
	'   施設間移動時の除外チェック項目フラグセット
	Public Property SetRequiredInput() As String
		Get
			'追加
			SetRequiredInput = SBFrmChgReason.RequiredInput
		End Get
		Set(ByVal Value As String)
			SBFrmChgReason.RequiredInput = Value
		End Set
	End Property
#End Region

End Class
