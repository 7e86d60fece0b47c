Imports System.IO
Imports System.Text
Imports System.Xml.Serialization
Imports Npgsql

Namespace common

    '設定ファイル（INI\SK5020_初期設定.xml）の内容
    Public Structure Xml初期設定Data
        ''' <summary>
        ''' XmlSerializer maps each field to an XML element of the same name, so renaming a field
        ''' stops it being read from existing files.
        ''' </summary>
        Dim Xml会社 As String
        Dim Xml店舗 As String
        Dim Xml名称 As String
        Dim Xml端末 As String
        Dim Xml端末名称 As String
        Dim Xml担当者 As String
        Dim Xml複数起動 As String
        ''' <summary>
        ''' Handed unchanged to NpgsqlConnection by pfcDBOpen.
        ''' </summary>
        Dim Xmlオラクル As String               '接続文字列
        Dim XmlCSV_READ_PATH As String
        Dim XmlCSV_READ_PATHLast As String
        Dim XmlCSV_READ_Last As String
        Dim XmlCSV_WRITE_PATH As String
        Dim XmlCSV_WRITE_PATHLast As String
        Dim XmlCSV_WRITE_Last As String
        Dim XmlEXCEL_PATH As String
        Dim XmlPDF_PATH As String
        Dim XmlLOG_PATH As String
        Dim XmlLOG As String
        Dim Xml端末Level As String
        Dim Xml担当Level As String
        Dim XmlメンテMode As String
        Dim Xml実行チェック As String
        Dim XmlSuperPassWord As String
        Dim XmlPrintNo As String
        Dim Xml検索 As String
        Dim Xml処理店舗 As String
        Dim Xmlプリンター As String
        Dim Xml週開始曜日 As String
        Dim Xml下代表示 As String
        Dim XmlTotalPage As String
    End Structure

    '共通処理（設定ファイル、データベース、メッセージ、ＣＳＶ書出し、ログ）
    Public Class clsCommDB

        Public mstrPATH As String                           'プログラムのパス
        Public Xml初期設定 As Xml初期設定Data
        ''' <summary>
        ''' pfcDBOpen replaces this object, so other classes' mcnnMate fields must be assigned after
        ''' it succeeds, or they keep the unopened one.
        ''' </summary>
        Public mcnnMate As New NpgsqlConnection

        ''' <summary>
        ''' Filled by pfcGetSysdate from the database clock rather than the local machine's.
        ''' </summary>
        Public mintSYSDATE As Integer                       'yyyyMMdd
        ''' <summary>
        ''' Leading zeros are lost in the conversion, so 00:05:09 is held as 509.
        ''' </summary>
        Public mintSYSDATE_Time As Integer                  'HHmmss

        ''' <summary>
        ''' Set by FncGET_MSG and left as it was when no message is found.
        ''' </summary>
        Public mstrMsg_1 As String

        Public mstrCSV_Write_Title As String
        Public mstrCSV_Write_Path As String
        Public mstrCSV_Write_Name As String
        Public mstrCSV_Write_Filter As String
        Public mstrCSV_Write_Filter_Chk As String
        Public mstrCSV_Write_File_Name As String
        ''' <summary>
        ''' Only 0 means an empty, writable file exists at mstrCSV_Write_File_Name.
        ''' </summary>
        Public mintCSV_Write_Status As Integer              '0:正常 1:作成失敗 2:キャンセル

        ''' <summary>
        ''' Appended to mstrPATH, which must be set before pfc共通開始 or psb共通終了 is called.
        ''' </summary>
        Private Const mstr設定_File As String = "\INI\SK5020_初期設定.xml"
        Private ReadOnly Shift_JIS As Encoding = Encoding.GetEncoding("Shift_JIS")
        ''' <summary>
        ''' One serializer for the structure serves both reading and writing.
        ''' </summary>
        Private ReadOnly serializer As New XmlSerializer(GetType(Xml初期設定Data))

        '設定ファイル読込
        Public Function pfc共通開始(ByVal obj As Object) As Boolean
            ' A missing or malformed file returns False and leaves Xml初期設定 as it was.
            Try
                Using objReader As New StreamReader(mstrPATH & mstr設定_File, Shift_JIS)
                    Xml初期設定 = CType(serializer.Deserialize(objReader), Xml初期設定Data)
                End Using
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        '設定ファイル書込
        Public Sub psb共通終了()
            ' Overwrites the file with the current Xml初期設定, so changes made during the run are
            ' saved; errors here are not caught.
            Using objWriter As New StreamWriter(mstrPATH & mstr設定_File, False, Shift_JIS)
                serializer.Serialize(objWriter, Xml初期設定)
            End Using
        End Sub

        'データベース接続
        Public Function pfcDBOpen() As Boolean
            Try
                ' Any exception, whether from building the connection or opening it, returns
                ' False.
                mcnnMate = New NpgsqlConnection(Xml初期設定.Xmlオラクル)
                mcnnMate.Open()
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        'データベースの日付、時間取得
        Public Sub pfcGetSysdate()
            ' The query has no FROM clause, so it always yields exactly one row.
            Using cmd As New NpgsqlCommand("SELECT to_char(localtimestamp, 'YYYYMMDD'), to_char(localtimestamp, 'HH24MISS')", mcnnMate)
                Using rdr As NpgsqlDataReader = cmd.ExecuteReader()
                    rdr.Read()
                    mintSYSDATE = CInt(rdr.GetString(0))
                    mintSYSDATE_Time = CInt(rdr.GetString(1))
                End Using
            End Using
        End Sub

        'メッセージ取得
        Public Function FncGET_MSG(ByVal intNo1 As Integer, ByVal intNo2 As Integer) As Boolean
            Using cmd As New NpgsqlCommand("SELECT msg FROM msg WHERE msgno = @msgno", mcnnMate)
                cmd.Parameters.AddWithValue("msgno", intNo1)
                Dim objMsg As Object = cmd.ExecuteScalar()
                ' When no message matches, ExecuteScalar gives Nothing and the function returns
                ' False.
                If objMsg Is Nothing Then Return False
                mstrMsg_1 = CStr(objMsg)
                Return True
            End Using
        End Function

        'ＣＳＶ書出し共通（保存ダイアログ）
        Public Overridable Sub pfcCSV_Write_Main()
            Using dlg As New SaveFileDialog
                dlg.Title = mstrCSV_Write_Title
                dlg.InitialDirectory = mstrCSV_Write_Path
                dlg.FileName = mstrCSV_Write_Name
                dlg.Filter = mstrCSV_Write_Filter
                ' Cancel sets status 2 and leaves the previous file name in place.
                If dlg.ShowDialog() <> DialogResult.OK Then
                    mintCSV_Write_Status = 2
                    Exit Sub
                End If
                mstrCSV_Write_File_Name = dlg.FileName
            End Using
            ' Adds the extension when the chosen name lacks it, ignoring case; with ".csv", "list"
            ' becomes "list.csv" while "LIST.CSV" is kept.
            If Not mstrCSV_Write_File_Name.ToUpper.EndsWith(mstrCSV_Write_Filter_Chk.ToUpper) Then
                mstrCSV_Write_File_Name = mstrCSV_Write_File_Name & mstrCSV_Write_Filter_Chk
            End If
            Try
                ' Writing an empty file checks that the path is writable and clears old content
                ' before pfcCSV_Write_Item adds lines.
                File.WriteAllText(mstrCSV_Write_File_Name, "")
                ' Remembered so the next dialog opens in the same folder.
                mstrCSV_Write_Path = Path.GetDirectoryName(mstrCSV_Write_File_Name)
                mintCSV_Write_Status = 0
            Catch ex As Exception
                mintCSV_Write_Status = 1
            End Try
        End Sub

        'ＣＳＶ１行書出し
        Public Function pfcCSV_Write_Item(ByVal strPGMID As String, ByVal blnAppend As Boolean, ByVal strData As String) As Boolean
            Try
                ' The file is opened and closed for each line; blnAppend False truncates it, so
                ' pass True after the first line.
                Using objWriter As New StreamWriter(mstrCSV_Write_File_Name, blnAppend, Shift_JIS)
                    objWriter.Write(strData & vbCrLf)
                End Using
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        'ログ出力
        Public Sub psbログ出力(ByVal strData As String)
            Dim strPath As String = Xml初期設定.XmlLOG_PATH
            ' CreateDirectory does nothing when the folder already exists, so the log folder is
            ' made on first use.
            Directory.CreateDirectory(strPath)
            ' Each entry is a timestamp, a comma and the data, appended in Shift_JIS; write errors
            ' are not caught.
            File.AppendAllText(Path.Combine(strPath, "SK5020.log"), Format(Now, "yyyy/MM/dd HH:mm:ss") & "," & strData & vbCrLf, Shift_JIS)
        End Sub

    End Class

End Namespace
