Imports Npgsql

'テスト用：出力フォルダの INI の設定でデータベースへ接続する
Public Module TestDB

    Public ReadOnly gstrTestPath As String = AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c, "\"c)

    Public Function fncCommDB() As clsCommDB
        Dim objCommDB As New clsCommDB With {.mstrPATH = gstrTestPath}
        Assert.True(objCommDB.pfc共通開始(Nothing))
        Assert.True(objCommDB.pfcDBOpen())
        Return objCommDB
    End Function

    Public Function fncScalar(ByVal cnn As NpgsqlConnection, ByVal strSQL As String) As Object
        Using cmd As New NpgsqlCommand(strSQL, cnn)
            Return cmd.ExecuteScalar()
        End Using
    End Function

End Module
