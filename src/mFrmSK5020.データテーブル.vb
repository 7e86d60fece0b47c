' Builds two in-memory aggregation tables for the form from sales rows. subRowData_Syori_Sub folds
' each incoming row into gdtbSub, keyed by department, maker, product number, colour and size. The
' kind argument (0, 1 or 2) decides which total column the row adds to. gdtbHinban holds the
' maker/product pairs seen so far: subsub_Insert adds pairs to it, and rows of kinds 0 and 2 are
' dropped unless their pair is already there. subdtbDataSub_To_Main then rolls every gdtbSub row
' into gdtbMain, keyed without colour and size, summing totals and spreading up to ten colour/size
' combinations into numbered slot columns. All steps pass values through the shared gItemData
' structure, and the three *_Set routines must build the table columns before any row is
' processed.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports common
Imports ORACLE


Partial Public Class mFrmSK5020
    Inherits System.Windows.Forms.Form

#Region "サブデータテーブル　サブルーチン"

    '       *********************************************************
    '    機能：	サブ集計　テーブル処理
    '       *********************************************************
    Private Sub subRowData_Syori_Sub(ByVal intType As Integer, ByVal dROW As DataRow)

        ' Five-part key for gdtbSub, in the same order as its primary key columns BUMON, MAKER,
        ' HINBAN, COLO, SIZE, since Rows.Find matches values by position.
        Dim strWork(4) As Object
        ' Two-part key for gdtbHinban: maker, then trimmed product number.
        Dim strKey(1) As Object
        Dim rowFind As DataRow

        '品番項目
        gItemData.intBumon_M = dROW("GBUMON")
        gItemData.intMaker = dROW("GMAKER")
        ' Trimmed so that the same product number with trailing padding lands on the same key in
        ' every table it is stored in.
        gItemData.strHinban = CStr(dROW("GHINBAN")).Trim
        gItemData.intColor = dROW("GCOLOR")
        gItemData.intSize = dROW("GSIZE")

        '品番テーブルデータ検索
        strKey(0) = gItemData.intMaker
        strKey(1) = gItemData.strHinban

        rowFind = gdtbHinban.Rows.Find(strKey)
        ' Kinds 0 and 2 only add to products already registered in gdtbHinban, so kind 1 rows must
        ' be processed first for a product to appear at all; a kind 1 row for an unknown product
        ' goes on and registers it in subsub_Insert.
        If rowFind Is Nothing And (intType = 0 Or intType = 2) Then
            Exit Sub
        End If

        '品番マスタからデータ取得
        Call SubHINBAN_Get(gItemData.intMaker, gItemData.strHinban)

        '部門CD
        gItemData.intBumon_S = gobjHinban.mudtHINBAN(0).mintKIKAKCD1
        ' Reads the first entry of gobjHinban.mudtHINBAN after the call above and packs the main
        ' department into the thousands with the sub code below it, e.g. main 12 and sub 34 give
        ' 12034; this keeps the two parts apart only while the sub code stays below 1000.
        gItemData.intBUMON = (gItemData.intBumon_M * 1000) + gItemData.intBumon_S

        ' Only the fields each kind later reads in subsub_Update matter: kind 0 uses decKosu for
        ' ZKOSU, kind 1 uses decKosu, decUrkei and decDkei, kind 2 uses decKosu for MKOSU. Any
        ' other kind sets nothing here and adds nothing there, though an unseen key still gets a
        ' row of zeros.
        Select Case intType
            '当日売上
            Case 0
                ' Today's count comes from TOT1_KOSU, while kinds 1 and 2 both read URIALL_KOSU.
                gItemData.decKosu = dROW("TOT1_KOSU")
                gItemData.decUrkei = 0          '----ADD 2003/11/28 当日の売上累計額を、０にする

                '売上集計
            Case 1
                gItemData.decKosu = dROW("URIALL_KOSU")
                ' Kind 1 is the only kind that carries amounts, so URKEI and DKEI in gdtbSub grow
                ' only from kind 1 rows.
                gItemData.decUrkei = dROW("URIALL_URKEI")

                '65packで実施----add 2002/07/17
                gItemData.decDkei = dROW("URIALL_DKEI")

            Case 2
                gItemData.decKosu = dROW("URIALL_KOSU")
                gItemData.decUrkei = 0          '----ADD 2003/11/28 当日の売上累計額を、０にする

        End Select


        '集計テーブルへの登録
        strWork(0) = gItemData.intBUMON
        strWork(1) = gItemData.intMaker
        strWork(2) = gItemData.strHinban
        strWork(3) = gItemData.intColor
        strWork(4) = gItemData.intSize

        ' The lookup includes colour and size, so each colour/size combination of a product keeps
        ' its own row here; they are merged only later in gdtbMain.
        rowFind = gdtbSub.Rows.Find(strWork)

        ' Both branches end in subsub_Update, so the totals of a newly inserted key equal the
        ' first row's figures.
        If rowFind Is Nothing Then
            'データが見つからない場合
            Call subsub_Insert(intType)
        Else
            'データがある場合
            Call subsub_Update(intType, rowFind)
        End If

    End Sub

    ''' <summary>
    ''' Creates the gdtbSub row for the key currently held in gItemData, and registers its
    ''' maker/product pair in gdtbHinban if absent so that later kind 0 and 2 rows for that product
    ''' are accepted.
    ''' </summary>
    Private Sub subsub_Insert(ByVal intType As Integer)

        Dim strKey(1) As Object
        Dim rowSub As DataRow

        '品番項目セット
        strKey(0) = gItemData.intMaker
        strKey(1) = gItemData.strHinban

        rowSub = gdtbHinban.Rows.Find(strKey)
        ' Only MAKER and HINBAN are set, because gdtbHinban has no other columns.
        If rowSub Is Nothing Then
            rowSub = gdtbHinban.NewRow
            rowSub("MAKER") = gItemData.intMaker
            rowSub("HINBAN") = gItemData.strHinban
            gdtbHinban.Rows.Add(rowSub)
        End If

        '集計テーブルへの登録データの作成
        rowSub = gdtbSub.NewRow

        '主キー
        rowSub("BUMON") = gItemData.intBUMON
        rowSub("MAKER") = gItemData.intMaker
        rowSub("HINBAN") = gItemData.strHinban
        rowSub("COLO") = gItemData.intColor
        rowSub("SIZE") = gItemData.intSize

        '付加情報
        rowSub("BUMON_M") = gItemData.intBumon_M
        ' The quantity update that follows runs on the detached row before Rows.Add. It works
        ' because every total column has DefaultValue 0, so CDec reads 0 rather than DBNull, and
        ' the row enters the table already holding its totals.
        rowSub("BUMON_S") = gItemData.intBumon_S

        '数量
        Call subsub_Update(intType, rowSub)

        '集計テーブルへの登録
        gdtbSub.Rows.Add(rowSub)

    End Sub

    ''' <summary>
    ''' Adds the current gItemData figures into the total columns that belong to the kind: 0 to
    ''' ZKOSU, 1 to URKEI, UKOSU and DKEI, 2 to MKOSU. It is called for both new and found rows, so
    ''' totals only accumulate; e.g. two kind 1 rows with counts 3 and 5 leave UKOSU at 8.
    ''' </summary>
    Private Sub subsub_Update(ByVal intType As Integer, _
                          ByVal rowFind As DataRow)

        '集計項目の更新
        Select Case intType
            Case 0      '当日
                ' CDec relies on the column never being DBNull, which the DefaultValue 0 set in
                ' subSubDataTable_Set ensures for rows made by NewRow.
                rowFind("ZKOSU") = CDec(rowFind("ZKOSU")) + gItemData.decKosu

            Case 1      '累計
                rowFind("URKEI") = CDec(rowFind("URKEI")) + gItemData.decUrkei
                rowFind("UKOSU") = CDec(rowFind("UKOSU")) + gItemData.decKosu
                ' 65packで追加----ADD 2002/07/18
                rowFind("DKEI") = CDec(rowFind("DKEI")) + gItemData.decDkei

            Case 2      '前月
                rowFind("MKOSU") = CDec(rowFind("MKOSU")) + gItemData.decKosu

        End Select

    End Sub

    ''' <summary>
    ''' Rolls every gdtbSub row into gdtbMain in table order; with an empty gdtbSub, intMax is -1
    ''' and the loop body never runs. It must run after all sub rows are collected, since gdtbMain
    ''' keeps only sums and the first ten colour/size slots.
    ''' </summary>
    Private Sub subdtbDataSub_To_Main()
        Dim intLoop As Integer
        Dim intMax As Integer


        intMax = gdtbSub.Rows.Count - 1

        For intLoop = 0 To intMax
            Call subRowData_Syori_main(gdtbSub.Rows(intLoop))
        Next

    End Sub

#End Region

#Region "メインデータテーブル　サブルーチン"


    '       *********************************************************
    '    機能：	サブ-> メイン　テーブル処理
    '       *********************************************************
    Private Sub subRowData_Syori_main(ByVal dROW As DataRow)

        ' Main rows are keyed only by department, maker and product number, so all colour/size
        ' rows of one product under one department merge into one gdtbMain row.
        Dim strWork(2) As Object
        Dim rowFind As DataRow

        gItemData.intBUMON = dROW("BUMON")
        gItemData.intMaker = dROW("MAKER")
        gItemData.strHinban = CStr(dROW("HINBAN")).Trim
        gItemData.intColor = dROW("COLO")
        gItemData.intSize = dROW("SIZE")

        gItemData.intBumon_M = dROW("BUMON_M")
        gItemData.intBumon_S = dROW("BUMON_S")

        ' The totals are copied as already summed per colour/size in gdtbSub; UKOSU becomes
        ' decUKosu, which subMain_Update adds into KOSU.
        gItemData.decUrkei = dROW("URKEI")
        gItemData.decUKosu = dROW("UKOSU")
        gItemData.decZKosu = dROW("ZKOSU")
        gItemData.decMKosu = dROW("MKOSU")

        '65packで追加はじまり---add 2002/07/17
        gItemData.decDkei = dROW("DKEI")
        '65packで追加おわり---add 2002/07/17

        strWork(0) = gItemData.intBUMON
        strWork(1) = gItemData.intMaker
        strWork(2) = gItemData.strHinban

        ' Insert and update both end in subMain_Update, which uses CO to pick the slot.
        rowFind = gdtbMain.Rows.Find(strWork)
        If rowFind Is Nothing Then
            Call subMain_Insert()
        Else
            Call subMain_Update(rowFind)
        End If

    End Sub

    Private Sub subMain_Insert()

        Dim rowADD As DataRow

        ' Creates the gdtbMain row for the key currently held in gItemData.
        rowADD = gdtbMain.NewRow

        '主キー
        rowADD("BUMON") = gItemData.intBUMON
        rowADD("MAKER") = gItemData.intMaker
        rowADD("HINBAN") = gItemData.strHinban

        '付加情報
        rowADD("BUMON_M") = gItemData.intBumon_M
        rowADD("BUMON_S") = gItemData.intBumon_S

        ' CO starts at 1 so the first colour/size goes into slot 01, and subMain_Update then
        ' leaves CO at 2; CO thus ends one above the number of colour/size rows merged so far.
        rowADD("CO") = 1
        Call subMain_Update(rowADD)

        ' Added only after the update so the row enters the table complete; until then Rows.Find
        ' cannot see it.
        gdtbMain.Rows.Add(rowADD)

    End Sub

    ''' <summary>
    ''' Adds the current sub row's totals to the product-level sums, then records its colour, size
    ''' and three counts in the numbered slot that CO points to. Slots are assigned, not added,
    ''' because each gdtbSub row is a distinct colour/size for this key. Example: the third
    ''' colour/size of a product arrives with CO = 3, fills COLO03 through MKOSU03 and leaves CO =
    ''' 4.
    ''' </summary>
    Private Sub subMain_Update(ByVal rowFind As DataRow)

        '品番
        Dim intCount As Integer = rowFind("CO")

        '金額
        rowFind("URKEI") = CDec(rowFind("URKEI")) + gItemData.decUrkei
        ' KOSU sums the cumulative counts (UKOSU) of all colour/size rows; URKEI and DKEI have no
        ' per-slot columns.
        rowFind("KOSU") = CDec(rowFind("KOSU")) + gItemData.decUKosu
        rowFind("MKOSU") = CDec(rowFind("MKOSU")) + gItemData.decMKosu

        rowFind("ZKOSU") = CDec(rowFind("ZKOSU")) + gItemData.decZKosu

        '65packで追加はじまり---add 2002/07/17
        rowFind("DKEI") = CDec(rowFind("DKEI")) + gItemData.decDkei
        '65packで追加おわり---add 2002/07/17

        '色、サイズ数量
        If intCount <= 10 Then
            ' From the eleventh colour/size onward (CO of 11 or more) no slot is written, but the
            ' row's figures still go into the totals above and CO keeps counting, so the slot
            ' counts can add up to less than KOSU.
            Select Case intCount
                Case 1
                    rowFind("COLO01") = gItemData.intColor
                    rowFind("SIZE01") = gItemData.intSize

                    rowFind("UKOSU01") = gItemData.decUKosu
                    rowFind("ZKOSU01") = gItemData.decZKosu
                    rowFind("MKOSU01") = gItemData.decMKosu

                Case 2
                    rowFind("COLO02") = gItemData.intColor
                    rowFind("SIZE02") = gItemData.intSize

                    rowFind("UKOSU02") = gItemData.decUKosu
                    rowFind("ZKOSU02") = gItemData.decZKosu
                    rowFind("MKOSU02") = gItemData.decMKosu

                Case 3
                    rowFind("COLO03") = gItemData.intColor
                    rowFind("SIZE03") = gItemData.intSize

                    rowFind("UKOSU03") = gItemData.decUKosu
                    rowFind("ZKOSU03") = gItemData.decZKosu
                    rowFind("MKOSU03") = gItemData.decMKosu

                Case 4
                    rowFind("COLO04") = gItemData.intColor
                    rowFind("SIZE04") = gItemData.intSize

                    rowFind("UKOSU04") = gItemData.decUKosu
                    rowFind("ZKOSU04") = gItemData.decZKosu
                    rowFind("MKOSU04") = gItemData.decMKosu

                Case 5
                    rowFind("COLO05") = gItemData.intColor
                    rowFind("SIZE05") = gItemData.intSize

                    rowFind("UKOSU05") = gItemData.decUKosu
                    rowFind("ZKOSU05") = gItemData.decZKosu
                    rowFind("MKOSU05") = gItemData.decMKosu

                Case 6
                    rowFind("COLO06") = gItemData.intColor
                    rowFind("SIZE06") = gItemData.intSize

                    rowFind("UKOSU06") = gItemData.decUKosu
                    rowFind("ZKOSU06") = gItemData.decZKosu
                    rowFind("MKOSU06") = gItemData.decMKosu

                Case 7
                    rowFind("COLO07") = gItemData.intColor
                    rowFind("SIZE07") = gItemData.intSize

                    rowFind("UKOSU07") = gItemData.decUKosu
                    rowFind("ZKOSU07") = gItemData.decZKosu
                    rowFind("MKOSU07") = gItemData.decMKosu

                Case 8
                    rowFind("COLO08") = gItemData.intColor
                    rowFind("SIZE08") = gItemData.intSize

                    rowFind("UKOSU08") = gItemData.decUKosu
                    rowFind("ZKOSU08") = gItemData.decZKosu
                    rowFind("MKOSU08") = gItemData.decMKosu

                Case 9
                    rowFind("COLO09") = gItemData.intColor
                    rowFind("SIZE09") = gItemData.intSize

                    rowFind("UKOSU09") = gItemData.decUKosu
                    rowFind("ZKOSU09") = gItemData.decZKosu
                    rowFind("MKOSU09") = gItemData.decMKosu

                Case 10
                    rowFind("COLO10") = gItemData.intColor
                    rowFind("SIZE10") = gItemData.intSize

                    rowFind("UKOSU10") = gItemData.decUKosu
                    rowFind("ZKOSU10") = gItemData.decZKosu
                    rowFind("MKOSU10") = gItemData.decMKosu

            End Select
        End If

        ' Advanced even when no slot was written, so CO minus 1 is the total number of colour/size
        ' rows merged.
        rowFind("CO") = intCount + 1

    End Sub

#End Region

#Region "サブルーチン"

    '       *********************************************************
    '    機能：	サブテーブル設定サブルーチン
    '       *********************************************************
    Private Sub subSubDataTable_Set()
        ' Builds the gdtbSub schema and must run before any subRowData_Syori_Sub call. It expects
        ' the table to have no columns yet, because Columns.Add throws DuplicateNameException for
        ' a name already present and Clear only removes rows.
        Dim dclKey(4) As DataColumn

        '単純クリア
        gdtbSub.Clear()

        '主キー設定
        dclKey(0) = gdtbSub.Columns.Add("BUMON", GetType(Integer))
        ' Every column gets DefaultValue 0 so rows from NewRow hold zeros and the CDec additions
        ' in subsub_Update never meet DBNull.
        gdtbSub.Columns("BUMON").DefaultValue = 0

        dclKey(1) = gdtbSub.Columns.Add("MAKER", GetType(Integer))
        gdtbSub.Columns("MAKER").DefaultValue = 0

        dclKey(2) = gdtbSub.Columns.Add("HINBAN", GetType(String))
        gdtbSub.Columns("HINBAN").DefaultValue = ""

        dclKey(3) = gdtbSub.Columns.Add("COLO", GetType(Integer))
        gdtbSub.Columns("COLO").DefaultValue = 0

        dclKey(4) = gdtbSub.Columns.Add("SIZE", GetType(Integer))
        gdtbSub.Columns("SIZE").DefaultValue = 0

        ' This key order must match strWork in subRowData_Syori_Sub, since Rows.Find compares
        ' values by position; the primary key also rejects a second row with the same five values.
        gdtbSub.PrimaryKey = dclKey

        '品番項目設定
        gdtbSub.Columns.Add("URKEI", GetType(Decimal))
        gdtbSub.Columns("URKEI").DefaultValue = 0

        gdtbSub.Columns.Add("UKOSU", GetType(Decimal))
        gdtbSub.Columns("UKOSU").DefaultValue = 0

        gdtbSub.Columns.Add("ZKOSU", GetType(Decimal))
        gdtbSub.Columns("ZKOSU").DefaultValue = 0

        gdtbSub.Columns.Add("MKOSU", GetType(Decimal))
        gdtbSub.Columns("MKOSU").DefaultValue = 0

        '付加情報
        gdtbSub.Columns.Add("BUMON_M", GetType(Integer))
        gdtbSub.Columns("BUMON_M").DefaultValue = 0

        gdtbSub.Columns.Add("BUMON_S", GetType(Integer))
        gdtbSub.Columns("BUMON_S").DefaultValue = 0

        '65packで追加-----
        gdtbSub.Columns.Add("DKEI", GetType(Decimal))
        gdtbSub.Columns("DKEI").DefaultValue = 0
    End Sub

    '       *********************************************************
    '    機能：	メインテーブル設定サブルーチン
    '       *********************************************************
    Private Sub subMainDataTable_Set()
        ' Builds the gdtbMain schema: a three-part key without colour and size, the product-level
        ' totals, the CO slot counter, and ten numbered groups of colour, size and three counts
        ' matching the ten cases in subMain_Update. Like subSubDataTable_Set, it expects none of
        ' these columns to exist yet.
        Dim dclKey(2) As DataColumn

        '単純クリア
        gdtbMain.Clear()

        '主キー設定
        dclKey(0) = gdtbMain.Columns.Add("BUMON", GetType(Integer))
        gdtbMain.Columns("BUMON").DefaultValue = 0

        dclKey(1) = gdtbMain.Columns.Add("MAKER", GetType(Integer))
        gdtbMain.Columns("MAKER").DefaultValue = 0

        dclKey(2) = gdtbMain.Columns.Add("HINBAN", GetType(String))
        gdtbMain.Columns("HINBAN").DefaultValue = ""

        ' The order BUMON, MAKER, HINBAN must match strWork in subRowData_Syori_main.
        gdtbMain.PrimaryKey = dclKey

        '品番項目設定
        gdtbMain.Columns.Add("URKEI", GetType(Decimal))
        gdtbMain.Columns("URKEI").DefaultValue = 0

        gdtbMain.Columns.Add("KOSU", GetType(Decimal))
        gdtbMain.Columns("KOSU").DefaultValue = 0

        gdtbMain.Columns.Add("MKOSU", GetType(Decimal))
        gdtbMain.Columns("MKOSU").DefaultValue = 0

        gdtbMain.Columns.Add("ZKOSU", GetType(Decimal))
        gdtbMain.Columns("ZKOSU").DefaultValue = 0

        '65packで追加-----2002/07/17
        gdtbMain.Columns.Add("DKEI", GetType(Decimal))
        gdtbMain.Columns("DKEI").DefaultValue = 0

        gdtbMain.Columns.Add("CO", GetType(Integer))
        ' This default of 0 is replaced by 1 in subMain_Insert before the first slot is filled.
        gdtbMain.Columns("CO").DefaultValue = 0

        '色、サイズ項目
        gdtbMain.Columns.Add("COLO01", GetType(Integer))
        ' Slot columns default to 0, so unused slots of products with fewer than ten colour/size
        ' rows read as zero.
        gdtbMain.Columns("COLO01").DefaultValue = 0

        gdtbMain.Columns.Add("SIZE01", GetType(Integer))
        gdtbMain.Columns("SIZE01").DefaultValue = 0

        gdtbMain.Columns.Add("UKOSU01", GetType(Decimal))
        gdtbMain.Columns("UKOSU01").DefaultValue = 0

        gdtbMain.Columns.Add("ZKOSU01", GetType(Decimal))
        gdtbMain.Columns("ZKOSU01").DefaultValue = 0

        gdtbMain.Columns.Add("MKOSU01", GetType(Decimal))
        gdtbMain.Columns("MKOSU01").DefaultValue = 0

        gdtbMain.Columns.Add("COLO02", GetType(Integer))
        gdtbMain.Columns("COLO02").DefaultValue = 0

        gdtbMain.Columns.Add("SIZE02", GetType(Integer))
        gdtbMain.Columns("SIZE02").DefaultValue = 0

        gdtbMain.Columns.Add("UKOSU02", GetType(Decimal))
        gdtbMain.Columns("UKOSU02").DefaultValue = 0

        gdtbMain.Columns.Add("ZKOSU02", GetType(Decimal))
        gdtbMain.Columns("ZKOSU02").DefaultValue = 0

        gdtbMain.Columns.Add("MKOSU02", GetType(Decimal))
        gdtbMain.Columns("MKOSU02").DefaultValue = 0

        gdtbMain.Columns.Add("COLO03", GetType(Integer))
        gdtbMain.Columns("COLO03").DefaultValue = 0

        gdtbMain.Columns.Add("SIZE03", GetType(Integer))
        gdtbMain.Columns("SIZE03").DefaultValue = 0

        gdtbMain.Columns.Add("UKOSU03", GetType(Decimal))
        gdtbMain.Columns("UKOSU03").DefaultValue = 0

        gdtbMain.Columns.Add("ZKOSU03", GetType(Decimal))
        gdtbMain.Columns("ZKOSU03").DefaultValue = 0

        gdtbMain.Columns.Add("MKOSU03", GetType(Decimal))
        gdtbMain.Columns("MKOSU03").DefaultValue = 0

        gdtbMain.Columns.Add("COLO04", GetType(Integer))
        gdtbMain.Columns("COLO04").DefaultValue = 0

        gdtbMain.Columns.Add("SIZE04", GetType(Integer))
        gdtbMain.Columns("SIZE04").DefaultValue = 0

        gdtbMain.Columns.Add("UKOSU04", GetType(Decimal))
        gdtbMain.Columns("UKOSU04").DefaultValue = 0

        gdtbMain.Columns.Add("ZKOSU04", GetType(Decimal))
        gdtbMain.Columns("ZKOSU04").DefaultValue = 0

        gdtbMain.Columns.Add("MKOSU04", GetType(Decimal))
        gdtbMain.Columns("MKOSU04").DefaultValue = 0

        gdtbMain.Columns.Add("COLO05", GetType(Integer))
        gdtbMain.Columns("COLO05").DefaultValue = 0

        gdtbMain.Columns.Add("SIZE05", GetType(Integer))
        gdtbMain.Columns("SIZE05").DefaultValue = 0

        gdtbMain.Columns.Add("UKOSU05", GetType(Decimal))
        gdtbMain.Columns("UKOSU05").DefaultValue = 0

        gdtbMain.Columns.Add("ZKOSU05", GetType(Decimal))
        gdtbMain.Columns("ZKOSU05").DefaultValue = 0

        gdtbMain.Columns.Add("MKOSU05", GetType(Decimal))
        gdtbMain.Columns("MKOSU05").DefaultValue = 0

        gdtbMain.Columns.Add("COLO06", GetType(Integer))
        gdtbMain.Columns("COLO06").DefaultValue = 0

        gdtbMain.Columns.Add("SIZE06", GetType(Integer))
        gdtbMain.Columns("SIZE06").DefaultValue = 0

        gdtbMain.Columns.Add("UKOSU06", GetType(Decimal))
        gdtbMain.Columns("UKOSU06").DefaultValue = 0

        gdtbMain.Columns.Add("ZKOSU06", GetType(Decimal))
        gdtbMain.Columns("ZKOSU06").DefaultValue = 0

        gdtbMain.Columns.Add("MKOSU06", GetType(Decimal))
        gdtbMain.Columns("MKOSU06").DefaultValue = 0

        gdtbMain.Columns.Add("COLO07", GetType(Integer))
        gdtbMain.Columns("COLO07").DefaultValue = 0

        gdtbMain.Columns.Add("SIZE07", GetType(Integer))
        gdtbMain.Columns("SIZE07").DefaultValue = 0

        gdtbMain.Columns.Add("UKOSU07", GetType(Decimal))
        gdtbMain.Columns("UKOSU07").DefaultValue = 0

        gdtbMain.Columns.Add("ZKOSU07", GetType(Decimal))
        gdtbMain.Columns("ZKOSU07").DefaultValue = 0

        gdtbMain.Columns.Add("MKOSU07", GetType(Decimal))
        gdtbMain.Columns("MKOSU07").DefaultValue = 0

        gdtbMain.Columns.Add("COLO08", GetType(Integer))
        gdtbMain.Columns("COLO08").DefaultValue = 0

        gdtbMain.Columns.Add("SIZE08", GetType(Integer))
        gdtbMain.Columns("SIZE08").DefaultValue = 0

        gdtbMain.Columns.Add("UKOSU08", GetType(Decimal))
        gdtbMain.Columns("UKOSU08").DefaultValue = 0

        gdtbMain.Columns.Add("ZKOSU08", GetType(Decimal))
        gdtbMain.Columns("ZKOSU08").DefaultValue = 0

        gdtbMain.Columns.Add("MKOSU08", GetType(Decimal))
        gdtbMain.Columns("MKOSU08").DefaultValue = 0

        gdtbMain.Columns.Add("COLO09", GetType(Integer))
        gdtbMain.Columns("COLO09").DefaultValue = 0

        gdtbMain.Columns.Add("SIZE09", GetType(Integer))
        gdtbMain.Columns("SIZE09").DefaultValue = 0

        gdtbMain.Columns.Add("UKOSU09", GetType(Decimal))
        gdtbMain.Columns("UKOSU09").DefaultValue = 0

        gdtbMain.Columns.Add("ZKOSU09", GetType(Decimal))
        gdtbMain.Columns("ZKOSU09").DefaultValue = 0

        gdtbMain.Columns.Add("MKOSU09", GetType(Decimal))
        gdtbMain.Columns("MKOSU09").DefaultValue = 0

        gdtbMain.Columns.Add("COLO10", GetType(Integer))
        gdtbMain.Columns("COLO10").DefaultValue = 0

        gdtbMain.Columns.Add("SIZE10", GetType(Integer))
        gdtbMain.Columns("SIZE10").DefaultValue = 0

        gdtbMain.Columns.Add("UKOSU10", GetType(Decimal))
        gdtbMain.Columns("UKOSU10").DefaultValue = 0

        gdtbMain.Columns.Add("ZKOSU10", GetType(Decimal))
        gdtbMain.Columns("ZKOSU10").DefaultValue = 0

        gdtbMain.Columns.Add("MKOSU10", GetType(Decimal))
        gdtbMain.Columns("MKOSU10").DefaultValue = 0

        '付加情報
        gdtbMain.Columns.Add("BUMON_M", GetType(Integer))
        gdtbMain.Columns("BUMON_M").DefaultValue = 0

        gdtbMain.Columns.Add("BUMON_S", GetType(Integer))
        gdtbMain.Columns("BUMON_S").DefaultValue = 0

    End Sub

    '       *********************************************************
    '    機能：	品番テーブル設定サブルーチン
    '       *********************************************************
    Private Sub subHinbanDataTable_Set()
        ' Builds gdtbHinban as a two-column keyed table of maker and product number, which this
        ' file uses only as a set of seen pairs in subRowData_Syori_Sub and subsub_Insert.
        Dim dclKey(1) As DataColumn

        '単純クリア
        gdtbHinban.Clear()

        '主キー設定
        dclKey(0) = gdtbHinban.Columns.Add("MAKER", GetType(Integer))
        gdtbHinban.Columns("MAKER").DefaultValue = 0

        dclKey(1) = gdtbHinban.Columns.Add("HINBAN", GetType(String))
        gdtbHinban.Columns("HINBAN").DefaultValue = 0

        ' The key order MAKER, HINBAN must match strKey in subRowData_Syori_Sub and subsub_Insert.
        gdtbHinban.PrimaryKey = dclKey

    End Sub

#End Region

End Class
