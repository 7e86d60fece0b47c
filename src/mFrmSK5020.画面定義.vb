' Builds the form's screen definition from comma-separated text rows held on mXml画面定義.
' subXML_NoFile fills each row with a built-in default and serializes the whole object to
' mstrXml画面定義_File in Shift_JIS, replacing any existing file. subXml_to_項目Data then splits each
' row on commas and hands the pieces, with a fixed slot number, to converters that copy them into
' the gudt tables for items, check boxes, radio groups and report headers. It then takes the
' printer name and the fields of mstrCommand. In the definition rows field 0 is a Dummy
' placeholder, so the shown converters start reading at index 1.
Imports System.IO
Imports System.Xml.Serialization

Partial Public Class mFrmSK5020
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Writes a default definition file. Every row property of mXml画面定義 gets its built-in text
    ''' before the object is serialized, and the StreamWriter is opened with append set to False, so
    ''' an existing file is overwritten rather than extended.
    ''' </summary>
    Private Sub subXML_NoFile()

        ' Xml名称 is a column-name row, not an item: its fields name the columns that the item rows
        ' below line up with (Name, Flag, Key, PosX, PosY and so on), and subXml_to_項目Data never
        ' converts it.
        mXml画面定義.Xml名称 = "Dummy,Name           ,Flag,Key,PosX,PosY,Inde,Tabs,Home,Order,Note,NoteContents          ,ToTxtFlag,InitFrom,     InitTo       ,NnsMaxByte,CopyFlag,Memo1                                                      ,Meno2             ,"
        '-------------------------------------------------------------------------------------------------------------------20110209時点
        mXml画面定義.Xmlタイトル = "Dummy,           ,0001,000,0000,0000,0000,0000,0999,00000,0000,                      ,000000000,0000000000000,0000000000000,0000000000,00000000,品番別ベストランキング    　　　　　                   ,                  ,"
        ' Item rows follow the Xml名称 layout. Splitting Xml店舗 gives strData(1) = the label 店舗コード*:
        ' with trailing spaces, strData(4) = 0220 under PosX and strData(5) = 0110 under PosY, and
        ' its InitFrom/InitTo range 0 to 99999 matches NnsMaxByte 5, the digit count of 99999.
        mXml画面定義.Xml店舗 = "Dummy,店舗コード*:   ,0010,003,0220,0110,0001,0001,0003,00001,0000,店舗                  ,000000001,0000000000000,0000000099999,0000000005,00000001,店舗を設定してください。　０－９９９９９                   ,                  ,"
        mXml画面定義.Xml年月 = "Dummy,基準年月*:     ,0001,000,0220,0360,0005,0000,0900,00000,0002,年月                  ,000000001,0000000000000,0000000999999,0000000008,00000000,年月を設定してください。                                   ,                  ,"
        mXml画面定義.Xml日付 = "Dummy,基準日付*:     ,0001,001,0220,0385,0006,0001,0900,00000,0002,日付                  ,000000000,0000000000000,0000088888888,0000000007,00000001,基準日付を設定してください。                                   ,                  ,"
        mXml画面定義.Xml大分類 = "Dummy,大分類*:     ,0000,004,0220,0215,0000,0000,0007,00000,0000,大分類                ,000000001,0000000000000,0000000009999,0000000004,00000001,大分類を設定してください。　０－９９９９                   ,                  ,"
        mXml画面定義.Xml分類 = "Dummy,分類*:         ,0000,005,0220,0265,0000,0000,0006,00000,0000,分類                  ,000000001,0000000000000,0000000009999,0000000004,00000001,分類を設定してください。　０－９９９９                     ,                  ,"
        mXml画面定義.Xml部門 = "Dummy,アイテム*:  　 ,0010,006,0220,0160,0002,0001,0005,00001,0000,部門                  ,000000001,0000000000000,0000000009999,0000000004,00000001,アイテムを設定してください。　０－９９９９                     ,                  ,"
        mXml画面定義.Xml仕入先 = "Dummy,仕入先*:     ,0000,007,0220,0386,0000,0000,0008,00001,0000,仕入先                ,000000001,0000000000000,0000000999999,0000000006,00000001,仕入先を設定してください。　０－９９９９９９               ,                  ,"
        ' This row is stored as Xmlメーカー but labelled ブランド; its range 0 to 999999999 has nine
        ' digits, matching NnsMaxByte 9.
        mXml画面定義.Xmlメーカー = "Dummy,ブランド*: ,0010,008,0220,0210,0003,0001,0009,00001,0000,メーカー              ,000000001,0000000000000,0000999999999,0000000009,00000001,ブランドを設定してください。　０－９９９９９９９９９       ,                  ,"
        '-------------------------------------------------------------------------------------------------------------------20110222時点
        mXml画面定義.Xml商品 = "Dummy,商品*:         ,0000,010,0220,0415,0000,0000,0101,00001,0000,商品　　              ,000000001,0000000000000,9999999999999,0000000013,00000001,商品を設定してください。　０－９９９９９９９９９           ,                  ,"
        mXml画面定義.Xml得意先 = "Dummy,得意先*:     ,0000,012,0220,0554,0000,0000,0022,00001,0000,得意先　              ,000000001,0000000000000,0000000999999,0000000005,00000001,得意先を設定してください。　０－９９９９９９９９９         ,                  ,"
        mXml画面定義.Xml担当者 = "Dummy,担当者*:   　,0000,011,0220,0234,0000,0000,0014,00001,0000,担当者　　            ,000000001,0000000000000,0000000099999,0000000005,00000001,担当者を設定してください。　０－９９９９９９９９９         ,                  ,"
        mXml画面定義.Xmlクラス = "Dummy,クラス*:   　,0000,009,0220,0498,0000,0000,0023,00001,0000,クラス　　            ,000000001,0000000000000,0000000009999,0000000004,00000001,クラスを設定してください。　０－９９９９                   ,                  ,"
        ' Unlike the other item rows this one has a non-zero InitFrom: the range is 70 to 90 with
        ' NnsMaxByte 2, matching its prompt for the cumulative share used for the A and B ranks.
        mXml画面定義.Xml委託 = "Dummy,ランク設定 :   ,0000,019,0220,0480,0000,0000,0999,00001,0001,　　                  ,000000001,0000000000070,0000000000090,0000000002,00000000,ＡＢランクの累積構成比を設定してください。　             　　　,                  ,"
        mXml画面定義.Xmlレポート = "Dummy,表示数 :   ,0001,015,0220,0470,0007,0001,0999,00001,0000,レポート　            ,000000000,0000000000008,0000000009999,0000000002,00000001,レポート番号を設定してください。　０－９９９９  　　       ,                  ,"
        mXml画面定義.Xmlレジ = "Dummy,レジ番号 :     ,0000,020,0220,0430,0000,0000,0999,00001,0000,レジ番号　            ,000000001,0000000000000,0000000009999,0000000004,00000001,レジ番号を設定してください。　０－９９９９  　　      　　 ,                  ,"
        '-------------------------------------------------------------------------------------------------------------------20110128時点追加
        mXml画面定義.Xml品番 = "Dummy,品番*: 　　　　,0000,021,0220,0436,0000,0000,0030,00001,0000,品番番号　            ,000000001,           ,zzzzzzzzzzzzzzz,0000000015,00000001,品番を設定してください。　　　　　　　　　　　　     　　  ,                  ,"
        mXml画面定義.Xmlカラー = "Dummy,カラー*: 　　,0000,021,0220,0436,0000,0000,1308,00001,0000,カラー　　            ,000000001,0000000000000,0000000000999,0000000003,00000001,カラー番号を設定してください。　　　　　　　　　　　　     ,                  ,"
        mXml画面定義.Xmlサイズ = "Dummy,サイズ*: 　　,0000,021,0220,0486,0000,0000,1306,00001,0000,サイズ                ,000000001,0000000000000,0000000000099,0000000003,00000001,サイズ番号を設定してください。　　　　　　　　　　　　     ,                  ,"
        mXml画面定義.Xml季節 = "Dummy,シーズン*: 　　,0010,021,0220,0260,0004,0001,1303,00001,0000,シーズン              ,000000001,0000000000000,0000000000009,0000000001,00000001,シーズン番号を設定してください。　　　　　　　　　　　　   ,                  ,"
        '-------------------------------------------------------------------------------------------------------------------
        mXml画面定義.Xml年月日 = "Dummy,  仕入期間*: ,0000,001,0220,0215,0000,0000,0900,00001,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,仕入対象期間を設定してください。                                 ,                  ,"
        mXml画面定義.Xml年月日２ = "Dummy,売上期間*: ,0000,001,0220,0265,0000,0000,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,売上対象期間を設定してください。                                 ,                  ,"
        mXml画面定義.Xml年月日３ = "Dummy,年月日３*: ,0000,001,0220,0486,0000,0000,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,年月日を設定してください。                                 ,                  ,"
        mXml画面定義.Xml年月日４ = "Dummy,年月日４*: ,0000,001,0220,0536,0000,0000,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,年月日を設定してください。                                 ,                  ,"
        '-------------------------------------------------------------------------------------------------------------------20110209時点
        mXml画面定義.Xmlチェック1 = "Dummy,0,プリント店舗,220,430,590,062,1,152,024,個別店舗,1,388,024,店舗合計,0,588,024,box3    ,0,788,024,box4    ,0,588,024,box5    ,0,588,024,box6            ,0,588,014,box7,0,588,014,box8,"
        ' Only box 1, 数量０を印字する, is enabled; box 2 to box 8 carry flag 0.
        mXml画面定義.Xmlチェック2 = "Dummy,0,０を印字する,220,500,590,062,1,152,024,数量０を印字する,0,388,024,店舗合計,0,588,024,box3    ,0,788,024,box4    ,0,588,024,box5    ,0,588,024,box6    ,0,588,014,box7,0,588,014,box8,"
        ' Radio rows use the same 39-field layout. Field 0 starts with a full-width space before
        ' Dummy, which does not matter because the radio converter never reads index 0. Group 1
        ' enables only 売上額 and 売上数.
        mXml画面定義.Xmlラジオ1 = "　Dummy,1,表示順　　　,220,420,590,050,1,100,018,売上額  ,1,300,018,売上数  ,0,588,024,仕入数  ,0,040,105,仕入額  ,0,040,130,在庫数　,0,040,155,在庫額　        ,0,040,180,粗利益率,0,040,205,粗利益額,"
        ' All six options of this group are enabled, spaced 100 apart from X 100 to X 600 at Y
        ' 018, and its group width of 750 is wider than the 590 of the other groups.
        mXml画面定義.Xmlラジオ2 = "　Dummy,1,対象期間    ,220,310,750,050,1,100,018,日 次   ,1,200,018,週 間   ,1,300,018,月 間   ,1,400,018,半 期   ,1,500,018,年 間   ,1,600,018,期 間　　       ,0,040,180,粗利益率,0,040,205,粗利益額,"
        ' Group 3 enables アイテム and ブランド; the remaining options carry flag 0.
        mXml画面定義.Xmlラジオ3 = "　Dummy,1,集計単位    ,220,505,590,050,1,100,018,アイテム,1,300,018,ブランド,0,450,018,月 間   ,0,040,105,仕入額  ,0,040,130,在庫数　,0,040,155,在庫額　        ,0,040,180,粗利益率,0,040,205,粗利益額,"

        '
        mXml画面定義.Xml帳票ヘッダーA = "Dummy,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"
        ' Header rows B and C hold the same captions in a different order: B starts with the 部門
        ' columns and then メーカー, C starts with メーカー and then 部門. Rows A and D have only empty
        ' fields after Dummy.
        mXml画面定義.Xml帳票ヘッダーB = "Dummy,部門,部門S,部門名称,メーカー,メーカー名称,品番,品番名称,上代,素材,前回売上,売上個数,売上金額,在庫個数,カラー,カラー名称,サイズ,サイズ名称,前回個数,売上個数,対比,在庫個数,,,,,,,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーC = "Dummy,メーカー,メーカー名称,品番,品番名称,部門,部門S,部門名称,上代,素材,前回売上,売上個数,売上金額,在庫個数,カラー,カラー名称,サイズ,サイズ名称,前回個数,売上個数,対比,在庫個数,,,,,,,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーD = "Dummy,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"

        '次回起動用プリンター設定取得-------------------------------
        mXml画面定義.Xmlプリンター = ""

        'XMLファイルに書き込み-------------------------------
        Dim writer As New StreamWriter(mstrXml画面定義_File, False, Shift_JIS)
        ' Serialize writes the whole mXml画面定義 object through the Shift_JIS writer; Close must
        ' follow it so the buffered text is flushed and the file is released.
        serializer.Serialize(writer, mXml画面定義)
        writer.Close()

    End Sub
    ''' <summary>
    ''' Copies the rows of mXml画面定義 into the working tables: item rows into slots 0 to 23 in the
    ''' order listed, check boxes into 1 and 2, radio groups into 1 to 3 and report headers into 1
    ''' to 4. Changing a slot number moves a definition onto a different entry. mXml画面定義 must
    ''' already be filled, for example by subXML_NoFile.
    ''' </summary>
    Private Sub subXml_to_項目Data()

        '項目定義用のテーブルにデータをついか

        gudt項目Data(0).mintHome = 14

        Dim strData() As String
        ' Split keeps the empty element after the trailing comma. For Xmlタイトル, field 0 is Dummy
        ' and field 17, under Memo1, holds the title 品番別ベストランキング.
        strData = Split(mXml画面定義.Xmlタイトル, ",")           'カンマの分割
        sub各項目定義変換処理(strData, 0)
        strData = Split(mXml画面定義.Xml店舗, ",")           'カンマの分割
        sub各項目定義変換処理(strData, 1)
        strData = Split(mXml画面定義.Xml年月, ",")           'カンマの分割
        sub各項目定義変換処理(strData, 2)
        strData = Split(mXml画面定義.Xml日付, ",")           'カンマの分割
        sub各項目定義変換処理(strData, 3)
        strData = Split(mXml画面定義.Xml大分類, ",")           'カンマの分割
        sub各項目定義変換処理(strData, 4)
        strData = Split(mXml画面定義.Xml分類, ",")           'カンマの分割
        sub各項目定義変換処理(strData, 5)
        strData = Split(mXml画面定義.Xml部門, ",")           'カンマの分割
        sub各項目定義変換処理(strData, 6)
        strData = Split(mXml画面定義.Xml仕入先, ",")           'カンマの分割
        sub各項目定義変換処理(strData, 7)
        strData = Split(mXml画面定義.Xmlメーカー, ",")           'カンマの分割
        sub各項目定義変換処理(strData, 8)
        strData = Split(mXml画面定義.Xml商品, ",")           'カンマの分割
        sub各項目定義変換処理(strData, 9)
        strData = Split(mXml画面定義.Xml得意先, ",")           'カンマの分割
        sub各項目定義変換処理(strData, 10)
        strData = Split(mXml画面定義.Xml担当者, ",")           'カンマの分割
        sub各項目定義変換処理(strData, 11)
        strData = Split(mXml画面定義.Xmlクラス, ",")           'カンマの分割
        sub各項目定義変換処理(strData, 12)
        strData = Split(mXml画面定義.Xml委託, ",")           'カンマの分割
        sub各項目定義変換処理(strData, 13)
        strData = Split(mXml画面定義.Xmlレポート, ",")           'カンマの分割
        sub各項目定義変換処理(strData, 14)
        strData = Split(mXml画面定義.Xmlレジ, ",")           'カンマの分割
        sub各項目定義変換処理(strData, 15)
        strData = Split(mXml画面定義.Xml品番, ",")           'カンマの分割
        sub各項目定義変換処理(strData, 16)
        strData = Split(mXml画面定義.Xmlカラー, ",")           'カンマの分割
        sub各項目定義変換処理(strData, 17)
        strData = Split(mXml画面定義.Xmlサイズ, ",")           'カンマの分割
        sub各項目定義変換処理(strData, 18)
        strData = Split(mXml画面定義.Xml季節, ",")           'カンマの分割
        sub各項目定義変換処理(strData, 19)

        strData = Split(mXml画面定義.Xml年月日, ",")           'カンマの分割
        sub各項目定義変換処理(strData, 20)
        strData = Split(mXml画面定義.Xml年月日２, ",")           'カンマの分割
        sub各項目定義変換処理(strData, 21)
        strData = Split(mXml画面定義.Xml年月日３, ",")           'カンマの分割
        sub各項目定義変換処理(strData, 22)
        strData = Split(mXml画面定義.Xml年月日４, ",")           'カンマの分割
        sub各項目定義変換処理(strData, 23)

        '
        strData = Split(mXml画面定義.Xmlチェック1, ",")           'カンマの分割
        ' Check-box and radio slots start at 1 in these calls, while item slots started at 0.
        subチェックボックス定義変換処理(strData, 1)
        strData = Split(mXml画面定義.Xmlチェック2, ",")           'カンマの分割
        subチェックボックス定義変換処理(strData, 2)
        '
        strData = Split(mXml画面定義.Xmlラジオ1, ",")           'カンマの分割
        subラジオボックス定義変換処理(strData, 1)
        strData = Split(mXml画面定義.Xmlラジオ2, ",")           'カンマの分割
        subラジオボックス定義変換処理(strData, 2)
        strData = Split(mXml画面定義.Xmlラジオ3, ",")           'カンマの分割
        subラジオボックス定義変換処理(strData, 3)
        'ヘッダー情報をギングする
        strData = Split(mXml画面定義.Xml帳票ヘッダーA, ",")           'カンマの分割
        ' Header rows are converted after the controls, into slots 1 to 4 in A, B, C, D order.
        sub帳票ヘッダー項目定義変換処理(strData, 1)
        'ヘッダー情報をギングする
        strData = Split(mXml画面定義.Xml帳票ヘッダーB, ",")           'カンマの分割
        sub帳票ヘッダー項目定義変換処理(strData, 2)
        'ヘッダー情報をギングする
        strData = Split(mXml画面定義.Xml帳票ヘッダーC, ",")           'カンマの分割
        sub帳票ヘッダー項目定義変換処理(strData, 3)
        'ヘッダー情報をギングする
        strData = Split(mXml画面定義.Xml帳票ヘッダーD, ",")           'カンマの分割
        sub帳票ヘッダー項目定義変換処理(strData, 4)

        'プリンター設定取得
        gstrPrinterNm = mXml画面定義.Xmlプリンター

        ' mstrCommand is not part of the XML definition; its comma-separated fields are converted
        ' last, after every file-based row.
        strData = Split(mstrCommand, ",")                   'カンマの分割
        subＣｏｍｍａｎｄ項目定義変換処理(strData)

    End Sub

    ''' <summary>
    ''' Fills check-box group intI from a split row. Indices 1 to 38 are read directly, so a row
    ''' with fewer than 39 fields raises IndexOutOfRangeException. Numbers and flags are assigned by
    ''' implicit conversion, so each must be text the target field accepts: 0220 becomes 220 for an
    ''' Integer, while a blank field would fail to convert.
    ''' </summary>
    Private Sub subチェックボックス定義変換処理(ByVal strData() As String, ByVal intI As Integer)
        With gudtチェックボックス項目Data(intI)
            .mintFlag = strData(1)
            .mstrGbxNm = strData(2)
            .mintLocationX = strData(3)
            .mintLocationY = strData(4)
            .mintSizeWidth = strData(5)
            .mintSizeHeight = strData(6)
            ' If this field is Boolean, VB converts numeric text by value, so 1 gives True and 0
            ' gives False.
            .mblnchkNm1Flag = strData(7)
            .mintchkNm1_X = strData(8)
            .mintchkNm1_Y = strData(9)
            ' Trim removes both ASCII and full-width spaces, so padded captions such as "box6"
            ' followed by spaces are stored without the padding.
            .mstrchkNm1 = strData(10).Trim
            .mblnchkNm2Flag = strData(11)
            .mintchkNm2_X = strData(12)
            .mintchkNm2_Y = strData(13)
            .mstrchkNm2 = strData(14).Trim
            .mblnchkNm3Flag = strData(15)
            .mintchkNm3_X = strData(16)
            .mintchkNm3_Y = strData(17)
            .mstrchkNm3 = strData(18).Trim
            .mblnchkNm4Flag = strData(19)
            .mintchkNm4_X = strData(20)
            .mintchkNm4_Y = strData(21)
            .mstrchkNm4 = strData(22).Trim
            .mblnchkNm5Flag = strData(23)
            .mintchkNm5_X = strData(24)
            .mintchkNm5_Y = strData(25)
            .mstrchkNm5 = strData(26).Trim
            .mblnchkNm6Flag = strData(27)
            .mintchkNm6_X = strData(28)
            .mintchkNm6_Y = strData(29)
            .mstrchkNm6 = strData(30).Trim
            .mblnchkNm7Flag = strData(31)
            .mintchkNm7_X = strData(32)
            .mintchkNm7_Y = strData(33)
            .mstrchkNm7 = strData(34).Trim
            .mblnchkNm8Flag = strData(35)
            .mintchkNm8_X = strData(36)
            .mintchkNm8_Y = strData(37)
            .mstrchkNm8 = strData(38).Trim
        End With
    End Sub
    ''' <summary>
    ''' Uses the same field layout and index mapping as the check-box converter but writes to
    ''' gudtラジオボックス項目Data. For Xmlラジオ2, option 6 gets flag 1, X 600, Y 018 and the caption 期 間: the
    ''' inner space is kept and the trailing full-width and ASCII padding is trimmed.
    ''' </summary>
    Private Sub subラジオボックス定義変換処理(ByVal strData() As String, ByVal intI As Integer)

        With gudtラジオボックス項目Data(intI)
            .mintFlag = strData(1)
            .mstrGbxNm = strData(2)
            .mintLocationX = strData(3)
            .mintLocationY = strData(4)
            .mintSizeWidth = strData(5)
            .mintSizeHeight = strData(6)
            .mblnchkNm1Flag = strData(7)
            .mintchkNm1_X = strData(8)
            .mintchkNm1_Y = strData(9)
            .mstrchkNm1 = strData(10).Trim
            .mblnchkNm2Flag = strData(11)
            .mintchkNm2_X = strData(12)
            .mintchkNm2_Y = strData(13)
            .mstrchkNm2 = strData(14).Trim
            .mblnchkNm3Flag = strData(15)
            .mintchkNm3_X = strData(16)
            .mintchkNm3_Y = strData(17)
            .mstrchkNm3 = strData(18).Trim
            .mblnchkNm4Flag = strData(19)
            .mintchkNm4_X = strData(20)
            .mintchkNm4_Y = strData(21)
            .mstrchkNm4 = strData(22).Trim
            .mblnchkNm5Flag = strData(23)
            .mintchkNm5_X = strData(24)
            .mintchkNm5_Y = strData(25)
            .mstrchkNm5 = strData(26).Trim
            .mblnchkNm6Flag = strData(27)
            .mintchkNm6_X = strData(28)
            .mintchkNm6_Y = strData(29)
            .mstrchkNm6 = strData(30).Trim
            .mblnchkNm7Flag = strData(31)
            .mintchkNm7_X = strData(32)
            .mintchkNm7_Y = strData(33)
            .mstrchkNm7 = strData(34).Trim
            .mblnchkNm8Flag = strData(35)
            .mintchkNm8_X = strData(36)
            .mintchkNm8_Y = strData(37)
            .mstrchkNm8 = strData(38).Trim
        End With
    End Sub


End Class
