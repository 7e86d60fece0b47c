' Builds a top-N list for the print-range screen. It copies maker and season selections into the
' shared aggregation form, then drives that form up to three times: current-period sales, the
' matching previous period, and stock at the end date. The returned tables are folded into gdtbSub
' and gdtbMain. Fncデータ取得実行 is the main path: it reads dates and radio choices from gFrmプリント範囲,
' reports progress on its CntFP control in ten steps, and leaves gdtbMain sorted and trimmed per
' group. fncPDFFile_Out writes the output through gobjCommDB and shows a message for its status.
Imports System.Data.OracleClient
Imports System.Runtime.CompilerServices

Partial Public Class mFrmSK5020
    Inherits System.Windows.Forms.Form

#Region " プロパティー "
#End Region
#Region " メソッド "
#Region " クラスメソッド　リスト "
#End Region
#Region " その他 処理 "

    ''' <summary>
    ''' Rebuilds the aggregation form's maker filter from the maker selection form. The target array
    ''' is reset to empty, then each row flagged blnSEL appends its intCd, so three selected rows
    ''' out of ten give mudtMAKER_SET(0..2) and mintMAKER_Free_MAX = 3. The maker where flag and the
    ''' free-selection flag are set even when nothing is selected, leaving an empty set with count
    ''' 0.
    ''' </summary>
    Private Sub subメーカー_範囲_To_集計()

        Dim intLoopCnt As Integer
        Dim intAryMax As Integer
        Dim intselidx As Integer

        intAryMax = gFrmプリント範囲.gFrmメーカー選択.mintmaker_Max

        With gFrm集計明細
            intselidx = -1
            .gPara基本(8).blnWhereFlag = True
            ' ReDim to -1 gives a zero-length array, so codes from a previous run are not carried
            ' into this one.
            ReDim .mudtMAKER_SET(-1)
            .mintMAKER_Free_MAX = 0
            .mblnMakerFree = True
            '確定前に選択されているものをセット
            For intLoopCnt = 0 To intAryMax - 1
                If gFrmプリント範囲.gFrmメーカー選択.mudtmaker_SET(intLoopCnt).blnSEL Then
                    intselidx = intselidx + 1
                    ' The count is kept one ahead of the last index, so it equals the number of
                    ' codes copied so far.
                    .mintMAKER_Free_MAX = intselidx + 1
                    ReDim Preserve .mudtMAKER_SET(intselidx)
                    .mudtMAKER_SET(intselidx) = gFrmプリント範囲.gFrmメーカー選択.mudtmaker_SET(intLoopCnt).intCd
                End If
            Next

        End With

    End Sub

    ''' <summary>
    ''' Same pattern as the maker copy, for seasons: selected codes are packed into mudtKISETU_SET
    ''' in their original order, with gPara基本(29) flagged for the where clause and
    ''' mintKISETU_Free_MAX holding the count.
    ''' </summary>
    Private Sub sub季節_範囲_To_集計()

        Dim intLoopCnt As Integer
        Dim intAryMax As Integer
        Dim intselidx As Integer

        intAryMax = gFrmプリント範囲.gFrm季節選択.mintKisetu_Max

        With gFrm集計明細
            intselidx = -1
            .gPara基本(29).blnWhereFlag = True
            ReDim .mudtKISETU_SET(-1)
            .mintKISETU_Free_MAX = 0
            .mblnKisetuFree = True
            '確定前に選択されているものをセット
            For intLoopCnt = 0 To intAryMax - 1
                If gFrmプリント範囲.gFrm季節選択.mudtKISETU_SET(intLoopCnt).blnSEL Then
                    intselidx = intselidx + 1
                    .mintKISETU_Free_MAX = intselidx + 1
                    ReDim Preserve .mudtKISETU_SET(intselidx)
                    .mudtKISETU_SET(intselidx) = gFrmプリント範囲.gFrm季節選択.mudtKISETU_SET(intLoopCnt).intCd
                End If
            Next

        End With

    End Sub

    ''' <summary>
    ''' Configures the shared output component for a PDF and runs it. The title and default file
    ''' name are the header title with both full-width and half-width spaces removed, so a title "A
    ''' B" with program ID X becomes "AB_X.PDF" in gstrIniPDF_PATH. The component's status is
    ''' returned unchanged and also picks the message shown: 0 success, 1 write failure, 2 cancel,
    ''' anything else a generic message.
    ''' </summary>
    Private Function fncPDFFile_Out() As Integer

        With gobjCommDB
            '帳票出力・・・部品使用
            .mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＰＤＦ書出し"
            .mstrCSV_Write_Path = gstrIniPDF_PATH
            .mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".PDF"
            .mstrCSV_Write_Filter = "PDFファイル(*.pdf)|*.PDF"
            .mstrCSV_Write_Filter_Chk = ".PDF"
            .pfcCSV_Write_Main()

            fncPDFFile_Out = .mintCSV_Write_Status

            Select Case fncPDFFile_Out
                Case 0  '正常終了
                    ' If a message lookup returns False, mcntFPstrMsg keeps whatever text it held
                    ' before and that text is redisplayed.
                    If .FncGET_MSG(29, 29) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                    gFrmプリント範囲.CntFP.cntsubFP_Disp(enumFPMsg_Type.ZZ_STRINFO)
                    Exit Select
                Case 1  'ファイル作成失敗
                    If .FncGET_MSG(22, 22) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                    gFrmプリント範囲.CntFP.cntsubFP_Disp(enumFPMsg_Type.ZZ_STRINFO)
                    Exit Select
                Case 2  'キャンセル
                    If .FncGET_MSG(23, 23) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                    gFrmプリント範囲.CntFP.cntsubFP_Disp(enumFPMsg_Type.ZZ_STRINFO)
                    Exit Select
                Case Else   '上のいずれでもない
                    If .FncGET_MSG(20, 20) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                    gFrmプリント範囲.CntFP.cntsubFP_Disp(enumFPMsg_Type.ZZ_STRINFO)
                    Exit Select
            End Select

        End With

    End Function

    ''' <summary>
    ''' Runs up to three aggregation passes through gFrm集計明細 and builds gdtbMain from them. Returns
    ''' False only when one of the two sales passes is cancelled. An empty current period or a
    ''' cancelled stock pass still returns True but skips the sort and trim steps.
    ''' </summary>
    Private Function Fncデータ取得実行() As Boolean

        Dim blnStatus As Boolean
        Dim dtmS_Date As Date
        Dim dtmE_Date As Date
        Dim int日数 As Integer
        Dim strOrder As String
        Dim dtb As DataTable
        Dim dtb_tmp As DataTable
        Dim dtv As DataView
        Dim drv As DataRowView

        Fncデータ取得実行 = True
        blnStatus = False

        bln処理 = True

        With gobjCommDB
            If .FncGET_MSG(37, 37) = True Then
                gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
            End If
            gFrmプリント範囲.CntFP.cntsubFP_Disp(enumFPMsg_Type.ZZ_STRINFO)
        End With

        '進捗表示
        gFrmプリント範囲.CntFP.mcntFPintPbar(0) = 10
        ' Progress uses a fixed maximum of 10, and each later step raises index 1, so the bar
        ' reaches 10 only when every pass and the final trim complete.
        gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 1
        gFrmプリント範囲.CntFP.cntsubFP_Disp(enumFPMsg_Type.ZZ_PBAR)
        gFrmプリント範囲.CntFP.mcntFPstrMsg = "データ集計中です。"
        gFrmプリント範囲.CntFP.cntsubFP_Disp(enumFPMsg_Type.ZZ_STRINFO)
        gFrmプリント範囲.CntFP.Refresh()
        mdecRec_Cnt = 0
        ' Both result tables are emptied up front so an early exit leaves no rows from a previous
        ' run.
        gdtbMain.Clear()
        gdtbSub.Clear()
        gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 2
        gFrmプリント範囲.CntFP.cntsubFP_Disp(enumFPMsg_Type.ZZ_PBAR)
        '日付初期化
        gobj日付管理.mint週開始 = gintIni週開始曜日
        gobj日付管理.mint期首 = gint期首
        gobj日付管理.mint締日 = gint締日
        ' The From/To text has its slashes removed before going into the numeric globals, so a
        ' yyyy/MM/dd entry becomes a yyyyMMdd value.
        gintInS_Date = Replace(gFrmプリント範囲.txt日付From.Text, "/", "")
        gintInE_Date = Replace(gFrmプリント範囲.txt日付To.Text, "/", "")

        'ラジオボタンの開始終了日付作成
        gobj日付管理.mintStartDate = gintInS_Date
        ' Start and end are both fed the From date, so for the daily through yearly choices the
        ' period is the one containing the From date; the To date is used only by choice 6.
        gobj日付管理.mintEndDate = gintInS_Date
        gobj日付管理.Fnc日付範囲取得()
        gobj日付管理.Fnc年月範囲取得()

        ' gintRbn2_Type picks the period kind; a value outside 1–6 leaves gintS_Date and
        ' gintE_Date at their previous values.
        Select Case gintRbn2_Type
            Case 1      '日次
                gintS_Date = gintInS_Date
                gintE_Date = gintInS_Date
            Case 2      '週間
                gintS_Date = gobj日付管理.mintStart週日付
                gintE_Date = gobj日付管理.mintEnd週日付
            Case 3      '月間
                gintS_Date = gobj日付管理.mintStart月日付
                gintE_Date = gobj日付管理.mintEnd月日付
            Case 4      '半期
                gintS_Date = gobj日付管理.mintStart２半日付
                gintE_Date = gobj日付管理.mintEnd２半日付
            Case 5      '年間
                gintS_Date = gobj日付管理.mintStart年日付
                gintE_Date = gobj日付管理.mintEnd年日付
            Case 6      ' 期間
                gintS_Date = gintInS_Date
                gintE_Date = gintInE_Date
        End Select
        ' The current-period range is saved here because gintS_Date and gintE_Date are overwritten
        ' with the previous period below.
        gintTS_Date = gintS_Date
        gintTE_Date = gintE_Date

        '進捗表示
        gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 3
        gFrmプリント範囲.CntFP.cntsubFP_Disp(enumFPMsg_Type.ZZ_PBAR)

        '■05 2015/10/21 Ver4.0ＳＫ標準対応 START
        '売上集計
        With gFrm集計明細

            ' subPara_new is called first so no filters or flags from an earlier pass remain
            ' before the common and pass-specific settings are applied.
            .subPara_new()
            .gintDataTableNo = 1
            .gintBaraType = 1 '拡大場合"2")
            .gblnFrmDisp = True
            .gintTanaDate = 0

            '01 共通項目サブへ移動20140717
            Call sub集計明細_共通項目作成()

            '(参考)ヒントの指定例
            .gParaヒント(4).strHinto = " /*+ INDEX(urtzm urtzm_idx_3) */ "
            .gParaヒント(6).strHinto = " /*+ INDEX(sitzm sitzm_idx_3) */ "
            .gParaヒント(8).strHinto = " /*+ INDEX(idotz idotz_idx_3) */ "


            .gPara基本(6).intGroup = 0    '仕入先
            .gPara基本(8).intGroup = 1     'メーカー
            .gPara基本(26).intGroup = 2     '放送区分
            .gPara基本(27).intGroup = 3     'レポート区分
            .gPara基本(28).intGroup = 4     'レジ区分

            .gPara基本(1).lngFrom = gintS_Date      '日付From
            .gPara基本(1).lngTo = gintE_Date         '日付To
            '■05 2015/10/21 Ver4.0ＳＫ標準対応(追加) START
            .gPara基本(1).blnWhereFlag = True               '日付Where
            '■05 2015/10/21 Ver4.0ＳＫ標準対応 END

            .gPara取得(51).blnGetFlag = True

            .gPara明細(1).blnGetFlag = True
            .gPara明細(4).blnGetFlag = True
            .gPara明細(2).blnGetFlag = True
            ' ShowDialog blocks until the aggregation form closes; results are then read from
            ' gudtOutTable_1 and gblnCancel.
            .ShowDialog()
        End With
        '■05 2015/10/21 Ver4.0ＳＫ標準対応 END

        '進捗表示
        gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 4
        gFrmプリント範囲.CntFP.cntsubFP_Disp(enumFPMsg_Type.ZZ_PBAR)

        ' An empty current-period result sets blnStatus, so the previous-period and stock passes
        ' are skipped.
        If gFrm集計明細.gblnCancel = False Then
            If gFrm集計明細.gudtOutTable_1.Rows.Count = 0 Then
                blnStatus = True
            Else
                '実績集計データをデータテーブルに移す
                Call subdtbData_To_dtbSUB_URIAGE()
            End If
        Else
            gobjCommDB.psbログ出力(gstrPGMID & ",売上取得処理　中止されました。")
            MsgBox("途中中止されました。")
            blnStatus = True
            Fncデータ取得実行 = False
        End If

        If blnStatus = False Then
            '中止されていない場合
            '進捗表示
            gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 4
            gFrmプリント範囲.CntFP.cntsubFP_Disp(enumFPMsg_Type.ZZ_PBAR)

            ' The From/To text is parsed again as Date values so the previous period can be found
            ' with calendar arithmetic; the text must be a valid date or the conversion throws.
            dtmS_Date = CType(gFrmプリント範囲.txt日付From.Text, Date)
            dtmE_Date = CType(gFrmプリント範囲.txt日付To.Text, Date)
            ' Shifting the From date back one unit and recomputing the period gives the period
            ' before the current one, e.g. a weekly run moves seven days back and takes that
            ' week's range. Choice 6 is not shifted here; it is handled below.
            Select Case gintRbn2_Type
                Case 1      '日次
                    dtmS_Date = dtmS_Date.AddDays(-1)   '前日
                Case 2      '週間
                    dtmS_Date = dtmS_Date.AddDays(-7)   '前週
                Case 3      '月間
                    dtmS_Date = dtmS_Date.AddMonths(-1) '前月
                Case 4      '半期
                    dtmS_Date = dtmS_Date.AddMonths(-6) '前半期
                Case 5      '年間
                    dtmS_Date = dtmS_Date.AddYears(-1)  '前年
            End Select

            'ラジオボタンの開始終了日付作成
            gintInS_Date = Format(dtmS_Date, "yyyyMMdd")
            gobj日付管理.mintStartDate = gintInS_Date
            gobj日付管理.mintEndDate = gintInS_Date
            gobj日付管理.Fnc日付範囲取得()
            gobj日付管理.Fnc年月範囲取得()

            Select Case gintRbn2_Type
                Case 1      '日次
                    gintS_Date = gintInS_Date
                    gintE_Date = gintInS_Date
                Case 2      '週間
                    gintS_Date = gobj日付管理.mintStart週日付
                    gintE_Date = gobj日付管理.mintEnd週日付
                Case 3      '月間
                    gintS_Date = gobj日付管理.mintStart月日付
                    gintE_Date = gobj日付管理.mintEnd月日付
                Case 4      '半期
                    gintS_Date = gobj日付管理.mintStart２半日付
                    gintE_Date = gobj日付管理.mintEnd２半日付
                Case 5      '年間
                    gintS_Date = gobj日付管理.mintStart年日付
                    gintE_Date = gobj日付管理.mintEnd年日付
                Case 6      ' 期間
                    '期間指定の前期間取得
                    int日数 = DateDiff(DateInterval.Day, dtmS_Date, dtmE_Date)
                    gintE_Date = Format(dtmS_Date.AddDays(-1), "yyyyMMdd")
                    ' The yyyyMMdd end value is reformatted with slashes and converted back to a
                    ' Date so AddDays can count back from it.
                    dtmS_Date = Format(gintE_Date, "0000/00/00")
                    gintS_Date = Format(dtmS_Date.AddDays(int日数 * -1), "yyyyMMdd")
            End Select
            '■05 2015/10/21 Ver4.0ＳＫ標準対応 START
            With gFrm集計明細

                .subPara_new()
                .gintDataTableNo = 1
                .gintBaraType = 1 '拡大場合"2")
                .gblnFrmDisp = True
                .gintTanaDate = 0

                '01 共通項目サブへ移動20140717
                Call sub集計明細_共通項目作成()
                .gParaヒント(4).strHinto = " /*+ INDEX(urtzm urtzm_idx_3) */ "
                .gParaヒント(6).strHinto = " /*+ INDEX(sitzm sitzm_idx_3) */ "
                .gParaヒント(8).strHinto = " /*+ INDEX(idotz idotz_idx_3) */ "


                .gPara基本(6).intGroup = 0    '仕入先
                .gPara基本(8).intGroup = 1     'メーカー
                .gPara基本(26).intGroup = 2     '放送区分
                .gPara基本(27).intGroup = 3     'レポート区分
                .gPara基本(28).intGroup = 4     'レジ区分

                .gPara基本(1).lngFrom = gintS_Date      '日付From
                .gPara基本(1).lngTo = gintE_Date         '日付To

                .gPara基本(1).blnWhereFlag = True               '日付Where
                .gPara取得(51).blnGetFlag = True

                ' Unlike the current pass, detail item 2 is not requested for the previous period.
                .gPara明細(1).blnGetFlag = True
                .gPara明細(4).blnGetFlag = True
                .ShowDialog()
            End With
            '■05 2015/10/21 Ver4.0ＳＫ標準対応 END

            '進捗表示
            gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 5
            gFrmプリント範囲.CntFP.cntsubFP_Disp(enumFPMsg_Type.ZZ_PBAR)

            If gFrm集計明細.gblnCancel = False Then
                ' An empty previous period is allowed; processing continues without comparison
                ' rows.
                If gFrm集計明細.gudtOutTable_1.Rows.Count = 0 Then
                Else
                    '前回データをdataTableに移す
                    Call subdtbData_To_dtbSUB_ZENKAI()
                End If
            Else
                gobjCommDB.psbログ出力(gstrPGMID & ",売上取得処理　中止されました。")
                MsgBox("途中中止されました。")
                blnStatus = True
                Fncデータ取得実行 = False
            End If
        End If

        '在庫
        If blnStatus = False Then

            '進捗表示
            gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 6
            gFrmプリント範囲.CntFP.cntsubFP_Disp(enumFPMsg_Type.ZZ_PBAR)

            '■05 2015/10/21 Ver4.0ＳＫ標準対応 START
            With gFrm集計明細
                .subPara_new()
                .gintDataTableNo = 1
                .gintBaraType = 1 '拡大場合"2")
                .gblnFrmDisp = True
                .gintTanaDate = 0

                '01 共通項目サブへ移動20140717
                Call sub集計明細_共通項目作成()
                .gParaヒント(4).strHinto = " /*+ INDEX(urtzm urtzm_idx_3) */ "
                .gParaヒント(6).strHinto = " /*+ INDEX(sitzm sitzm_idx_3) */ "
                .gParaヒント(8).strHinto = " /*+ INDEX(idotz idotz_idx_3) */ "


                .gPara基本(6).intGroup = 0    '仕入先
                .gPara基本(8).intGroup = 1     'メーカー
                .gPara基本(26).intGroup = 2     '放送区分
                .gPara基本(27).intGroup = 3     'レポート区分
                .gPara基本(28).intGroup = 4     'レジ区分

                ' Stock is taken as a snapshot on a single day, the end of the entered range, with
                ' the date where flag switched off.
                If gintRbn2_Type = 6 Then
                    .gPara基本(1).lngFrom = gintTE_Date      '日付From
                    .gPara基本(1).lngTo = gintTE_Date          '日付To
                Else
                    .gPara基本(1).lngFrom = gintInE_Date      '日付From
                    .gPara基本(1).lngTo = gintInE_Date          '日付To
                End If
                .gPara基本(1).blnWhereFlag = False               '日付Where
                ' Item 41 is a combined total: items 1 and 7–10 add into it and item 11 subtracts,
                ' according to their intTotal41 signs.
                .gPara取得(1).blnGetFlag = True
                .gPara取得(1).intTotal41 = 1
                .gPara取得(7).blnGetFlag = True
                .gPara取得(7).intTotal41 = 1    '1:合計に計算する
                .gPara取得(8).blnGetFlag = True
                .gPara取得(8).intTotal41 = 1    '1:合計に計算する
                .gPara取得(9).blnGetFlag = True
                .gPara取得(9).intTotal41 = 1    '1:合計に計算する
                .gPara取得(10).blnGetFlag = True
                .gPara取得(10).intTotal41 = 1    '1:合計に計算する
                .gPara取得(11).blnGetFlag = True
                .gPara取得(11).intTotal41 = -1    '-1:合計に負で計算する

                .gPara取得(41).blnGetFlag = True

                .gPara明細(1).blnGetFlag = True
                .ShowDialog()
            End With
            '■05 2015/10/21 Ver4.0ＳＫ標準対応 END

            '進捗表示
            gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 7
            gFrmプリント範囲.CntFP.cntsubFP_Disp(enumFPMsg_Type.ZZ_PBAR)

            If gFrm集計明細.gblnCancel = False Then
                If gFrm集計明細.gudtOutTable_1.Rows.Count = 0 Then
                Else
                    '在庫中をdataTableに移す
                    Call subdtbData_To_dtbsub_ZAIKO()
                End If
            Else
                gobjCommDB.psbログ出力(gstrPGMID & ",在庫取得処理　中止されました。")
                MsgBox("途中中止されました。")
                ' A cancelled stock pass stops the sort and trim steps but, unlike the sales
                ' passes, does not set the return value to False.
                blnStatus = True
            End If
        End If

        If blnStatus = False Then
            '進捗表示
            gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 8
            gFrmプリント範囲.CntFP.cntsubFP_Disp(enumFPMsg_Type.ZZ_PBAR)


            ' gdtbSub is ordered by the chosen grouping key first, then HINBAN with UKOSU
            ' descending, before subdtbDataSub_To_Main merges it.
            If gintRbn3_Type = 1 Then
                strOrder = " BUMON , MAKER , HINBAN , UKOSU DESC"
            Else
                strOrder = " MAKER , BUMON , HINBAN , UKOSU DESC"
            End If

            dtv = gdtbSub.DefaultView
            dtb_tmp = gdtbSub.Clone
            dtv.Sort = strOrder

            ' Copying rows in view order into a clone makes the sort physical, since
            ' DefaultView.Sort alone leaves the order of the table's Rows unchanged.
            For Each drv In dtv
                dtb_tmp.ImportRow(drv.Row)
            Next
            gdtbSub.Clear()
            gdtbSub = dtb_tmp

            Call subdtbDataSub_To_Main()
            '進捗表示
            gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 9
            gFrmプリント範囲.CntFP.cntsubFP_Disp(enumFPMsg_Type.ZZ_PBAR)

            ' Main is sorted by the same key that Sub表示数_set uses to detect group changes, with
            ' the chosen measure descending and the other as tie-breaker, so each group's top rows
            ' come first.
            If gintRbn3_Type = 1 Then   '部門別
                If gintRbn1_Type = 1 Then '売上高優先
                    strOrder = "BUMON , URKEI DESC , KOSU DESC "
                Else    '個数優先
                    strOrder = "BUMON , KOSU DESC  , URKEI DESC "
                End If
            Else    'メーカー別
                If gintRbn1_Type = 1 Then  '売上高優先
                    strOrder = "MAKER , URKEI DESC , KOSU DESC "
                Else    '個数優先
                    strOrder = "MAKER , KOSU DESC  , URKEI DESC "
                End If
            End If

            dtv = gdtbMain.DefaultView
            dtb = gdtbMain.Clone
            dtv.Sort = strOrder

            For Each drv In dtv
                dtb.ImportRow(drv.Row)
            Next
            gdtbMain.Clear()
            gdtbMain = dtb

            Call Sub表示数_set()

            '進捗表示
            gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 10
            gFrmプリント範囲.CntFP.cntsubFP_Disp(enumFPMsg_Type.ZZ_PBAR)

        End If

        ' The status message is cleared on every exit path, including cancels.
        gFrmプリント範囲.CntFP.mcntFPstrMsg = ""
        gFrmプリント範囲.CntFP.cntsubFP_Disp(enumFPMsg_Type.ZZ_STRINFO)

    End Function

    ''' <summary>
    ''' Keeps at most gintMax rows per department or maker from the sorted gdtbMain and drops rows
    ''' whose ranking measure (URKEI or KOSU) is zero. It relies on rows of one group being
    ''' adjacent, which the sort in Fncデータ取得実行 provides.
    ''' </summary>
    Private Sub Sub表示数_set()

        Dim intRecCnt As Integer
        Dim intLoopCnt As Integer
        Dim intBumon As Integer
        Dim intBUMONDSPCNT As Integer
        Dim decURI As Decimal
        Dim intMaker As Integer
        Dim workMain As DataRow
        Dim dtbwork As DataTable

        dtbwork = gdtbMain.Clone
        intRecCnt = gdtbMain.Rows.Count
        dtbwork.Clear()

        intBumon = 0
        intBUMONDSPCNT = 0

        For intLoopCnt = 0 To intRecCnt - 1
            workMain = gdtbMain.Rows.Item(intLoopCnt)
            If gintRbn1_Type = 1 Then
                decURI = workMain.Item("URKEI")
            Else
                decURI = workMain.Item("KOSU")
            End If
            ' Zero rows are skipped before the group check, so they take no slot; negative values
            ' are kept.
            If decURI = 0 Then
                Continue For
            End If

            If gintRbn3_Type = 1 Then
                ' The counter starts at 1 on a group's first row, and each later row is kept while
                ' the counter is below gintMax. With gintMax = 3, rows one to three are kept and
                ' the fourth is dropped. A group's first row is kept even when gintMax is 0 or
                ' less.
                If intBumon = CInt(workMain.Item("BUMON")) Then
                    If intBUMONDSPCNT < gintMax Then
                        dtbwork.ImportRow(workMain)
                    End If
                    intBUMONDSPCNT = intBUMONDSPCNT + 1
                Else
                    dtbwork.ImportRow(workMain)
                    intBumon = workMain.Item("BUMON")
                    intBUMONDSPCNT = 1
                End If
            Else
                ' The maker branch mirrors the department branch and reuses the same counter;
                ' intMaker starts at its default of 0.
                If intMaker = CInt(workMain.Item("MAKER")) Then
                    If intBUMONDSPCNT < gintMax Then
                        dtbwork.ImportRow(workMain)
                    End If
                    intBUMONDSPCNT = intBUMONDSPCNT + 1
                Else
                    dtbwork.ImportRow(workMain)
                    intMaker = workMain.Item("MAKER")
                    intBUMONDSPCNT = 1
                End If
            End If
        Next

        ' The trimmed copy replaces gdtbMain rather than rows being deleted in place.
        gdtbMain.Clear()
        gdtbMain = dtbwork

    End Sub

#End Region
#End Region
#Region " ユーザー定義     "
    ''' <summary>
    ''' Holds one set of screen settings and report header texts as plain strings, with a field for
    ''' each filter, date, check box, radio button, header line and the printer.
    ''' </summary>
    Public Structure XmlData
        Dim Xml名称 As String             '出力名称
        Dim Xmlタイトル As String
        Dim Xml店舗 As String             '店舗
        Dim Xml年月 As String             '年月
        Dim Xml日付 As String

        Dim Xml大分類 As String           '大分類
        Dim Xml分類 As String             '分類
        Dim Xml部門 As String             '部門
        Dim Xml仕入先 As String             '仕入先
        Dim Xmlメーカー As String          'メーカー
        Dim Xml商品 As String             '商品
        Dim Xml得意先 As String            '得意先
        Dim Xml担当者 As String           '担当者
        Dim Xmlクラス As String          'クラス
        Dim Xml委託 As String             '委託
        Dim Xmlレポート As String          'レポート区分
        Dim Xmlレジ As String
        Dim Xml品番 As String             '品番
        Dim Xmlカラー As String
        Dim Xmlサイズ As String
        Dim Xml季節 As String
        Dim Xml年月日 As String
        Dim Xml年月日２ As String
        Dim Xml年月日３ As String
        Dim Xml年月日４ As String

        Dim Xmlチェック1 As String
        Dim Xmlチェック2 As String
        Dim Xmlラジオ1 As String
        Dim Xmlラジオ2 As String
        Dim Xmlラジオ3 As String

        Dim Xml帳票ヘッダーA As String
        Dim Xml帳票ヘッダーB As String
        Dim Xml帳票ヘッダーC As String
        Dim Xml帳票ヘッダーD As String

        Dim Xmlプリンター As String      'プリンタ
    End Structure
#End Region
#Region " イベント "

#End Region

End Class
