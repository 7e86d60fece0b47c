Imports common
Imports Npgsql

Namespace ORACLE

    'マスター読込の共通部分
    Public MustInherit Class clsMaster

        ''' <summary>
        ''' Must be open before any fill, because every subclass runs its query on it.
        ''' </summary>
        Public mcnnMate As NpgsqlConnection
        Public mobjcommDB As clsCommDB
        Public mintKaisya As Integer

        ''' <summary>
        ''' Set by each list subclass's constructor and run by fncSQL_DataTable_Index_Get.
        ''' </summary>
        Protected mstrSQL As String                     '@kaisya を引数に取るＳＱＬ

        '会社の行をデータテーブルに追加する
        Public Function fncSQL_DataTable_Index_Get(ByVal dtb As DataTable) As Boolean
            ' Fill adds rows to whatever dtb already holds, so clear it first to get a fresh list.
            Return fncSQL_Fill(dtb, mstrSQL)
        End Function

        ''' <summary>
        ''' Any extra parameters are added after kaisya; database errors are thrown rather than
        ''' turned into False.
        ''' </summary>
        Protected Function fncSQL_Fill(ByVal dtb As DataTable, ByVal strSQL As String, ByVal ParamArray objPara() As NpgsqlParameter) As Boolean
            Using cmd As New NpgsqlCommand(strSQL, mcnnMate)
                cmd.Parameters.AddWithValue("kaisya", mintKaisya)
                cmd.Parameters.AddRange(objPara)
                Using ada As New NpgsqlDataAdapter(cmd)
                    ada.Fill(dtb)
                End Using
            End Using
            ' Reached only after a successful fill, so the result is always True.
            Return True
        End Function

    End Class

    '店舗マスター
    Public Class clsTenpo
        Inherits clsMaster
        Public Sub New()
            ' Aliasing the key column as cd gives the tenpo, bumon and maker lists the same cd and
            ' nm column names.
            mstrSQL = "SELECT tenpo AS cd, nm FROM tenpo WHERE kaisya = @kaisya ORDER BY tenpo"
        End Sub
    End Class

    '部門マスター
    Public Class clsBumon
        Inherits clsMaster
        Public Sub New()
            mstrSQL = "SELECT bumon AS cd, nm FROM bumon WHERE kaisya = @kaisya ORDER BY bumon"
        End Sub
    End Class

    'メーカーマスター
    Public Class clsMaker
        Inherits clsMaster
        Public Sub New()
            mstrSQL = "SELECT maker AS cd, nm FROM maker WHERE kaisya = @kaisya ORDER BY maker"
        End Sub
    End Class

    '規格名称マスター（KIKAKCD 1:部門S 2:季節）
    Public Class clsKikak
        Inherits clsMaster
        Public Sub New()
            ' Unlike the other lists, this keeps its own column names and sorts by three keys, so
            ' callers read bumon, kikakcd and kikakmeis rather than cd.
            mstrSQL = "SELECT bumon, kikakcd, kikakmeis, nm FROM kikak WHERE kaisya = @kaisya ORDER BY bumon, kikakcd, kikakmeis"
        End Sub
    End Class

    '名称マスター（8:カラー 6:サイズ）
    Public Class clsSName
        Inherits clsMaster
        Public mintMain As Integer

        Public Function fncSNAME_DataTable_Get_NM(ByVal dtb As DataTable) As Boolean
            ' The main parameter is passed alongside the kaisya parameter that fncSQL_Fill always
            ' adds.
            Return fncSQL_Fill(dtb, "SELECT cd, nm FROM sname WHERE kaisya = @kaisya AND main = @main ORDER BY cd", New NpgsqlParameter("main", mintMain))
        End Function
    End Class

    '担当者マスター
    Public Class clsTanto
        Public mcnnMate As NpgsqlConnection
        Public mobjcommDB As clsCommDB
    End Class

    'システムマスター
    Public Class clsSystm

        Public Structure udtSYSTM
            Dim mintKAISYA As Integer
            Dim mintHAJIME As Integer           '期首月
            Dim mintSIME As Integer             '締日
        End Structure

        Public mcnnMate As NpgsqlConnection
        ''' <summary>
        ''' A one-element array lets the fields of mudtSYSTM(0) be changed in place rather than on a
        ''' copy of the structure.
        ''' </summary>
        Public mudtSYSTM(0) As udtSYSTM

        Public Sub subシステム_Clear_All()
            ' ReDim without Preserve zeroes every field, mintKAISYA included, so the company must
            ' be set again before fncシステム_get.
            ReDim mudtSYSTM(0)
        End Sub

        Public Function fncシステム_get() As Boolean
            Using cmd As New NpgsqlCommand("SELECT hajime, sime FROM systm WHERE kaisya = @kaisya", mcnnMate)
                cmd.Parameters.AddWithValue("kaisya", mudtSYSTM(0).mintKAISYA)
                Using rdr As NpgsqlDataReader = cmd.ExecuteReader()
                    ' No row for the company returns False and leaves HAJIME and SIME unchanged; a
                    ' NULL in either column makes GetInt32 throw.
                    If Not rdr.Read() Then Return False
                    mudtSYSTM(0).mintHAJIME = rdr.GetInt32(0)
                    mudtSYSTM(0).mintSIME = rdr.GetInt32(1)
                End Using
            End Using
            Return True
        End Function

    End Class

    '品番マスター
    Public Class clsHinban

        Public Structure udtHINBAN
            Dim mstrHINBAN_Nm As String
            Dim mdecUKIN As Decimal             '上代
            Dim mintKIKAKCD1 As Integer         '部門S
            Dim mintKIKAKCD2 As Integer         '季節
        End Structure

        Public mcnnMate As NpgsqlConnection
        Public mobjcommDB As clsCommDB
        Public mudtHINBAN(0) As udtHINBAN

        'メーカー、品番で１件読込（無い時は空白、０）
        Public Function fncHINBAN_Get(ByVal intMaker As Integer, ByVal strHinban As String) As Boolean
            ' The reset happens before the query, so a False return leaves a blank record instead
            ' of the previous item's values.
            mudtHINBAN(0) = New udtHINBAN With {.mstrHINBAN_Nm = ""}
            Using cmd As New NpgsqlCommand("SELECT nm, ukin, kikakcd1, kikakcd2 FROM hinban WHERE maker = @maker AND hinban = @hinban", mcnnMate)
                cmd.Parameters.AddWithValue("maker", intMaker)
                cmd.Parameters.AddWithValue("hinban", strHinban)
                Using rdr As NpgsqlDataReader = cmd.ExecuteReader()
                    ' Only the first matching row is read.
                    If Not rdr.Read() Then Return False
                    mudtHINBAN(0).mstrHINBAN_Nm = rdr.GetString(0)
                    mudtHINBAN(0).mdecUKIN = rdr.GetDecimal(1)
                    mudtHINBAN(0).mintKIKAKCD1 = rdr.GetInt32(2)
                    mudtHINBAN(0).mintKIKAKCD2 = rdr.GetInt32(3)
                End Using
            End Using
            Return True
        End Function

    End Class

End Namespace
