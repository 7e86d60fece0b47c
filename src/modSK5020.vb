Imports common
Imports ORACLE
Imports Npgsql

Public Module modSK5020

    ''' <summary>
    ''' Program ID used as a fixed key; the tests look for settings and layout files named with the
    ''' same SK5020 prefix.
    ''' </summary>
    Public Const gstrPGMID As String = "SK5020"
    Public gstrVER As String = "Ver1.0"

    'クラス
    Public gobjCommDB As New clsCommDB
    Public gobjTenpo As New clsTenpo
    Public gobjBumon As New clsBumon
    Public gobjTanto As New clsTanto
    Public gobjSystm As New clsSystm
    Public gobjMaker As New clsMaker
    Public gobjSName As New clsSName
    Public gobjHinban As New clsHinban
    Public gobjKikak As New clsKikak
    Public gobj日付管理 As New cls日付管理
    ''' <summary>
    ''' Every class, form and DataTable field here is created once, when the module is first used.
    ''' The test helper subグローバル初期化 swaps in fresh instances, so code must read these fields each
    ''' time and not keep its own references.
    ''' </summary>
    Public gFrmMs_Get As New frmMASTER_GET.mFrmMASTER_GET
    Public gFrm集計明細 As New Frm集計明細.mFrm集計明細
    Public gFrmプリント範囲 As New Frmプリント範囲.mFrmプリント範囲

    Public mcnnMate As New NpgsqlConnection

    'パス
    Public gstrAPL_PATH As String

    '起動日付、時間
    Public gintSTART_Date As Integer
    Public gintSTART_Time As Integer

    '設定値
    Public gintIni会社 As Integer
    Public gintIni店舗 As Integer
    Public gstrIni名称 As String
    Public gintIni端末 As Integer
    Public gstrIni端末名称 As String
    Public glngIni担当者 As Long
    Public gintIni複数起動 As Integer
    Public gstrIniオラクル As String
    Public gstrIniCSV_READ_PATH As String
    Public gstrIniCSV_READ_PATHLast As String
    Public gintIniCSV_READ_Last As Integer
    Public gstrIniCSV_WRITE_PATH As String
    Public gstrIniCSV_WRITE_PATHLast As String
    Public gintIniCSV_WRITE_Last As Integer
    Public gstrIniEXCEL_PATH As String
    Public gstrIniPDF_PATH As String
    Public gstrIniLOG_PATH As String
    Public gstrIniLOG As String
    Public gintIni端末Level As Integer
    Public gintIni担当Level As Integer
    Public gintIniメンテMode As Integer
    Public gblnIni実行chk As Boolean
    Public gintIniSuperPassWord As Integer
    Public gintIniPrintNo As Integer
    Public gintIni検索 As Integer
    Public gintIni処理店舗 As Integer
    Public gstrIniプリンター As String
    Public gintIni週開始曜日 As Integer
    Public gintIni下代表示 As Integer
    Public gintIniTotalPage As Integer

    'システム
    Public gint期首 As Integer
    ''' <summary>
    ''' 0 means the month closes at month end. A value such as 20 makes each month run from the 21st
    ''' to the 20th, as the date-range tests trace. In the test data, clsSystm returns start month 4
    ''' and closing day 0.
    ''' </summary>
    Public gint締日 As Integer

    '画面定義
    Public gudt項目Data(23) As udt項目Data
    ''' <summary>
    ''' VB gives the upper index, not the count, so these arrays hold 24, 6, 3, 4 and 5 entries from
    ''' index 0.
    ''' </summary>
    Public gudtCommandData(5) As udtCommandData
    Public gudtチェックボックス項目Data(2) As udtチェックボックス項目Data
    Public gudtラジオボックス項目Data(3) As udtチェックボックス項目Data
    Public gudt帳票ヘッダー項目Data(4) As udt帳票ヘッダー項目Data
    Public gHeaderTitle As String
    Public gstrPrinterNm As String

    'ファンクションキーの色
    Public gcolB表示 As Color = Color.LightGreen
    Public gcolF表示 As Color = Color.Black
    Public gcolB即印字 As Color = Color.LightSkyBlue
    Public gcolF即印字 As Color = Color.Black
    Public gcolBＰＤＦ As Color = Color.Khaki
    Public gcolFＰＤＦ As Color = Color.Black
    Public gcolBＣＳＶ As Color = Color.PaleTurquoise
    Public gcolFＣＳＶ As Color = Color.Black

    '処理条件
    Public gint処理タイプ As Integer
    Public gbln表示完了 As Boolean
    Public bln処理 As Boolean
    Public gintRbn1_Type As Integer             '1:売上額 2:売上数
    Public gintRbn2_Type As Integer             '1:日次～6:期間
    Public gintRbn3_Type As Integer             '1:アイテム 2:ブランド
    Public gintMax As Integer                   '表示数
    Public gintPrintType As Integer             '1:表示 2:即印字 3:ＰＤＦ

    '日付
    Public gintInS_Date As Integer
    ''' <summary>
    ''' Dates are held as yyyyMMdd integers, such as 20261216, so ranges compare numerically and
    ''' 20261231 &lt; 20270101 holds across a year end.
    ''' </summary>
    Public gintInE_Date As Integer
    Public gintS_Date As Integer
    Public gintE_Date As Integer
    Public gintTS_Date As Integer
    Public gintTE_Date As Integer

    '合計
    Public gdecUkeiS(6) As Decimal
    ''' <summary>
    ''' Declared with upper bound 6, so each array has seven Decimal slots, indexes 0 to 6.
    ''' </summary>
    Public gdecSoriS(6) As Decimal
    Public gdecUkeiT As Decimal
    Public gdecSoriT As Decimal

    '集計中の１行
    Public Structure udtItemData
        Dim intBUMON As Integer
        Dim intBumon_M As Integer
        Dim intBumon_S As Integer
        Dim intMaker As Integer
        Dim strHinban As String
        Dim intColor As Integer
        Dim intSize As Integer
        Dim decKosu As Decimal
        Dim decUrkei As Decimal
        Dim decDkei As Decimal
        Dim decUKosu As Decimal
        Dim decZKosu As Decimal
        Dim decMKosu As Decimal
    End Structure
    ''' <summary>
    ''' A single shared row. udtItemData is a Structure, so assigning it to another variable copies
    ''' the values rather than sharing them.
    ''' </summary>
    Public gItemData As udtItemData

    'データテーブル
    Public gdtbMain As New DataTable
    Public gdtbSub As New DataTable
    Public gdtbHinban As New DataTable
    Public gdtbBumon As New DataTable
    Public gdtbMaker As New DataTable
    Public gdtbcolor As New DataTable
    Public gdtbsize As New DataTable
    Public gdtbKikak As New DataTable

    '品番マスター読込（無い時は空白、０）
    Public Sub SubHINBAN_Get(ByVal intMaker As Integer, ByVal strHinban As String)
        ' The Boolean result is dropped. Callers read gobjHinban.mudtHINBAN(0) instead, which the
        ' tests show is set to a blank name and a zero price when the maker and item pair is not
        ' found.
        Call gobjHinban.fncHINBAN_Get(intMaker, strHinban)
    End Sub

    '部門名称
    Public Function fncBumon_Nm_Get(ByVal intBumon_M As Integer, ByVal intBumon_S As Integer) As String
        ' gdtbBumon is keyed by the middle department code; the tests find 20 → メンズ.
        Return fncNm_Get(gdtbBumon, intBumon_M)
    End Function

    'メーカー名称
    Public Function fncmaker_Nm_Get(ByVal intMaker As Integer) As String
        Return fncNm_Get(gdtbMaker, intMaker)
    End Function

    'カラー名称
    Public Function fncColor_Nm_Get(ByVal intColor As Integer) As String
        Return fncNm_Get(gdtbcolor, intColor)
    End Function

    'サイズ名称
    Public Function fncSize_Nm_Get(ByVal intSize As Integer) As String
        Return fncNm_Get(gdtbsize, intSize)
    End Function

    '規格名称
    Public Function fncKIKAK_Nm_Get(ByVal intBumon As Integer, ByVal intKikakCd As Integer, ByVal intCode As Integer) As String
        ' The key array must follow the order of the table's three-column PrimaryKey: department,
        ' spec code, then value code.
        Dim rowFind As DataRow = gdtbKikak.Rows.Find(New Object() {intBumon, intKikakCd, intCode})
        If rowFind Is Nothing Then Return ""
        Return CStr(rowFind("NM"))
    End Function

    ''' <summary>
    ''' DataRowCollection.Find needs a PrimaryKey on the table. The tests build these tables with an
    ''' integer CD key column and an NM column. A code with no row gives "", so a zero code from a
    ''' missing item master shows as blank.
    ''' </summary>
    Private Function fncNm_Get(ByVal dtb As DataTable, ByVal intCd As Integer) As String
        Dim rowFind As DataRow = dtb.Rows.Find(intCd)
        If rowFind Is Nothing Then Return ""
        Return CStr(rowFind("NM"))
    End Function

End Module
