' A dialog that asks for a reason code and free-text detail and writes them as one row to
' T_CHG_REASON_AUDIT. On load it reads the user's display language into User_Lang, then applies
' the captions and fonts from DelChgReason.txt. The reason code can be typed and confirmed with
' Enter, or picked from the PLS00801 list with the help button or F5; every path checks the code
' against division "632" through CHK_Reason. The close box is refused, so the form ends only
' through Me.Dispose, after a confirmed cancel or a successful insert from OK.
Option Strict Off
Option Explicit On
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6.Support
Public Class frmDelChgReason
	Inherits System.Windows.Forms.Form
	'==============================================================================
	'   ﾌｧｲﾙ名  : DELCHGREASON.FRM
	'   機能     : 本体（マスター更新画面)よりReasonを取得し当画面に表示する。
	'            : リーズンマスタより入力されたリーズンの詳細を表示する。
	'   備考(大) : ReasonMas を共通部品化した。
	'   備考(小) :
	'
	'------------------------------------------------------------------------------
	'------------------------------------------------------------------------------
	'   作成日  : 2001.08.02
	'------------------------------------------------------------------------------
	' 2008/09/05 [AV0371]
	'------------------------------------------------------------------------------

	Private Sub frmDelChgReason_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

		'Closingイベントを拒否する
		e.Cancel = True

	End Sub

	''' <summary>
	''' User_Lang has to be set before anything asks GetMsgDesc for text, because GetMsgDesc picks
	''' the message language from it.
	''' </summary>
	Private Sub frmDelChgReason_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		
		'ユーザー言語コードを格納
		User_Lang = GetUserLang(PRONESUserName)
		
		'画面に属性を入れる
		SetAtr_DelChgReason()
		
		' カーソルの設定
		I_REASON.Focus()

	End Sub

	''' <summary>
	''' Returns the I_DISP_LANG value for the user. It falls back to "JA" when no row is found or
	''' when any exception is raised.
	''' </summary>
	Private Function GetUserLang(ByVal UserID As String) As String
	
		Dim Query As String
		Dim Pro4Dynaset As Object

		Try
			Query = "select I_DISP_LANG from T_ID_CTRL_MS where I_USER_ID = '" & Replace(UserID, "'", "''") & "'"
			Pro4Dynaset = OraDatabase.DbCreateDynaset(Query, ORADYN_DEFAULT)
			
			Pro4Dynaset.DbMoveFirst()
			' The dynaset is released only on the found branch; the EOF branch leaves it to go out
			' of scope.
			If Pro4Dynaset.EOF = True Then
				GetUserLang = "JA"
			Else
				GetUserLang = Pro4Dynaset.Fields("I_DISP_LANG").Value
				Pro4Dynaset = Nothing
			End If
		Catch ex As Exception
			GetUserLang = "JA"
		End Try

	End Function

	''' <summary>
	''' Sets the form caption and each control's text and font from entries in DelChgReason.txt,
	''' looked up by control name. The input boxes also get their starting text from that file. The
	''' empty return value is not used by Load.
	''' </summary>
	Private Function SetAtr_DelChgReason() As Object

		Dim stWORK As String
		Dim ret As Short
		Dim FontName As String
		Dim FontSize As Short
		Dim FontBold As Short
		Dim FileName As String
		
		FileName = "DelChgReason.txt"
		SetAtr_DelChgReason = ""
		
		' The font is changed only when the entry supplies a font name. FontSize is then applied
		' with it, so a size without a name has no effect.
		ret = GET_DSPSTR.GETDSPSTR("DelChgReason", stWORK, FontName, FontSize, FontBold, FileName)
		Me.Text = stWORK
		If Len(FontName) > 0 Then
			Me.Font = VB6.FontChangeName(Me.Font, FontName)
			Me.Font = VB6.FontChangeSize(Me.Font, FontSize)
		End If
		
		ret = GET_DSPSTR.GETDSPSTR("L_REASON", stWORK, FontName, FontSize, FontBold, FileName)
		L_REASON.Text = stWORK
		If Len(FontName) > 0 Then
			L_REASON.Font = VB6.FontChangeName(L_REASON.Font, FontName)
			L_REASON.Font = VB6.FontChangeSize(L_REASON.Font, FontSize)
		End If
		ret = GET_DSPSTR.GETDSPSTR("I_REASON", stWORK, FontName, FontSize, FontBold, FileName)
		I_REASON.Text = stWORK
		If Len(FontName) > 0 Then
			I_REASON.Font = VB6.FontChangeName(I_REASON.Font, FontName)
			I_REASON.Font = VB6.FontChangeSize(I_REASON.Font, FontSize)
		End If
		ret = GET_DSPSTR.GETDSPSTR("H_REASON", stWORK, FontName, FontSize, FontBold, FileName)
		H_REASON.Text = stWORK
		If Len(FontName) > 0 Then
			H_REASON.Font = VB6.FontChangeName(H_REASON.Font, FontName)
			H_REASON.Font = VB6.FontChangeSize(H_REASON.Font, FontSize)
		End If
		ret = GET_DSPSTR.GETDSPSTR("D_REASON", stWORK, FontName, FontSize, FontBold, FileName)
		D_REASON.Text = stWORK
		If Len(FontName) > 0 Then
			D_REASON.Font = VB6.FontChangeName(D_REASON.Font, FontName)
			D_REASON.Font = VB6.FontChangeSize(D_REASON.Font, FontSize)
		End If
		ret = GET_DSPSTR.GETDSPSTR("L_DETAIL", stWORK, FontName, FontSize, FontBold, FileName)
		L_DETAIL.Text = stWORK
		If Len(FontName) > 0 Then
			L_DETAIL.Font = VB6.FontChangeName(L_DETAIL.Font, FontName)
			L_DETAIL.Font = VB6.FontChangeSize(L_DETAIL.Font, FontSize)
		End If
		ret = GET_DSPSTR.GETDSPSTR("I_DETAIL", stWORK, FontName, FontSize, FontBold, FileName)
		I_DETAIL.Text = stWORK
		If Len(FontName) > 0 Then
			I_DETAIL.Font = VB6.FontChangeName(I_DETAIL.Font, FontName)
			I_DETAIL.Font = VB6.FontChangeSize(I_DETAIL.Font, FontSize)
		End If
		ret = GET_DSPSTR.GETDSPSTR("cmdOK", stWORK, FontName, FontSize, FontBold, FileName)
		cmdOK.Text = stWORK
		If Len(FontName) > 0 Then
			cmdOK.Font = VB6.FontChangeName(cmdOK.Font, FontName)
			cmdOK.Font = VB6.FontChangeSize(cmdOK.Font, FontSize)
		End If
		ret = GET_DSPSTR.GETDSPSTR("cmdCancel", stWORK, FontName, FontSize, FontBold, FileName)
		cmdCancel.Text = stWORK
		If Len(FontName) > 0 Then
			cmdCancel.Font = VB6.FontChangeName(cmdCancel.Font, FontName)
			cmdCancel.Font = VB6.FontChangeSize(cmdCancel.Font, FontSize)
		End If
		
		' 必須項目判定
		cmdCancel.Enabled = (RequiredInput = "00")
		
	End Function

	Private Sub H_REASON_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles H_REASON.Click
	
		Call Help_Reason()
	End Sub

	''' <summary>
	''' Opens the division list for "632" as a modal dialog. A selected code and the first 16
	''' characters of its name are copied into the form, and the code is then checked as if it had
	''' been typed.
	''' </summary>
	Public Sub Help_Reason()
		
		Dim WWK_Obj As Object
		
		
		' The list reads this division number on entry, so it must be set before ShowDialog.
		PLS008_KubunNo_I = "632"
		
		PLS00801.DefInstance.ShowDialog()
		
		' Anything other than "SEL" counts as closing the list without a choice, and the fields
		' are left as they were.
		If PLS008_Select = "SEL" Then
			If PLS008_Invalid <> "INV" Then
				
				I_REASON.Text = PLS008_KubunNo_O
				D_REASON.Text = Mid(PLS008_KubunName_O, 1, 16)
			Else
				' When the list reports INV, the division number passed to the list is put in the
				' code box instead of the chosen code.
				I_REASON.Text = DFPLS008.PLS008_KubunNo_I
				D_REASON.Text = Mid(DFPLS008.PLS008_KubunName_O, 1, 16)
			End If
			
			'Reason範囲チェック
			ERRORSTAT = CHK_Reason()
			' CHK_Reason has already shown message 1005 and put the cursor back on I_REASON, so
			' this path returns without moving on to the detail box.
			If ERRORSTAT <> 0 Then
				Call FCMsgMS.Set_ErrMsg()
				Exit Sub
			End If
			
			'カーソルの設定
			WWK_Obj = I_DETAIL
			' The detail box goes through an Object variable to Set_Cur, and the result is
			' assigned back to the same field.
			Call Set_Cur(WWK_Obj)
			I_DETAIL = WWK_Obj
		End If
		
	End Sub

	''' <summary>
	''' Returns 0 when GetMEISYOMS finds the trimmed code under division "632" and reports
	''' DB_NORMAL; the name it finds is then shown. Any other status returns 1, blanks the name with
	''' a single space, shows message 1005 and puts the cursor back on the code.
	''' </summary>
	Public Function CHK_Reason() As Integer
	
		Dim NameDesc As String
		Dim WWK_Obj As Object
		Dim Rtn As Integer
		Dim RC As Integer

		'戻り値初期化
		Rtn = 0

		Call GetMEISYOMS("632", Trim(I_REASON.Text), NameDesc, RC)
		If RC <> DB_NORMAL Then
			Rtn = 1
			D_REASON.Text = " "
			FCMsgMS.Msg_Code = 1005
			Call FCMsgMS.Set_ErrMsg()
			WWK_Obj = I_REASON
			Call Set_Cur(WWK_Obj)
			I_REASON = WWK_Obj
		Else
			D_REASON.Text = NameDesc
		End If
		CHK_Reason = Rtn
		
	End Function

	''' <summary>
	''' Fetches a message's text in the user's language from T_MSG_MS. If the table has no row for
	''' it, the text comes from FCMsgMS.GetMsgFile instead.
	''' </summary>
	Public Function GetMsgDesc(ByRef PRA_MsgCode As Single) As Object
	
		Dim I_LANGUAGE_CLS As String
		Dim CharacterSet As String

		' The language code becomes I_LANGUAGE_CLS. For example, "KO" gives "04", and a code not
		' in the list, or an empty one, gives the Japanese "00".
		Select Case User_Lang
			Case "JA"
				I_LANGUAGE_CLS = "00"
				CharacterSet = "JA16SJIS"
			Case "US"
				I_LANGUAGE_CLS = "01"
				CharacterSet = "WE8MSWIN1252"
			Case "CN"
				I_LANGUAGE_CLS = "02"
				CharacterSet = "ZHS16GBK"
			Case "TW"
				I_LANGUAGE_CLS = "03"
				CharacterSet = "ZHT16MSWIN950"
			Case "KO"
				I_LANGUAGE_CLS = "04"
				CharacterSet = "KO16MSWIN949"
			Case "TH"
				I_LANGUAGE_CLS = "05"
				CharacterSet = "TH8TISASCII"
			Case Else
				I_LANGUAGE_CLS = "00"
				CharacterSet = "JA16SJIS"
		End Select

		EmpQuery = "select * from T_MSG_MS "
		EmpQuery = EmpQuery & " where I_MSG_NO = " & PRA_MsgCode
		EmpQuery = EmpQuery & " and I_LANGUAGE_CLS = '" & I_LANGUAGE_CLS & "'"
		
		' The previous COM dynaset held by FCMsgMS is released before it is replaced, so repeated
		' calls do not pile up open result sets.
		If Not IsNothing(FCMsgMS.MsgmsDynaset) Then
			System.Runtime.InteropServices.Marshal.ReleaseComObject(FCMsgMS.MsgmsDynaset)
		End If
		
		FCMsgMS.MsgmsDynaset = Nothing
		
		FCMsgMS.MsgmsDynaset = OraDatabase.DbCreateDynaset(EmpQuery, ORADYN_NO_BLANKSTRIP)
		
		FCMsgMS.MsgmsDynaset.DbMoveFirst()
		
		If FCMsgMS.MsgmsDynaset.EOF = True Then
			GetMsgDesc = FCMsgMS.GetMsgFile(PRA_MsgCode, User_Lang)
		Else
			GetMsgDesc = FCMsgMS.MsgmsDynaset.Fields("I_MSG").Value
		End If

		FCMsgMS.MsgmsDynaset = Nothing
		
	End Function

	''' <summary>
	''' SetAtr enables this button only when RequiredInput is "00". Confirming with message 51110
	''' closes the form and writes no audit row.
	''' </summary>
	Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
	
        If MsgBox(GetMsgDesc(51110), MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.Yes Then
			Me.Dispose()
        End If
	End Sub

	''' <summary>
	''' F5 in the code box opens the same list as the help button.
	''' </summary>
	Private Sub I_REASON_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles I_REASON.KeyDown
		
		Dim KeyCode As Short = e.KeyCode
		
		Select Case KeyCode
			Case System.Windows.Forms.Keys.F5
				Call Help_Reason()
		End Select
	End Sub

	Private Sub I_REASON_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles I_REASON.KeyPress
		
		Dim KeyAscii As Short = Asc(e.KeyChar)
		Dim WWK_Obj As Object
		
		
		' Enter (13) checks the code. On a failure the cursor stays on the code; otherwise it
		' moves to the detail box.
		If KeyAscii = 13 Then
			
			'Reason範囲チェック
			ERRORSTAT = CHK_Reason()
			If ERRORSTAT <> 0 Then
				
				'カーソルの設定
				WWK_Obj = I_REASON
				Call Set_Cur(WWK_Obj)
				I_REASON = WWK_Obj
			Else
				
				'カーソルの設定
				WWK_Obj = I_DETAIL
				Call Set_Cur(WWK_Obj)
				I_DETAIL = WWK_Obj
			End If
		End If
	End Sub

	''' <summary>
	''' The form closes only when both the check and the insert return 0. Any nonzero result leaves
	''' it open for correction.
	''' </summary>
	Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
		
		'エラーチェック
		If ErrTrap() <> 0 Then
			Exit Sub
		End If
		
		'登録処理
		If PutReason() <> 0 Then
			Exit Sub
		End If
		
		Me.Dispose()
	End Sub

	''' <summary>
	''' Returns 0 when the input may be saved and 8 otherwise.
	''' </summary>
	Private Function ErrTrap() As Integer
		
		Dim rtn As Integer
		Dim WWK_Obj As Object
		
		'戻り値初期化
		rtn = 0
		
		'理由必須入力
		If RequiredInput = "01" And Trim(I_REASON.Text) = "" Then
			' This path reaches ErrTrap_Err by falling through the label, not by GoTo. For
			' example, with RequiredInput "01" and a code of "  ", message 20627 is shown and 8 is
			' returned.
			FCMsgMS.Msg_Code = 20627
			Call FCMsgMS.Set_ErrMsg()
			WWK_Obj = I_REASON
			Call Set_Cur(WWK_Obj)
			I_REASON = WWK_Obj
		Else
			'理由範囲チェック
			If CHK_Reason() <> 0 Then
				GoTo ErrTrap_Err
			End If
			' Skips the line that sets 8, so a valid code returns 0.
			GoTo ErrTrap_Exit
		End If
		
ErrTrap_Err: 
		rtn = 8
		
ErrTrap_Exit: 
		ErrTrap = rtn
	End Function

	''' <summary>
	''' Inserts one audit row with processing class '01'. It returns 0 because the function result
	''' keeps its Integer default on success. Single quotes in every text value are doubled, so
	''' "it's" is stored through the literal 'it''s'.
	''' </summary>
	Private Function PutReason() As Integer
		
		Dim Pto_insert As String
		
		Try
			Pto_insert = "insert into T_CHG_REASON_AUDIT(I_PRCS_CLS,I_TERM_NO,I_TERM_NAME,I_OPERATOR_CD,I_OPERATOR_DESC,I_PRCS_DATE,I_PRCS_TIME,I_PRCS_REASON_CD,I_PRCS_REASON_DESC,I_COM_CODE,I_ENTRY_DATE_TIME,I_UPD_DATE_TIME) values("
			Pto_insert = Pto_insert & "'01',"

			Pto_insert = Pto_insert & "'" & Replace(GetTermNo(PRONESUserName), "'", "''") & "',"
			Pto_insert = Pto_insert & "'" & Replace(System.Net.Dns.GetHostName(), "'", "''") & "',"
			Pto_insert = Pto_insert & "'" & Replace(PRONESUserName, "'", "''") & "',"
			Pto_insert = Pto_insert & "'" & Replace(GetUserName(PRONESUserName), "'", "''") & "',"

			' The date is cut to the day, and the time is kept separately as a six-digit string;
			' 14:05:09 becomes "140509".
			Pto_insert = Pto_insert & "TO_DATE(TO_CHAR(SYSDATE,'YYYYMMDD'),'YYYYMMDD'),"

			Pto_insert = Pto_insert & "TO_CHAR(SYSDATE,'HH24MISS'),"

			Pto_insert = Pto_insert & "'" & Replace(I_REASON.Text, "'", "''") & "',"
			' A blank or all-space detail is stored as a single space instead of an empty literal.
			Pto_insert = Pto_insert & "'" & IIf(Trim(I_DETAIL.Text) = "", " ", Replace(I_DETAIL.Text, "'", "''")) & "',"

			' I_COM_CODE is written as a single space. The entry and update stamps both take the
			' database's SYSDATE.
			Pto_insert = Pto_insert & "' ',SYSDATE,SYSDATE)"
			
			OraDatabase.DbExecuteSQL(Pto_insert)
			
		Catch ex As Exception
			' The error is shown, and the nonzero result keeps the form open.
			MsgBox(ex.Message, MsgBoxStyle.Critical)
			PutReason = 8
		End Try
		
	End Function

	''' <summary>
	''' Looks up the person name linked to the user ID. The outer join with nvl still returns a row
	''' when no person record matches.
	''' </summary>
	Public Function GetUserName(ByVal UserID As String) As String
	
		Dim Query As String
		Dim varyobjectresult As Object
		
		On Error GoTo GetUserName_Err
		
		Query = "SELECT nvl(T_PERSON_MS.I_PERSON_DESC,' ') I_PERSON_DESC "
		Query = Query & " from T_ID_CTRL_MS,T_PERSON_MS "
		Query = Query & " where T_ID_CTRL_MS.I_PERSON_CD = T_PERSON_MS.I_PERSON_CD(+) "
		Query = Query & " and I_USER_ID='" & Replace(UserID, "'", "''") & "'"
		
		varyobjectresult = OraDatabase.DbCreateDynaset(Query, ORADYN_NO_BLANKSTRIP + ORADYN_READONLY)
		
		varyobjectresult.DbMoveFirst()
		' No ID row gives a single space. A matched row whose name came back as ' ' is trimmed to
		' an empty string below.
		If varyobjectresult.EOF = True Then
			GetUserName = " "
			Exit Function
		End If
		
		GetUserName = Trim(varyobjectresult.fields("I_PERSON_DESC").value)
		varyobjectresult = Nothing
		
		On Error GoTo 0
		Exit Function
		
' On any error the message is shown and the function returns with its result unassigned.
GetUserName_Err: 
		If Err.Number = 0 Then
		Else
            MsgBox(Err.Description, MsgBoxStyle.Critical)
		End If
		Err.Clear()
		
		On Error GoTo 0
		Exit Function
	End Function

	''' <summary>
	''' Looks up the terminal number registered for the login ID in T_TERM_MS.
	''' </summary>
	Public Function GetTermNo(ByVal UserID As String) As String
	
		Dim Query As String
		Dim varyobjectresult As Object
		
		On Error GoTo GetTermNo_Err
		
		Query = "SELECT I_TERM_NO "
		Query = Query & " from T_TERM_MS "
		Query = Query & " where I_LOGIN_ID = '" & Replace(UserID, "'", "''") & "'"
		
		varyobjectresult = OraDatabase.DbCreateDynaset(Query, ORADYN_NO_BLANKSTRIP + ORADYN_READONLY)
		
		varyobjectresult.DbMoveFirst()
		If varyobjectresult.EOF = True Then
            ' The number 0 is turned into the string "0" here, because the file runs with Option
            ' Strict Off.
            GetTermNo = 0
			Exit Function
		End If
		
		' The trimmed value is passed through the VB6 format pattern "####".
		GetTermNo = VB6.Format(Trim(varyobjectresult.fields("I_TERM_NO").value), "####")
		
		varyobjectresult = Nothing
		
		On Error GoTo 0
		Exit Function
		
' As in GetUserName, an error shows its description and the result is left unassigned.
GetTermNo_Err: 
		If Err.Number = 0 Then
		Else
            MsgBox(Err.Description, MsgBoxStyle.Critical)
		End If
		Err.Clear()
		
		On Error GoTo 0
		Exit Function
	End Function

End Class
