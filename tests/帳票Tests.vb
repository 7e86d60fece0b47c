Imports System.Drawing.Printing
Imports System.Reflection
Imports System.Text
Imports System.Xml.Serialization
Imports PdfSharp.Pdf.IO

'帳票（mFrmRptPrint）と設定（FrmSK5020_設定）。modSK5020 のグローバルを使うので、同じコレクションで順に走らせる
<Collection("modSK5020")>
Public Class 帳票Tests

    ''' <summary>
    ''' Name of the layout file that the settings form reads and writes under gstrAPL_PATH\INI.
    ''' </summary>
    Private Const mstr定義 As String = "SK5020_品番別ﾍﾞｽﾄﾗﾝｸ.xml"

    Private Shared Function fnc呼出(ByVal strName As String) As Object
        ' Calls a private, parameterless instance method of mFrmSK5020 on a fresh instance, so
        ' only its effects on module fields remain.
        Return GetType(mFrmSK5020).GetMethod(strName, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(New mFrmSK5020, Nothing)
    End Function

    '名称テーブルと品番マスターをデータベースにつなぎ、空の gdtbMain を作る
    Private Shared Sub sub準備(ByVal intRbn3 As Integer)
        subグローバル初期化()
        Dim objCommDB As clsCommDB = fncCommDB()
        gintIni会社 = 1
        gintRbn3_Type = intRbn3
        gobjHinban.mcnnMate = objCommDB.mcnnMate
        ' The loop variable is typed Object, so mcnnMate is set by late binding on each class.
        For Each obj In New Object() {gobjBumon, gobjMaker, gobjSName, gobjKikak}
            obj.mcnnMate = objCommDB.mcnnMate
        Next
        ' Master names are loaded before the main DataTable's columns are built.
        fnc呼出("SubMaster_NM_Set")
        fnc呼出("subMainDataTable_Set")
    End Sub

    '品番１件（カラー・サイズは CO-1 件、10 件まで）
    Private Shared Function fnc品番(ByVal intBumon As Integer, ByVal intMaker As Integer, ByVal strHinban As String, ByVal intCO As Integer) As DataRow
        Dim dRow As DataRow = gdtbMain.NewRow
        ' Combined department code, for example 10 → 10001 with sub-code 1.
        dRow("BUMON") = intBumon * 1000 + 1
        dRow("BUMON_M") = intBumon
        dRow("BUMON_S") = 1
        dRow("MAKER") = intMaker
        dRow("HINBAN") = strHinban
        dRow("CO") = intCO
        ' Fills CO−1 colour/size slots, capped at 10: intCO 1 gives none, 3 gives two, 13 gives
        ' ten.
        For intI As Integer = 1 To Math.Min(intCO - 1, 10)
            dRow("COLO" & Format(intI, "00")) = 1
            dRow("SIZE" & Format(intI, "00")) = 2
        Next
        gdtbMain.Rows.Add(dRow)
        Return dRow
    End Function

    Private Shared Function fnc種別(ByVal lst As List(Of mFrmRptPrint.udt帳票行)) As String
        ' Joins each row's intKind into a string. In these tests 1 is a group heading, 2 an item
        ' row and 3 a colour/size row.
        Return String.Join("", lst.Select(Function(udt) CStr(udt.intKind)))
    End Function

    <Fact>
    Public Sub 帳票_グループごとに見出し()
        sub準備(1)
        fnc品番(10, 101, "A-1001", 3)
        fnc品番(10, 102, "B-3001", 1)
        fnc品番(20, 102, "B-1001", 2)
        Dim frm As New mFrmRptPrint
        Assert.Equal(1, frm.fnc帳票作成())
        ' Traced: A-1001 gives 1,2,3,3. B-3001 in the same department adds only 2. B-1001 in
        ' department 20 gives 1,2,3.
        Assert.Equal("1233" & "2" & "123", fnc種別(frm.mlst頁(0)))
        Assert.Equal("部門 10-1 レディース", frm.mlst頁(0)(0).strCol(0))
        Assert.Equal("部門 20-1 メンズ", frm.mlst頁(0)(5).strCol(0))
        ' Column 2 of an item row holds the maker code and name.
        Assert.Equal("101 アルファ", frm.mlst頁(0)(1).strCol(2))
    End Sub

    '品番とカラー・サイズ、見出しと最初の品番は頁をまたがない
    <Fact>
    Public Sub 帳票_改頁は品番ごと_見出しは品番と一緒()
        sub準備(1)
        For intI As Integer = 1 To 5
            fnc品番(10, 101, "A-" & intI, If(intI = 5, 13, 11))
        Next
        fnc品番(20, 102, "B-1", 10)
        fnc品番(30, 103, "C-1", 1)
        Dim frm As New mFrmRptPrint
        Assert.Equal(2, frm.fnc帳票作成())
        ' Four items at CO 11 and one at 13 (capped) each take 11 rows. With one heading that
        ' makes 56 rows, and department 20's 11 rows no longer fit on the page.
        Assert.Equal(1 + 5 * 11, frm.mlst頁(0).Count)
        ' Rows 45 to 55 are A-5 and its ten colour rows, so the page break fell after a whole
        ' item.
        Assert.Equal("2" & New String("3"c, 10), fnc種別(frm.mlst頁(0)).Substring(45))
        Assert.Equal("12" & New String("3"c, 9) & "12", fnc種別(frm.mlst頁(1)))
        Assert.StartsWith("部門 20-1", frm.mlst頁(1)(0).strCol(0))
    End Sub

    'ブランド別はメーカーが変わるときだけ見出し、品番行には部門
    <Fact>
    Public Sub 帳票_ブランド別はメーカーで見出し()
        sub準備(2)
        fnc品番(10, 101, "A-1001", 1)
        fnc品番(20, 101, "A-3001", 1)
        fnc品番(20, 102, "B-1001", 1)
        Dim frm As New mFrmRptPrint
        frm.fnc帳票作成()
        ' Traced: the maker-101 heading and two items (12, 2), then the maker-102 heading and item
        ' (12).
        Assert.Equal("12212", fnc種別(frm.mlst頁(0)))
        Assert.Equal("メーカー 101 アルファ", frm.mlst頁(0)(0).strCol(0))
        Assert.Equal("20-1 メンズ", frm.mlst頁(0)(2).strCol(2))
    End Sub

    '品番行とカラー・サイズ行はＣＳＶの明細行と同じ値（粗利率、対比の０の扱いも）
    <Fact>
    Public Sub 帳票_値はＣＳＶ明細行と同じ()
        sub準備(1)
        Dim dRow As DataRow = fnc品番(10, 101, "A-1001", 3)
        For Each strCol In {"MKOSU=4", "KOSU=5", "URKEI=14500", "DKEI=8700", "ZKOSU=6", "MKOSU01=4", "UKOSU01=3", "ZKOSU01=5", "UKOSU02=2", "ZKOSU02=1", "COLO02=2", "SIZE02=3"}
            dRow(strCol.Split("="c)(0)) = CInt(strCol.Split("="c)(1))
        Next
        fnc品番(10, 101, "A-1002", 1)("URKEI") = 5900
        gobjCommDB.mstrCSV_Write_File_Name = Path.GetTempFileName()
        Assert.True(fnc呼出("fncCSV_Write_Item"))
        Dim strCSV() As String = File.ReadAllLines(gobjCommDB.mstrCSV_Write_File_Name, Encoding.GetEncoding("Shift_JIS"))
        File.Delete(gobjCommDB.mstrCSV_Write_File_Name)

        Dim frm As New mFrmRptPrint
        frm.fnc帳票作成()
        ' Thousands separators are removed so report cells can be compared with CSV fields.
        Dim lst = frm.mlst頁(0).Select(Function(udt) udt.strCol.Select(Function(str) str.Replace(",", "")).ToArray).ToList
        For Each intRow In {0, 1}
            Dim strF() As String = strCSV(intRow).Split(","c)
            Dim str品番() As String = lst(If(intRow = 0, 1, 4))
            Assert.Equal({strF(5), strF(6), strF(3) & " " & strF(4), strF(7), strF(8), strF(9), strF(10), strF(11), strF(13), strF(14)}, str品番)
        Next
        ' 2900 is 14500/5, and 40 is (14500−8700)/14500 as a percentage.
        Assert.Equal({"コットンＴシャツ", "2900", "春", "14500", "40"}, {lst(1)(1), lst(1)(3), lst(1)(4), lst(1)(7), lst(1)(8)})
        Assert.Equal("0", lst(4)(8))
        Dim strF1() As String = strCSV(0).Split(","c)
        For intSlot As Integer = 0 To 1
            ' Each colour/size slot takes eight CSV fields, starting at field 15.
            Dim intF As Integer = 15 + intSlot * 8
            Assert.Equal({strF1(intF) & " " & strF1(intF + 1), strF1(intF + 2) & " " & strF1(intF + 3), strF1(intF + 4), strF1(intF + 5), strF1(intF + 6), strF1(intF + 7)},
                         {lst(2 + intSlot)(1), lst(2 + intSlot)(2), lst(2 + intSlot)(5), lst(2 + intSlot)(6), lst(2 + intSlot)(8), lst(2 + intSlot)(9)})
        Next
        ' With MKOSU01=4 and UKOSU01=3, slot 1 shows 75. Slot 2, which has no MKOSU02, shows 0.
        ' COLO02=2 gives ブラック.
        Assert.Equal({"75", "0", "2 ブラック"}, {lst(2)(8), lst(3)(8), lst(3)(1)})
    End Sub

    'ＰＤＦ：PreviewPrintController の頁が PDFsharp で開ける PDF の頁になる
    <Fact>
    Public Sub ＰＤＦ_頁数()
        sub準備(1)
        ' Seven items of 11 rows plus one heading come to 78 rows, which spills onto a second
        ' page.
        For intI As Integer = 1 To 7
            fnc品番(10, 101, "A-" & intI, 11)
        Next
        gHeaderTitle = "品番別ベストランキング"
        Dim strFile As String = Path.GetTempFileName()
        Dim frm As New mFrmRptPrint
        Assert.Equal(2, frm.fnc帳票作成())
        Assert.Equal(2, frm.fncPDF出力(strFile))
        Using objPdf = PdfReader.Open(strFile, PdfDocumentOpenMode.Import)
            Assert.Equal(2, objPdf.PageCount)
            ' 595 points is the width of an A4 portrait page.
            Assert.Equal(595, CInt(objPdf.Pages(0).Width.Point))
        End Using
        File.Delete(strFile)
    End Sub

    '画面定義ファイル（項目はそのまま）を作り、設定画面を開く
    Private Shared Function fnc設定(ByVal strPrinter As String, ByRef strFile As String) As FrmSK5020_設定
        Dim objSerializer As New XmlSerializer(GetType(mFrmSK5020.XmlData))
        ' The settings form resolves its file under gstrAPL_PATH, so this points it at a fresh
        ' temporary folder.
        gstrAPL_PATH = Path.Combine(Path.GetTempPath(), "sk5020_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(Path.Combine(gstrAPL_PATH, "INI"))
        strFile = Path.Combine(gstrAPL_PATH, "INI", mstr定義)
        Using objWriter As New StreamWriter(strFile, False, Encoding.GetEncoding("Shift_JIS"))
            objSerializer.Serialize(objWriter, New mFrmSK5020.XmlData With {.Xmlタイトル = "タイトル行", .Xmlプリンター = strPrinter})
        End Using
        Dim frm As New FrmSK5020_設定
        frm.Show()
        Return frm
    End Function

    <Fact>
    Public Sub 設定_ＯＫで画面定義ファイルに書戻し()
        ' Needs at least one installed printer on the machine.
        Dim strPrinter As String = PrinterSettings.InstalledPrinters(0)
        Dim strFile As String = ""
        Dim frm = fnc設定("", strFile)
        Assert.Equal(PrinterSettings.InstalledPrinters.Count, frm.lstプリンター.Items.Count)
        ' An empty printer entry in the file leaves nothing selected.
        Assert.Equal(-1, frm.lstプリンター.SelectedIndex)
        frm.lstプリンター.SelectedItem = strPrinter
        frm.btnOK.PerformClick()
        Assert.Equal(strPrinter, gstrPrinterNm)
        Dim strXml As String = File.ReadAllText(strFile, Encoding.GetEncoding("Shift_JIS"))
        ' OK rewrites the file with the selected printer and keeps the title element.
        Assert.Contains("<Xmlプリンター>" & strPrinter & "</Xmlプリンター>", strXml)
        Assert.Contains("<Xmlタイトル>タイトル行</Xmlタイトル>", strXml)
        Directory.Delete(gstrAPL_PATH, True)
    End Sub

    <Fact>
    Public Sub 設定_ファイルのプリンターを選び_キャンセルは変えない()
        Dim strPrinter As String = PrinterSettings.InstalledPrinters(0)
        Dim strFile As String = ""
        Dim frm = fnc設定(strPrinter, strFile)
        ' The bytes are kept to prove that Cancel leaves the file untouched.
        Dim bytFile() As Byte = File.ReadAllBytes(strFile)
        ' A printer named in the file is preselected when the form opens.
        Assert.Equal(strPrinter, CStr(frm.lstプリンター.SelectedItem))
        gstrPrinterNm = "前の値"
        frm.lstプリンター.SelectedIndex = -1
        frm.btnCancel.PerformClick()
        Assert.Equal("前の値", gstrPrinterNm)
        Assert.Equal(bytFile, File.ReadAllBytes(strFile))
        Directory.Delete(gstrAPL_PATH, True)
    End Sub

    '選ばずにＯＫは空白（既定のプリンター）。要素は残り、次の起動の .Trim が通る
    <Fact>
    Public Sub 設定_未選択のＯＫは空白()
        Dim strFile As String = ""
        Dim frm = fnc設定(PrinterSettings.InstalledPrinters(0), strFile)
        frm.lstプリンター.SelectedIndex = -1
        frm.btnOK.PerformClick()
        Assert.Equal("", gstrPrinterNm)
        ' An empty string serialises as an empty element rather than being dropped.
        Assert.Contains("<Xmlプリンター />", File.ReadAllText(strFile, Encoding.GetEncoding("Shift_JIS")))
        Directory.Delete(gstrAPL_PATH, True)
    End Sub

End Class
