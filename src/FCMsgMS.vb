' Looks up message text by numeric code and shows it in message boxes. GetMsgDesc first queries
' the T_MSG_MS table through the database objects shared on SBFrmChgReason, filtered by a language
' class taken from the user's language. When no row is found, it falls back to GetMsgFile, which
' reads a tab-separated message file under LANG. The Set_ routines take their code from the shared
' Msg_Code field, so callers must set it first, while the Show_ routines display text they are
' given. One module-level dynaset is reused across lookups.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Module FCMsgMS
	Public MsgmsDynaset As Object
	
	' メッセージコード格納用
	Public Const Def_Msg_ADD As Integer = 10001
	Public Const Def_Msg_UPD As Integer = 10002
	Public Const Def_Msg_DLT As Integer = 10003
	Public Const Def_Msg_ADD_ARV As Integer = 20575
	
	''' <summary>
	''' Shared input for Set_ErrMsg, Set_OKCancelMsg, Set_OKMsg and Set_Warning; a value of 0 makes
	''' Set_ErrMsg show nothing.
	''' </summary>
	Public Msg_Code As Single
	Public Msg_Desc As String
	Public Msg_Warning As Short
	
	Function GetMsgDesc(ByRef PRA_MsgCode As Single) As Object
		
		Dim FC_CharacterSet As String
		Dim FC_LngCls As String
		
		' Maps the user's language to the two-digit I_LANGUAGE_CLS value, and any unknown language
		' falls back to "00", the same value as "JA".
		Select Case SBFrmChgReason.User_Lang
			Case "JA"
				FC_LngCls = "00"
				FC_CharacterSet = "JA16SJIS"
			Case "US"
				FC_LngCls = "01"
				FC_CharacterSet = "WE8MSWIN1252"
			Case "CN"
				FC_LngCls = "02"
				FC_CharacterSet = "ZHS16GBK"
			Case "TW"
				FC_LngCls = "03"
				FC_CharacterSet = "ZHT16MSWIN950"
			Case "KO"
				FC_LngCls = "04"
				FC_CharacterSet = "KO16MSWIN949"
			Case "TH"
				FC_LngCls = "05"
				FC_CharacterSet = "TH8TISASCII"
			Case Else
				FC_LngCls = "00"
				FC_CharacterSet = "JA16SJIS"
		End Select
		
		SBFrmChgReason.EmpQuery = "select * from T_MSG_MS "
		' The code is concatenated straight into the SQL, so code 10001 for a "US" user queries
		' I_MSG_NO = 10001 and I_LANGUAGE_CLS = '01'.
		SBFrmChgReason.EmpQuery = SBFrmChgReason.EmpQuery & " where I_MSG_NO = " & PRA_MsgCode
		SBFrmChgReason.EmpQuery = SBFrmChgReason.EmpQuery & " and I_LANGUAGE_CLS = '" & FC_LngCls & "'"
		
		' Releases the dynaset from any earlier lookup before it is replaced by the new query's
		' dynaset.
		If Not IsNothing(MsgmsDynaset) Then
			'UPGRADE_NOTE: オブジェクト MsgmsDynaset の参照をすべて削除する前に、そのオブジェクトのガベージ コレクションを行うことはできません。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"' をクリックしてください。
			System.Runtime.InteropServices.Marshal.ReleaseComObject(MsgmsDynaset)
		End If
		MsgmsDynaset = Nothing
		MsgmsDynaset = SBFrmChgReason.OraDatabase.DbCreateDynaset(SBFrmChgReason.EmpQuery, SBFrmChgReason.ORADYN_NO_BLANKSTRIP) ' MSG_MS
		
		MsgmsDynaset.DbMoveFirst()
		
		' EOF right after DbMoveFirst means there is no row for this code and language, so the
		' text comes from the message file instead.
		If (MsgmsDynaset.EOF = True) Then
			GetMsgDesc = GetMsgFile(PRA_MsgCode, SBFrmChgReason.User_Lang)
		Else
			GetMsgDesc = MsgmsDynaset.Fields("I_MSG").Value
		End If
		' Clearing the reference here means the next call's IsNothing check skips the release.
		MsgmsDynaset = Nothing
		
	End Function
	
	Function GetMsgFile(ByVal MsgNo As Integer, ByVal UserLang As String) As Object
		Dim FileMsg As String
		Dim MsgStr As Short
		Dim MsgReadData As String
		Dim FP As System.IO.StreamReader
		Dim MsgComment As String
		
		' The file is chosen from SBFrmChgReason.User_Lang rather than the UserLang parameter, and
		' unknown languages read the Japanese file; the path is relative to VB6.GetPath().
		Select Case SBFrmChgReason.User_Lang
			Case "JA" '日本語
				FileMsg = "LANG\" & SBFrmChgReason.User_Lang & "\Msg_JA.msg"
			Case "US" '英語
				FileMsg = "LANG\" & SBFrmChgReason.User_Lang & "\Msg_US.msg"
			Case "CN" '中国
				FileMsg = "LANG\" & SBFrmChgReason.User_Lang & "\Msg_CN.msg"
			Case "TW" '台湾
				FileMsg = "LANG\" & SBFrmChgReason.User_Lang & "\Msg_TW.msg"
			Case "KO" '韓国語
				FileMsg = "LANG\" & SBFrmChgReason.User_Lang & "\Msg_KO.msg"
			Case "TH"
				FileMsg = "LANG\" & SBFrmChgReason.User_Lang & "\Msg_TH.msg"
			Case Else
				FileMsg = "LANG\JA\Msg_JA.msg"
		End Select

		' Reads the file as UTF-16 ("Unicode"); FileMode.Open throws if the file does not exist.
		FP = New System.IO.StreamReader(New System.IO.FileStream(VB6.GetPath() & "\" & FileMsg, System.IO.FileMode.Open, System.IO.FileAccess.Read), System.Text.Encoding.GetEncoding("Unicode"))
		Do 
			MsgReadData = FP.ReadLine
			' Stops at end of file, and also at the first empty line, because an empty string
			' compares equal to vbNullString; lines after a blank line are never searched.
			If MsgReadData = vbNullString Then
				Exit Do
			End If
			' Each line is expected to be "code<TAB>text". For "10001<TAB>Registered", MsgStr is
			' 6, the key is "10001", and the returned text is "Registered".
			MsgStr = InStr(1, MsgReadData, vbTab, CompareMethod.Text)
			If Trim(Mid(MsgReadData, 1, MsgStr - 1)) = Trim(CStr(MsgNo)) Then
				MsgComment = Mid(MsgReadData, MsgStr + 1, Len(MsgReadData))
				Exit Do
			End If
		Loop 
		FP.Close()
		' A nonzero length counts as True, so a missing code or whitespace-only text yields "".
		If Len(Trim(MsgComment)) Then
			GetMsgFile = MsgComment
		Else
			GetMsgFile = ""
		End If
	End Function
	
	Sub Set_ErrMsg()
		
		If Msg_Code = 0 Then
			Exit Sub
		End If
		
		Msg_Desc = GetMsgDesc(Msg_Code)
		' Shows the code before the text, for example "10002 : " followed by the message.
		MsgBox(VB6.Format(Msg_Code, "####0") & " : " & Msg_Desc, MsgBoxStyle.Exclamation)
	End Sub
	
	' メッセージ制御ＳＢルーチン
	Sub Set_VbErrMsg()
		
		'２００８／５／２２  エラーメッセージ設定不足
		CMSTAT.MSG = Trim(GetMsgDesc(10024)) & " = " & Str(Err.Number) & vbCrLf & Trim(GetMsgDesc(10025)) & " = " & Err.Source
		' The labels come from codes 10024, 10025 and 10026, so this must run while Err still
		' holds the error being reported.
		CMSTAT.MSG = CMSTAT.MSG & vbCrLf & Trim(GetMsgDesc(10026)) & vbCrLf & Err.Description
		MsgBox(CMSTAT.MSG, MsgBoxStyle.Critical)
	End Sub
	
	'　OKCANCEL型メッセージボックス表示ルーチン
	Function Set_OKCancelMsg() As Short
		
		Msg_Desc = GetMsgDesc(Msg_Code)
		Set_OKCancelMsg = MsgBox(Msg_Desc, MsgBoxStyle.OkCancel + MsgBoxStyle.Information)
	End Function
	
	' ＯＫ型メッセージボックス表示ルーチン
	Function Set_OKMsg() As Short
		
		Msg_Desc = GetMsgDesc(Msg_Code)
		Set_OKMsg = MsgBox(Msg_Desc, MsgBoxStyle.OkOnly + MsgBoxStyle.Information)
	End Function
	
	'UPGRADE_NOTE: PRA_MsgDesc は更新されない場合があります。'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6B35FFD2-A0FB-40ED-B2E1-8C2EC09CC223"' をクリックしてください。
	Sub Show_ErrMsg(ByRef PRA_MsgDesc As String)
		
		MsgBox(PRA_MsgDesc, MsgBoxStyle.Exclamation)
		
	End Sub
	
	'UPGRADE_NOTE: PRA_MsgDesc は更新されない場合があります。'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6B35FFD2-A0FB-40ED-B2E1-8C2EC09CC223"' をクリックしてください。
	Function Show_OKCancelMsg(ByRef PRA_MsgDesc As String) As Short
		Show_OKCancelMsg = MsgBox(PRA_MsgDesc, MsgBoxStyle.OkCancel + MsgBoxStyle.Information)
	End Function
	
	' ワーニングメッセージボックス表示ルーチン
	Function Set_Warning() As Short
		Dim WrnMsgDesc As String
		
		WrnMsgDesc = ""
		' Joins the text for Msg_Code and message 10004 on separate lines.
		WrnMsgDesc = WrnMsgDesc & GetMsgDesc(Msg_Code)
		WrnMsgDesc = WrnMsgDesc & vbCrLf
		WrnMsgDesc = WrnMsgDesc & GetMsgDesc(10004)
		
		' DefaultButton2 makes No the default button, and the MsgBox result for Yes or No is
		' returned.
		Set_Warning = MsgBox(WrnMsgDesc, MsgBoxStyle.YesNo + MsgBoxStyle.Critical + MsgBoxStyle.DefaultButton2)
	End Function
	
	'UPGRADE_NOTE: PRA_MsgDesc は更新されない場合があります。'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6B35FFD2-A0FB-40ED-B2E1-8C2EC09CC223"' をクリックしてください。
	Function Show_Warning(ByRef PRA_MsgDesc As String) As Short
		Show_Warning = MsgBox(PRA_MsgDesc, MsgBoxStyle.YesNo + MsgBoxStyle.Critical + MsgBoxStyle.DefaultButton2)
	End Function
End Module
