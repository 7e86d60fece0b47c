' Fills the shared definition records from split text rows, builds code-to-name lookup tables from
' master data, drives the print-range dialog's display, focus and change hooks, and exports a CSV
' file. Before `pfcCSV_Write_Main` runs, the CSV export sets the title, path, file name and filter
' on the shared `gobjCommDB` object, then reads back its status. On status 0 it writes a title
' line, a column-name row built from the report header records, and item rows, and posts a
' numbered message on the dialog footer for each outcome. The report header records must already
' be filled by `sub帳票ヘッダー項目定義変換処理` before `fncCSV_Write_Title` reads them. `gbln表示完了`, set in
' `gFrmプリント範囲_Disp_New_Go`, gates the got-focus handler, so the dialog must finish its initial
' display before focus events have any effect.
Option Strict Off
Option Explicit On

Partial Public Class mFrmSK5020
    Inherits System.Windows.Forms.Form

#Region "在庫グリッド項目定義取得処理"

    '------------------------------------------------------------------------------------------------
    'テーブル項目データ変換処理
    '------------------------------------------------------------------------------------------------
    Private Sub sub各項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)
        ' Copies one split definition row into item slot intI; element 0 is never read and
        ' elements 1 to 18 are, so the array needs at least 19 elements, and CInt or CLng throws
        ' on any non-numeric text in a numeric column.
        With gudt項目Data(intI)
            .mstrName = strData(1)
            .mintFlag = CInt(strData(2))
            .mintKey = CInt(strData(3))
            .mintPosX = CInt(strData(4))
            .mintPosY = CInt(strData(5))
            .mintIndex = CInt(strData(6))                       'テキストボックスのインデックス
            .mintTabStop = CInt(strData(7))          'テキストボックスのタブストップ
            .mintHome = CInt(strData(8))                       'テキストボックスのホーム
            .mintOrder = CInt(strData(9))                       '表示
            .mintNoteFlag = CInt(strData(10))                      '説明用
            .mstrNoteContents = strData(11)
            ' Column 12 is converted only when the item is editable (flag 1); for any other flag
            ' the value is forced to 0 and column 12 is not parsed, so it may hold non-numeric
            ' text on those rows.
            If .mintFlag = 1 Then               '変更可能
                .mintToTxtFlag = CInt(strData(12))   'テキスト化の表示位置（Ｏ：名称なし－１：名称有り）
            Else
                .mintToTxtFlag = 0
            End If
            ' Item 16 keeps its initial range as text (only the To side trimmed), while every
            ' other item parses columns 13 and 14 as Long; for example "0" and "99999" on item 3
            ' give 0 and 99999, but non-numeric text there throws for any item other than 16.
            If intI = 16 Then
                .mstrInitFrom = strData(13)
                .mstrInitTo = strData(14).Trim
            Else
                .mlngInitFrom = CLng(strData(13))
                .mlngInitTo = CLng(strData(14))
            End If
            .mintNnsMaxByte = CInt(strData(15))   'ＮＮＳテキストボックスの最大バイト数
            .mintCopyFlag = CInt(strData(16))   'ＣＳＶで選択される詳細（在庫）データのコピーフラグ
            .mstrMemo1 = strData(17)
            .mstrMemo2 = strData(18)

        End With
    End Sub
#End Region
#Region "コマンド項目定義取得処理"

    '------------------------------------------------------------------------------------------------
    'コマンドテーブルデータ変換処理
    '------------------------------------------------------------------------------------------------
    Private Sub subＣｏｍｍａｎｄ項目定義変換処理(ByVal strData() As String)
        Dim intI As Integer
        ' Element n goes to command slot n + 1, so slots are 1-based; with three elements only
        ' slots 1 to 3 are set and the rest keep their earlier values, and elements past index 4
        ' are visited but ignored by the Select.
        For intI = 0 To strData.GetUpperBound(0)
            Select Case intI
                Case 0
                    With gudtCommandData(1)
                        .mstrCommand = strData(0)
                    End With
                Case 1
                    With gudtCommandData(2)
                        .mstrCommand = strData(1)
                    End With
                Case 2
                    With gudtCommandData(3)
                        .mstrCommand = strData(2)
                    End With
                Case 3
                    With gudtCommandData(4)
                        .mstrCommand = strData(3)
                    End With
                Case 4
                    With gudtCommandData(5)
                        .mstrCommand = strData(4)
                    End With
            End Select
        Next
    End Sub
#End Region
#Region "帳票ヘッダー項目定義取得処理"

    '------------------------------------------------------------------------------------------------
    '帳票ヘッダーテーブルデータ変換処理
    '------------------------------------------------------------------------------------------------
    Private Sub sub帳票ヘッダー項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)
        ' Elements 1 to 30 map one-to-one onto header names 1 to 30 of record intI; element 0 is
        ' not read, so the row needs at least 31 elements or the index throws.
        With gudt帳票ヘッダー項目Data(intI)
            .mstrHeaderNm1 = strData(1)                       'プリントフラグ名称
            .mstrHeaderNm2 = strData(2)                       'プリントフラグ名称
            .mstrHeaderNm3 = strData(3)                       'プリントフラグ名称
            .mstrHeaderNm4 = strData(4)                       'プリントフラグ名称
            .mstrHeaderNm5 = strData(5)                       'プリントフラグ名称
            .mstrHeaderNm6 = strData(6)                       'プリントフラグ名称
            .mstrHeaderNm7 = strData(7)                       'プリントフラグ名称
            .mstrHeaderNm8 = strData(8)                       'プリントフラグ名称
            .mstrHeaderNm9 = strData(9)                       'プリントフラグ名称
            .mstrHeaderNm10 = strData(10)                       'プリントフラグ名称
            .mstrHeaderNm11 = strData(11)                       'プリントフラグ名称
            .mstrHeaderNm12 = strData(12)                       'プリントフラグ名称
            .mstrHeaderNm13 = strData(13)                       'プリントフラグ名称
            .mstrHeaderNm14 = strData(14)                       'プリントフラグ名称
            .mstrHeaderNm15 = strData(15)                       'プリントフラグ名称
            .mstrHeaderNm16 = strData(16)                       'プリントフラグ名称
            .mstrHeaderNm17 = strData(17)                       'プリントフラグ名称
            .mstrHeaderNm18 = strData(18)                       'プリントフラグ名称
            .mstrHeaderNm19 = strData(19)                       'プリントフラグ名称
            .mstrHeaderNm20 = strData(20)                       'プリントフラグ名称
            .mstrHeaderNm21 = strData(21)                       'プリントフラグ名称
            .mstrHeaderNm22 = strData(22)                       'プリントフラグ名称
            .mstrHeaderNm23 = strData(23)                       'プリントフラグ名称
            .mstrHeaderNm24 = strData(24)                       'プリントフラグ名称
            .mstrHeaderNm25 = strData(25)                       'プリントフラグ名称
            .mstrHeaderNm26 = strData(26)                       'プリントフラグ名称
            .mstrHeaderNm27 = strData(27)                       'プリントフラグ名称
            .mstrHeaderNm28 = strData(28)                       'プリントフラグ名称
            .mstrHeaderNm29 = strData(29)                       'プリントフラグ名称
            .mstrHeaderNm30 = strData(30)                       'プリントフラグ名称

        End With
    End Sub
#End Region
#Region "マスター名称取得処理"
    ''' <summary>
    ''' Builds five lookup tables in turn; each one adds its columns to an existing global
    ''' DataTable, and Columns.Add throws on a duplicate column name, so this can run only once per
    ''' table instance.
    ''' </summary>
    Private Sub SubMaster_NM_Set()
        Call subGetBumonNM()
        Call subGetMakerNM()
        Call subGetColorNM()
        Call subGetsizeNM()
        Call subGetkikakNM()
    End Sub
    Private Sub subGetBumonNM()
        Dim PrimaryKeys(0) As DataColumn

        ' The Int32 primary key on CD lets a name be found by code through Rows.Find, and a load
        ' that yields the same code twice breaks the key constraint.
        PrimaryKeys(0) = gdtbBumon.Columns.Add("CD", GetType(System.Int32))
        gdtbBumon.PrimaryKey = PrimaryKeys
        gdtbBumon.Columns.Add("NM", GetType(System.String))
        With gobjBumon
            .mintKaisya = gintIni会社
            Call .fncSQL_DataTable_Index_Get(gdtbBumon)
        End With
    End Sub
    Private Sub subGetMakerNM()
        Dim PrimaryKeys(0) As DataColumn

        PrimaryKeys(0) = gdtbMaker.Columns.Add("CD", GetType(System.Int32))
        gdtbMaker.PrimaryKey = PrimaryKeys
        gdtbMaker.Columns.Add("NM", GetType(System.String))
        With gobjMaker
            .mintKaisya = gintIni会社
            Call .fncSQL_DataTable_Index_Get(gdtbMaker)

        End With
    End Sub
    Private Sub subGetColorNM()
        Dim PrimaryKeys(0) As DataColumn

        PrimaryKeys(0) = gdtbcolor.Columns.Add("CD", GetType(System.Int32))
        gdtbcolor.PrimaryKey = PrimaryKeys
        gdtbcolor.Columns.Add("NM", GetType(System.String))
        ' Colour and size names share gobjSName and differ only by mintMain (8 here, 6 in the size
        ' loader), so mintMain must be set before every call; after SubMaster_NM_Set it is left at
        ' 6.
        With gobjSName
            .mintKaisya = gintIni会社
            .mintMain = 8
            Call .fncSNAME_DataTable_Get_NM(gdtbcolor)
        End With
    End Sub
    Private Sub subGetsizeNM()
        Dim PrimaryKeys(0) As DataColumn

        PrimaryKeys(0) = gdtbsize.Columns.Add("CD", GetType(System.Int32))
        gdtbsize.PrimaryKey = PrimaryKeys
        gdtbsize.Columns.Add("NM", GetType(System.String))
        With gobjSName
            .mintKaisya = gintIni会社
            .mintMain = 6
            Call .fncSNAME_DataTable_Get_NM(gdtbsize)
        End With
    End Sub
    Private Sub subGetkikakNM()
        Dim PrimaryKeys(2) As DataColumn

        ' The key spans three Int32 columns, so a lookup in this table needs all three values
        ' together, not the code alone.
        PrimaryKeys(0) = gdtbKikak.Columns.Add("BUMON", GetType(System.Int32))
        PrimaryKeys(1) = gdtbKikak.Columns.Add("KIKAKCD", GetType(System.Int32))
        PrimaryKeys(2) = gdtbKikak.Columns.Add("KIKAKMEIS", GetType(System.Int32))
        gdtbKikak.PrimaryKey = PrimaryKeys
        gdtbKikak.Columns.Add("NM", GetType(System.String))
        With gobjKikak
            .mintKAISYA = gintIni会社
            Call .fncSQL_DataTable_Index_Get(gdtbKikak)
        End With
    End Sub
#End Region
#Region "プリント範囲 画面初期設定"

    '-----------------------------------------------------------------------------
    '　処理概要：　既存処理
    '　パラメタ：　
    '　戻り値　：　
    '　備　　考：　
    '-----------------------------------------------------------------------------
    Public Sub gFrmプリント範囲_TxtIn(ByVal e As Integer)
        'テキストボックスにフォーカス来た時の対応
        Select Case e
            Case 1
        End Select
    End Sub
    '-----------------------------------------------------------------------------
    '　処理概要：　既存処理
    '　パラメタ：　
    '　戻り値　：　
    '　備　　考：　
    '-----------------------------------------------------------------------------
    Public Sub gFrmプリント範囲_ShownGo()
        'プリント範囲が表示された後の処理
        With gFrmプリント範囲
            '項目タイトルセット
            .CntHP.mcntHP_NAME(0) = gHeaderTitle
            ' The title is stored in slot 0 before mcntHP_Disp so the header shows the current
            ' gHeaderTitle.
            Call .CntHP.mcntHP_Disp()   'プリントフォームヘッダー表示

            '初期フォーカス
            .txt店舗From.Focus()


        End With
    End Sub
    '-----------------------------------------------------------------------------
    '　処理概要：　既存処理
    '　パラメタ：　
    '　戻り値　：　
    '　備　　考：　
    '-----------------------------------------------------------------------------
    Public Sub gFrmプリント範囲_Disp_New_Go()
        'プリント範囲が表示された後の処理
        gbln表示完了 = True
        ' Start and end are both gintSTART_Date; the two range calls then fill the month start and
        ' end values read below.
        With gobj日付管理
            .mintStartDate = gintSTART_Date
            .mintEndDate = gintSTART_Date
            Call .Fnc日付範囲取得()
            Call .Fnc年月範囲取得()
            '初期表示
            gFrmプリント範囲.txt年月日From.Text = Format(.mintStart月日付, "0000/00/00")
            gFrmプリント範囲.txt年月日２From.Text = Format(.mintStart月日付, "0000/00/00")
            gFrmプリント範囲.txt年月日To.Text = Format(.mintEnd月日付, "0000/00/00")
            gFrmプリント範囲.txt年月日２To.Text = Format(.mintEnd月日付, "0000/00/00")
        End With

        '初期フォーカス設定
        With gFrmプリント範囲
            ' With store value 99999, focus goes to the store box when item 1 is editable, else to
            ' the date box plus the store free-selection setup; any other store value focuses the
            ' department box.
            If gintIni処理店舗 = 99999 Then
                If .gudt項目Data(1).mintFlag = 1 Then
                    .txt店舗From.Focus()
                Else
                    .txt年月日From.Focus()
                    .Sub店舗自由選択()
                End If
            Else
                .txt部門From.Focus()
            End If
        End With
    End Sub
    '-----------------------------------------------------------------------------
    '　処理概要：　既存処理
    '　パラメタ：　
    '　戻り値　：　
    '　備　　考：　
    '-----------------------------------------------------------------------------
    Public Sub gFrmプリント範囲_TxtChg(ByVal e As Integer)
        'フォーカスが外れた時にそれなりの処理が必要なとき
        With gFrmプリント範囲
            Select Case e
                Case 1
                Case 2
            End Select
        End With
    End Sub
    '-----------------------------------------------------------------------------
    '　処理概要：　既存処理
    '　パラメタ：　
    '　戻り値　：　
    '　備　　考：　
    '-----------------------------------------------------------------------------
    Public Sub gFrmプリント範囲_Lost(ByVal e As Integer)
        ' Returns at once if the dialog object has not been created, so the With block below never
        ' runs on Nothing.
        If gFrmプリント範囲 Is Nothing Then Exit Sub
        'フォームを閉じる時にそれなりの処理が必要なとき
        With gFrmプリント範囲
            If .mblnChk_Cancel = False Then          'ｷｬﾝｾﾙでない場合のチェック内容
                Select Case e
                    Case 1
                End Select
            End If
            ' Cleared on every call, so a cancel skips the checks for one Lost event only.
            .mblnChk_Cancel = False
        End With
    End Sub
    '-----------------------------------------------------------------------------
    '　処理概要：　既存処理
    '　パラメタ：　
    '　戻り値　：　
    '　備　　考：　
    '-----------------------------------------------------------------------------
    Public Sub gFrmプリント範囲_Rbn1Chg(ByVal e As Integer)
        'ﾗｼﾞｵﾎﾞﾀﾝ１変更処理－－当分このサブを流用して使うようにする
        Select Case e
            Case 1
            Case 2
            Case 3
            Case 4
            Case 5
        End Select
    End Sub
    '-----------------------------------------------------------------------------
    '　処理概要：　既存処理
    '　パラメタ：　
    '　戻り値　：　
    '　備　　考：　
    '-----------------------------------------------------------------------------
    Public Sub gFrmプリント範囲_Rbn2Chg(ByVal e As Integer)
        'ﾗｼﾞｵﾎﾞﾀﾝ２変更処理－－当分このサブを流用して使うようにする
        Select Case e
            Case 1
            Case 2
            Case 3
            Case 4
            Case 5
        End Select
    End Sub
    '-----------------------------------------------------------------------------
    '　処理概要：　既存処理
    '　パラメタ：　
    '　戻り値　：　
    '　備　　考：　
    '-----------------------------------------------------------------------------
    Public Sub gFrmプリント範囲_Rbn3Chg(ByVal e As Integer)
        'ﾗｼﾞｵﾎﾞﾀﾝ３変更処理－－当分このサブを流用して使うようにする
        Select Case e
            Case 1
            Case 2
            Case 3
            Case 4
            Case 5
        End Select
    End Sub
    '-----------------------------------------------------------------------------
    '　処理概要：　既存処理
    '　パラメタ：　
    '　戻り値　：　
    '　備　　考：　
    '-----------------------------------------------------------------------------
    Public Sub gFrmプリント範囲_Chk1Chg(ByVal e As Integer)
        'ﾁｪｯｸ１変更処理－－当分このサブを流用して使うようにする
        Select Case e
            Case 1
            Case 2
            Case 3
            Case 4
            Case 5
        End Select
    End Sub
    '-----------------------------------------------------------------------------
    '　処理概要：　既存処理
    '　パラメタ：　
    '　戻り値　：　
    '　備　　考：　
    '-----------------------------------------------------------------------------
    Public Sub gFrmプリント範囲_Chk2Chg(ByVal e As Integer)
        'ﾁｪｯｸ２変更処理－－当分このサブを流用して使うようにする
        Select Case e
            Case 1
            Case 2
            Case 3
            Case 4
            Case 5
        End Select
    End Sub
    '-----------------------------------------------------------------------------
    '　処理概要：　既存処理
    '　パラメタ：　
    '　戻り値　：　
    '　備　　考：　
    '-----------------------------------------------------------------------------
    Public Sub gFrmプリント範囲_Got(ByVal e As Integer)
        ' Focus is ignored until the initial display finishes; mintBakGot_e holds the last control
        ' number so refocusing the same control does nothing, and each Get flag keeps its
        ' free-selection setup to a single run. E.g. first focus on 102 runs the department setup;
        ' returning to 102 after 104 passes the first check but the flag blocks a rerun.
        If gbln表示完了 Then
            If Me.mintBakGot_e <> e Then
                mintBakGot_e = e
                'ﾌｫｰｶｽを受け取ったとき
                With gFrmプリント範囲
                    Select Case e
                        Case 102
                            If Me.mblnBumonFree_Get = False Then
                                Call .Sub部門自由選択()
                                Me.mblnBumonFree_Get = True
                            End If
                        Case 104
                            If Me.mblnMakerFree_Get = False Then
                                Call .Subメーカー自由選択()
                                Me.mblnMakerFree_Get = True
                            End If
                        Case 105
                            If Me.mblnkisetFree_Get = False Then
                                Call .Sub季節自由選択()
                                Me.mblnkisetFree_Get = True
                            End If
                    End Select
                End With
            End If
        End If
    End Sub
#End Region
#Region "ＣＳＶ書出処理"

    '------------------------------------------------------------------------------------------------
    'ＣＳＶ書出し処理
    '------------------------------------------------------------------------------------------------
    Private Sub subＣＳＶ書出処理()
        ' Shows message 26 first, loads the CSV settings into gobjCommDB, runs its common write
        ' routine, and branches on the status it leaves in mintCSV_Write_Status.
        Dim intRtn As Integer

        With gobjCommDB
            If .FncGET_MSG(26, 26) Then
                gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
            End If
        End With
        Call gFrmプリント範囲.CntFP.cntsubFP_Disp(enumFPMsg_Type.ZZ_STRINFO)

        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＣＳＶ書出し" '書出しタイトル
        ' When the INI flag is 1, the last path used this session is offered instead of the fixed
        ' INI path.
        If gintIniCSV_WRITE_Last = 1 Then
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATHLast       '書出しパス作成
        Else
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATH       '書出しパス作成
        End If
        gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".csv"
        gobjCommDB.mstrCSV_Write_Filter = "CSVファイル(*.csv)|*.CSV"   'ファイルフィルター
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".CSV"                'フィルターチェック"
        Call gobjCommDB.pfcCSV_Write_Main() 'csv書出し共通用


        intRtn = gobjCommDB.mintCSV_Write_Status
        ' Status 0 proceeds to writing; 1 and 2 post messages 21 and 22, and any other value posts
        ' 20; only status 0 writes anything.
        If intRtn = 0 Then
            If fncCSV_Write_Head() Then             'ヘッダー情報書き込み処理
                If fncCSV_Write_Item() Then
                    With gobjCommDB
                        If .FncGET_MSG(27, 27) Then
                            gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                        End If
                    End With
                    Call gFrmプリント範囲.CntFP.cntsubFP_Disp(enumFPMsg_Type.ZZ_STRINFO)
                    ' Stored only after the head, title and item rows all succeed, so a failed
                    ' export leaves the previous last path in place.
                    gstrIniCSV_WRITE_PATHLast = gobjCommDB.mstrCSV_Write_Path
                End If
            End If
        ElseIf intRtn = 1 Then
            With gobjCommDB
                If .FncGET_MSG(21, 21) Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With
            Call gFrmプリント範囲.CntFP.cntsubFP_Disp(enumFPMsg_Type.ZZ_STRINFO)
        ElseIf intRtn = 2 Then
            With gobjCommDB
                If .FncGET_MSG(22, 22) Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With
            Call gFrmプリント範囲.CntFP.cntsubFP_Disp(enumFPMsg_Type.ZZ_STRINFO)
        Else
            With gobjCommDB
                If .FncGET_MSG(20, 20) Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With
            Call gFrmプリント範囲.CntFP.cntsubFP_Disp(enumFPMsg_Type.ZZ_STRINFO)
        End If

    End Sub
    '------------------------------------------------------------------------------------------------
    'ファイルヘッダー情報(ＣＳＶヘッダー情報)を返す
    '------------------------------------------------------------------------------------------------
    Private Function fncCSV_Write_Head() As Boolean
        Dim strHead As String
        ' The first line is the spaceless title plus the program ID in parentheses, ending in an
        ' explicit CR LF; it is written with False as the second argument, while the title row
        ' uses True.
        strHead = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "(" & gstrPGMID & ")" & Chr(13) & Chr(10)
        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, False, strHead) Then  '１行目
            ' The head counts as written only if the column-name row also succeeds; that function
            ' shows its own error message, so nothing more is shown here.
            If fncCSV_Write_Title() Then       'Ｃｓｖタイトル項目書き込み処理
                Return True
            Else
                Return False
            End If
        Else
            With gobjCommDB
                If .FncGET_MSG(20, 20) Then
                    ' On failure message 20 appears in a dialog box and False makes the caller
                    ' skip the item rows.
                    MsgBox(.mstrMsg_1)
                End If
            End With
            Return False
        End If

    End Function
    '------------------------------------------------------------------------------------------------
    'タイトル情報(ＣＳＶタイトル情報)を書き込み
    '------------------------------------------------------------------------------------------------
    Private Function fncCSV_Write_Title() As Boolean
        Dim intI, intMemo2 As Integer
        Dim strWrite As String = ""

        ' Radio group 3 type 1 selects header record 2; any other value selects record 3.
        If gintRbn3_Type = 1 Then
            intMemo2 = 2
        Else
            intMemo2 = 3
        End If


        ' Names 1 to 15 are written once, then names 16 to 23 ten times, giving 15 + 80 = 95
        ' columns; every name is followed by a comma, so the row ends in a comma, and names 24 to
        ' 30 are never written.
        strWrite = strWrite & gudt帳票ヘッダー項目Data(intMemo2).mstrHeaderNm1 & ","
        strWrite = strWrite & gudt帳票ヘッダー項目Data(intMemo2).mstrHeaderNm2 & ","
        strWrite = strWrite & gudt帳票ヘッダー項目Data(intMemo2).mstrHeaderNm3 & ","
        strWrite = strWrite & gudt帳票ヘッダー項目Data(intMemo2).mstrHeaderNm4 & ","
        strWrite = strWrite & gudt帳票ヘッダー項目Data(intMemo2).mstrHeaderNm5 & ","
        strWrite = strWrite & gudt帳票ヘッダー項目Data(intMemo2).mstrHeaderNm6 & ","
        strWrite = strWrite & gudt帳票ヘッダー項目Data(intMemo2).mstrHeaderNm7 & ","
        strWrite = strWrite & gudt帳票ヘッダー項目Data(intMemo2).mstrHeaderNm8 & ","
        strWrite = strWrite & gudt帳票ヘッダー項目Data(intMemo2).mstrHeaderNm9 & ","
        strWrite = strWrite & gudt帳票ヘッダー項目Data(intMemo2).mstrHeaderNm10 & ","
        strWrite = strWrite & gudt帳票ヘッダー項目Data(intMemo2).mstrHeaderNm11 & ","
        strWrite = strWrite & gudt帳票ヘッダー項目Data(intMemo2).mstrHeaderNm12 & ","
        strWrite = strWrite & gudt帳票ヘッダー項目Data(intMemo2).mstrHeaderNm13 & ","
        strWrite = strWrite & gudt帳票ヘッダー項目Data(intMemo2).mstrHeaderNm14 & ","
        strWrite = strWrite & gudt帳票ヘッダー項目Data(intMemo2).mstrHeaderNm15 & ","
        ' The loop body does not use intI, so each of the ten passes appends the same eight names
        ' in the same order.
        For intI = 1 To 10
            strWrite = strWrite & gudt帳票ヘッダー項目Data(intMemo2).mstrHeaderNm16 & ","
            strWrite = strWrite & gudt帳票ヘッダー項目Data(intMemo2).mstrHeaderNm17 & ","
            strWrite = strWrite & gudt帳票ヘッダー項目Data(intMemo2).mstrHeaderNm18 & ","
            strWrite = strWrite & gudt帳票ヘッダー項目Data(intMemo2).mstrHeaderNm19 & ","
            strWrite = strWrite & gudt帳票ヘッダー項目Data(intMemo2).mstrHeaderNm20 & ","
            strWrite = strWrite & gudt帳票ヘッダー項目Data(intMemo2).mstrHeaderNm21 & ","
            strWrite = strWrite & gudt帳票ヘッダー項目Data(intMemo2).mstrHeaderNm22 & ","
            strWrite = strWrite & gudt帳票ヘッダー項目Data(intMemo2).mstrHeaderNm23 & ","
        Next

        ' No CR LF is added to this row, unlike the first line; on failure message 20 appears in a
        ' dialog box and False stops the export before any item rows.
        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strWrite) Then  'タイトル行
            Return True
        Else
            With gobjCommDB
                If .FncGET_MSG(20, 20) Then
                    MsgBox(.mstrMsg_1)
                End If
            End With
            Return False
        End If

    End Function
#End Region
End Class
