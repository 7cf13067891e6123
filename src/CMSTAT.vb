' Shared helpers and global state for Windows Forms screens: disabling controls, moving focus and
' text selection, limiting text box input, switching the wait cursor and filling a status bar,
' plus helpers that turn user search text into SQL LIKE or equality fragments. CHK_MAXLength
' strips ', & and % from a text box and trims it to MaxLength counted in bytes of the system
' default encoding through LenB. It raises MaxLengthFlg while it writes Text back, so a call made
' during that write returns at once. ADD_SQL escapes LIKE special characters and maps * and ?
' through FCHG_String. ADD_BLUR_SQL returns an always-true condition for blank input.
Option Strict Off
Option Explicit On 
Friend Module CMSTAT
	'    標準モジュール名：CMSTAT
	'    機能       : 　各種、共通定数、変数宣言
	'
	'Sheet Control Part
	'#############################################################################################################################################################
	'Sheet
    Public FmlaText As String ' Formula Text
    Public LocText As String ' LOT No Format Text
    Public strUserName As String
	
	'Job Control Part
	'#############################################################################################################################################################
	'Job Control
    Public ERRORSTAT As Short
    Public ReturnErrTrap As Short
    Public MB_RETURN As Short
    Public MSG As String
    Public w_Form As Object
	
	'Job Control Part(End)
	'#############################################################################################################################################################
    Public Nat_Lang_Cls As String
    Public Sav_AP_CTRL_CLS As String
    Public FontTable(5, 5) As String

    ' Return codes of the database reads (GetMEISYOMS): 0 is success, any other is a failure.
    Public Const DB_NORMAL As Integer = 0
    Public Const DB_EOF As Integer = 1
    Public Const DB_ERR As Integer = 9

    Private Const EM_LIMITTEXT As Integer = &HC5
    ''' <summary>
    ''' Used only by Set_TextBox to send EM_LIMITTEXT, whose wParam is the character limit; the
    ''' handle is passed as a 32-bit Integer.
    ''' </summary>
    Private Declare Function SendMessage Lib "user32.dll" Alias "SendMessageA" (ByVal hwnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
	
	''' <summary>
	''' Visits only the form's direct Controls collection; types outside the list, such as Panel or
	''' Label, keep their state, so controls inside a Panel stay enabled, while children of a
	''' disabled GroupBox or TabControl become unusable through their container.
	''' </summary>
	Public Sub Set_False(ByRef Frm As System.Windows.Forms.Form)
		'''
		'''    機能      :   ディセーブル
		'''    返送値    :   なし
		'''    機能説明  :   各コントロールに対し Disable をセットする
		'''
		'''    備考      :   Call Set_False( Frm1 )
		'''               :       frm1 .. disableにするfrom
        Dim AControl As System.Windows.Forms.Control
		
		' Any error stops the loop, and Err.Clear hides it from the caller, leaving later controls
		' untouched.
		On Error GoTo Err_Renamed
	    For Each AControl In Frm.Controls
            Select Case True
                Case TypeOf AControl Is System.Windows.Forms.TextBox
                    AControl.Enabled = False
                Case TypeOf AControl Is System.Windows.Forms.Button
                    AControl.Enabled = False
                Case TypeOf AControl Is System.Windows.Forms.CheckBox
                    AControl.Enabled = False
                Case TypeOf AControl Is System.Windows.Forms.RadioButton
                    AControl.Enabled = False
                Case TypeOf AControl Is System.Windows.Forms.GroupBox
                    AControl.Enabled = False
                Case TypeOf AControl Is System.Windows.Forms.ListBox
                    AControl.Enabled = False
                Case TypeOf AControl Is System.Windows.Forms.ComboBox
                    AControl.Enabled = False
                Case TypeOf AControl Is System.Windows.Forms.HScrollBar
                    AControl.Enabled = False
                Case TypeOf AControl Is System.Windows.Forms.VScrollBar
                    AControl.Enabled = False
                Case TypeOf AControl Is System.Windows.Forms.ListView
                    AControl.Enabled = False
                Case TypeOf AControl Is System.Windows.Forms.TabControl
                    AControl.Enabled = False
                Case TypeOf AControl Is System.Windows.Forms.TreeView
                    AControl.Enabled = False
            End Select
        Next AControl

Exit_Set_False:
        Exit Sub

Err_Renamed:
        Err.Clear()
        Resume Exit_Set_False
	End Sub
	
    ''' <summary>
    ''' Late-bound: prm_Form must expose StatusBar1 with at least four panels. Panel 2 takes the
    ''' message and springs to fill the free width, panel 0 shows today's date and panel 1 the user
    ''' name.
    ''' </summary>
    Public Sub StatusBar1MsgPut(ByRef prm_Form As Object, ByVal prm_Message As String)
        'システム名・ログオンＩＤ・運用時間の表示
        With prm_Form.StatusBar1
            .Panels.Item(2).Text = prm_Message
            .Panels.Item(2).AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
            .Panels.Item(2).BorderStyle = System.Windows.Forms.StatusBarPanelBorderStyle.Sunken
            .Panels.Item(0).Text = Today
            .Panels.Item(0).AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
            .Panels.Item(1).Text = SBFrmChgReason.PRONESUserName
            .Panels.Item(1).AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
            .ShowPanels = True

            ' Panel 3 is left as it is when its trimmed text starts with "V"; otherwise PRONESVer
            ' and a space are put in front of its current text.
            If Mid(Trim(.Panels(3).Text), 1, 1) = "V" Then
            Else
                .Panels(3).Text = SBFrmChgReason.PRONESVer & " " & .Panels(3).Text
            End If
        End With
    End Sub
	
    ''' <summary>
    ''' Gives focus only to a control that is already Enabled; a TextBox also gets its whole text
    ''' selected first, and other types are ignored. Late-bound errors are swallowed.
    ''' </summary>
    Public Sub Set_Cur(ByRef Ctl As Object)
        '''
        '''    機能説明  ：指定したコントロールをEnableにする
        '''
        '''    IN        ：Ctl 　対象コントロール
        '''
        On Error GoTo Err_Renamed
        With Ctl
            If .Enabled Then
                Select Case True
                    Case TypeOf Ctl Is System.Windows.Forms.TextBox
                        .SelectionStart = 0
                        .SelectionLength = Len(.Text)
                        .Focus()
                    Case TypeOf Ctl Is System.Windows.Forms.Button
                        .Focus()
                    Case TypeOf Ctl Is System.Windows.Forms.CheckBox
                        .Focus()
                    Case TypeOf Ctl Is System.Windows.Forms.RadioButton
                        .Focus()
                    Case TypeOf Ctl Is System.Windows.Forms.ListView
                        .Focus()
                End Select
            End If
        End With

Exit_Set_Cur:
        Exit Sub

Err_Renamed:
        Err.Clear()
        Resume Exit_Set_Cur
	End Sub
	
	''' <summary>
	''' Selects the whole text of a TextBox without moving focus; any other control is left alone.
	''' </summary>
	Public Sub Set_Sel(ByRef ctl As Object)
		On Error GoTo Err_Renamed
		
		With ctl
            Select Case True
                Case TypeOf ctl Is System.Windows.Forms.TextBox
                    .SelectionStart = 0
                    .SelectionLength = Len(.Text)
            End Select
        End With

Exit_Set_Sel:
        Exit Sub

Err_Renamed:
        Err.Clear()
        Resume Exit_Set_Sel
	End Sub
	
	''' <summary>
	''' Applies each TextBox's own MaxLength as the native EM_LIMITTEXT limit, for direct children
	''' of the form only; the return code is not checked.
	''' </summary>
	Public Sub Set_TextBox(ByRef Frm As System.Windows.Forms.Form)
		'''
		'''    機能      : 入力長さセット
		'''    機能説明  : テキストボックスに入力長をセットする
		'''
		'''    IN        : Frm1     Ｆｏｒｍ
		'''
		Dim Obj1 As Object
		Dim RtnCode As Integer
        For Each Obj1 In Frm.Controls
            If TypeOf Obj1 Is System.Windows.Forms.TextBox Then
                RtnCode = SendMessage(Obj1.Handle.ToInt32, EM_LIMITTEXT, Obj1.MAXLENGTH, 0)
            End If
        Next Obj1
		
	End Sub
	
	Public Sub Mouse_ON()
		'''
		'''    機能      ： マウス状態　ON
		'''    機能説明  ： マウス状態の処理中カーソルをセットする
		'''
		
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
	End Sub
	
	Public Sub Mouse_OFF()
		'''
		'''    機能      ： マウス状態　OFF
		'''    機能説明  ： マウス状態のカーソルをセットする
		'''
		
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
	End Sub
	
    ''' <summary>
    ''' True only while CHK_MAXLength assigns checkTextBox.Text, so a nested call made during that
    ''' assignment returns the stripped text without trimming again.
    ''' </summary>
    Public MaxLengthFlg As Boolean = False

    Public Function CHK_MAXLength(ByVal checkTextBox As System.Windows.Forms.TextBox) As String
        Dim workText As String

        Dim Length As Integer
        Dim cursolP As Integer
        Dim limitedText As String
        Dim workLeft As Integer

        Dim workLen As Integer
        Dim middleText As String

        ' Stripping happens before the flag check, so even the nested call returns text without ',
        ' & or %.
        workText = OmmitAbandonChar(checkTextBox.Text)

        '禁則文字を付加した時にフィードバックしてくるため
        '地味ぃーに重いＣＰＵです。
        If MaxLengthFlg = True Then
            CHK_MAXLength = workText
            Exit Function
        End If

        cursolP = checkTextBox.SelectionStart
        Length = 0
        limitedText = ""

        ' A MaxLength of 0 means no limit here: the stripped text is kept whole.
        If checkTextBox.MaxLength = 0 Then
            limitedText = workText
        Else
            ' Length is in bytes, so MaxLength works as a byte limit; where the default encoding
            ' gives full-width characters two bytes, "abあい" counts 6.
            Length = LenB(workText)
            workLen = Len(workText)
            If checkTextBox.MaxLength < Length Then
                ' Blank text or a caret at the start drops only the last character, whatever the
                ' excess, and puts the caret at the new end.
                If Len(Trim(workText)) = 0 Or cursolP = 0 Then
                    limitedText = Mid(workText, 1, workLen - 1)
                    cursolP = workLen - 1
                ElseIf cursolP = workLen Then
                    workLeft = Length - checkTextBox.MaxLength
                    limitedText = workText
                    Do While workLeft > 0
                        middleText = Mid(limitedText, cursolP, 1)
                        limitedText = Microsoft.VisualBasic.Left(limitedText, cursolP - 1)
                        workLeft = workLeft - LenB(middleText)
                        cursolP = cursolP - 1
                    Loop
                Else
                    ' Caret in the middle: characters just before the caret are removed one by
                    ' one, moving it left. MaxLength 3, "abXc", caret 3: excess 1, "X" removed,
                    ' giving "abc" with caret 2.
                    workLeft = Length - checkTextBox.MaxLength
                    limitedText = workText
                    Do While workLeft > 0
                        middleText = Mid(limitedText, cursolP, 1)
                        limitedText = Left(limitedText, cursolP - 1) & Mid(limitedText, cursolP + 1, Len(workText))
                        workLeft = workLeft - LenB(middleText)
                        cursolP = cursolP - 1
                    Loop
                End If
            Else
                limitedText = workText
            End If
        End If

        CHK_MAXLength = limitedText

        ' The flag is raised around the write-back so the nested call is cheap, and the caret is
        ' then put where the removed characters were.
        If cursolP >= 0 Then
            MaxLengthFlg = True
            checkTextBox.Text = limitedText
            MaxLengthFlg = False
            checkTextBox.SelectionStart = cursolP
        End If

	End Function
	
	'２バイトコードを２として数え、バイト長を返す
	'V2.08 Upd
    Public Function LenB(ByVal checkText As String) As Integer
        ' Get the encoding.
        Dim DefaultEncoding As System.Text.Encoding = System.Text.Encoding.Default

        ' Count the bytes of the string in that encoding.
        LenB = DefaultEncoding.GetByteCount(checkText)
    End Function

    ''' <summary>
    ''' Focuses the enabled direct child with the lowest TabIndex below 100; on a tie the first one
    ''' found keeps it, and if none is below 100 nothing gets focus.
    ''' </summary>
    Public Sub MinTabIndexFocus(ByVal Frm1 As System.Windows.Forms.Form)

        Dim WorkControl As System.Windows.Forms.Control
        Dim Ctl As System.Windows.Forms.Control

        Dim minTab As Integer

        Ctl = Nothing
        minTab = 100
        For Each WorkControl In Frm1.Controls
            With WorkControl
                If .Enabled = True Then
                    If .TabIndex < minTab Then
                        Ctl = WorkControl
                        minTab = .TabIndex
                    End If
                End If
            End With
        Next WorkControl
        If Not Ctl Is Nothing Then
            Ctl.Focus()
        End If

    End Sub

    '''
    '''    関数名      ： IsAll9
    '''    機能         ： 全て９でうめている項目かのチェック
    '''    返送値     ： True:全て９でうめている False：それ以外
    '''
    '''    IN            ： ＫindOfItem・・・項目の種別
    '''               ： inText・・・比較する文字列
    '''
    Public Function IsAll9(ByVal KindOfItem As Integer, ByVal inText As String) As Boolean

        ' The result depends only on inText: True for exactly ten or exactly eight "9" characters,
        ' compared without trimming.
        IsAll9 = False

        If inText = "9999999999" Then
            IsAll9 = True
        ElseIf inText = "99999999" Then
            IsAll9 = True
        End If
        

    End Function
    '２バイト禁則文字の追加
    'sqlの特殊文字禁則後を追加
    '例　SQL_000_*_000_0000_00_00
    '在庫集計　RUN_SS% → RUN_SS\%　とエスケープを追加しないと全件表示になってしまう
    'Sqlのエスケープ文字列は"\"
    'like文でワイルドカードは必ずある前提
    '禁則文字に"\"は使わない
    'V2.08 Add
    '禁則文字を取り除く
    Private Function OmmitAbandonChar(ByVal wStr As String) As String
        Dim I As Integer
        Dim tmpStr As String = ""

        ' Copies every character except single quote, ampersand and percent, so "a%b&c" becomes
        ' "abc"; empty input gives an empty string.
        For I = 1 To Len(wStr)
            Select Case Mid(wStr, I, 1)
                Case "'", "&", "%"
                Case Else
                    tmpStr = tmpStr & Mid(wStr, I, 1)
            End Select
        Next I

        OmmitAbandonChar = tmpStr
    End Function

    Public Function ADD_SQL(ByVal wkString As String) As String
        Dim wkInt As Integer
        Dim tmpString As String
        Dim workString As String

        ADD_SQL = ""

        'Check updated 2004/09/01
        tmpString = ""
        ' Each _, % and \ gets a backslash in front so it matches literally under escape '\'; this
        ' runs before wildcard mapping, so % and _ made from * and ? stay unescaped.
        For wkInt = 1 To Len(wkString)
            workString = Mid(wkString, wkInt, 1)

            'Check updated 2004/09/01
            If workString = "_" Or workString = "%" Or workString = "\" Then tmpString = tmpString & "\"
            tmpString = tmpString & workString

        Next wkInt

        'ワイルドカードを%に変換
        '末尾に%をつける
        If InStr(tmpString, "*") = 0 And InStr(tmpString, "?") = 0 Then
            ' With no * or ? the trimmed text gets a trailing %, making a prefix match: "RUN_SS"
            ' becomes LIKE 'RUN\_SS%' escape '\'.
            workString = Trim(tmpString) & "%"
        Else
            ' With wildcards, * becomes % and ? becomes _, with no trailing %: "A*B?" becomes LIKE
            ' 'A%B_'.
            workString = Trim(tmpString)
            workString = FCHG_String(workString, "*", "%")
            workString = FCHG_String(workString, "?", "_")
        End If

        ' Quotes are doubled last, after escaping, so the text stays inside the SQL string
        ' literal.
        ADD_SQL = "LIKE '" & Replace(Trim(workString), "'", "''") & "' escape '\'"
    End Function

    '''
    '''    機能      : 文字列置換
    '''    機能説明  : 文字列置換する
    '''
    '''    IN        : ParaStr   : 入力文字列
    '''                ParaSch   : 検索文字列
    '''                ParaChg   : 変換文字列
    '''
    '''    OUT       : FCHG_String : 関数値：編集後文字列
    '''
    '''    備考      : ParaSch = "" の時は、入力文字列を返却する
    '''
    Public Function FCHG_String(ByRef ParaStr As String, ByRef ParaSch As String, ByRef ParaChg As String) As String
        ' Positions are Short, so inputs longer than 32767 characters raise an overflow.
        Dim StartPosition As Short
        Dim Pos As Short
        Dim SchLen As Short
        Dim ParaStrlen As Short
        Dim WkParaChg As String
        Dim WkParaSch As String

        FCHG_String = ParaStr

        StartPosition = 1
        Pos = 0

        Dim ParaStrWk As String
        ParaStrWk = ParaStr

        Dim SetString As String
        SetString = ""

        ' Search and replacement are trimmed, so an all-space search returns the input unchanged
        ' and an all-space replacement removes the matches.
        WkParaSch = Trim(ParaSch)
        WkParaChg = Trim(ParaChg)

        ParaStrlen = Len(ParaStrWk)

        SchLen = Len(WkParaSch)

        ' An empty search returns ParaStr as assigned above.
        If SchLen = 0 Then
            Exit Function

        End If

        Do
            ' Scanning restarts after each match, so inserted replacement text is never searched
            ' again.
            Pos = InStr(StartPosition, ParaStrWk, WkParaSch)

            If Pos = 0 Then
                ' When no match is left, the rest is appended and the loop ends.
                ' FCHG_String("a*b*","*","%") matches at 2 and 4, giving "a%b%", then appends the
                ' empty rest from position 5.
                SetString = SetString & Mid(ParaStrWk, StartPosition, ParaStrlen - StartPosition + 1)

            Else
                SetString = SetString & Mid(ParaStrWk, StartPosition, Pos - StartPosition)
                SetString = SetString & WkParaChg
                StartPosition = Pos + SchLen

            End If
        Loop While Pos <> 0

        FCHG_String = SetString

    End Function

    ''' <summary>
    ''' DBNull, Nothing or blank input all give a single space; any other value is returned
    ''' converted to String.
    ''' </summary>
    Public Function FcChk_Nothing(ByVal inStr As Object) As String
        If IsDBNull(inStr) Then
            FcChk_Nothing = Space(1)
        ElseIf IsNothing(inStr) Then
            FcChk_Nothing = Space(1)
        ElseIf Trim(inStr) = "" Then
            FcChk_Nothing = Space(1)
        Else
            FcChk_Nothing = inStr
        End If

    End Function

    '''''' <summary>
    '''''' 対象文字列(inString)が"*"又はスペースのみの場合
    '''''' 常に真となる条件を返す
    '''''' それ以外はWHERE文に変換
    '''''' </summary>
    '''''' <param name="inDBFieldName">DBフィールド名</param>
    '''''' <param name="inString">対象文字列</param>
    '''''' <returns>変換文字列</returns>
    Public Function ADD_BLUR_SQL(ByVal inDBFieldName As String, ByVal inString As String) As String
        Dim strArr(4) As String

        ' Empty input or input of only spaces and * gives a condition comparing a literal to
        ' itself, so the WHERE clause keeps every row.
        If Len(Trim(inString.Replace("*", " "))) = 0 Then
            Return "'CMSTAT_NOUSE' = 'CMSTAT_NOUSE'"
        Else
            ' With a *, the trimmed field is matched with LIKE, * mapped to % and quotes doubled;
            ' there is no escape clause, so _ and % typed by the user act as wildcards. Field NAME
            ' and "AB*" give "TRIM(NAME) LIKE 'AB%' ".
            If InStr(inString, "*") <> 0 Then
                strArr(0) = "TRIM("
                strArr(1) = inDBFieldName
                strArr(2) = ") LIKE '"
                strArr(3) = Replace(Replace(inString, "*", "%"), "'", "''")
                strArr(4) = "' "

                Return (String.Concat(strArr))
            Else
                ' Without *, an exact equality on the untrimmed field: NAME and "AB" give
                ' "NAME='AB' ". The field name is inserted as given.
                Return inDBFieldName & "='" & Replace(inString, "'", "''") & "' "
            End If
        End If

    End Function


End Module
