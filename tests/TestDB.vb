Imports Npgsql

'テスト用：出力フォルダの INI の設定でデータベースへ接続する
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Module TestDB

    ''' <summary>
    ''' The base directory without a trailing separator, used as mstrPATH and as the root for sample
    ''' files.
    ''' </summary>
    Public ReadOnly gstrTestPath As String = AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c, "\"c)

    Public Function fncCommDB() As clsCommDB
        Dim objCommDB As New clsCommDB With {.mstrPATH = gstrTestPath}
        ' Settings must load before pfcDBOpen can open the connection; either failure stops the
        ' test at its Assert.
        Assert.True(objCommDB.pfc共通開始(Nothing))
        Assert.True(objCommDB.pfcDBOpen())
        Return objCommDB
    End Function

    'プログラムの状態を起動前に戻す（FormClosed が Nothing にするクラスと、列を追加するデータテーブル）
    Public Sub subグローバル初期化()
        ' The master class, form and DataTable fields are rebuilt so that each run starts without
        ' earlier connections, columns or rows.
        gobjCommDB = New clsCommDB : gobjTenpo = New ORACLE.clsTenpo : gobjBumon = New ORACLE.clsBumon
        gobjTanto = New ORACLE.clsTanto : gobjSystm = New ORACLE.clsSystm : gobjMaker = New ORACLE.clsMaker
        gobjSName = New ORACLE.clsSName : gobjHinban = New ORACLE.clsHinban : gobjKikak = New ORACLE.clsKikak
        gFrmMs_Get = New frmMASTER_GET.mFrmMASTER_GET : gFrm集計明細 = New Frm集計明細.mFrm集計明細
        gFrmプリント範囲 = New Frmプリント範囲.mFrmプリント範囲
        gdtbMain = New DataTable : gdtbSub = New DataTable : gdtbHinban = New DataTable : gdtbBumon = New DataTable
        gdtbMaker = New DataTable : gdtbcolor = New DataTable : gdtbsize = New DataTable : gdtbKikak = New DataTable
    End Sub

    'プログラムを起動し、入力画面が表示されたら sub操作 を行い、F1 で終了する
    Public Sub subプログラム実行(ByVal sub操作 As Action(Of mFrmSK5020, Frmプリント範囲.mFrmプリント範囲))
        ' The operation runs inside the Shown handler, so any exception is caught there and
        ' rethrown after Show, wrapped with the original as InnerException.
        Dim exErr As Exception = Nothing
        Dim frm As New mFrmSK5020
        subグローバル初期化()
        ' The reference is taken after reinitialisation, so the handler attaches to the instance
        ' the program will actually show.
        Dim frmプリント範囲 = gFrmプリント範囲
        AddHandler frmプリント範囲.Shown, Sub()
                                           Try
                                               sub操作(frm, frmプリント範囲)
                                           Catch ex As Exception
                                               exErr = ex
                                           End Try
                                           ' Sent after the Catch, so F1 ends the run even when
                                           ' sub操作 fails.
                                           frmプリント範囲.subFkey_Out(1)
                                       End Sub
        frm.Show()
        If exErr IsNot Nothing Then Throw New Exception(exErr.Message, exErr)
    End Sub

    Public Function fncScalar(ByVal cnn As NpgsqlConnection, ByVal strSQL As String) As Object
        ' Using disposes the command. ExecuteScalar returns the first column of the first row.
        Using cmd As New NpgsqlCommand(strSQL, cnn)
            Return cmd.ExecuteScalar()
        End Using
    End Function

End Module
