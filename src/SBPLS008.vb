' Loads master data for the class code chosen on the PLS008 form into the PLS00801 form: the names
' under that class from T_DESC_MS go into the Meisai list, and the class description from T_CLS_MS
' goes into KubunName. Both routines use the Oracle connection and dynasets held in
' SBFrmChgReason, reset its INV_FLG to three spaces, and set it to "INV" when nothing is found or
' an error occurs.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Module SBPLS008
	
	Public Sub PLS008_GetMeisyoms()
		
		'**********************************************************************
		'*    機能  ： 名称マスタから区分に対する名称の読込み                 *
		'*                                                                    *
		'*    備考  ： 区分は PLS008 フォームより                             *
		'*                                                                    *
		'**********************************************************************
		
		On Error GoTo Err_PLS008_GetMeisyoms
		
		Dim Sp_MeiSyoClmCnt As Short
		Dim i As Short
		Dim Buf_CbSyuBt() As Object
		Dim itmX As System.Windows.Forms.ListViewItem

		' The list is cleared first, so an empty or failed lookup leaves no rows from an earlier
		' class.
		PLS00801.DefInstance.Meisai.Items.Clear()

		SBFrmChgReason.INV_FLG = Space(3)

		' Single quotes in the code are doubled, so A'B becomes 'A''B' in the SQL literal.
		SBFrmChgReason.EmpQuery = "select * from T_DESC_MS where I_CLS_CD = '" & Replace(DFPLS008.PLS008_KubunNo_I, "'", "''") & "' order by I_CLS_CD, I_NAME_CD"
		
		SBFrmChgReason.MeisyomsDynaset = SBFrmChgReason.OraDatabase.DbCreateDynaset(SBFrmChgReason.EmpQuery, SBFrmChgReason.ORADYN_NO_BLANKSTRIP)
		
		Sp_MeiSyoClmCnt = SBFrmChgReason.MeisyomsDynaset.Fields.Count
		ReDim Buf_CbSyuBt(Sp_MeiSyoClmCnt - 1)
		' The field objects are cached once here, and the loop below reads their Value for each
		' record.
		For i = 0 To Sp_MeiSyoClmCnt - 1
			Buf_CbSyuBt(i) = SBFrmChgReason.MeisyomsDynaset.Fields(i)
		Next 
		
		SBFrmChgReason.MeisyomsDynaset.DbMoveFirst()
		
		' An empty result sets both INV_FLG and PLS008_Invalid; the error handler sets only
		' INV_FLG.
		If SBFrmChgReason.MeisyomsDynaset.EOF = True Then
			SBFrmChgReason.INV_FLG = "INV"
			DFPLS008.PLS008_Invalid = "INV"
			Exit Sub
		End If
		
		DFPLS008.PLS00801_Cmp = New Comp
		' With no sorter, rows keep the query's order by I_CLS_CD, I_NAME_CD.
		PLS00801.DefInstance.Meisai.ListViewItemSorter = Nothing
		DFPLS008.PLS008_Invalid = Space(3)
		
		Do While Not SBFrmChgReason.MeisyomsDynaset.EOF
			' Columns 1 to 3 of the select * row become the item text and its two subitems, so
			' they follow the table's column order.
			itmX = PLS00801.DefInstance.Meisai.Items.Add(Buf_CbSyuBt(1).Value)
			itmX.SubItems.Add(Buf_CbSyuBt(2).Value)
			itmX.SubItems.Add(Buf_CbSyuBt(3).Value)
			
			SBFrmChgReason.MeisyomsDynaset.MoveNext()
		Loop 
		
		If PLS00801.DefInstance.Meisai.Items.Count > 0 Then
			PLS00801.DefInstance.Meisai.Items.Item(0).Selected = True
		End If
		
		On Error GoTo 0
		Exit Sub
		
Err_PLS008_GetMeisyoms: 
		' On any runtime error, rows already added stay in the list.
		FCMsgMS.Set_VbErrMsg()
		Err().Clear()
		On Error GoTo 0
		SBFrmChgReason.INV_FLG = "INV"
		Exit Sub
		
	End Sub
	
	Public Sub PLS008_GetKBNMS()
		
		'**********************************************************************
		'*    機能  ： 名称マスタから区分の読込み                             *
		'*                                                                    *
		'*    備考  ： 区分は PLS008 フォームより                             *
		'*                                                                    *
		'**********************************************************************
		
		On Error GoTo Err_PLS008_GetKBNMS
		
		SBFrmChgReason.INV_FLG = Space(3)
		SBFrmChgReason.EmpQuery = "select * from T_CLS_MS where I_CLS_CD = '" & Replace(DFPLS008.PLS008_KubunNo_I, "'", "''") & "'"
		
		SBFrmChgReason.KbnmsDynaset = SBFrmChgReason.OraDatabase.DbCreateDynaset(SBFrmChgReason.EmpQuery, SBFrmChgReason.ORADYN_NO_BLANKSTRIP)
		
		SBFrmChgReason.KbnmsDynaset.DbMoveFirst()
		
		' A missing class sets only INV_FLG and leaves KubunName unchanged.
		If SBFrmChgReason.KbnmsDynaset.EOF = True Then
			SBFrmChgReason.INV_FLG = "INV"
			Exit Sub
		End If
		
		PLS00801.DefInstance.KubunName.Text = SBFrmChgReason.KbnmsDynaset.Fields("I_CLS_DESC").Value
		
		On Error GoTo 0
		Exit Sub
		
Err_PLS008_GetKBNMS: 
		FCMsgMS.Set_VbErrMsg()
		Err().Clear()
		On Error GoTo 0
		SBFrmChgReason.INV_FLG = "INV"
		Exit Sub
		
	End Sub
End Module
