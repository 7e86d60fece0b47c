Namespace Frmプリント範囲

    ''' <summary>
    ''' Pairs a store code with its checked state at the same list index.
    ''' </summary>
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

    '自由選択（チェック付きリスト、コードと名称）
    Public MustInherit Class Cnt自由選択
        Inherits CheckedListBox

        ''' <summary>
        ''' Codes held in the same order as Items, so a list index maps directly to its code.
        ''' </summary>
        Private mintCd() As Integer = {}

        ''' <summary>
        ''' Called once per load with the row count, before any sub選択 call, so subclasses can size
        ''' their arrays first.
        ''' </summary>
        Protected MustOverride Sub sub件数(ByVal intMax As Integer)
        ''' <summary>
        ''' Called with False for every row at load, and again on each check change with the new
        ''' state.
        ''' </summary>
        Protected MustOverride Sub sub選択(ByVal intI As Integer, ByVal intCd As Integer, ByVal blnSel As Boolean)

        Public Sub New()
            ' CheckOnClick lets a single click toggle an item instead of needing a select click
            ' first.
            CheckOnClick = True
            MultiColumn = True
            ColumnWidth = 150
        End Sub

        '列 CD、NM のデータテーブルから読込
        Public Sub sub読込(ByVal dtb As DataTable)
            ' With zero rows, both ReDim(-1) calls produce empty arrays and the loop does nothing.
            Items.Clear()
            ReDim mintCd(dtb.Rows.Count - 1)
            sub件数(dtb.Rows.Count)
            For intI As Integer = 0 To dtb.Rows.Count - 1
                ' The CD value is converted to Integer. The shown text is the code, a space and
                ' the NM value, for example "12 " followed by the name.
                mintCd(intI) = dtb.Rows(intI)("CD")
                Items.Add(mintCd(intI) & " " & dtb.Rows(intI)("NM"))
                sub選択(intI, mintCd(intI), False)
            Next
        End Sub

        ''' <summary>
        ''' ItemCheck fires before the state changes, so the new state comes from NewValue rather
        ''' than from the list.
        ''' </summary>
        Protected Overrides Sub OnItemCheck(ByVal ice As ItemCheckEventArgs)
            MyBase.OnItemCheck(ice)
            sub選択(ice.Index, mintCd(ice.Index), ice.NewValue = CheckState.Checked)
        End Sub

    End Class

    '店舗自由選択
    Public Class Frm店舗選択
        Inherits Cnt自由選択
        ''' <summary>
        ''' Equals the row count of the last load and the length of mudtTENPO_SET.
        ''' </summary>
        Public mintTenpo_Max As Integer
        Public mudtTENPO_SET() As udtTENPO_SET = {}
        Protected Overrides Sub sub件数(ByVal intMax As Integer)
            mintTenpo_Max = intMax
            ReDim mudtTENPO_SET(intMax - 1)
        End Sub
        Protected Overrides Sub sub選択(ByVal intI As Integer, ByVal intCd As Integer, ByVal blnSel As Boolean)
            mudtTENPO_SET(intI).intCd = intCd
            mudtTENPO_SET(intI).blnTSEL = blnSel
        End Sub
    End Class

    '部門自由選択
    Public Class Frm部門選択
        Inherits Cnt自由選択
        ''' <summary>
        ''' Equals the row count of the last load and the length of mudtBUMON_SET.
        ''' </summary>
        Public mintBumon_Max As Integer
        Public mudtBUMON_SET() As udtBUMON_SET = {}
        Protected Overrides Sub sub件数(ByVal intMax As Integer)
            mintBumon_Max = intMax
            ReDim mudtBUMON_SET(intMax - 1)
        End Sub
        Protected Overrides Sub sub選択(ByVal intI As Integer, ByVal intCd As Integer, ByVal blnSel As Boolean)
            mudtBUMON_SET(intI).intCd = intCd
            mudtBUMON_SET(intI).blnBSEL = blnSel
        End Sub
    End Class

    '仕入先自由選択
    Public Class Frm仕入選択
        Inherits Cnt自由選択
        ''' <summary>
        ''' Equals the row count of the last load and the length of mudtSiire_SET.
        ''' </summary>
        Public mintSiire_Max As Integer
        Public mudtSiire_SET() As udt選択_SET = {}
        Protected Overrides Sub sub件数(ByVal intMax As Integer)
            mintSiire_Max = intMax
            ReDim mudtSiire_SET(intMax - 1)
        End Sub
        Protected Overrides Sub sub選択(ByVal intI As Integer, ByVal intCd As Integer, ByVal blnSel As Boolean)
            mudtSiire_SET(intI).intCd = intCd
            mudtSiire_SET(intI).blnSEL = blnSel
        End Sub
    End Class

    'メーカー自由選択
    Public Class Frmメーカー選択
        Inherits Cnt自由選択
        ''' <summary>
        ''' Equals the row count of the last load and the length of mudtmaker_SET.
        ''' </summary>
        Public mintmaker_Max As Integer
        Public mudtmaker_SET() As udt選択_SET = {}
        Protected Overrides Sub sub件数(ByVal intMax As Integer)
            mintmaker_Max = intMax
            ReDim mudtmaker_SET(intMax - 1)
        End Sub
        Protected Overrides Sub sub選択(ByVal intI As Integer, ByVal intCd As Integer, ByVal blnSel As Boolean)
            mudtmaker_SET(intI).intCd = intCd
            mudtmaker_SET(intI).blnSEL = blnSel
        End Sub
    End Class

    '季節自由選択
    Public Class Frm季節選択
        Inherits Cnt自由選択
        ''' <summary>
        ''' Equals the row count of the last load and the length of mudtKISETU_SET.
        ''' </summary>
        Public mintKisetu_Max As Integer
        Public mudtKISETU_SET() As udt選択_SET = {}
        Protected Overrides Sub sub件数(ByVal intMax As Integer)
            mintKisetu_Max = intMax
            ReDim mudtKISETU_SET(intMax - 1)
        End Sub
        Protected Overrides Sub sub選択(ByVal intI As Integer, ByVal intCd As Integer, ByVal blnSel As Boolean)
            mudtKISETU_SET(intI).intCd = intCd
            mudtKISETU_SET(intI).blnSEL = blnSel
        End Sub
    End Class

End Namespace
