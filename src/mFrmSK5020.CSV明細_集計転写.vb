' Builds a CSV export line by line and sends every line through FncCSV_Write to gobjCommDB.
' fncCSV_Write_Item turns each row of gdtbMain into one detail line, looking up the department,
' maker, product, season, colour and size names as it goes. FncCSV_Total_Write and
' FncCSV_Kousei_Write each add one line over seven categories, so gdecUkeiS, gdecSoriS, gdecUkeiT
' and gdecSoriT must be filled before they are called. The three subdtbData_To_dtb routines pass
' every row of gFrm集計明細.gudtOutTable_1 to subRowData_Syori_Sub, each with its own code.
Option Strict Off
Option Explicit On

Partial Public Class mFrmSK5020
	Inherits System.Windows.Forms.Form
	
	'========================================================================================
	'　処理名：明細データ出力処理
	'
	'　機能　：
	'
	'　備考　：
	'
	'　引数　：
	'　戻値　： True  = 正常終了
	'　　　　： False = 異常終了
	'
	'========================================================================================
	Private Function fncCSV_Write_Item() As Boolean
		
		Dim Ctr As Integer
		Dim WK_Row As Integer
		
		Dim WK_Data As DataRow
		
		Dim strWork As String
		
		Dim WK_bln As Boolean
		
		' With zero rows the loop below is skipped and the function returns True without writing
		' anything.
		WK_Row = gdtbMain.Rows.Count
		
		Ctr = 0
		
		With gFrmプリント範囲
			
			'///// プログレスカウンタセット
			.CntFP.mcntFPintPbar(0) = WK_Row - 1
			' Element 0 holds the last row index as the bar maximum and element 1 the current
			' index. Because element 1 is set to Ctr before drawing, the last row shows WK_Row -
			' 1, equal to the maximum.
			.CntFP.mcntFPintPbar(1) = 0
			
			' Stays True unless a write fails, which ends the loop at once through Exit_er.
			WK_bln = True
			
			For Ctr = 0 To WK_Row - 1
				
				'＆＋１する
				.CntFP.mcntFPintPbar(1) = Ctr
				
				'///// 描画
				.CntFP.cntsubFP_Disp(enumFPMsg_Type.ZZ_PBAR)
				
				' Every field below is read through CInt, so a DBNull or non-numeric value in any
				' used column throws here; this function does not catch it.
				WK_Data = gdtbMain.Rows(Ctr)
				
				strWork = ""
				
				' A value of 1 puts the department block first; any other value puts the maker and
				' product block first. Both branches write the same seven fields, so every column
				' from the price onward stays in the same place.
				If gintRbn3_Type = 1 Then
					
					'// 標準
					
					'￥￥￥ 部門		
					strWork = strWork & Format(CInt(WK_Data("BUMON_M")), "#0") & ","
					strWork = strWork & Format(CInt(WK_Data("BUMON_S")), "#0") & ","
					
					strWork = strWork & fncBumon_Nm_Get(CInt(WK_Data("BUMON_M")), CInt(WK_Data("BUMON_S"))) & ","
					
					'￥￥￥ メーカー
					strWork = strWork & Format(CInt(WK_Data("MAKER")), "#0") & ","
					
					strWork = strWork & fncmaker_Nm_Get(CInt(WK_Data("MAKER"))) & ","
					
					'￥￥￥ 品番
					strWork = strWork & CStr(WK_Data("HINBAN")) & ","
					
					' Must run before any read of gobjHinban.mudtHINBAN(0). The product name here,
					' and later the price and mintKIKAKCD2, all come from that element. The lookup
					' uses the trimmed HINBAN, while the line above writes it untrimmed.
					Call SubHINBAN_Get(CInt(WK_Data("MAKER")), CStr(WK_Data("HINBAN")).Trim)
					
					strWork = strWork & gobjHinban.mudtHINBAN(0).mstrHINBAN_Nm & ","
					
				Else
					
					'// メーカー
					
					'￥￥￥ メーカー
					strWork = strWork & Format(CInt(WK_Data("MAKER")), "#0") & ","
					
					strWork = strWork & fncmaker_Nm_Get(CInt(WK_Data("MAKER"))) & ","
					
					'￥￥￥ 品番
					strWork = strWork & CStr(WK_Data("HINBAN")) & ","
					
					' Same lookup as in the other branch, and it must likewise come before the
					' gobjHinban reads that follow.
					Call SubHINBAN_Get(CInt(WK_Data("MAKER")), CStr(WK_Data("HINBAN")).Trim)
					
					strWork = strWork & gobjHinban.mudtHINBAN(0).mstrHINBAN_Nm & ","
					
					'￥￥￥ 部門		
					strWork = strWork & Format(CInt(WK_Data("BUMON_M")), "#0") & ","
					strWork = strWork & Format(CInt(WK_Data("BUMON_S")), "#0") & ","
					
					strWork = strWork & fncBumon_Nm_Get(CInt(WK_Data("BUMON_M")), CInt(WK_Data("BUMON_S"))) & ","
					
				End If
				
				'￥￥￥ 定価		
				strWork = strWork & Format(gobjHinban.mudtHINBAN(0).mdecUKIN, "#0") & ","
				
				'￥￥￥ 季節	
				strWork = strWork & fncKIKAK_Nm_Get(CInt(WK_Data("BUMON_M")), 2, gobjHinban.mudtHINBAN(0).mintKIKAKCD2) & ","
				
				'￥￥￥ 総入数	
				strWork = strWork & Format(CInt(WK_Data("MKOSU")), "#0") & ","
				
				'￥￥￥ 個数
				strWork = strWork & Format(CInt(WK_Data("KOSU")), "#0") & ","
				
				'￥￥￥ 売上合計
				strWork = strWork & Format(CInt(WK_Data("URKEI")), "#0") & ","
				
				'￥￥￥ Ｄ合計
				strWork = strWork & Format(CInt(WK_Data("DKEI")), "#0") & ","
				
				'￥￥￥ 売単価
				If (CInt(WK_Data("URKEI")) = 0) Or (CInt(WK_Data("DKEI")) = 0) Then
					' If either total is zero the field is written as 0, so a row with sales but
					' DKEI = 0 shows 0, not 100.
					strWork = strWork & "0" & ","
				Else
					' Computes (URKEI - DKEI) / URKEI * 100. "/" yields a Double and "#0" rounds
					' it to a whole number; for example, 1000 and 700 give 30, and 3000 and 1000
					' give 66.67, written as 67.
					strWork = strWork & Format(((CInt(WK_Data("URKEI")) - CInt(WK_Data("DKEI"))) / CInt(WK_Data("URKEI")) * 100), "#0") & ","
				End If
				
				'￥￥￥ 在庫合計
				strWork = strWork & Format(CInt(WK_Data("ZKOSU")), "#0") & ","
				
				'￥￥￥ 色ｺｰﾄﾞ		
				'￥￥￥ 色名		
				'￥￥￥ ｻｲｽﾞｺｰﾄﾞ	
				'￥￥￥ ｻｲｽﾞ名	
				'￥￥￥ 初回入数	
				'￥￥￥ 売上個数
				'￥￥￥ 消化率
				'￥￥￥ 在庫個数
				
				strWork = strWork & Format(CInt(WK_Data("COLO01")), "#0") & ","			'色名Ｃ
				' Slots 01 to 10 each write eight fields: colour code and name, size code and
				' name, MKOSU, UKOSU, rate and ZKOSU. With the fifteen fields before them, a line
				' has 95 fields, each followed by a comma, so every line ends in a comma.
				strWork = strWork & fncColor_Nm_Get(CInt(WK_Data("COLO01"))) & ","		'色名称
				
				strWork = strWork & Format(CInt(WK_Data("SIZE01")), "#0") & ","			'サイズコード
				strWork = strWork & fncSize_Nm_Get(CInt(WK_Data("SIZE01"))) & ","		'サイズ名称
				
				strWork = strWork & Format(CInt(WK_Data("MKOSU01")), "#0") & ","			'初回入数
				strWork = strWork & Format(CInt(WK_Data("UKOSU01")), "#0") & ","			'売上個数
				
				'消化率	
				If (CInt(WK_Data("MKOSU01")) = 0) Or (CInt(WK_Data("UKOSU01")) = 0) Then
					' A zero in either count writes 0 rather than dividing.
					strWork = strWork & "0" & ","
				Else
					' Sell-through is UKOSU / MKOSU * 100, rounded; 6 of 8 gives 75. It can pass
					' 100, so 5 of 4 gives 125.
					strWork = strWork & Format((CInt(WK_Data("UKOSU01")) / CInt(WK_Data("MKOSU01")) * 100), "#0") & ","
				End If
				
				strWork = strWork & Format(CInt(WK_Data("ZKOSU01")), "#0") & ","			'在庫個数
				
				' Slots 02 to 10 repeat slot 01 with only the column suffix changed. A change to
				' one slot's layout has to be made in all ten to keep the columns aligned.
				strWork = strWork & Format(CInt(WK_Data("COLO02")), "#0") & ","			'色名Ｃ
				strWork = strWork & fncColor_Nm_Get(CInt(WK_Data("COLO02"))) & ","		'色名称
				
				strWork = strWork & Format(CInt(WK_Data("SIZE02")), "#0") & ","			'サイズコード
				strWork = strWork & fncSize_Nm_Get(CInt(WK_Data("SIZE02"))) & ","		'サイズ名称
				
				strWork = strWork & Format(CInt(WK_Data("MKOSU02")), "#0") & ","			'初回入数
				strWork = strWork & Format(CInt(WK_Data("UKOSU02")), "#0") & ","			'売上個数
				'消化率	
				If (CInt(WK_Data("MKOSU02")) = 0) Or (CInt(WK_Data("UKOSU02")) = 0) Then
					strWork = strWork & "0" & ","
				Else
					strWork = strWork & Format((CInt(WK_Data("UKOSU02")) / CInt(WK_Data("MKOSU02")) * 100), "#0") & ","
				End If
				
				strWork = strWork & Format(CInt(WK_Data("ZKOSU02")), "#0") & ","			'在庫個数
				
				strWork = strWork & Format(CInt(WK_Data("COLO03")), "#0") & ","			'色名Ｃ
				strWork = strWork & fncColor_Nm_Get(CInt(WK_Data("COLO03"))) & ","		'色名称
				
				strWork = strWork & Format(CInt(WK_Data("SIZE03")), "#0") & ","			'サイズコード
				strWork = strWork & fncSize_Nm_Get(CInt(WK_Data("SIZE03"))) & ","		'サイズ名称
				
				strWork = strWork & Format(CInt(WK_Data("MKOSU03")), "#0") & ","			'初回入数
				strWork = strWork & Format(CInt(WK_Data("UKOSU03")), "#0") & ","			'売上個数
				'消化率	
				If (CInt(WK_Data("MKOSU03")) = 0) Or (CInt(WK_Data("UKOSU03")) = 0) Then
					strWork = strWork & "0" & ","
				Else
					strWork = strWork & Format((CInt(WK_Data("UKOSU03")) / CInt(WK_Data("MKOSU03")) * 100), "#0") & ","
				End If
				
				strWork = strWork & Format(CInt(WK_Data("ZKOSU03")), "#0") & ","			'在庫個数
				
				strWork = strWork & Format(CInt(WK_Data("COLO04")), "#0") & ","			'色名Ｃ
				strWork = strWork & fncColor_Nm_Get(CInt(WK_Data("COLO04"))) & ","		'色名称
				
				strWork = strWork & Format(CInt(WK_Data("SIZE04")), "#0") & ","			'サイズコード
				strWork = strWork & fncSize_Nm_Get(CInt(WK_Data("SIZE04"))) & ","		'サイズ名称
				
				strWork = strWork & Format(CInt(WK_Data("MKOSU04")), "#0") & ","			'初回入数
				strWork = strWork & Format(CInt(WK_Data("UKOSU04")), "#0") & ","			'売上個数
				'消化率	
				If (CInt(WK_Data("MKOSU04")) = 0) Or (CInt(WK_Data("UKOSU04")) = 0) Then
					strWork = strWork & "0" & ","
				Else
					strWork = strWork & Format((CInt(WK_Data("UKOSU04")) / CInt(WK_Data("MKOSU04")) * 100), "#0") & ","
				End If
				
				strWork = strWork & Format(CInt(WK_Data("ZKOSU04")), "#0") & ","			'在庫個数
				
				strWork = strWork & Format(CInt(WK_Data("COLO05")), "#0") & ","			'色名Ｃ
				strWork = strWork & fncColor_Nm_Get(CInt(WK_Data("COLO05"))) & ","		'色名称
				
				strWork = strWork & Format(CInt(WK_Data("SIZE05")), "#0") & ","			'サイズコード
				strWork = strWork & fncSize_Nm_Get(CInt(WK_Data("SIZE05"))) & ","		'サイズ名称
				
				strWork = strWork & Format(CInt(WK_Data("MKOSU05")), "#0") & ","			'初回入数
				strWork = strWork & Format(CInt(WK_Data("UKOSU05")), "#0") & ","			'売上個数
				'消化率	
				If (CInt(WK_Data("MKOSU05")) = 0) Or (CInt(WK_Data("UKOSU05")) = 0) Then
					strWork = strWork & "0" & ","
				Else
					strWork = strWork & Format((CInt(WK_Data("UKOSU05")) / CInt(WK_Data("MKOSU05")) * 100), "#0") & ","
				End If
				
				strWork = strWork & Format(CInt(WK_Data("ZKOSU05")), "#0") & ","			'在庫個数
				
				strWork = strWork & Format(CInt(WK_Data("COLO06")), "#0") & ","			'色名Ｃ
				strWork = strWork & fncColor_Nm_Get(CInt(WK_Data("COLO06"))) & ","		'色名称
				
				strWork = strWork & Format(CInt(WK_Data("SIZE06")), "#0") & ","			'サイズコード
				strWork = strWork & fncSize_Nm_Get(CInt(WK_Data("SIZE06"))) & ","		'サイズ名称
				
				strWork = strWork & Format(CInt(WK_Data("MKOSU06")), "#0") & ","			'初回入数
				strWork = strWork & Format(CInt(WK_Data("UKOSU06")), "#0") & ","			'売上個数
				'消化率	
				If (CInt(WK_Data("MKOSU06")) = 0) Or (CInt(WK_Data("UKOSU06")) = 0) Then
					strWork = strWork & "0" & ","
				Else
					strWork = strWork & Format((CInt(WK_Data("UKOSU06")) / CInt(WK_Data("MKOSU06")) * 100), "#0") & ","
				End If
				
				strWork = strWork & Format(CInt(WK_Data("ZKOSU06")), "#0") & ","			'在庫個数
				
				strWork = strWork & Format(CInt(WK_Data("COLO07")), "#0") & ","			'色名Ｃ
				strWork = strWork & fncColor_Nm_Get(CInt(WK_Data("COLO07"))) & ","		'色名称
				
				strWork = strWork & Format(CInt(WK_Data("SIZE07")), "#0") & ","			'サイズコード
				strWork = strWork & fncSize_Nm_Get(CInt(WK_Data("SIZE07"))) & ","		'サイズ名称
				
				strWork = strWork & Format(CInt(WK_Data("MKOSU07")), "#0") & ","			'初回入数
				strWork = strWork & Format(CInt(WK_Data("UKOSU07")), "#0") & ","			'売上個数
				'消化率	
				If (CInt(WK_Data("MKOSU07")) = 0) Or (CInt(WK_Data("UKOSU07")) = 0) Then
					strWork = strWork & "0" & ","
				Else
					strWork = strWork & Format((CInt(WK_Data("UKOSU07")) / CInt(WK_Data("MKOSU07")) * 100), "#0") & ","
				End If
				
				strWork = strWork & Format(CInt(WK_Data("ZKOSU07")), "#0") & ","			'在庫個数
				
				strWork = strWork & Format(CInt(WK_Data("COLO08")), "#0") & ","			'色名Ｃ
				strWork = strWork & fncColor_Nm_Get(CInt(WK_Data("COLO08"))) & ","		'色名称
				
				strWork = strWork & Format(CInt(WK_Data("SIZE08")), "#0") & ","			'サイズコード
				strWork = strWork & fncSize_Nm_Get(CInt(WK_Data("SIZE08"))) & ","		'サイズ名称
				
				strWork = strWork & Format(CInt(WK_Data("MKOSU08")), "#0") & ","			'初回入数
				strWork = strWork & Format(CInt(WK_Data("UKOSU08")), "#0") & ","			'売上個数
				
				'消化率	
				If (CInt(WK_Data("MKOSU08")) = 0) Or (CInt(WK_Data("UKOSU08")) = 0) Then
					strWork = strWork & "0" & ","
				Else
					strWork = strWork & Format((CInt(WK_Data("UKOSU08")) / CInt(WK_Data("MKOSU08")) * 100), "#0") & ","
				End If
				
				strWork = strWork & Format(CInt(WK_Data("ZKOSU08")), "#0") & ","			'在庫個数
				
				strWork = strWork & Format(CInt(WK_Data("COLO09")), "#0") & ","			'色名Ｃ
				strWork = strWork & fncColor_Nm_Get(CInt(WK_Data("COLO09"))) & ","		'色名称
				
				strWork = strWork & Format(CInt(WK_Data("SIZE09")), "#0") & ","			'サイズコード
				strWork = strWork & fncSize_Nm_Get(CInt(WK_Data("SIZE09"))) & ","		'サイズ名称
				
				strWork = strWork & Format(CInt(WK_Data("MKOSU09")), "#0") & ","			'初回入数
				strWork = strWork & Format(CInt(WK_Data("UKOSU09")), "#0") & ","			'売上個数
				'消化率	
				If (CInt(WK_Data("MKOSU09")) = 0) Or (CInt(WK_Data("UKOSU09")) = 0) Then
					strWork = strWork & "0" & ","
				Else
					strWork = strWork & Format((CInt(WK_Data("UKOSU09")) / CInt(WK_Data("MKOSU09")) * 100), "#0") & ","
				End If
				
				strWork = strWork & Format(CInt(WK_Data("ZKOSU09")), "#0") & ","			'在庫個数
				
				strWork = strWork & Format(CInt(WK_Data("COLO10")), "#0") & ","			'色名Ｃ
				strWork = strWork & fncColor_Nm_Get(CInt(WK_Data("COLO10"))) & ","		'色名称
				
				strWork = strWork & Format(CInt(WK_Data("SIZE10")), "#0") & ","			'サイズコード
				strWork = strWork & fncSize_Nm_Get(CInt(WK_Data("SIZE10"))) & ","		'サイズ名称
				
				strWork = strWork & Format(CInt(WK_Data("MKOSU10")), "#0") & ","			'初回入数
				strWork = strWork & Format(CInt(WK_Data("UKOSU10")), "#0") & ","			'売上個数
				'消化率	
				If (CInt(WK_Data("MKOSU10")) = 0) Or (CInt(WK_Data("UKOSU10")) = 0) Then
					strWork = strWork & "0" & ","
				Else
					strWork = strWork & Format((CInt(WK_Data("UKOSU10")) / CInt(WK_Data("MKOSU10")) * 100), "#0") & ","
				End If
				
				strWork = strWork & Format(CInt(WK_Data("ZKOSU10")), "#0") & ","			'在庫個数
				
				' On failure the loop stops at this row. Rows before it have already been handed
				' to FncCSV_Write, and the function returns False.
				If FncCSV_Write(strWork) = False Then
					WK_bln = False : GoTo Exit_er
				End If
				
			Next 
			
		End With
		
		
Exit_pr: 
		
		' Reached only by falling out of the loop, so WK_bln is True here.
		fncCSV_Write_Item = WK_bln : GoTo PrExit
		
Exit_er: 
		
		fncCSV_Write_Item = False : GoTo PrExit
		
PrExit: 
		
		'===========================================================================================
		
		Exit Function
	End Function
	
	''' <summary>
	''' Writes a single totals line: an empty first field, the label, then fourteen values as sales
	''' and D pairs for indexes 0 to 6. "#0" rounds each Decimal to a whole number.
	''' </summary>
	Private Function FncCSV_Total_Write() As Boolean
		
        ' Defaults to True; only a failed write changes it.
        FncCSV_Total_Write = True
		
		
		Dim strWork As String
		
		strWork = ""
		' The leading empty field places the label in the second column.
		strWork = strWork & ","
		strWork = strWork & "ＴＴＬ,"
		'￥￥￥ 売上合計  素材付属用	
        strWork = strWork & Format(gdecUkeiS(0), "#0") & ","
		'￥￥￥ Ｄ合計	
		strWork = strWork & Format(gdecSoriS(0), "#0") & ","
		'￥￥￥ 売上合計  生地用	
		strWork = strWork & Format(gdecUkeiS(1), "#0") & ","
		'￥￥￥ Ｄ合計	
		strWork = strWork & Format(gdecSoriS(1), "#0") & ","
		'￥￥￥ 売上合計	
		strWork = strWork & Format(gdecUkeiS(2), "#0") & ","
		'￥￥￥ Ｄ合計	
		strWork = strWork & Format(gdecSoriS(2), "#0") & ","
		'￥￥￥ 売上合計  銀座用	
		strWork = strWork & Format(gdecUkeiS(3), "#0") & ","
		'￥￥￥ Ｄ合計	
		strWork = strWork & Format(gdecSoriS(3), "#0") & ","
		'￥￥￥ 売上合計  素材レース用	
		strWork = strWork & Format(gdecUkeiS(4), "#0") & ","
		'￥￥￥ Ｄ合計	
		strWork = strWork & Format(gdecSoriS(4), "#0") & ","
		'￥￥￥ 売上合計  ベビー用	
		strWork = strWork & Format(gdecUkeiS(5), "#0") & ","
		'￥￥￥ Ｄ合計	
		strWork = strWork & Format(gdecSoriS(5), "#0") & ","
		'￥￥￥ 売上合計  ベビー用	
		strWork = strWork & Format(gdecUkeiS(6), "#0") & ","
		'￥￥￥ Ｄ合計	
		strWork = strWork & Format(gdecSoriS(6), "#0") & ","
		
		' A failed write returns False; the message has already been shown inside FncCSV_Write.
		If FncCSV_Write(strWork) = False Then
			FncCSV_Total_Write = False : GoTo Exit_er
		End If
		
Exit_pr: 
		
		Exit Function
		
Exit_er: 
		
        FncCSV_Total_Write = False : GoTo PrExit
		
PrExit: 
		
		
		'===========================================================================================
	End Function
	
	''' <summary>
	''' Writes the composition line, giving each category's share of the overall sales and D totals
	''' in the same column order as the totals line.
	''' </summary>
	Private Function FncCSV_Kousei_Write() As Boolean
		
		Dim Ctr As Integer
		
		Dim decWork As Decimal
		
		' Defaults to True; only a failed write changes it.
		FncCSV_Kousei_Write = True
		
		Dim strWork As String
		
		strWork = ""
		strWork = strWork & ","
		strWork = strWork & "構成比,"
		' For each index 0 to 6, writes a sales share then a D share. For example, gdecUkeiS(2) =
		' 250 with gdecUkeiT = 1000 writes "25.00".
		For Ctr = 0 To 6
			'￥￥￥ 売上合計	
            If (gdecUkeiS(Ctr) = 0) Or (gdecUkeiT = 0) Then
				' The zero check matters because Decimal division by zero throws
				' DivideByZeroException; a zero part or a zero total writes "0.00".
				decWork = 0
			Else
                decWork = gdecUkeiS(Ctr) / gdecUkeiT * 100
			End If
			strWork = strWork & Format(decWork, "0.00") & ","
			'￥￥￥ Ｄ合計	
            If (gdecSoriS(Ctr) = 0) Or (gdecSoriT = 0) Then
				' Same guard for the D totals.
				decWork = 0
			Else
                decWork = gdecSoriS(Ctr) / gdecSoriT * 100
			End If
			strWork = strWork & Format(decWork, "0.00") & ","
		Next 
		
		' A failed write returns False with the message already shown.
		If FncCSV_Write(strWork) = False Then
			FncCSV_Kousei_Write = False : GoTo Exit_er
		End If
		
Exit_pr: 
		
		Exit Function
		
Exit_er: 
		
        FncCSV_Kousei_Write = False : GoTo PrExit
		
PrExit: 
		
		
		'===========================================================================================
	End Function
	
	''' <summary>
	''' Every line written by this file passes through here. The text goes to pfcCSV_Write_Item
	''' together with gstrPGMID and True.
	''' </summary>
	Private Function FncCSV_Write(ByVal strData As String) As Boolean
		
        FncCSV_Write = True
		
		If (gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strData) = False) Then
			With gobjCommDB
				' The message box appears only when message 20, 20 is found. The result is False
				' either way, so callers stop even when no message was shown.
				If (.FncGET_MSG(20, 20) = True) Then
					Call MsgBox(.mstrMsg_1)
				End If
				FncCSV_Write = False : GoTo Exit_er
			End With
		End If
		
Exit_pr: 
		
		Exit Function
		
Exit_er: 
		
		
PrExit: 
		
		'===========================================================================================
	End Function
	
	''' <summary>
	''' Visits every row of gudtOutTable_1 in order and passes it with code 0. The URIAGE and ZENKAI
	''' routines below are the same except that they pass 1 and 2. An empty table does nothing.
	''' </summary>
	Private Sub subdtbData_To_dtbsub_ZAIKO()
		
		Dim Rtn As Integer
		Dim rowcount As Integer
		
		With gFrm集計明細
			
			'///// 行数カウント、転写
			rowcount = .gudtOutTable_1.Rows.Count
			
			' Rows are passed by reference, in table order, and nothing is written from here.
			For Rtn = 0 To rowcount - 1
				
				'>>>> 在庫集計
				Call subRowData_Syori_Sub(0, .gudtOutTable_1.Rows(Rtn))
				
			Next 
			
		End With
	End Sub
	
	Private Sub subdtbData_To_dtbSUB_URIAGE()
		
		Dim Rtn As Integer
		Dim rowcount As Integer
		
		With gFrm集計明細
			
			'///// 行数カウント、転写
			rowcount = .gudtOutTable_1.Rows.Count
			
			For Rtn = 0 To rowcount - 1
				
				' Code 1 is the only difference from the ZAIKO routine above.
				Call subRowData_Syori_Sub(1, .gudtOutTable_1.Rows(Rtn))
				
			Next 
			
		End With
	End Sub
	
	Private Sub subdtbData_To_dtbSUB_ZENKAI()
		
		Dim Rtn As Integer
		Dim rowcount As Integer
		
		With gFrm集計明細
			
			'///// 行数カウント、転写
			rowcount = .gudtOutTable_1.Rows.Count
			
			For Rtn = 0 To rowcount - 1
				
				' Code 2 is the only difference from the ZAIKO routine above.
				Call subRowData_Syori_Sub(2, .gudtOutTable_1.Rows(Rtn))
				
			Next 
			
		End With
		
	End Sub
End Class
