Imports System.Linq
Imports System.Reflection
Imports Npgsql
Imports ORACLE

'集計明細、データ取得実行（gdtbMain）、ＣＳＶ書出し（F8）
Public Class 集計Tests
    Implements IDisposable

    '保存ダイアログの代わり（mstr保存先 Nothing はキャンセル）
    Private Class clsCommDBテスト
        Inherits clsCommDB
        Public mstr保存先 As String
        ''' <summary>
        ''' Replaces the save dialog: status 2 is set first so a Nothing path exits as a cancel;
        ''' otherwise the file name and its folder are recorded, an empty file is created there and
        ''' status 0 reports success.
        ''' </summary>
        Public Overrides Sub pfcCSV_Write_Main()
            mintCSV_Write_Status = 2
            If mstr保存先 Is Nothing Then Exit Sub
            mstrCSV_Write_File_Name = mstr保存先
            mstrCSV_Write_Path = Path.GetDirectoryName(mstr保存先)
            File.WriteAllText(mstr保存先, "")
            mintCSV_Write_Status = 0
        End Sub
    End Class

    Private ReadOnly mfrm As New mFrmSK5020
    Private ReadOnly mfrm範囲 As New Frmプリント範囲.mFrmプリント範囲
    Private ReadOnly mfrm集計 As New Frm集計明細.mFrm集計明細
    Private ReadOnly mobjCommDB As New clsCommDBテスト With {.mstrPATH = gstrTestPath}
    Private ReadOnly mcnn As NpgsqlConnection
    Private ReadOnly mdtm基準日 As Date
    ''' <summary>
    ''' CO starts at 1 and gains 1 per colour-size row, so a product with three combinations has CO
    ''' 4, matching the CO - 1 slot loop in sub明細確認.
    ''' </summary>
    Private mdic品番 As Dictionary(Of String, Decimal())    '部門|メーカー|品番 → グループ,数,額,原価,前回,在庫,CO
    Private mdic組 As Dictionary(Of String, DataRow)        'メーカー|品番|カラー|サイズ

    'Load、Shown の代わり
    Public Sub New()
        ' Both calls must succeed before mcnnMate can be taken as the shared connection.
        Assert.True(mobjCommDB.pfc共通開始(Nothing))
        Assert.True(mobjCommDB.pfcDBOpen())
        mcnn = mobjCommDB.mcnnMate
        mfrm集計.gcnnMate = mcnn
        subグローバル初期化()
        ' xUnit builds a new instance of this class for each test, so every test rewires the
        ' globals to its own forms and DB object.
        gobjCommDB = mobjCommDB
        gFrmプリント範囲 = mfrm範囲
        gFrm集計明細 = mfrm集計
        ' The master lookup objects share the same connection as the aggregate form.
        For Each obj In New Object() {gobjBumon, gobjMaker, gobjSName, gobjKikak, gobjHinban}
            obj.mcnnMate = mcnn
        Next
        '設定ファイルと systm の行
        gintIni会社 = 1 : gintIni処理店舗 = 99999 : gintIni週開始曜日 = 1 : gint期首 = 4 : gint締日 = 0 : gintIniCSV_WRITE_Last = 1
        gstrAPL_PATH = gstrTestPath
        ' The screen definition must be read first because the header title comes from its first
        ' item.
        sub実行("subXml_画面定義_Read")
        gHeaderTitle = gudt項目Data(0).mstrMemo1.TrimEnd
        For Each strSub In {"subMainDataTable_Set", "subSubDataTable_Set", "subHinbanDataTable_Set", "SubMaster_NM_Set"}
            sub実行(strSub)
        Next
        ' The reference date is the newest sales date in the data, so date ranges in the tests
        ' stay relative to whatever the database holds.
        mdtm基準日 = Date.ParseExact(CStr(fncScalar(mcnn, "SELECT max(hiduke) FROM idou WHERE kind = 51")), "yyyyMMdd", Nothing)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Closes the connection opened in the constructor; xUnit calls Dispose after each test.
        mcnn.Close()
    End Sub

    Private Function fnc実行(strName As String, ParamArray objArg() As Object) As Object
        ' Looks up non-public instance methods on mFrmSK5020 and invokes them on this test's form.
        Return GetType(mFrmSK5020).GetMethod(strName, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(mfrm, objArg)
    End Function
    Private Sub sub実行(strName As String, ParamArray objArg() As Object)
        fnc実行(strName, objArg)
    End Sub

    '基準日（最後の売上日）から intDays 日
    Private Function fnc日(intDays As Integer, Optional strFmt As String = "yyyyMMdd") As Object
        ' Returns a string; assigning it to a Long field or an Integer array relies on VB's
        ' implicit conversion.
        Return Format(mdtm基準日.AddDays(intDays), strFmt)
    End Function

    Private Function fncTable(strSQL As String, ParamArray objArg() As Object) As DataTable
        Dim dtb As New DataTable
        ' Arguments are pasted into the SQL text by String.Format, so string values need their own
        ' quotes in the SQL.
        Using ada As New NpgsqlDataAdapter(String.Format(strSQL, objArg), mcnn)
            ada.Fill(dtb)
        End Using
        Return dtb
    End Function

    Private Function fnc行(dtb As DataTable) As List(Of String)
        ' Each row becomes one "|"-joined string, so comparing two lists checks values and row
        ' order together.
        Return dtb.Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r.ItemArray)).ToList
    End Function

    Private Function fnc列(dtb As DataTable) As String
        Return String.Join(",", dtb.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName))
    End Function

    '１回実行（中止なし）
    Private Function fnc集計() As DataTable
        ' The aggregation runs while the dialog is shown and the call returns after it closes; a
        ' cancelled run fails the test here.
        mfrm集計.ShowDialog()
        Assert.False(mfrm集計.gblnCancel)
        Return mfrm集計.gudtOutTable_1
    End Function

    '売上数だけ（グループなし）
    Private Sub sub売上数準備()
        mfrm集計.subPara_new()
        mfrm集計.gPara取得(51).blnGetFlag = True
        mfrm集計.gPara明細(1).blnGetFlag = True
    End Sub

    '入力画面：対象期間 1～6、表示順 1:売上額 2:売上数、集計単位 1:アイテム 2:ブランド
    Private Sub sub入力(int期間 As Integer, int順 As Integer, int単位 As Integer, int表示数 As Integer, strFrom As String, Optional strTo As String = Nothing)
        mfrm範囲.txt日付From = New NnsTextBox.NnsTextBox With {.Text = strFrom}
        ' With no To given, the range is the single From day.
        mfrm範囲.txt日付To = New NnsTextBox.NnsTextBox With {.Text = If(strTo, strFrom)}
        mfrm範囲.txtレポートFrom = New NnsTextBox.NnsTextBox With {.Text = CStr(int表示数)}
        mfrm範囲.rbn1_1 = New RadioButton With {.Checked = (int順 = 1)}
        mfrm範囲.rbn3_1 = New RadioButton With {.Checked = (int単位 = 1)}
        ' The six period buttons are fields named rbn2_1 to rbn2_6, set by reflection so exactly
        ' the chosen one is checked.
        For intI = 1 To 6
            mfrm範囲.GetType.GetField("rbn2_" & intI).SetValue(mfrm範囲, New RadioButton With {.Checked = (intI = int期間)})
        Next
        ' The condition check must accept the input before Fncデータ取得実行 is called.
        Assert.True(fnc実行("fnc実行条件チェック"))
    End Sub

    '期間の売上、前期間の売上、在庫を品番・カラー・サイズ別に SQL で
    Private Sub sub期待値(strMaker As String)
        ' The current-period filter is shared by three sums; the previous period {2}–{3} is used
        ' only for mkosu.
        Dim strUri = " FILTER (WHERE kind = 51 AND hiduke BETWEEN {0} AND {1}), 0)"
        ' Department and kikakcd1 are combined into one number, e.g. 10 and 2 give 10002; zkosu
        ' adds kinds 1, 7, 8, 9 and 10, subtracts kind 11 and ignores dates.
        Dim dtb = fncTable("SELECT i.bumon * 1000 + h.kikakcd1 AS bumon, i.maker, i.hinban, i.color, i.size, coalesce(sum(i.kosu)" & strUri & " AS ukosu," &
            " coalesce(sum(i.urkei)" & strUri & " AS urkei, coalesce(sum(i.dkei)" & strUri & " AS dkei," &
            " coalesce(sum(i.kosu) FILTER (WHERE kind = 51 AND hiduke BETWEEN {2} AND {3}), 0) AS mkosu," &
            " sum(CASE WHEN kind IN (1, 7, 8, 9, 10) THEN i.kosu WHEN kind = 11 THEN -i.kosu ELSE 0 END) AS zkosu" &
            " FROM idou i JOIN hinban h USING (maker, hinban) WHERE i.maker IN ({4}) GROUP BY 1, 2, 3, 4, 5",
            gintTS_Date, gintTE_Date, gintS_Date, gintE_Date, strMaker)
        mdic品番 = New Dictionary(Of String, Decimal())
        mdic組 = New Dictionary(Of String, DataRow)
        For Each r As DataRow In dtb.Rows
            Dim strKey As String = r("bumon") & "|" & r("maker") & "|" & r("hinban")
            ' Slot 0 holds the group key of the chosen unit, department for item or maker for
            ' brand.
            If Not mdic品番.ContainsKey(strKey) Then mdic品番(strKey) = {If(gintRbn3_Type = 1, r("bumon"), r("maker")), 0, 0, 0, 0, 0, 1}
            Dim dec = mdic品番(strKey)
            ' dec refers to the array stored in the dictionary, so these additions update it in
            ' place.
            dec(1) += r("ukosu") : dec(2) += r("urkei") : dec(3) += r("dkei") : dec(4) += r("mkosu") : dec(5) += r("zkosu") : dec(6) += 1
            ' Keyed without the department, matching how slot rows are looked up in sub明細確認.
            mdic組(r("maker") & "|" & r("hinban") & "|" & r("color") & "|" & r("size")) = r
        Next
    End Sub

    'gdtbMain を SQL と照合：グループ順、上位 N 件、品番の数字、カラー・サイズ枠
    Private Sub sub明細確認(strMaker As String, intN As Integer)
        sub期待値(strMaker)
        ' int1 is the ranking measure: order type 1 gives 2 (amount) and anything else 1
        ' (quantity); int2 is the other one, used as tie-breaker.
        Dim int1 As Integer = If(gintRbn1_Type = 1, 2, 1), int2 As Integer = 3 - int1
        Dim strGrp As String = If(gintRbn3_Type = 1, "BUMON", "MAKER"), strM1 = {"", "KOSU", "URKEI"}(int1), strM2 = {"", "KOSU", "URKEI"}(int2)
        Dim rows = gdtbMain.Rows.Cast(Of DataRow).ToList
        Assert.NotEmpty(rows)
        ' Group keys must appear in ascending order.
        Assert.Equal(rows.Select(Function(r) CInt(r(strGrp))).OrderBy(Function(i) i), rows.Select(Function(r) CInt(r(strGrp))))
        ' Only products with a positive ranking measure are expected to appear, grouped by slot 0.
        Dim grps = mdic品番.Values.Where(Function(v) v(int1) > 0).GroupBy(Function(v) v(0)).ToList
        ' Each group is cut to N rows, e.g. groups of 5 and 1 with N = 2 give 3 rows.
        Assert.Equal(grps.Sum(Function(g) Math.Min(g.Count, intN)), rows.Count)
        For Each grp In grps
            ' Within each group, rows must follow the top N by ranking measure then tie-breaker,
            ' compared as "primary/secondary" strings.
            Assert.Equal(Of String)(grp.OrderByDescending(Function(v) v(int1)).ThenByDescending(Function(v) v(int2)).Take(intN).Select(Function(v) v(int1) & "/" & v(int2)),
                         rows.Where(Function(r) r(strGrp) = grp.Key).Select(Function(r) CStr(r(strM1)) & "/" & CStr(r(strM2))))
        Next
        For Each r In rows
            Dim v = mdic品番(r("BUMON") & "|" & r("MAKER") & "|" & r("HINBAN"))
            Assert.Equal(String.Join("|", v.Skip(1)), String.Join("|", r("KOSU"), r("URKEI"), r("DKEI"), r("MKOSU"), r("ZKOSU"), r("CO")))
            ' A product has CO - 1 colour-size combinations, and at most 10 slots are filled.
            For intS = 1 To Math.Min(CInt(r("CO")) - 1, 10)
                Dim s = Format(intS, "00")
                Dim c = mdic組(r("MAKER") & "|" & r("HINBAN") & "|" & r("COLO" & s) & "|" & r("SIZE" & s))
                Assert.Equal(c("ukosu") & "|" & c("zkosu") & "|" & c("mkosu"), r("UKOSU" & s) & "|" & r("ZKOSU" & s) & "|" & r("MKOSU" & s))
                ' Slots must be ordered by descending slot quantity.
                If intS > 1 Then Assert.True(r("UKOSU" & s) <= r("UKOSU" & Format(intS - 1, "00")))
            Next
        Next
    End Sub

    '売上：日付・店舗一覧・品番範囲で絞り部門～サイズ別。前の条件は subPara_new で消える
    <Fact>
    Public Sub 集計_売上_条件とグループ()
        With mfrm集計
            ' These conditions are set before subPara_new so the result shows they were cleared.
            .gPara基本(27).blnWhereFlag = True : .gPara取得(7).blnGetFlag = True : .mblnMakerFree = True : .mudtMAKER_SET = {9} : .mintMAKER_Free_MAX = 1
            .subPara_new()
            .gParaヒント(4).strHinto = " /*+ INDEX(urtzm urtzm_idx_3) */ "
            .gPara基本(1).blnWhereFlag = True : .gPara基本(1).lngFrom = fnc日(-20) : .gPara基本(1).lngTo = fnc日(-3)
            .mblnTenpoFree = True : .mudtTENPO_SET = {1, 3} : .mintTENPO_Free_MAX = 2
            .gPara基本(26).blnWhereFlag = True : .gstrHINBANFrom = "A-1002" : .gstrHINBANTo = "B-2001"
            ' The G columns follow intGroup order, so 6, 8, 26, 27 and 28 give department, maker,
            ' product, colour and size in that order.
            .gPara基本(6).intGroup = 0 : .gPara基本(8).intGroup = 1 : .gPara基本(26).intGroup = 2 : .gPara基本(27).intGroup = 3 : .gPara基本(28).intGroup = 4
            .gPara取得(51).blnGetFlag = True
            .gPara明細(1).blnGetFlag = True : .gPara明細(2).blnGetFlag = True : .gPara明細(4).blnGetFlag = True
        End With
        Dim dtb = fnc集計()
        Assert.Equal("GBUMON,GMAKER,GHINBAN,GCOLOR,GSIZE,URIALL_KOSU,URIALL_URKEI,URIALL_DKEI", fnc列(dtb))
        Dim exp = fnc行(fncTable("SELECT bumon, maker, hinban, color, size, sum(kosu), sum(urkei), sum(dkei) FROM idou WHERE kind = 51" &
            " AND hiduke BETWEEN {0} AND {1} AND tenpo IN (1, 3) AND hinban BETWEEN 'A-1002' AND 'B-2001' GROUP BY 1, 2, 3, 4, 5 ORDER BY 1, 2, 3, 4, 5", fnc日(-20), fnc日(-3)))
        Assert.NotEmpty(exp)
        Assert.Equal(exp, fnc行(dtb))
    End Sub

    '在庫：日付条件なし、種別ごとと 41（数量×intTotal41 の合計）、グループは intGroup の順
    <Fact>
    Public Sub 集計_在庫_種別と係数付き合計()
        With mfrm集計
            .subPara_new()
            ' The dates are set but blnWhereFlag is not, so no date filter applies and the
            ' expected SQL has none.
            .gPara基本(1).lngFrom = fnc日(-100) : .gPara基本(1).lngTo = fnc日(-100)
            .gPara基本(8).intGroup = 0 : .gPara基本(6).intGroup = 1
            For Each intK In {1, 7, 8, 9, 10, 11}
                .gPara取得(intK).blnGetFlag = True
                ' Coefficients: kind 11 counts −1, kind 9 counts 2, the rest 1; TOT1_KOSU must
                ' equal the sum of quantity times coefficient.
                .gPara取得(intK).intTotal41 = If(intK = 11, -1, If(intK = 9, 2, 1))
            Next
            .gPara取得(41).blnGetFlag = True
            .gPara明細(1).blnGetFlag = True
        End With
        Dim dtb = fnc集計()
        Assert.Equal("GMAKER,GBUMON,GET01_KOSU,GET07_KOSU,GET08_KOSU,GET09_KOSU,GET10_KOSU,GET11_KOSU,TOT1_KOSU", fnc列(dtb))
        Dim strSum = String.Join(",", {1, 7, 8, 9, 10, 11}.Select(Function(k) "coalesce(sum(kosu) FILTER (WHERE kind = " & k & "), 0)"))
        Assert.Equal(fnc行(fncTable("SELECT maker, bumon, " & strSum & ", sum(kosu * CASE kind WHEN 11 THEN -1 WHEN 9 THEN 2 ELSE 1 END)" &
            " FROM idou WHERE kind IN (1, 7, 8, 9, 10, 11) GROUP BY 1, 2 ORDER BY 1, 2")), fnc行(dtb))
    End Sub

    '各列の範囲条件、自由選択（空の一覧は無制限）、該当なしの合計は NULL でなく０
    <Fact>
    Public Sub 集計_条件の列と自由選択()
        ' Position in this list equals the gPara基本 index, and "-" marks indexes with no single
        ' column to test.
        Dim str列 = Split("-,hiduke,-,tenpo,daibun,bunrui,bumon,siire,maker,kurasu,shohin,tanto,tokui,-,-,-,-,-,-,itaku,regi,-,-,-,-,-,hinban,color,size,kisetu", ",")
        ' The first sales row supplies one real value for each column's equality test.
        Dim r = fncTable("SELECT * FROM idou WHERE kind = 51 ORDER BY hiduke, hinban, tenpo LIMIT 1").Rows(0)
        For intN = 1 To 29
            If str列(intN) = "-" Then Continue For
            sub売上数準備()
            With mfrm集計
                .gPara基本(intN).blnWhereFlag = True
                ' For index 26 the product range lives in gstrHINBANFrom/To, so lngFrom is 0.
                .gPara基本(intN).lngFrom = If(intN = 26, 0, r(str列(intN))) : .gPara基本(intN).lngTo = .gPara基本(intN).lngFrom
                .gstrHINBANFrom = r("hinban") : .gstrHINBANTo = r("hinban")
            End With
            Assert.Equal(fncScalar(mcnn, String.Format("SELECT sum(kosu) FROM idou WHERE kind = 51 AND {0} = '{1}'", str列(intN), r(str列(intN)))), fnc集計().Rows(0)(0))
        Next

        '入力画面と同じく自由選択の項目は blnWhereFlag も立つ（範囲は使わない）
        sub売上数準備()
        With mfrm集計
            ' Flags are set for the free-selection items as the screen does; the store and
            ' supplier lists stay empty and so add no restriction.
            For Each intN In {3, 6, 7, 8, 29}
                .gPara基本(intN).blnWhereFlag = True
            Next
            .mblnTenpoFree = True : .mblnSiireFree = True
            .mblnBumonFree = True : .mudtBUMON_SET = {10, 30} : .mintBUMON_Free_MAX = 2
            .mblnMakerFree = True : .mudtMAKER_SET = {101, 103} : .mintMAKER_Free_MAX = 2
            .mblnKisetuFree = True : .mudtKISETU_SET = {1, 2} : .mintKISETU_Free_MAX = 2
        End With
        Assert.Equal(fncScalar(mcnn, "SELECT sum(kosu) FROM idou WHERE kind = 51 AND bumon IN (10, 30) AND maker IN (101, 103) AND kisetu IN (1, 2)"), fnc集計().Rows(0)(0))

        sub売上数準備()
        mfrm集計.gPara基本(1).blnWhereFlag = True
        mfrm集計.gPara基本(1).lngFrom = 20000101 : mfrm集計.gPara基本(1).lngTo = 20000131
        ' A range with no sales must return 0, not DBNull.
        Assert.Equal(0D, fnc集計().Rows(0)("URIALL_KOSU"))
    End Sub

    '中止：表ロック待ちの SQL を中止ボタンで打ち切る。次の実行で gblnCancel は戻る
    <Fact>
    Public Sub 集計_中止で打ち切り_次回は解除()
        Dim blnWait As Boolean
        Dim dtmLimit As Date = Now.AddSeconds(10)
        Dim tmr As New Timer With {.Interval = 20}
        Using cnnLock As New NpgsqlConnection(mobjCommDB.Xml初期設定.Xmlオラクル)
            cnnLock.Open()
            ' BEGIN and LOCK in one command leave the transaction open on cnnLock, so the
            ' aggregate's query on mcnn waits for the lock.
            fncScalar(cnnLock, "BEGIN; LOCK TABLE idou IN ACCESS EXCLUSIVE MODE")
            AddHandler tmr.Tick, Sub()
                                     ' True only once mcnn's backend is waiting on a lock, proving
                                     ' the query is blocked before cancelling.
                                     blnWait = CLng(fncScalar(cnnLock, "SELECT count(*) FROM pg_stat_activity WHERE wait_event_type = 'Lock' AND pid = " & mcnn.ProcessID)) = 1
                                     If Not blnWait And Now < dtmLimit Then Exit Sub
                                     tmr.Stop()
                                     ' The form's first Button is clicked as the cancel button,
                                     ' then ROLLBACK releases the lock so the stopped query can
                                     ' end.
                                     mfrm集計.Controls.OfType(Of Button).First.PerformClick()
                                     fncScalar(cnnLock, "ROLLBACK")
                                 End Sub
            sub売上数準備()
            tmr.Start()
            mfrm集計.ShowDialog()
        End Using
        Assert.True(blnWait)
        Assert.True(mfrm集計.gblnCancel)
        Assert.Equal(0, mfrm集計.gudtOutTable_1.Rows.Count)
        ' The next run must clear gblnCancel and return its single total row.
        Assert.Equal(1, fnc集計().Rows.Count)
    End Sub

    '対象期間ごとの期間と前期間（日付管理）、その期間の数字
    <Theory>
    <InlineData(1)>
    <InlineData(2)>
    <InlineData(3)>
    <InlineData(4)>
    <InlineData(5)>
    <InlineData(6)>
    Public Sub 実行_対象期間と前期間(int期間 As Integer)
        Dim dtm As Date = mdtm基準日.AddDays(-15)
        ' This is the expectation for period 6: the entered range and the 16 days before it.
        Dim int期待() As Integer = {fnc日(-15), fnc日(0), fnc日(-31), fnc日(-16)}
        sub入力(int期間, 1, 1, 8, fnc日(-15, "yyyy/MM/dd"), fnc日(0, "yyyy/MM/dd"))
        Assert.True(fnc実行("Fncデータ取得実行"))
        If int期間 < 6 Then
            ' For periods 1 to 5 the previous period is built from a base date one day, one week,
            ' one month, six months or one year earlier.
            Dim dtm前 = {dtm.AddDays(-1), dtm.AddDays(-7), dtm.AddMonths(-1), dtm.AddMonths(-6), dtm.AddYears(-1)}(int期間 - 1)
            int期待 = fnc期間(int期間, dtm).Concat(fnc期間(int期間, dtm前)).ToArray
        End If
        Assert.Equal(int期待, {gintTS_Date, gintTE_Date, gintS_Date, gintE_Date})
        Assert.Equal(CLng(fnc日(0)), mfrm集計.gPara基本(1).lngTo)      '最後の在庫は入力の終了日で
        sub明細確認("101, 102, 103", 8)
    End Sub

    Private Function fnc期間(int期間 As Integer, dtm As Date) As Integer()
        Dim obj As New cls日付管理 With {.mint週開始 = 1, .mint期首 = 4, .mint締日 = 0, .mintStartDate = Format(dtm, "yyyyMMdd")}
        obj.Fnc日付範囲取得()
        obj.Fnc年月範囲取得()
        Dim int() = {obj.mintStartDate, obj.mintStartDate, obj.mintStart週日付, obj.mintEnd週日付, obj.mintStart月日付, obj.mintEnd月日付,
                     obj.mintStart２半日付, obj.mintEnd２半日付, obj.mintStart年日付, obj.mintEnd年日付}
        ' The array holds start/end pairs, so period k takes elements 2k − 2 and 2k − 1, e.g.
        ' period 3 takes the month range; period 1 gives the start date twice.
        Return int.Skip(int期間 * 2 - 2).Take(2).ToArray
    End Function

    'アイテム別・売上数順・表示数 2、ブランド 101 と 103 を選択、店舗一覧は未選択（無制限）
    <Fact>
    Public Sub 実行_アイテム別_売上数順_表示数_ブランド選択()
        sub入力(2, 2, 1, 2, fnc日(0, "yyyy/MM/dd"))
        mfrm範囲.gFrmメーカー選択.mintmaker_Max = 3
        ' Brand 102 is listed but unselected, so only 101 and 103 are expected.
        mfrm範囲.gFrmメーカー選択.mudtmaker_SET = {101, 102, 103}.Select(Function(i) New Frmプリント範囲.udt選択_SET With {.intCd = i, .blnSEL = i <> 102}).ToArray
        mfrm範囲.gFrm店舗選択.mintTenpo_Max = 2
        ' No store is selected, which leaves the store list unrestricted.
        mfrm範囲.gFrm店舗選択.mudtTENPO_SET = {New Frmプリント範囲.udtTENPO_SET With {.intCd = 1}, New Frmプリント範囲.udtTENPO_SET With {.intCd = 2}}
        Assert.True(fnc実行("Fncデータ取得実行"))
        sub明細確認("101, 103", 2)
    End Sub

    '移動の無い範囲：取得は正常で gdtbMain は空（F5～F8 はメッセージ 15）
    <Fact>
    Public Sub 実行_該当なし()
        sub入力(1, 1, 1, 8, "2000/01/01")
        Assert.True(fnc実行("Fncデータ取得実行"))
        Assert.Equal(0, gdtbMain.Rows.Count)
    End Sub

    'F8：ＣＳＶ（タイトル、見出し B/C、品番ごとに１行）。ブランド別は売上額順。フォルダは終了時に設定ファイルへ
    <Theory>
    <InlineData(1)>
    <InlineData(2)>
    Public Sub ＣＳＶ_F8書出しと終了時のフォルダ保存(int集計単位 As Integer)
        ' Each run uses its own folder with a copy of the settings file, so saving at close cannot
        ' change the shared one.
        Dim strDir = Path.Combine(Path.GetTempPath(), "sk5020_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(Path.Combine(strDir, "INI"))
        File.Copy(Path.Combine(gstrTestPath, "INI", "SK5020_初期設定.xml"), Path.Combine(strDir, "INI", "SK5020_初期設定.xml"))
        mobjCommDB.mstr保存先 = Path.Combine(strDir, "rank.csv")
        sub入力(2, 1, int集計単位, 2, fnc日(0, "yyyy/MM/dd"))
        sub実行("gFrmプリント範囲_Out", 8)
        Assert.True(mobjCommDB.FncGET_MSG(27, 27))
        Assert.Equal(mobjCommDB.mstrMsg_1, mfrm範囲.CntFP.mcntFPstrMsg)

        Dim strLine = File.ReadAllLines(mobjCommDB.mstr保存先, Text.Encoding.GetEncoding("Shift_JIS"))
        Assert.Equal({"品番別ベストランキング(SK5020)", ""}, strLine.Take(2))
        Assert.StartsWith({"部門,部門S,部門名称,メーカー,メーカー名称,品番,品番名称,上代,", "メーカー,メーカー名称,品番,品番名称,部門,部門S,部門名称,上代,"}(int集計単位 - 1), strLine(2))
        ' The header line must have exactly 95 commas.
        Assert.Equal(95, strLine(2).Count(Function(c) c = ","c))
        ' Two title lines and one header line come before one line per row.
        Assert.Equal(gdtbMain.Rows.Count + 3, strLine.Length)
        sub明細確認("101, 102, 103", 2)       'gdtbMain は SQL と一致、ＣＳＶはその各行
        ' Names are keyed "main|code"; the added '8|0' and '6|0' entries give empty names for
        ' colour and size code 0 in unused slots.
        Dim dic名称 = fncTable("SELECT main || '|' || cd, nm FROM sname UNION VALUES ('8|0', ''), ('6|0', '')").Rows.Cast(Of DataRow).ToDictionary(Function(r) CStr(r(0)), Function(r) r(1))
        For intI = 0 To gdtbMain.Rows.Count - 1
            Dim r = gdtbMain.Rows(intI)
            Dim n = fncTable("SELECT b.nm, m.nm, h.nm, h.ukin, k.nm FROM hinban h JOIN maker m USING (maker) JOIN bumon b ON b.bumon = {0}" &
                " JOIN kikak k ON k.bumon = {0} AND k.kikakcd = 2 AND k.kikakmeis = h.kikakcd2 WHERE h.maker = {1} AND h.hinban = '{2}'", r("BUMON_M"), r("MAKER"), r("HINBAN")).Rows(0)
            Dim lst As New List(Of Object) From {r("BUMON_M"), r("BUMON_S"), n(0), r("MAKER"), n(1), r("HINBAN"), n(2)}
            ' For brand units, maker and product move ahead of the department columns.
            If int集計単位 = 2 Then lst = lst.Skip(3).Concat(lst.Take(3)).ToList
            lst.AddRange({Format(n(3), "#0"), n(4), r("MKOSU"), r("KOSU"), r("URKEI"), r("DKEI"), fnc率(r("URKEI") - r("DKEI"), r("URKEI"), r("DKEI")), r("ZKOSU")})
            For Each t In Enumerable.Range(1, 10).Select(Function(i) Format(i, "00"))
                lst.AddRange({r("COLO" & t), dic名称("8|" & r("COLO" & t)), r("SIZE" & t), dic名称("6|" & r("SIZE" & t)), r("MKOSU" & t), r("UKOSU" & t),
                    fnc率(r("UKOSU" & t), r("MKOSU" & t), r("UKOSU" & t)), r("ZKOSU" & t)})
            Next
            ' Every detail line ends with a trailing comma.
            Assert.Equal(String.Join(",", lst) & ",", strLine(3 + intI))
        Next
        Assert.Equal(strDir, gstrIniCSV_WRITE_PATHLast)

        ' Pointing the path at the temp folder makes FormClosed write the last CSV folder into the
        ' copied settings file, read back below.
        mobjCommDB.mstrPATH = strDir
        sub実行("mFrmSK5020_FormClosed", Nothing, Nothing)
        Dim obj As New clsCommDB With {.mstrPATH = strDir}
        Assert.True(obj.pfc共通開始(Nothing))
        Assert.Equal(strDir, obj.Xml初期設定.XmlCSV_WRITE_PATHLast)
        Directory.Delete(strDir, True)
    End Sub

    '百分率（b か c が０なら０）
    Private Function fnc率(a As Decimal, b As Decimal, c As Decimal) As String
        ' Returns "0" instead of dividing when either b or c is zero.
        Return If(b = 0 Or c = 0, "0", Format(CDbl(a) / CDbl(b) * 100, "#0"))
    End Function

    '保存ダイアログのキャンセル：メッセージ 22、ファイルは書かずフォルダも覚えない
    <Fact>
    Public Sub ＣＳＶ_保存キャンセル()
        ' The file and last folder are preset so the test can show a cancelled save leaves both
        ' unchanged.
        Dim strFile = Path.GetTempFileName()
        File.WriteAllText(strFile, "前回")
        mobjCommDB.mstrCSV_Write_File_Name = strFile
        gstrIniCSV_WRITE_PATHLast = "/前回"
        sub入力(2, 1, 1, 2, fnc日(0, "yyyy/MM/dd"))
        sub実行("gFrmプリント範囲_Out", 8)
        Assert.True(mobjCommDB.FncGET_MSG(22, 22))
        Assert.Equal(mobjCommDB.mstrMsg_1, mfrm範囲.CntFP.mcntFPstrMsg)
        Assert.Equal("前回", File.ReadAllText(strFile))
        Assert.Equal("/前回", gstrIniCSV_WRITE_PATHLast)
        File.Delete(strFile)
    End Sub

End Class
