Imports ORACLE

Public Class CommonTests

    ''' <summary>
    ''' The start and end dates are both set to the same day, and 期首 is fixed at 4. Both range
    ''' methods are called in this order, because the asserts read the week, month, half-year and
    ''' year fields.
    ''' </summary>
    Private Function fnc日付管理(ByVal int週開始 As Integer, ByVal int締日 As Integer, ByVal intDate As Integer) As cls日付管理
        Dim obj As New cls日付管理 With {.mint週開始 = int週開始, .mint期首 = 4, .mint締日 = int締日, .mintStartDate = intDate, .mintEndDate = intDate}
        obj.Fnc日付範囲取得()
        obj.Fnc年月範囲取得()
        Return obj
    End Function

    <Fact>
    Public Sub 日付管理_月末締め()
        ' 20261216 is a Wednesday. With 週開始 1 the week runs Sunday 13 to Saturday 19. With 締日 0
        ' the month is the calendar month. December falls in the October–March half of an
        ' April–March year.
        Dim obj = fnc日付管理(1, 0, 20261216)
        Assert.Equal({20261213, 20261219}, {obj.mintStart週日付, obj.mintEnd週日付})
        Assert.Equal({20261201, 20261231}, {obj.mintStart月日付, obj.mintEnd月日付})
        Assert.Equal({20261001, 20270331}, {obj.mintStart２半日付, obj.mintEnd２半日付})
        Assert.Equal({20260401, 20270331}, {obj.mintStart年日付, obj.mintEnd年日付})
    End Sub

    <Fact>
    Public Sub 日付管理_月曜始まり_20日締め_上期()
        ' 週開始 2 moves the week to Monday 14 to Sunday 20. With 締日 20, every boundary moves to the
        ' 21st: December becomes 21 Nov–20 Dec, the second half 21 Sep–20 Mar, and the year 21
        ' Mar–20 Mar.
        Dim obj = fnc日付管理(2, 20, 20261216)
        Assert.Equal({20261214, 20261220}, {obj.mintStart週日付, obj.mintEnd週日付})
        Assert.Equal({20261121, 20261220}, {obj.mintStart月日付, obj.mintEnd月日付})
        Assert.Equal({20260921, 20270320}, {obj.mintStart２半日付, obj.mintEnd２半日付})
        Assert.Equal({20260321, 20270320}, {obj.mintStart年日付, obj.mintEnd年日付})
        '締日の翌日は翌月、９月は上期
        obj = fnc日付管理(1, 20, 20260921)
        Assert.Equal({20260921, 20261020}, {obj.mintStart月日付, obj.mintEnd月日付})
        ' 20 Sep still closes the September period, so it stays in the first half ending 20260920.
        obj = fnc日付管理(1, 20, 20260920)
        Assert.Equal({20260321, 20260920}, {obj.mintStart２半日付, obj.mintEnd２半日付})
    End Sub

    <Fact>
    Public Sub 日付管理_１月は前年度()
        ' 20270105 is a Tuesday, so the week is Sunday 3 to Saturday 9. January belongs to the
        ' year that began the previous April, so the half-year and year both start in 2026.
        Dim obj = fnc日付管理(1, 0, 20270105)
        Assert.Equal({20270103, 20270109}, {obj.mintStart週日付, obj.mintEnd週日付})
        Assert.Equal({20270101, 20270131}, {obj.mintStart月日付, obj.mintEnd月日付})
        Assert.Equal({20261001, 20270331}, {obj.mintStart２半日付, obj.mintEnd２半日付})
        Assert.Equal({20260401, 20270331}, {obj.mintStart年日付, obj.mintEnd年日付})
    End Sub

    <Fact>
    Public Sub 設定ファイル_読込と書戻し()
        ' A unique folder per run keeps the settings file from colliding with other runs.
        Dim strDir As String = Path.Combine(Path.GetTempPath(), "sk5020_" & Guid.NewGuid.ToString("N"))
        Dim obj As New clsCommDB With {.mstrPATH = strDir}
        ' pfc共通開始 returns False while the INI folder and settings file are absent.
        Assert.False(obj.pfc共通開始(Nothing))
        Directory.CreateDirectory(Path.Combine(strDir, "INI"))
        File.Copy(Path.Combine(gstrTestPath, "INI", "SK5020_初期設定.xml"), Path.Combine(strDir, "INI", "SK5020_初期設定.xml"))
        Assert.True(obj.pfc共通開始(Nothing))
        Assert.Equal("サンプル商事", obj.Xml初期設定.Xml名称)
        Assert.Equal("99999", obj.Xml初期設定.Xml処理店舗)
        obj.Xml初期設定.Xml担当者 = "00042"
        ' psb共通終了 writes the settings back. The second instance reads 00042, and the unchanged
        ' Xmlオラクル value survives the round trip.
        obj.psb共通終了()
        Dim obj2 As New clsCommDB With {.mstrPATH = strDir}
        Assert.True(obj2.pfc共通開始(Nothing))
        Assert.Equal("00042", obj2.Xml初期設定.Xml担当者)
        Assert.Equal(obj.Xml初期設定.Xmlオラクル, obj2.Xml初期設定.Xmlオラクル)
        Directory.Delete(strDir, True)
    End Sub

    <Fact>
    Public Sub メッセージ_有りと無し()
        Dim obj = fncCommDB()
        Assert.True(obj.FncGET_MSG(15, 15))
        Assert.Equal("該当するデータがありません。", obj.mstrMsg_1)
        ' A missing message ID returns False and leaves mstrMsg_1 holding the previous text rather
        ' than clearing it.
        Assert.False(obj.FncGET_MSG(99, 99))
        Assert.Equal("該当するデータがありません。", obj.mstrMsg_1)
        obj.pfcGetSysdate()
        ' mintSYSDATE is today's date as a yyyyMMdd integer.
        Assert.Equal(CInt(Format(Now, "yyyyMMdd")), obj.mintSYSDATE)
    End Sub

    <Fact>
    Public Sub ＣＳＶ１行書出し_置換と追加()
        Dim obj As New clsCommDB With {.mstrCSV_Write_File_Name = Path.GetTempFileName()}
        ' A False flag replaces the file with the given line, and True appends. After these four
        ' calls, only 品番,C and D remain, written in Shift_JIS with CRLF endings.
        Assert.True(obj.pfcCSV_Write_Item("SK5020", False, "品番,A"))
        Assert.True(obj.pfcCSV_Write_Item("SK5020", True, "B"))
        Assert.True(obj.pfcCSV_Write_Item("SK5020", False, "品番,C"))
        Assert.True(obj.pfcCSV_Write_Item("SK5020", True, "D"))
        Assert.Equal("品番,C" & vbCrLf & "D" & vbCrLf, File.ReadAllText(obj.mstrCSV_Write_File_Name, Text.Encoding.GetEncoding("Shift_JIS")))
        ' The target now sits under an existing file, so the write fails and the method returns
        ' False instead of throwing.
        obj.mstrCSV_Write_File_Name = Path.Combine(obj.mstrCSV_Write_File_Name, "x.csv")
        Assert.False(obj.pfcCSV_Write_Item("SK5020", True, "E"))
    End Sub

    <Fact>
    Public Sub マスター_データテーブル()
        Dim objCommDB = fncCommDB()
        Dim dtbColor As New DataTable, dtbSize As New DataTable, dtbBumon As New DataTable
        For Each dtb In {dtbColor, dtbSize, dtbBumon}
            ' Builds the same CD-key and NM shape that the module's name lookups need for
            ' Rows.Find.
            dtb.PrimaryKey = {dtb.Columns.Add("CD", GetType(Integer))}
            dtb.Columns.Add("NM", GetType(String))
        Next
        ' mintMain picks the name category: 8 for colours and 6 for sizes in the test data.
        Dim objSName As New clsSName With {.mcnnMate = objCommDB.mcnnMate, .mintKaisya = 1, .mintMain = 8}
        objSName.fncSNAME_DataTable_Get_NM(dtbColor)
        objSName.mintMain = 6
        objSName.fncSNAME_DataTable_Get_NM(dtbSize)
        Assert.Equal("ホワイト", dtbColor.Rows.Find(1)("NM"))
        Assert.Equal("Ｓサイズ", dtbSize.Rows.Find(1)("NM"))
        Assert.Equal(3, dtbSize.Rows.Count)
        Dim objBumon As New clsBumon With {.mcnnMate = objCommDB.mcnnMate, .mintKaisya = 1}
        objBumon.fncSQL_DataTable_Index_Get(dtbBumon)
        Assert.Equal("メンズ", dtbBumon.Rows.Find(20)("NM"))
        ' Company 2 has no departments, so the cleared table stays empty.
        objBumon.mintKaisya = 2
        dtbBumon.Clear()
        objBumon.fncSQL_DataTable_Index_Get(dtbBumon)
        Assert.Equal(0, dtbBumon.Rows.Count)

        Dim objSystm As New clsSystm With {.mcnnMate = objCommDB.mcnnMate}
        objSystm.mudtSYSTM(0).mintKAISYA = 1
        Assert.True(objSystm.fncシステム_get())
        Assert.Equal({4, 0}, {objSystm.mudtSYSTM(0).mintHAJIME, objSystm.mudtSYSTM(0).mintSIME})
        Dim objHinban As New clsHinban With {.mcnnMate = objCommDB.mcnnMate}
        Assert.True(objHinban.fncHINBAN_Get(102, "B-2002"))
        Assert.Equal({7900D, 2D, 4D}, {objHinban.mudtHINBAN(0).mdecUKIN, objHinban.mudtHINBAN(0).mintKIKAKCD1, objHinban.mudtHINBAN(0).mintKIKAKCD2})
        ' A missing item returns False and resets the name and price, which SubHINBAN_Get relies
        ' on.
        Assert.False(objHinban.fncHINBAN_Get(102, "NONE"))
        Assert.Equal({"", "0"}, {objHinban.mudtHINBAN(0).mstrHINBAN_Nm, CStr(objHinban.mudtHINBAN(0).mdecUKIN)})
    End Sub

End Class
