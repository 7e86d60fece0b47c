Imports Npgsql

Namespace Frm集計明細

    '集計明細（移動データの集計）
    Public Class mFrm集計明細
        Inherits Form

        Public Structure udtPara基本
            Dim blnWhereFlag As Boolean
            Dim lngFrom As Long
            Dim lngTo As Long
            Dim intGroup As Integer
        End Structure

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

        Public gcnnMate As NpgsqlConnection

        Public gPara基本(29) As udtPara基本
        Public gPara取得(51) As udtPara取得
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

        Public gblnCancel As Boolean
        Public gudtOutTable_1 As New DataTable

        'パラメータ初期化
        Public Sub subPara_new()
        End Sub

    End Class

End Namespace
