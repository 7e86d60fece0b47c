Imports System.Linq
Imports System.Threading.Tasks
Imports Npgsql

Namespace Frm集計明細

    '集計明細（移動データの集計）
    Public Class mFrm集計明細
        Inherits Form

        ''' <summary>
        ''' One entry per condition item 0–29. intGroup is the position in GROUP BY, where -1 means
        ''' the item is not grouped.
        ''' </summary>
        Public Structure udtPara基本
            Dim blnWhereFlag As Boolean
            Dim lngFrom As Long
            Dim lngTo As Long
            Dim intGroup As Integer
        End Structure

        ''' <summary>
        ''' One entry per kind 1–51. intTotal41 is the weight that kind carries in the kind-41
        ''' total.
        ''' </summary>
        Public Structure udtPara取得
            Dim blnGetFlag As Boolean
            Dim intTotal41 As Integer
        End Structure

        Public Structure udtPara明細
            Dim blnGetFlag As Boolean
        End Structure

        Public Structure udtParaヒント
            Dim strHinto As String
        End Structure

        ''' <summary>
        ''' Must be open before the form is shown, because each display builds and runs a command on
        ''' it.
        ''' </summary>
        Public gcnnMate As NpgsqlConnection

        Public gPara基本(29) As udtPara基本
        ''' <summary>
        ''' Kinds are read from indices 1–51. Index 0 is never read.
        ''' </summary>
        Public gPara取得(51) As udtPara取得
        ''' <summary>
        ''' Detail columns are read from indices 1–4. Index 3 maps to no column and is always
        ''' skipped.
        ''' </summary>
        Public gPara明細(4) As udtPara明細
        Public gParaヒント(29) As udtParaヒント

        Public gintDataTableNo As Integer
        Public gintBaraType As Integer
        Public gblnFrmDisp As Boolean
        Public gintTanaDate As Integer
        Public gstrHINBANFrom As String
        Public gstrHINBANTo As String

        '自由選択
        Public mudtTENPO_SET() As Integer = {}
        ''' <summary>
        ''' Only the first MAX codes of mudtTENPO_SET are used, and only while mblnTenpoFree is
        ''' True. The other four sets follow the same rule.
        ''' </summary>
        Public mintTENPO_Free_MAX As Integer
        Public mblnTenpoFree As Boolean
        Public mudtBUMON_SET() As Integer = {}
        Public mintBUMON_Free_MAX As Integer
        Public mblnBumonFree As Boolean
        Public mudtSIIRE_SET() As Integer = {}
        Public mintSIIRE_Free_MAX As Integer
        Public mblnSiireFree As Boolean
        Public mudtMAKER_SET() As Integer = {}
        Public mintMAKER_Free_MAX As Integer
        Public mblnMakerFree As Boolean
        Public mudtKISETU_SET() As Integer = {}
        Public mintKISETU_Free_MAX As Integer
        Public mblnKisetuFree As Boolean

        ''' <summary>
        ''' Set by the stop button or by a query error, and read by the caller once the dialog
        ''' closes.
        ''' </summary>
        Public gblnCancel As Boolean
        ''' <summary>
        ''' Replaced with a new table on every run, so a reference taken before a run does not see
        ''' the new results.
        ''' </summary>
        Public gudtOutTable_1 As New DataTable

        '移動テーブルの列（gPara基本の番号、空白は対象外）
        Private ReadOnly mstr列() As String = {"", "hiduke", "", "tenpo", "daibun", "bunrui", "bumon", "siire", "maker", "kurasu",
            "shohin", "tanto", "tokui", "", "", "", "", "", "", "itaku", "regi", "", "", "", "", "", "hinban", "color", "size", "kisetu"}
        '明細の列（gPara明細の番号、名称は "_" ＋大文字）
        Private ReadOnly mstr明細列() As String = {"", "kosu", "urkei", "", "dkei"}

        Private mlbl状態 As New Label With {.Text = "集計中です。しばらくお待ちください。", .AutoSize = True, .Location = New Point(16, 16)}
        Private WithEvents mbtn中止 As New Button With {.Text = "中止", .Size = New Size(80, 28), .Location = New Point(176, 48)}
        ''' <summary>
        ''' Held while the query runs so the stop button can cancel it. It is Nothing when idle.
        ''' </summary>
        Private mcmd As NpgsqlCommand

        Public Sub New()
            Me.Text = "集計中"
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            ' With no control box, the stop button is the only way to end a run early.
            Me.ControlBox = False
            Me.ShowInTaskbar = False
            Me.StartPosition = FormStartPosition.CenterScreen
            Me.ClientSize = New Size(272, 88)
            Me.Controls.Add(mlbl状態)
            Me.Controls.Add(mbtn中止)
        End Sub

        'パラメータ初期化
        Public Sub subPara_new()
            Dim intI As Integer

            ' ReDim clears everything, then every intGroup is set to -1, because 0 is a valid
            ' first group position.
            ReDim gPara基本(29)
            ReDim gPara取得(51)
            ReDim gPara明細(4)
            ReDim gParaヒント(29)
            For intI = 0 To 29
                gPara基本(intI).intGroup = -1
            Next
            gintDataTableNo = 0
            gintBaraType = 0
            gblnFrmDisp = False
            gintTanaDate = 0
            gstrHINBANFrom = ""
            gstrHINBANTo = ""

            mudtTENPO_SET = {} : mintTENPO_Free_MAX = 0 : mblnTenpoFree = False
            mudtBUMON_SET = {} : mintBUMON_Free_MAX = 0 : mblnBumonFree = False
            mudtSIIRE_SET = {} : mintSIIRE_Free_MAX = 0 : mblnSiireFree = False
            mudtMAKER_SET = {} : mintMAKER_Free_MAX = 0 : mblnMakerFree = False
            mudtKISETU_SET = {} : mintKISETU_Free_MAX = 0 : mblnKisetuFree = False
        End Sub

        '表示されたら集計を始める（ShowDialog のたび）
        Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
            MyBase.OnVisibleChanged(e)
            If Me.Visible Then
                ' BeginInvoke defers the run until the dialog has finished showing. A run starts
                ' each time the form becomes visible.
                Me.BeginInvoke(New MethodInvoker(AddressOf sub集計実行))
            End If
        End Sub

        '集計（１本のＳＱＬ、別スレッドで実行し画面は応答させる）
        Private Sub sub集計実行()
            Dim dtb As New DataTable
            Dim tsk As Task

            gblnCancel = False
            ' The output field points at the table before filling, so it ends up holding the
            ' filled rows.
            gudtOutTable_1 = dtb
            mcmd = New NpgsqlCommand("", gcnnMate)
            ' Building the SQL also adds every parameter to mcmd.
            mcmd.CommandText = fncSQL作成(mcmd)

            ' Fill runs on the thread pool. Meanwhile the UI thread pumps messages so the stop
            ' button stays clickable, sleeping 10 ms between passes.
            tsk = Task.Run(Sub()
                               Using ada As New NpgsqlDataAdapter(mcmd)
                                   ada.Fill(dtb)
                               End Using
                           End Sub)
            Do Until tsk.IsCompleted
                Application.DoEvents()
                Threading.Thread.Sleep(10)
            Loop

            'エラー（中止以外）は表示して中止扱い
            If tsk.IsFaulted And Not gblnCancel Then
                gblnCancel = True
                MsgBox(tsk.Exception.InnerException.Message)
            End If
            mcmd.Dispose()
            mcmd = Nothing
            ' Setting DialogResult closes the dialog on success, error and cancel alike, so
            ' callers must check gblnCancel.
            Me.DialogResult = DialogResult.OK
        End Sub

        '中止
        Private Sub mbtn中止_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mbtn中止.Click
            gblnCancel = True
            If mcmd IsNot Nothing Then
                ' Cancelling the running command makes Fill fail. That failure is then treated as
                ' a stop rather than an error.
                mcmd.Cancel()
            End If
        End Sub

        'ＳＱＬ作成（値はすべてパラメータ）
        Private Function fncSQL作成(ByVal cmd As NpgsqlCommand) As String
            Dim strSelect As String = "SELECT"
            ' Rows are limited to the selected kinds, passed as one array parameter.
            Dim strWhere As String = " WHERE kind = ANY(@kind)"
            Dim strGroup As String = ""
            Dim strCase As String = ""
            Dim lst種別 As New List(Of Integer)
            Dim intSel() As Integer
            Dim strName As String
            Dim intN, intM As Integer

            'ヒント（指定のまま）
            For intN = 0 To 29
                ' Hints are appended as given, in index order 0–29, right after SELECT.
                strSelect = strSelect & gParaヒント(intN).strHinto
            Next

            'グループ（intGroup の順に G＋列名）
            For Each intN In Enumerable.Range(0, 30).Where(Function(n) mstr列(n) <> "" AndAlso gPara基本(n).intGroup >= 0).OrderBy(Function(n) gPara基本(n).intGroup)
                strSelect = strSelect & " " & mstr列(intN) & " AS ""G" & UCase(mstr列(intN)) & ""","
                strGroup = strGroup & IIf(strGroup = "", " GROUP BY ", ", ") & mstr列(intN)
            Next

            '取得する種別（41 は他の種別 × intTotal41 の合計）
            For intN = 1 To 51
                ' Kind 41 is not a stored kind. Each other selected kind gets @kN and its weight
                ' @mN and adds a WHEN branch to the total's CASE.
                If gPara取得(intN).blnGetFlag And intN <> 41 Then
                    lst種別.Add(intN)
                    cmd.Parameters.AddWithValue("k" & intN, intN)
                    cmd.Parameters.AddWithValue("m" & intN, gPara取得(intN).intTotal41)
                    strCase = strCase & " WHEN @k" & intN & " THEN @m" & intN
                End If
            Next
            cmd.Parameters.AddWithValue("kind", lst種別.ToArray())

            For intN = 1 To 51
                If gPara取得(intN).blnGetFlag Then
                    Select Case intN
                        ' Column names: 51 is URIALL, 41 is TOT1, and any other kind is GET plus
                        ' two digits, for example GET05.
                        Case 51 : strName = "URIALL"
                        Case 41 : strName = "TOT1"
                        Case Else : strName = "GET" & Format(intN, "00")
                    End Select
                    For intM = 1 To 4
                        If mstr明細列(intM) <> "" And gPara明細(intM).blnGetFlag Then
                            If intN = 41 Then
                                ' The weighted total multiplies each row by its kind's weight.
                                ' With kind 1 weighted 1 and kind 2 weighted -1, TOT1 is the
                                ' kind-1 sum minus the kind-2 sum.
                                strSelect = strSelect & " COALESCE(SUM(" & mstr明細列(intM) & " * CASE kind" & strCase & " ELSE 0 END), 0)"
                            Else
                                ' A per-kind sum adds only that kind's rows. COALESCE turns a sum
                                ' with no rows into 0.
                                strSelect = strSelect & " COALESCE(SUM(CASE WHEN kind = @k" & intN & " THEN " & mstr明細列(intM) & " ELSE 0 END), 0)"
                            End If
                            ' The alias joins the kind name and the upper-cased detail column, for
                            ' example GET05_KOSU.
                            strSelect = strSelect & " AS """ & strName & "_" & UCase(mstr明細列(intM)) & ""","
                        End If
                    Next
                End If
            Next

            '条件（自由選択が有ればその一覧、無ければ範囲）
            For intN = 1 To 29
                ' Item numbers map to idou columns, for example 1 hiduke, 3 tenpo, 26 hinban, 29
                ' kisetu. Items with no column are skipped.
                If mstr列(intN) = "" Then Continue For
                intSel = fnc自由選択(intN)
                ' A free-selection list replaces the range. A list that is switched on but empty
                ' adds no condition at all.
                If intSel IsNot Nothing Then
                    If intSel.Length > 0 Then
                        strWhere = strWhere & " AND " & mstr列(intN) & " = ANY(@l" & intN & ")"
                        cmd.Parameters.AddWithValue("l" & intN, intSel)
                    End If
                ElseIf gPara基本(intN).blnWhereFlag Then
                    strWhere = strWhere & " AND " & mstr列(intN) & " BETWEEN @f" & intN & " AND @t" & intN
                    ' Item 26 (hinban) compares text codes, so it takes the string range rather
                    ' than the numeric one.
                    If intN = 26 Then
                        cmd.Parameters.AddWithValue("f" & intN, gstrHINBANFrom)
                        cmd.Parameters.AddWithValue("t" & intN, gstrHINBANTo)
                    Else
                        cmd.Parameters.AddWithValue("f" & intN, gPara基本(intN).lngFrom)
                        cmd.Parameters.AddWithValue("t" & intN, gPara基本(intN).lngTo)
                    End If
                End If
            Next

            ' Every select item ends with a comma, so the last one is trimmed here.
            strSelect = strSelect.TrimEnd(","c)
            ' ORDER BY reuses the GROUP BY column list. With no grouping, both are empty.
            Return strSelect & " FROM idou" & strWhere & strGroup & Replace(strGroup, "GROUP", "ORDER")
        End Function

        '自由選択の一覧（使わない項目は Nothing）
        Private Function fnc自由選択(ByVal intN As Integer) As Integer()
            ' Items 3, 6, 7, 8 and 29 (tenpo, bumon, siire, maker, kisetu) can use free selection.
            ' When their flag is off, they fall through to Nothing and use the range instead.
            Select Case intN
                Case 3 : If mblnTenpoFree Then Return mudtTENPO_SET.Take(mintTENPO_Free_MAX).ToArray()
                Case 6 : If mblnBumonFree Then Return mudtBUMON_SET.Take(mintBUMON_Free_MAX).ToArray()
                Case 7 : If mblnSiireFree Then Return mudtSIIRE_SET.Take(mintSIIRE_Free_MAX).ToArray()
                Case 8 : If mblnMakerFree Then Return mudtMAKER_SET.Take(mintMAKER_Free_MAX).ToArray()
                Case 29 : If mblnKisetuFree Then Return mudtKISETU_SET.Take(mintKISETU_Free_MAX).ToArray()
            End Select
            Return Nothing
        End Function

    End Class

End Namespace
