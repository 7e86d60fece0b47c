Imports System.Reflection
Imports Frmプリント範囲

'入力画面（プログラムを起動して操作する）
Public Class 画面Tests

    ''' <summary>
    ''' Finds the method by name among non-public instance members only and invokes it on obj, so
    ''' tests can drive handlers such as OnKeyDown or sub集計明細_共通項目作成 without a real key press; a
    ''' public or Shared method of that name is not found and the call fails.
    ''' </summary>
    Private Function fnc非公開(ByVal obj As Object, ByVal strName As String, ByVal ParamArray objArg() As Object) As Object
        Return obj.GetType().GetMethod(strName, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(obj, objArg)
    End Function

    <Fact>
    Public Sub 起動_見出しとキーと初期値()
        subプログラム実行(Sub(frm, frmP)
                       Assert.Equal("SK5020品番別ベストランキング", frmP.Text)
                       ' The five header captions are compared as one array, so a mismatch reports
                       ' all of them together; index 8 holds the five-digit staff code that the
                       ' 担当者 test later changes and restores.
                       Assert.Equal({"品番別ベストランキング", "サンプル商事", "店舗番号:", "1", "00001"},
                                    {frmP.CntHP.mcntHP_NAME(0), frmP.CntHP.mcntHP_NAME(1), frmP.CntHP.mcntHP_NAME(3), frmP.CntHP.mcntHP_NAME(4), frmP.CntHP.mcntHP_NAME(8)})
                       Assert.Equal("F5" & vbCrLf & "表示", frmP.CntFP.mbtnFkey(5).Text)
                       ' The trailing space after F5 is part of the expected caption, so the match
                       ' is exact; index 17 is the shifted F5, the same offset of 12 that makes
                       ' Shift+F3 key 15.
                       Assert.Equal("F5 " & vbCrLf & "設定", frmP.CntFP.mbtnFkey(17).Text)
                       ' Key 13 is the shifted F1 used for staff input, and key 12 must be
                       ' disabled, which is why F12 adds nothing in the key test.
                       Assert.True(frmP.CntFP.mbtnFkey(13).Visible And frmP.CntFP.mbtnFkey(13).Enabled)
                       Assert.False(frmP.CntFP.mbtnFkey(12).Enabled)
                       '店舗は表示時に読込、部門は入った時に読込
                       Assert.Equal(3, frmP.gFrm店舗選択.mintTenpo_Max)
                       Assert.Equal(0, frmP.gFrm部門選択.Items.Count)
                       Assert.False(frmP.txt店舗From.Visible)
                       Assert.True(frmP.gFrm部門選択.Visible)
                       ' The slash is escaped so Format writes a literal "/" whatever the
                       ' culture's date separator is.
                       Assert.Equal(Format(Today, "yyyy\/MM\/dd"), frmP.txt日付From.Text)
                       Assert.Equal("8", frmP.txtレポートFrom.Text)
                       Assert.True(frmP.rbn1_1.Checked And frmP.rbn2_2.Checked And frmP.rbn3_1.Checked)
                       Assert.False(frmP.rbn2_1.Checked)
                   End Sub)
        ' The global DB object is checked after the run returns, so ending the program must leave
        ' it cleared.
        Assert.Null(gobjCommDB)
    End Sub

    <Fact>
    Public Sub 入力チェック_数値_範囲_日付とエラー中のキー()
        subプログラム実行(Sub(frm, frmP)
                       ' This object is used only to look up the expected message text.
                       Dim objMsg = fncCommDB()
                       frmP.txtレポートFrom.Text = ""
                       Assert.False(frmP.fnc入力チェック(frmP.txtレポートFrom))
                       Assert.True(frmP.mblnERR_On)
                       Assert.StartsWith("レポート番号を設定してください。", frmP.CntFP.mcntFPstrMsg)
                       frmP.txtレポートFrom.Text = "1x"
                       Assert.False(frmP.fnc入力チェック(frmP.txtレポートFrom))
                       'エラー中の F5 はメッセージ 17 のみ
                       frmP.txtレポートFrom.Focus()
                       ' Pressing F5 while an input error is pending must show only message 17 and
                       ' must not fetch data, so gdtbMain stays empty.
                       frmP.subFkey_Out(5)
                       objMsg.FncGET_MSG(17, 17)
                       Assert.Equal(objMsg.mstrMsg_1, frmP.CntFP.mcntFPstrMsg)
                       Assert.Equal(0, gdtbMain.Rows.Count)
                       frmP.txtレポートFrom.Text = "3"
                       Assert.True(frmP.fnc入力チェック(frmP.txtレポートFrom))
                       Assert.False(frmP.mblnERR_On)
                       'To が表示されている時は From ≦ To
                       frmP.txt大分類To.Visible = True
                       frmP.txt大分類From.Text = "20"
                       frmP.txt大分類To.Text = "10"
                       ' From 20 against To 10 fails when checking To; after To becomes 20,
                       ' checking From passes, so equal bounds are allowed.
                       Assert.False(frmP.fnc入力チェック(frmP.txt大分類To))
                       frmP.txt大分類To.Text = "20"
                       Assert.True(frmP.fnc入力チェック(frmP.txt大分類From))
                       ' Month 13 must be rejected even though the text has the right shape.
                       frmP.txt日付From.Text = "2026/13/45"
                       Assert.False(frmP.fnc入力チェック(frmP.txt日付From))
                       frmP.txt日付From.Text = "2026/02/28"
                       Assert.True(frmP.fnc入力チェック(frmP.txt日付From))
                   End Sub)
    End Sub

    <Fact>
    Public Sub ファンクションキー_キーとボタンから通知()
        ' Declared outside the callback so the collected key numbers can be asserted after the
        ' program has ended.
        Dim lstKey As New List(Of Integer)
        subプログラム実行(Sub(frm, frmP)
                       AddHandler frmP.Frmプリント範囲_Out, Sub(n) lstKey.Add(n)
                       fnc非公開(frmP, "OnKeyDown", New KeyEventArgs(Keys.F3))
                       fnc非公開(frmP, "OnKeyDown", New KeyEventArgs(Keys.F12))             '使用不可
                       fnc非公開(frmP, "OnKeyDown", New KeyEventArgs(Keys.F3 Or Keys.Shift)) '15 は未定義
                       frmP.CntFP.mbtnFkey(3).PerformClick()
                   End Sub)
        Assert.Equal({3, 3, 1}, lstKey.ToArray)
    End Sub

    <Fact>
    Public Sub 担当者_シフトF1で入力し終了時に保存()
        subプログラム実行(Sub(frm, frmP)
                       '入力ボックスに 42 を入れて OK
                       Dim tmr As New Timer With {.Interval = 300}
                       AddHandler tmr.Tick, Sub()
                                                ' The newest open form is last in OpenForms; while
                                                ' that is still frmP the box has not opened yet and
                                                ' the tick waits for the next one.
                                                Dim frmInput As Form = Application.OpenForms(Application.OpenForms.Count - 1)
                                                If frmInput Is frmP Then Exit Sub
                                                ' Stopped before acting so no later tick touches
                                                ' another form.
                                                tmr.Stop()
                                                fncコントロール(Of TextBox)(frmInput).First.Text = "42"
                                                fncコントロール(Of Button)(frmInput).First(Function(b) b.Text = "OK").PerformClick()
                                            End Sub
                       tmr.Start()
                       fnc非公開(frmP, "OnKeyDown", New KeyEventArgs(Keys.F1 Or Keys.Shift))
                       ' The entered 42 is shown zero-padded to five digits.
                       Assert.Equal("00042", frmP.CntHP.mcntHP_NAME(8))
                   End Sub)
        ' After the program closes, a fresh settings object must already hold the new staff code,
        ' and the next run must start with it.
        Assert.Equal("00042", fncCommDB().Xml初期設定.Xml担当者)
        subプログラム実行(Sub(frm, frmP) Assert.Equal("00042", frmP.CntHP.mcntHP_NAME(8)))
        Dim obj = fncCommDB()
        ' Restores the staff code and saves it, so other runs, such as the startup test expecting
        ' 00001, are unaffected.
        obj.Xml初期設定.Xml担当者 = "00001"
        obj.psb共通終了()
    End Sub

    ''' <summary>
    ''' Collects matches lazily, direct children of type T first and then each child's descendants
    ''' recursively, so controls nested in panels are found too.
    ''' </summary>
    Private Function fncコントロール(Of T As Control)(ByVal ctl As Control) As IEnumerable(Of T)
        Return ctl.Controls.OfType(Of T).Concat(ctl.Controls.Cast(Of Control).SelectMany(Function(c) fncコントロール(Of T)(c)))
    End Function

    <Fact>
    Public Sub 自由選択_チェックしたコードが集計明細へ()
        subプログラム実行(Sub(frm, frmP)
                       ' Indexes 0 and 2 are checked; the aggregate below must receive their codes
                       ' 1 and 3 and a count of 2.
                       frmP.gFrm店舗選択.SetItemChecked(0, True)
                       frmP.gFrm店舗選択.SetItemChecked(2, True)
                       ' Department items load only on entry, so focusing the list fills it with 3
                       ' entries before index 1 can be checked.
                       frmP.gFrm部門選択.Focus()                '入った時に読込
                       Assert.Equal(3, frmP.gFrm部門選択.mintBumon_Max)
                       frmP.gFrm部門選択.SetItemChecked(1, True)
                       ' Runs on the main form, which copies the screen selections into gFrm集計明細.
                       fnc非公開(frm, "sub集計明細_共通項目作成")
                       With gFrm集計明細
                           Assert.Equal({1, 3}, .mudtTENPO_SET)
                           Assert.Equal(2, .mintTENPO_Free_MAX)
                           Assert.Equal({20}, .mudtBUMON_SET)
                           ' No brand was chosen, so the free flag is set with an empty code list.
                           Assert.True(.mblnMakerFree)
                           Assert.Empty(.mudtMAKER_SET)
                       End With
                   End Sub)
    End Sub

End Class
