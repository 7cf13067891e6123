' Runs a lookup dialog for name codes. On load it captions and centres itself, puts
' PLS008_KubunNo_I into KubunNo, calls PLS008_GetKBNMS and PLS008_GetMeisyoms, and blanks the
' shared PLS008_* return fields. Double-click or Enter on a Meisai row copies its code, name and
' kana into those fields and sets PLS008_Select to "SEL" when the code is not blank; Can or F9
' leave them blank. Every exit closes the form and clears DefInstance.
Imports CASTCommon
Imports Microsoft.VisualBasic.Compatibility
Friend Class PLS00801
	Public Sub New()
		MyBase.New()
		' The form registers itself as default instance only when none exists and either
		' DefInstance is building it or the entry point is declared on this class; a form made
		' with New elsewhere stays unregistered.
		If m_vb6FormDefInstance Is Nothing Then
			If m_InitializingDefInstance Then
				m_vb6FormDefInstance = Me
			Else
				' An exception from the entry-point lookup is swallowed, leaving the form
				' unregistered.
				Try 
					'VB6 の場合、基本的に、定義済みのインスタンスから参照された 
					'フォームについては、初期化は 1 回だけ行われています。 
					'.NET の場合、フォーム参照はすべて定義済みのインスタンスを 
					'参照するようになっているため、Sub New()の中でインスタンスの作成状況を 
					'チェックして未作成の場合には、自分自身を代入するようにしています。 
					'この実装なら、下のコンストラクタ呼び出し後に代入する場合も、コンストラクタ内部で(間接的に)定義済みインスタンスを参照する場合も
					'正しく動くはず 
					'2005/11/08
					If System.Reflection.Assembly.GetExecutingAssembly.EntryPoint.DeclaringType Is Me.GetType Then
						m_vb6FormDefInstance = Me
					End If
				Catch
				End Try
			End If
		End If
		'この呼び出しは、Windows フォーム デザイナで必要です。
		InitializeComponent()
	End Sub
	Public Shared Property DefInstance() As PLS00801
		Get
			' A null or disposed instance is replaced. The flag set around New makes the
			' constructor store itself before InitializeComponent runs, so DefInstance read during
			' construction returns this object.
			If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
				m_InitializingDefInstance = True
				m_vb6FormDefInstance = New PLS00801()
				m_InitializingDefInstance = False
			End If
			DefInstance = m_vb6FormDefInstance
		End Get
		Set(ByVal value As PLS00801)
			m_vb6FormDefInstance = Value
		End Set
	End Property
	Private Shared m_vb6FormDefInstance As PLS00801
	Private Shared m_InitializingDefInstance As Boolean
	'=========================================================================
	' ﾊﾟｯｹｰｼﾞｺｰﾄﾞ:PLS008
	' ﾊﾟｰﾂ 名称 :名称情報検索モジュール
	' 流用ﾓｼﾞｭｰﾙ:
	' 機能      :名称情報検索
	' 呼出元ﾓｼﾞｭｰﾙ:名称区分IME入力以外ならどこでも
	' ﾊﾟﾗﾒｰﾀ    (ﾃﾞｰﾀ名  IN/OUT 形式 有効範囲    内容)
	' 起動時No.(PLS008_KubunNo_I
	' 復帰時No.(PLS008_KubunNo_O)
	' 備考      :
	'       ＭＯＤ:2001/07/27
	'  :000068
	'=========================================================================

	
	Private Sub Can_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Can.Click
		
		' The return fields keep the blanks Load gave them, so PLS008_Select stays three spaces
		' and the caller sees no choice.
		Me.Close()
		PLS00801.DefInstance = Nothing
		
	End Sub
	
	Private Sub PLS00801_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		'== キー処理 ======================
		Select Case KeyCode
			' F9 cancels exactly like Can.
			Case System.Windows.Forms.Keys.F9
				
				Me.Close()
				PLS00801.DefInstance = Nothing
				
		End Select
		
	End Sub
	
	Private Sub PLS00801_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
		CMSTAT.Set_TextBox(Me)
		SetAtr_PLS00801() '---- Add 2001/12/08
		'変数初期化
		'位置の設定
		PLS00801.DefInstance.Left = VB6.TwipsToPixelsX((VB6.PixelsToTwipsX(Screen.PrimaryScreen.Bounds.Width) - VB6.PixelsToTwipsX(PLS00801.DefInstance.Width)) / 2)
		PLS00801.DefInstance.Top = VB6.TwipsToPixelsY((VB6.PixelsToTwipsY(Screen.PrimaryScreen.Bounds.Height) - VB6.PixelsToTwipsY(PLS00801.DefInstance.Height)) / 2)
		'起動No.の設定
		PLS00801.DefInstance.KubunNo.Text = PLS008_KubunNo_I
		'区分マスタの取得
		PLS008_GetKBNMS()
		'名称下位マスタの取得
		PLS008_GetMeisyoms()
		'復帰値の初期化
		PLS008_KubunNo_O = Space(6)
		PLS008_KubunName_O = Space(16) 
		PLS008_KubunKana_O = Space(16)
		PLS008_Select = Space(3)
		PLS008_Invalid = Space(3)
        'Column Clickのために追加
        'インスタンス実態化
        PLS00801_Cmp = New Comp()
	End Sub
	
	''' <summary>
	''' Loads the captions of the form, Can and the three column headers from PLS00801.txt, as
	''' SetAtr_DelChgReason does for frmDelChgReason; a font changes only where the entry names one.
	''' </summary>
	Private Sub SetAtr_PLS00801()
		Dim stWORK As String = ""
		Dim FontName As String = ""
		Dim FontSize As Short
		Dim FontBold As Short
		Dim FileName As String = "PLS00801.txt"

		' Only the form and Can take fonts from the file; the three C_NAME_* entries below get
		' text only.
		For Each Ctl As System.Windows.Forms.Control In New System.Windows.Forms.Control() {Me, Can}
			GET_DSPSTR.GETDSPSTR(Ctl.Name, stWORK, FontName, FontSize, FontBold, FileName)
			Ctl.Text = stWORK
			If Len(FontName) > 0 Then
				Ctl.Font = VB6.FontChangeName(Ctl.Font, FontName)
				Ctl.Font = VB6.FontChangeSize(Ctl.Font, FontSize)
			End If
		Next
		GET_DSPSTR.GETDSPSTR("C_NAME_CD", stWORK, FontName, FontSize, FontBold, FileName)
		C_NAME_CD.Text = stWORK
		GET_DSPSTR.GETDSPSTR("C_NAME_DESC", stWORK, FontName, FontSize, FontBold, FileName)
		C_NAME_DESC.Text = stWORK
		GET_DSPSTR.GETDSPSTR("C_NAME_KANA", stWORK, FontName, FontSize, FontBold, FileName)
		C_NAME_KANA.Text = stWORK
	End Sub
	
	''' <summary>
	''' Needs PLS00801_Cmp from Load. Clicking the sorted column flips ASC/DESC; another column
	''' becomes the key, ascending. E.g. column 1 twice sorts ascending then descending.
	''' </summary>
	Private Sub Meisai_ColumnClick(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ColumnClickEventArgs) Handles Meisai.ColumnClick
		
        'ソートパターンの入れ替え
        If PLS00801_Cmp.getIndexItem = eventArgs.Column Then
            If PLS00801_Cmp.GetSortPattern = "ASC" Then
                PLS00801_Cmp.SetSortPattern("DESC")
            Else
                PLS00801_Cmp.SetSortPattern("ASC")
            End If
            '  PLS00801_Cmp.GetSortPatternは文字列

        Else
            PLS00801_Cmp.ColumnIndexItem(eventArgs.Column)
            PLS00801_Cmp.SetSortPattern("ASC")
        End If

        '並び替えの実行
        DefInstance.Meisai.ListViewItemSorter = PLS00801_Cmp
        DefInstance.Meisai.Sort()
    End Sub
	
	''' <summary>
	''' Uses only the first selected row, and reads SubItems(2), so each row needs two sub-items. A
	''' row whose code trims empty still fills name and kana but leaves PLS008_Select blank.
	''' </summary>
	Private Sub Meisai_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Meisai.DoubleClick
		
		'引数の設定
		'Listview Count = 0 の場合
        If DefInstance.Meisai.Items.Count = 0 Then
            'ADD 2002.2.22
            '件数が０件なら終了
            Exit Sub
        End If
		
		'Listview項目が未選択の場合
        If DefInstance.Meisai.SelectedItems.Count = 0 Then
            Exit Sub
        End If
		
		'ダブルクリック後の処理
		'復帰値の設定
        PLS008_KubunNo_O = DefInstance.Meisai.SelectedItems.Item(0).Text
        PLS008_KubunName_O = DefInstance.Meisai.SelectedItems.Item(0).SubItems(1).Text
        PLS008_KubunKana_O = DefInstance.Meisai.SelectedItems.Item(0).SubItems(2).Text
		
		'コードの入力ありの場合
		If Len(Trim(PLS008_KubunNo_O)) <> 0 Then
			PLS008_Select = "SEL"
		End If
		'画面をアンロードする
		Me.Close()
		PLS00801.DefInstance = Nothing
		
	End Sub
	
	''' <summary>
	''' Enter repeats the Meisai_DoubleClick logic; change both together.
	''' </summary>
	Private Sub Meisai_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Meisai.KeyPress
		'== キー処理 ======================
		Select Case eventArgs.KeyChar
			Case ControlChars.Cr
				'Listview Count = 0 の場合
                If DefInstance.Meisai.Items.Count = 0 Then
                    'ADD 2002.2.22
                    Exit Sub
                End If
				
				'Listview項目が未選択の場合
                If DefInstance.Meisai.SelectedItems.Count = 0 Then
                    Exit Sub
                End If
				
				'復帰値の設定
                PLS008_KubunNo_O = DefInstance.Meisai.SelectedItems.Item(0).Text
                PLS008_KubunName_O = DefInstance.Meisai.SelectedItems.Item(0).SubItems(1).Text
                PLS008_KubunKana_O = DefInstance.Meisai.SelectedItems.Item(0).SubItems(2).Text
				
				'コードの入力ありの場合
				If Len(Trim(PLS008_KubunNo_O)) <> 0 Then
					PLS008_Select = "SEL"
				End If
				
				'画面をアンロードする
				Me.Close()
				PLS00801.DefInstance = Nothing
				
				
		End Select
	End Sub

    Private Sub KubunName_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles KubunName.Click

    End Sub
End Class
