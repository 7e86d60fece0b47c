Namespace Frmプリント範囲

    Public Structure udtTENPO_SET
        Dim intCd As Integer
        Dim blnTSEL As Boolean
    End Structure

    Public Structure udtBUMON_SET
        Dim intCd As Integer
        Dim blnBSEL As Boolean
    End Structure

    Public Structure udt選択_SET
        Dim intCd As Integer
        Dim blnSEL As Boolean
    End Structure

    '店舗自由選択
    Public Class Frm店舗選択
        Inherits CheckedListBox
        Public mintTenpo_Max As Integer
        Public mudtTENPO_SET() As udtTENPO_SET = {}
    End Class

    '部門自由選択
    Public Class Frm部門選択
        Inherits CheckedListBox
        Public mintBumon_Max As Integer
        Public mudtBUMON_SET() As udtBUMON_SET = {}
    End Class

    '仕入先自由選択
    Public Class Frm仕入選択
        Inherits CheckedListBox
        Public mintSiire_Max As Integer
        Public mudtSiire_SET() As udt選択_SET = {}
    End Class

    'メーカー自由選択
    Public Class Frmメーカー選択
        Inherits CheckedListBox
        Public mintmaker_Max As Integer
        Public mudtmaker_SET() As udt選択_SET = {}
    End Class

    '季節自由選択
    Public Class Frm季節選択
        Inherits CheckedListBox
        Public mintKisetu_Max As Integer
        Public mudtKISETU_SET() As udt選択_SET = {}
    End Class

End Namespace
