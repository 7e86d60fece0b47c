Imports common
Imports Npgsql

Namespace Frmプリント範囲

    'プリント範囲（入力画面）
    Public Class mFrmプリント範囲
        Inherits Form

        Public Event Frmプリント範囲_ShownGo()
        Public Event Frmプリント範囲_Disp_New_Go()
        Public Event Frmプリント範囲_Out(ByVal e As Integer)
        Public Event Frmプリント範囲_TxtIn(ByVal e As Integer)
        Public Event Frmプリント範囲_Lost(ByVal e As Integer)
        Public Event Frmプリント範囲_Got(ByVal e As Integer)
        Public Event Frmプリント範囲_Txtchg(ByVal e As Integer)
        Public Event Frmプリント範囲_Rbn1Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Rbn2Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Rbn3Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Chk1Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Chk2chg(ByVal e As Integer)

        Public mcnnMate As NpgsqlConnection
        Public gobjCommDB As clsCommDB
        Public mstr画面定義_File As String

        Public gudt項目Data() As udt項目Data
        Public gudtCommandData() As udtCommandData
        Public gudtチェックボックス項目Data() As udtチェックボックス項目Data
        Public gudtラジオボックス項目Data() As udtチェックボックス項目Data

        Public CntHP As New CntHeader
        Public CntFP As New CntFunction
        Public Fkey(24) As Boolean
        Public mblnChk_Cancel As Boolean
        Public mblnERR_On As Boolean
        Public glngIni担当者 As Long

        Public txt店舗From, txt店舗To, txt年月日From, txt年月日To, txt年月日２From, txt年月日２To,
            txt日付From, txt日付To, txt大分類From, txt大分類To, txt分類From, txt分類To,
            txt部門From, txt部門To, txt仕入先From, txt仕入先To, txtメーカーFrom, txtメーカーTo,
            txtクラスFrom, txtクラスTo, txt商品From, txt商品To, txt担当者From, txt担当者To,
            txt得意先From, txt得意先To, txt委託From, txt委託To, txtレジFrom, txtレジTo,
            txt品番From, txt品番To, txtカラーFrom, txtカラーTo, txtサイズFrom, txtサイズTo,
            txt季節From, txt季節To, txtレポートFrom As NnsTextBox.NnsTextBox

        Public rbn1_1, rbn2_1, rbn2_2, rbn2_3, rbn2_4, rbn2_5, rbn2_6, rbn3_1 As RadioButton

        Public gFrm店舗選択 As New Frm店舗選択
        Public gFrm部門選択 As New Frm部門選択
        Public gFrm仕入選択 As New Frm仕入選択
        Public gFrmメーカー選択 As New Frmメーカー選択
        Public gFrm季節選択 As New Frm季節選択

        Public Sub subFkey_Function()
        End Sub

        Public Sub Sub店舗自由選択()
        End Sub

        Public Sub Sub部門自由選択()
        End Sub

        Public Sub Subメーカー自由選択()
        End Sub

        Public Sub Sub季節自由選択()
        End Sub

    End Class

End Namespace
