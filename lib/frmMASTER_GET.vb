Imports Npgsql

Namespace frmMASTER_GET

    'マスター検索画面（このプログラムからは接続を渡すのみ）
    Public Class mFrmMASTER_GET
        Inherits Form

        ''' <summary>
        ''' The only member this class adds to Form; callers assign the connection here.
        ''' </summary>
        Public mcnnMate As NpgsqlConnection

    End Class

End Namespace
