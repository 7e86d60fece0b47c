' Turns the report screen's print-range entries into filter conditions on the aggregation-detail
' form held in gFrm集計明細. For each axis whose gudt項目Data flag is set, the code reads the From/To
' text boxes on gFrmプリント範囲 and writes blnWhereFlag, lngFrom and lngTo into one gPara基本 slot. Most
' axes get either a contiguous range or a single value. Store, department and supplier can instead
' take an explicit list of picked codes from their selection forms, which the helper routines copy
' into arrays on the same detail form. The detail form must already be assigned to gFrm集計明細 before
' any of these routines run.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports frmMASTER_GET
Imports System.Data.OracleClient
Partial Public Class mFrmSK5020
	
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Each axis is handled by its own independent block, in this pattern. If From is 0 and To is
	''' at or above that axis's maximum code, the whole domain is meant and no filter is written.
	''' Otherwise the filter flag is raised and From/To are stored. The gudt項目Data index and the
	''' gPara基本 slot do not always match (for example, item 12 writes slot 9 and item 9 writes slot
	''' 10), so check both indices when you add or move an axis.
	''' </summary>
	Private Sub sub集計明細_共通項目作成()
		Dim sFrm集計明細 As Frm集計明細.mFrm集計明細 = gFrm集計明細
        '----------------------------------------------------------------------
        '店舗番号
        '----------------------------------------------------------------------
        If gudt項目Data(1).mintFlag <> 0 Then

            ' A range can only be chosen when the configured processing store is the all-stores
            ' code 99999. Any other configured store forces a single-store filter in the Else
            ' branch.
            If gintIni処理店舗 = 99999 Then '全店の場合のみ、プリント範囲指定 対応とする
                'プリント範囲　店舗の場合
                If gudt項目Data(1).mintFlag = 10 Or gudt項目Data(1).mintFlag = 11 Then
                    '範囲値セット
                    Call sub店舗_範囲_To_集計()
                Else

                    ' CLng needs numeric text here; an empty or non-numeric box raises an
                    ' exception and aborts the whole routine. For example, From "0" and To "99999"
                    ' count as all stores, so the store filter is switched off explicitly.
                    If CLng(gFrmプリント範囲.txt店舗From.Text) = 0 And CLng(gFrmプリント範囲.txt店舗To.Text) >= 99999 Then
                        '全てを選択とする
                        sFrm集計明細.gPara基本(3).blnWhereFlag = False
                    Else
                        ' Only this store branch resets blnWhereFlag to False for the full range.
                        ' The other axes just skip the write on a full range, so whatever value
                        ' the slot already holds stays in place.
                        sFrm集計明細.gPara基本(3).blnWhereFlag = True
                        sFrm集計明細.gPara基本(3).lngFrom = CLng(gFrmプリント範囲.txt店舗From.Text)
                        sFrm集計明細.gPara基本(3).lngTo = CLng(gFrmプリント範囲.txt店舗To.Text)
                    End If
                End If
            Else
                ' Here From and To are both the configured store, so only that one store is
                ' aggregated. For example, gintIni処理店舗 = 105 gives lngFrom = lngTo = 105.
                sFrm集計明細.gPara基本(3).blnWhereFlag = True
                sFrm集計明細.gPara基本(3).lngFrom = gintIni処理店舗
                sFrm集計明細.gPara基本(3).lngTo = gintIni処理店舗
            End If
        End If

        '----------------------------------------------------------------------
        '大分類（Flag true Then、From To指定）
        '----------------------------------------------------------------------
        If gudt項目Data(4).mintFlag = 1 Then
            ' Large classification is active only when its flag is exactly 1, unlike the
            ' department or supplier axes, which accept any nonzero flag. Its full-range maximum
            ' is 9999.
            If CLng(gFrmプリント範囲.txt大分類From.Text) = 0 And CLng(gFrmプリント範囲.txt大分類To.Text) >= 9999 Then
                '全てを選択とする
            Else

                sFrm集計明細.gPara基本(4).blnWhereFlag = True
                ' mintToTxtFlag = 1 means the screen offers a To box. With any other value, only
                ' From is used and it is copied into both ends, so From "12" gives the range
                ' 12..12.
                If gudt項目Data(4).mintToTxtFlag = 1 Then
                    sFrm集計明細.gPara基本(4).lngFrom = CLng(gFrmプリント範囲.txt大分類From.Text)
                    sFrm集計明細.gPara基本(4).lngTo = CLng(gFrmプリント範囲.txt大分類To.Text)
                Else
                    sFrm集計明細.gPara基本(4).lngFrom = CLng(gFrmプリント範囲.txt大分類From.Text)
                    sFrm集計明細.gPara基本(4).lngTo = CLng(gFrmプリント範囲.txt大分類From.Text)
                End If
            End If
        End If

        '----------------------------------------------------------------------
        '分類（Flag true Then、From To指定）
        '----------------------------------------------------------------------
        If gudt項目Data(5).mintFlag = 1 Then
            ' Classification follows the same rule as large classification: flag exactly 1, full
            ' range 0..9999, and single value when no To box is shown.
            If CLng(gFrmプリント範囲.txt分類From.Text) = 0 And CLng(gFrmプリント範囲.txt分類To.Text) >= 9999 Then
                '全てを選択とする
            Else

                sFrm集計明細.gPara基本(5).blnWhereFlag = True
                If gudt項目Data(5).mintToTxtFlag = 1 Then
                    sFrm集計明細.gPara基本(5).lngFrom = CLng(gFrmプリント範囲.txt分類From.Text)
                    sFrm集計明細.gPara基本(5).lngTo = CLng(gFrmプリント範囲.txt分類To.Text)
                Else
                    sFrm集計明細.gPara基本(5).lngFrom = CLng(gFrmプリント範囲.txt分類From.Text)
                    sFrm集計明細.gPara基本(5).lngTo = CLng(gFrmプリント範囲.txt分類From.Text)
                End If
            End If
        End If

        '----------------------------------------------------------------------
        '部門（Flag true Then、From To指定）
        '----------------------------------------------------------------------
        If gudt項目Data(6).mintFlag <> 0 Then
            '(I)Flag  1 ,min  1 ,max    ,集計 範囲チェック　
            '(O)Flag  3 ,min  1 ,max    ,範囲指定集計
            '(I)Flag  4 ,min  1 ,max    ,集計 範囲チェック
            '(O)Flag  6 ,min  1 ,max    ,範囲指定集計＆表示　
            If gudt項目Data(6).mintFlag = 10 Or gudt項目Data(6).mintFlag = 11 Then
                '範囲値セット
                Call sub部門_範囲_To_集計()
            Else
                ' Flags 10 and 11 were diverted to the selection-list path above, so every other
                ' nonzero flag reaches this contiguous-range path. The full range for department
                ' is 0 with To at least 9999.
                If CLng(gFrmプリント範囲.txt部門From.Text) = 0 And CLng(gFrmプリント範囲.txt部門To.Text) >= 9999 Then
                    '全てを選択とする
                Else
                    sFrm集計明細.gPara基本(6).blnWhereFlag = True
                    If gudt項目Data(6).mintToTxtFlag = 1 Then
                        sFrm集計明細.gPara基本(6).lngFrom = CLng(gFrmプリント範囲.txt部門From.Text)
                        sFrm集計明細.gPara基本(6).lngTo = CLng(gFrmプリント範囲.txt部門To.Text)
                    Else
                        sFrm集計明細.gPara基本(6).lngFrom = CLng(gFrmプリント範囲.txt部門From.Text)
                        sFrm集計明細.gPara基本(6).lngTo = CLng(gFrmプリント範囲.txt部門From.Text)
                    End If
                End If
            End If

        End If

        '----------------------------------------------------------------------
        '仕入先（Flag true Then、From To指定）
        '----------------------------------------------------------------------
        If gudt項目Data(7).mintFlag <> 0 Then
            '(I)Flag  1 ,min  1 ,max    ,集計 範囲チェック　
            '(O)Flag  3 ,min  1 ,max    ,範囲指定集計
            '(I)Flag  4 ,min  1 ,max    ,集計 範囲チェック
            '(O)Flag  6 ,min  1 ,max    ,範囲指定集計＆表示　
            If gudt項目Data(7).mintFlag = 10 Or gudt項目Data(7).mintFlag = 11 Then
                '範囲値セット
                Call sub仕入先_範囲_To_集計()
            Else
                ' A supplier code counts as all suppliers when To is 999999 or higher. That is two
                ' digits wider than the department and classification limit.
                If CLng(gFrmプリント範囲.txt仕入先From.Text) = 0 And CLng(gFrmプリント範囲.txt仕入先To.Text) >= 999999 Then
                    '全てを選択とする
                Else

                    sFrm集計明細.gPara基本(7).blnWhereFlag = True
                    If gudt項目Data(7).mintToTxtFlag = 1 Then
                        sFrm集計明細.gPara基本(7).lngFrom = CLng(gFrmプリント範囲.txt仕入先From.Text)
                        sFrm集計明細.gPara基本(7).lngTo = CLng(gFrmプリント範囲.txt仕入先To.Text)
                    Else
                        sFrm集計明細.gPara基本(7).lngFrom = CLng(gFrmプリント範囲.txt仕入先From.Text)
                        sFrm集計明細.gPara基本(7).lngTo = CLng(gFrmプリント範囲.txt仕入先From.Text)
                    End If
                End If

            End If
        End If

        '----------------------------------------------------------------------
        'メーカー（Flag true Then、From To指定）
        '----------------------------------------------------------------------
        If gudt項目Data(8).mintFlag <> 0 Then
            '(I)Flag  1 ,min  1 ,max    ,集計 範囲チェック　
            '(O)Flag  3 ,min  1 ,max    ,範囲指定集計
            '(I)Flag  4 ,min  1 ,max    ,集計 範囲チェック
            '(O)Flag  6 ,min  1 ,max    ,範囲指定集計＆表示　
            If gudt項目Data(8).mintFlag = 10 Or gudt項目Data(8).mintFlag = 11 Then
                '範囲値セット
                Call subメーカー_範囲_To_集計()
            Else
                ' The maker code uses a nine-digit maximum, so From 0 with To 999999999 means
                ' every maker and leaves slot 8 unfiltered.
                If CLng(gFrmプリント範囲.txtメーカーFrom.Text) = 0 And CLng(gFrmプリント範囲.txtメーカーTo.Text) >= 999999999 Then
                    '全てを選択とする
                Else
                    sFrm集計明細.gPara基本(8).blnWhereFlag = True
                    If gudt項目Data(8).mintToTxtFlag = 1 Then
                        sFrm集計明細.gPara基本(8).lngFrom = CLng(gFrmプリント範囲.txtメーカーFrom.Text)
                        sFrm集計明細.gPara基本(8).lngTo = CLng(gFrmプリント範囲.txtメーカーTo.Text)
                    Else
                        sFrm集計明細.gPara基本(8).lngFrom = CLng(gFrmプリント範囲.txtメーカーFrom.Text)
                        sFrm集計明細.gPara基本(8).lngTo = CLng(gFrmプリント範囲.txtメーカーFrom.Text)
                    End If
                End If
            End If
        End If

        '----------------------------------------------------------------------
        'クラス
        '----------------------------------------------------------------------
        If gudt項目Data(12).mintFlag = 1 Then

            ' The class axis reads gudt項目Data(12) but writes gPara基本(9). Keep this pairing if the
            ' class slot is renumbered.
            If CLng(gFrmプリント範囲.txtクラスFrom.Text) = 0 And CLng(gFrmプリント範囲.txtクラスTo.Text) >= 9999 Then
                '全てを選択とする
            Else

                'プリント範囲　
                sFrm集計明細.gPara基本(9).blnWhereFlag = True
                ' With no To box, the single class code in From becomes both bounds. For example,
                ' "7" yields lngFrom = lngTo = 7.
                If gudt項目Data(12).mintToTxtFlag = 1 Then
                    sFrm集計明細.gPara基本(9).lngFrom = CLng(gFrmプリント範囲.txtクラスFrom.Text)
                    sFrm集計明細.gPara基本(9).lngTo = CLng(gFrmプリント範囲.txtクラスTo.Text)
                Else

                    sFrm集計明細.gPara基本(9).lngFrom = CLng(gFrmプリント範囲.txtクラスFrom.Text)
                    sFrm集計明細.gPara基本(9).lngTo = CLng(gFrmプリント範囲.txtクラスFrom.Text)

                End If
            End If
        End If

        '----------------------------------------------------------------------
        '商品
        '----------------------------------------------------------------------
        If gudt項目Data(9).mintFlag <> 0 Then

            ' Product codes allow up to thirteen digits. 9999999999999 still fits in a Long, so
            ' CLng handles it, but text longer than Long's range would raise an overflow
            ' exception. Item 9 maps to slot 10.
            If CLng(gFrmプリント範囲.txt商品From.Text) = 0 And CLng(gFrmプリント範囲.txt商品To.Text) >= 9999999999999 Then
                '全てを選択とする
            Else

                'プリント範囲　商品の場合
                sFrm集計明細.gPara基本(10).blnWhereFlag = True
                If gudt項目Data(9).mintToTxtFlag = 1 Then
                    sFrm集計明細.gPara基本(10).lngFrom = CLng(gFrmプリント範囲.txt商品From.Text)
                    sFrm集計明細.gPara基本(10).lngTo = CLng(gFrmプリント範囲.txt商品To.Text)
                Else
                    sFrm集計明細.gPara基本(10).lngFrom = CLng(gFrmプリント範囲.txt商品From.Text)
                    sFrm集計明細.gPara基本(10).lngTo = CLng(gFrmプリント範囲.txt商品From.Text)
                End If
            End If
        End If
        '----------------------------------------------------------------------
        '担当者
        '----------------------------------------------------------------------
        If gudt項目Data(11).mintFlag = 1 Then
            ' The full-range case for staff has an empty Then branch, so it writes nothing. Any
            ' narrower entry turns on slot 11.
            If CLng(gFrmプリント範囲.txt担当者From.Text) = 0 And CLng(gFrmプリント範囲.txt担当者To.Text) >= 9999999999999 Then
            Else
                sFrm集計明細.gPara基本(11).blnWhereFlag = True
                If gudt項目Data(11).mintToTxtFlag = 1 Then
                    sFrm集計明細.gPara基本(11).lngFrom = CLng(gFrmプリント範囲.txt担当者From.Text)
                    sFrm集計明細.gPara基本(11).lngTo = CLng(gFrmプリント範囲.txt担当者To.Text)
                Else
                    sFrm集計明細.gPara基本(11).lngFrom = CLng(gFrmプリント範囲.txt担当者From.Text)
                    sFrm集計明細.gPara基本(11).lngTo = CLng(gFrmプリント範囲.txt担当者From.Text)
                End If
            End If
        End If
        '----------------------------------------------------------------------
        '得意先(13桁)
        '----------------------------------------------------------------------
        If gudt項目Data(10).mintFlag = 1 Then
            ' Customer uses item 10 but slot 12, and it uses the same thirteen-digit all-values
            ' limit as product.
            If CLng(gFrmプリント範囲.txt得意先From.Text) = 0 And CLng(gFrmプリント範囲.txt得意先To.Text) >= 9999999999999 Then
            Else
                sFrm集計明細.gPara基本(12).blnWhereFlag = True
                If gudt項目Data(10).mintToTxtFlag = 1 Then
                    sFrm集計明細.gPara基本(12).lngFrom = CLng(gFrmプリント範囲.txt得意先From.Text)
                    sFrm集計明細.gPara基本(12).lngTo = CLng(gFrmプリント範囲.txt得意先To.Text)
                Else
                    sFrm集計明細.gPara基本(12).lngFrom = CLng(gFrmプリント範囲.txt得意先From.Text)
                    sFrm集計明細.gPara基本(12).lngTo = CLng(gFrmプリント範囲.txt得意先From.Text)
                End If
            End If
        End If
        '----------------------------------------------------------------------
        '委託
        '----------------------------------------------------------------------
        If gudt項目Data(13).mintFlag = 1 Then

            ' This axis matches the full range only when To equals 999999999 exactly. A To value
            ' above that fails the test, so a filter is set with those bounds. Item 13 maps to
            ' slot 19.
            If CLng(gFrmプリント範囲.txt委託From.Text) = 0 And CLng(gFrmプリント範囲.txt委託To.Text) = 999999999 Then
                '全てを選択とする
            Else

                'プリント範囲　委託の場合
                sFrm集計明細.gPara基本(19).blnWhereFlag = True
                If gudt項目Data(13).mintToTxtFlag = 1 Then
                    sFrm集計明細.gPara基本(19).lngFrom = CLng(gFrmプリント範囲.txt委託From.Text)
                    sFrm集計明細.gPara基本(19).lngTo = CLng(gFrmプリント範囲.txt委託To.Text)
                Else
                    sFrm集計明細.gPara基本(19).lngFrom = CLng(gFrmプリント範囲.txt委託From.Text)
                    sFrm集計明細.gPara基本(19).lngTo = CLng(gFrmプリント範囲.txt委託From.Text)
                End If
            End If

        End If

        '----------------------------------------------------------------------
        'レジ
        '----------------------------------------------------------------------
        If gudt項目Data(15).mintFlag = 1 Then

            If CLng(gFrmプリント範囲.txtレジFrom.Text) = 0 And CLng(gFrmプリント範囲.txtレジTo.Text) >= 9999 Then
                '全てを選択とする
            Else

                'プリント範囲　
                sFrm集計明細.gPara基本(20).blnWhereFlag = True
                If gudt項目Data(15).mintToTxtFlag = 1 Then
                    sFrm集計明細.gPara基本(20).lngFrom = CLng(gFrmプリント範囲.txtレジFrom.Text)
                    sFrm集計明細.gPara基本(20).lngTo = CLng(gFrmプリント範囲.txtレジTo.Text)

                Else
                    sFrm集計明細.gPara基本(20).lngFrom = CLng(gFrmプリント範囲.txtレジFrom.Text)
                    sFrm集計明細.gPara基本(20).lngTo = CLng(gFrmプリント範囲.txtレジFrom.Text)
                End If
            End If

        End If

        '----------------------------------------------------------------------
        '品番(15桁)
        '----------------------------------------------------------------------
        If gudt項目Data(16).mintFlag = 1 Then
            ' Part number is compared as text, not as a number. A blank From (after trimming)
            ' together with a To that sorts at or after fifteen 'z' characters counts as all part
            ' numbers. The To text is compared without trimming.
            If gFrmプリント範囲.txt品番From.Text.Trim() = "" And gFrmプリント範囲.txt品番to.Text >= "zzzzzzzzzzzzzzz" Then
            Else
                sFrm集計明細.gPara基本(26).blnWhereFlag = True
                If gudt項目Data(16).mintToTxtFlag = 1 Then
                    ' Unlike the other axes, the part-number bounds are stored as strings in
                    ' gstrHINBANFrom/To. Slot 26 only carries the flag that turns the filter on.
                    sFrm集計明細.gstrHINBANFrom = gFrmプリント範囲.txt品番From.Text
                    sFrm集計明細.gstrHINBANTo = gFrmプリント範囲.txt品番to.Text
                Else
                    sFrm集計明細.gstrHINBANFrom = gFrmプリント範囲.txt品番From.Text
                    sFrm集計明細.gstrHINBANTo = gFrmプリント範囲.txt品番From.Text
                End If
            End If
        End If
        '----------------------------------------------------------------------
        'カラー
        '----------------------------------------------------------------------
        If gudt項目Data(17).mintFlag = 1 Then
            ' Color codes are three digits wide, so 0..999 is treated as every color. Item 17 maps
            ' to slot 27.
            If CLng(gFrmプリント範囲.txtカラーFrom.Text) = 0 And CLng(gFrmプリント範囲.txtカラーTo.Text) >= 999 Then
            Else
                sFrm集計明細.gPara基本(27).blnWhereFlag = True
                If gudt項目Data(17).mintToTxtFlag = 1 Then
                    sFrm集計明細.gPara基本(27).lngFrom = CLng(gFrmプリント範囲.txtカラーFrom.Text)
                    sFrm集計明細.gPara基本(27).lngTo = CLng(gFrmプリント範囲.txtカラーTo.Text)
                Else
                    sFrm集計明細.gPara基本(27).lngFrom = CLng(gFrmプリント範囲.txtカラーFrom.Text)
                    sFrm集計明細.gPara基本(27).lngTo = CLng(gFrmプリント範囲.txtカラーFrom.Text)
                End If
            End If
        End If
        '----------------------------------------------------------------------
        'サイズ
        '----------------------------------------------------------------------
        If gudt項目Data(18).mintFlag = 1 Then
            ' Size uses the same three-digit all-values limit as color and writes slot 28 from
            ' item 18.
            If CLng(gFrmプリント範囲.txtサイズFrom.Text) = 0 And CLng(gFrmプリント範囲.txtサイズTo.Text) >= 999 Then
            Else
                sFrm集計明細.gPara基本(28).blnWhereFlag = True
                If gudt項目Data(18).mintToTxtFlag = 1 Then
                    sFrm集計明細.gPara基本(28).lngFrom = CLng(gFrmプリント範囲.txtサイズFrom.Text)
                    sFrm集計明細.gPara基本(28).lngTo = CLng(gFrmプリント範囲.txtサイズTo.Text)
                Else
                    sFrm集計明細.gPara基本(28).lngFrom = CLng(gFrmプリント範囲.txtサイズFrom.Text)
                    sFrm集計明細.gPara基本(28).lngTo = CLng(gFrmプリント範囲.txtサイズFrom.Text)
                End If
            End If
        End If
        '----------------------------------------------------------------------
        '季節
        '----------------------------------------------------------------------
        If gudt項目Data(19).mintFlag <> 0 Then
            '(I)Flag  1 ,min  1 ,max    ,集計 範囲チェック　
            '(O)Flag  3 ,min  1 ,max    ,範囲指定集計
            '(I)Flag  4 ,min  1 ,max    ,集計 範囲チェック
            '(O)Flag  6 ,min  1 ,max    ,範囲指定集計＆表示　
            If gudt項目Data(19).mintFlag = 10 Or gudt項目Data(19).mintFlag = 11 Then
                '範囲値セット
                Call sub季節_範囲_To_集計()
            Else
                ' Season also accepts a nonzero flag with list mode on 10/11. In range mode it
                ' treats 0..999 as every season and otherwise fills slot 29.
                If CLng(gFrmプリント範囲.txt季節From.Text) = 0 And CLng(gFrmプリント範囲.txt季節To.Text) >= 999 Then
                Else
                    sFrm集計明細.gPara基本(29).blnWhereFlag = True
                    If gudt項目Data(19).mintToTxtFlag = 1 Then
                        sFrm集計明細.gPara基本(29).lngFrom = CLng(gFrmプリント範囲.txt季節From.Text)
                        sFrm集計明細.gPara基本(29).lngTo = CLng(gFrmプリント範囲.txt季節To.Text)
                    Else
                        sFrm集計明細.gPara基本(29).lngFrom = CLng(gFrmプリント範囲.txt季節From.Text)
                        sFrm集計明細.gPara基本(29).lngTo = CLng(gFrmプリント範囲.txt季節From.Text)
                    End If
                End If
            End If
        End If

        ' Clearing the local variable drops only this reference; gFrm集計明細 and the values written
        ' into it stay in place.
        sFrm集計明細 = Nothing

    End Sub

    ''' <summary>
    ''' Copies the store codes ticked on the store-selection form into the detail form's store
    ''' array, in the selection form's order. The store slot is always flagged as filtered, even
    ''' when nothing is ticked; in that case the list stays empty and its count is 0.
    ''' </summary>
    Private Sub sub店舗_範囲_To_集計()
        Dim w_SrtTENPO As Integer
        Dim w_IntTENPO As Integer
        Dim w_Count As Integer
        Dim sFrm集計明細 As Frm集計明細.mFrm集計明細

        'メニュー
        w_SrtTENPO = gFrmプリント範囲.gFrm店舗選択.mintTenpo_Max
        sFrm集計明細 = gFrm集計明細
        ' w_Count starts at -1 so that the first selected entry lands at index 0 after the
        ' increment.
        w_Count = -1
        'プリント範囲　店舗の場合
        sFrm集計明細.gPara基本(3).blnWhereFlag = True

        '配列クリア
        sFrm集計明細.mudtTENPO_SET = New Integer() {}    '配列数０にする
        ' The count and the array are reset together before the loop. This keeps
        ' mintTENPO_Free_MAX equal to the array length, so a count left over from an earlier run
        ' cannot outlive the emptied array.
        sFrm集計明細.mintTENPO_Free_MAX = 0                 '店舗MAX
        sFrm集計明細.mblnTenpoFree = True                   '店舗フラグ

        ' Only the first mintTenpo_Max entries are scanned. For example, with a maximum of 5 where
        ' entries 1 and 3 are ticked, the result is {code1, code3} and the count is 2.
        For w_IntTENPO = 0 To w_SrtTENPO - 1
            If gFrmプリント範囲.gFrm店舗選択.mudtTENPO_SET(w_IntTENPO).blnTSEL = True Then
                w_Count = w_Count + 1
                'ReDimで配列再定義する >> 配列の保持
                sFrm集計明細.mintTENPO_Free_MAX = w_Count + 1
                ' Each ReDim Preserve grows the array by one element while keeping the codes
                ' already copied. The upper bound w_Count is always one less than the count stored
                ' just above.
                ReDim Preserve sFrm集計明細.mudtTENPO_SET(w_Count)
                sFrm集計明細.mudtTENPO_SET(w_Count) = gFrmプリント範囲.gFrm店舗選択.mudtTENPO_SET(w_IntTENPO).intCd
            End If
        Next w_IntTENPO
        ' Only the local reference is released here; the filled array stays on the shared detail
        ' form.
        sFrm集計明細 = Nothing

    End Sub

    ''' <summary>
    ''' Builds the explicit department list in the same way as the store list. It resets the array,
    ''' count and free-selection flag, then appends the intCd of each department whose blnBSEL is
    ''' set, in the order the selection form holds them.
    ''' </summary>
    Private Sub sub部門_範囲_To_集計()
        Dim w_SrtBUMON As Integer
        Dim w_IntBUMON As Integer
        Dim w_Count As Integer
        Dim sFrm集計明細 As Frm集計明細.mFrm集計明細

        'メニュー
        w_SrtBUMON = gFrmプリント範囲.gFrm部門選択.mintBumon_Max
        sFrm集計明細 = gFrm集計明細
        w_Count = -1
        'プリント範囲　部門の場合
        sFrm集計明細.gPara基本(6).blnWhereFlag = True

        '配列クリア
        sFrm集計明細.mudtBUMON_SET = New Integer() {}    '配列数０にする
        sFrm集計明細.mintBUMON_Free_MAX = 0                 '部門MAX
        sFrm集計明細.mblnBumonFree = True                   '部門フラグ

        ' Entries from 0 up to mintBumon_Max - 1 are examined. If none are selected, the array
        ' stays empty with count 0 while slot 6 is still flagged as filtered.
        For w_IntBUMON = 0 To w_SrtBUMON - 1
            If gFrmプリント範囲.gFrm部門選択.mudtBUMON_SET(w_IntBUMON).blnBSEL = True Then
                w_Count = w_Count + 1
                'ReDimで配列再定義する >> 配列の保持
                sFrm集計明細.mintBUMON_Free_MAX = w_Count + 1
                ReDim Preserve sFrm集計明細.mudtBUMON_SET(w_Count)
                sFrm集計明細.mudtBUMON_SET(w_Count) = gFrmプリント範囲.gFrm部門選択.mudtBUMON_SET(w_IntBUMON).intCd
            End If
        Next w_IntBUMON
        sFrm集計明細 = Nothing

    End Sub

    ''' <summary>
    ''' Builds the explicit supplier list from the supplier-selection form. Each entry with blnSEL
    ''' set contributes its intCd, and mintSIIRE_Free_MAX ends equal to the number copied.
    ''' </summary>
    Private Sub sub仕入先_範囲_To_集計()
        Dim w_SrtSIIRE As Integer
        Dim w_IntSIIRE As Integer
        Dim w_Count As Integer
        Dim sFrm集計明細 As Frm集計明細.mFrm集計明細

        'メニュー
        w_SrtSIIRE = gFrmプリント範囲.gFrm仕入選択.mintSiire_Max
        sFrm集計明細 = gFrm集計明細
        w_Count = -1
        'プリント範囲　仕入先の場合
        sFrm集計明細.gPara基本(7).blnWhereFlag = True

        '配列クリア
        sFrm集計明細.mudtSIIRE_SET = New Integer() {}    '配列数０にする
        sFrm集計明細.mintSIIRE_Free_MAX = 0                 '仕入先MAX
        sFrm集計明細.mblnSiireFree = True                   '仕入先フラグ
        ' The loop bound comes from mintSiire_Max, so entries past that maximum are never read,
        ' even if the source array is longer.
        For w_IntSIIRE = 0 To w_SrtSIIRE - 1
            If gFrmプリント範囲.gFrm仕入選択.mudtSiire_SET(w_IntSIIRE).blnSEL = True Then
                '選択チェック
                w_Count = w_Count + 1
                'ReDimで配列再定義する >> 配列の保持
                sFrm集計明細.mintSIIRE_Free_MAX = w_Count + 1
                ' The array is resized to w_Count before the assignment so that index w_Count
                ' exists. Without the Preserve keyword, every earlier supplier code would be lost
                ' on each growth.
                ReDim Preserve sFrm集計明細.mudtSIIRE_SET(w_Count)
                sFrm集計明細.mudtSIIRE_SET(w_Count) = gFrmプリント範囲.gFrm仕入選択.mudtSiire_SET(w_IntSIIRE).intCd
            End If
        Next w_IntSIIRE
        sFrm集計明細 = Nothing

    End Sub

End Class
