Imports System.Globalization
Imports common
Imports ORACLE
Imports Npgsql

Namespace Frmプリント範囲

    'プリント範囲（入力画面）：画面定義の配列から項目を作成する
    Public Class mFrmプリント範囲
        Inherits Form

        Public Event Frmプリント範囲_ShownGo()
        Public Event Frmプリント範囲_Disp_New_Go()
        ''' <summary>
        ''' Carries the function-key number 1–24. Key 13 never reaches it because subFkey_Out
        ''' handles that key itself.
        ''' </summary>
        Public Event Frmプリント範囲_Out(ByVal e As Integer)
        ''' <summary>
        ''' The row events (TxtIn, Lost, Got, Txtchg) carry the row number 1–23. Got also carries
        ''' 101–105 when a free-selection list is entered.
        ''' </summary>
        Public Event Frmプリント範囲_TxtIn(ByVal e As Integer)
        Public Event Frmプリント範囲_Lost(ByVal e As Integer)
        Public Event Frmプリント範囲_Got(ByVal e As Integer)
        Public Event Frmプリント範囲_Txtchg(ByVal e As Integer)
        ''' <summary>
        ''' The radio and check events carry the option number 1–8 inside their group.
        ''' </summary>
        Public Event Frmプリント範囲_Rbn1Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Rbn2Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Rbn3Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Chk1Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Chk2chg(ByVal e As Integer)

        ''' <summary>
        ''' Handed to each master object in fncマスター.
        ''' </summary>
        Public mcnnMate As NpgsqlConnection
        ''' <summary>
        ''' Must be set before the form loads, because OnLoad reads the initial staff number from it
        ''' and fncマスター reads the company from it.
        ''' </summary>
        Public gobjCommDB As clsCommDB
        Public mstr画面定義_File As String

        ''' <summary>
        ''' Must be filled before Load. Rows 1–23 give position, width, flags, initial values and
        ''' the message for each input line.
        ''' </summary>
        Public gudt項目Data() As udt項目Data
        Public gudtCommandData() As udtCommandData
        Public gudtチェックボックス項目Data() As udtチェックボックス項目Data
        ''' <summary>
        ''' Radio groups are read from indices 1–3 and check groups from indices 1–2 in OnLoad.
        ''' </summary>
        Public gudtラジオボックス項目Data() As udtチェックボックス項目Data

        Public WithEvents CntHP As New CntHeader
        Public WithEvents CntFP As New CntFunction
        ''' <summary>
        ''' Enable flags indexed 1–24. subFkey_Out ignores a disabled key from both the keyboard and
        ''' the buttons, and subFkey_Function mirrors the flags onto the buttons.
        ''' </summary>
        Public Fkey(24) As Boolean
        Public mblnChk_Cancel As Boolean                'F1（終了）押下時は入力チェックしない
        Public mblnERR_On As Boolean                    '入力エラー中
        Public glngIni担当者 As Long

        ''' <summary>
        ''' Each box is created and assigned by sub項目作成 through its ByRef parameters during OnLoad.
        ''' Before that they are Nothing.
        ''' </summary>
        Public txt店舗From, txt店舗To, txt年月From, txt年月To, txt日付From, txt日付To,
            txt大分類From, txt大分類To, txt分類From, txt分類To, txt部門From, txt部門To,
            txt仕入先From, txt仕入先To, txtメーカーFrom, txtメーカーTo, txt商品From, txt商品To,
            txt得意先From, txt得意先To, txt担当者From, txt担当者To, txtクラスFrom, txtクラスTo,
            txt委託From, txt委託To, txtレポートFrom, txtレポートTo, txtレジFrom, txtレジTo,
            txt品番From, txt品番To, txtカラーFrom, txtカラーTo, txtサイズFrom, txtサイズTo,
            txt季節From, txt季節To, txt年月日From, txt年月日To, txt年月日２From, txt年月日２To,
            txt年月日３From, txt年月日３To, txt年月日４From, txt年月日４To As NnsTextBox.NnsTextBox

        Public rbn1_1, rbn2_1, rbn2_2, rbn2_3, rbn2_4, rbn2_5, rbn2_6, rbn3_1 As RadioButton

        Public gFrm店舗選択 As New Frm店舗選択
        Public gFrm部門選択 As New Frm部門選択
        Public gFrm仕入選択 As New Frm仕入選択
        Public gFrmメーカー選択 As New Frmメーカー選択
        Public gFrm季節選択 As New Frm季節選択

        Public Sub New()
            ClientSize = New Size(1000, 720)
            KeyPreview = True
            StartPosition = FormStartPosition.CenterScreen
            ' Header and footer dock top and bottom. The row controls are placed by absolute
            ' coordinates from the definitions.
            Controls.Add(CntHP)
            Controls.Add(CntFP)
        End Sub

#Region "画面作成"

        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            glngIni担当者 = CLng(gobjCommDB.Xml初期設定.Xml担当者)
            '項目（行番号順）
            sub項目作成(1, txt店舗From, txt店舗To, gFrm店舗選択, 101)
            sub項目作成(2, txt年月From, txt年月To)
            sub項目作成(3, txt日付From, txt日付To)
            sub項目作成(4, txt大分類From, txt大分類To)
            sub項目作成(5, txt分類From, txt分類To)
            sub項目作成(6, txt部門From, txt部門To, gFrm部門選択, 102)
            sub項目作成(7, txt仕入先From, txt仕入先To, gFrm仕入選択, 103)
            sub項目作成(8, txtメーカーFrom, txtメーカーTo, gFrmメーカー選択, 104)
            sub項目作成(9, txt商品From, txt商品To)
            sub項目作成(10, txt得意先From, txt得意先To)
            sub項目作成(11, txt担当者From, txt担当者To)
            sub項目作成(12, txtクラスFrom, txtクラスTo)
            sub項目作成(13, txt委託From, txt委託To)
            sub項目作成(14, txtレポートFrom, txtレポートTo)
            sub項目作成(15, txtレジFrom, txtレジTo)
            sub項目作成(16, txt品番From, txt品番To)
            sub項目作成(17, txtカラーFrom, txtカラーTo)
            sub項目作成(18, txtサイズFrom, txtサイズTo)
            sub項目作成(19, txt季節From, txt季節To, gFrm季節選択, 105)
            sub項目作成(20, txt年月日From, txt年月日To)
            sub項目作成(21, txt年月日２From, txt年月日２To)
            sub項目作成(22, txt年月日３From, txt年月日３To)
            sub項目作成(23, txt年月日４From, txt年月日４To)
            'ラジオボタン、チェックボックス
            Dim rbn1(), rbn2(), rbn3() As RadioButton
            ' Each call returns a 9-slot array with slot 0 empty, so options are addressed 1–8.
            rbn1 = sub選択作成(Of RadioButton)(gudtラジオボックス項目Data(1), Sub(n) RaiseEvent Frmプリント範囲_Rbn1Chg(n))
            rbn2 = sub選択作成(Of RadioButton)(gudtラジオボックス項目Data(2), Sub(n) RaiseEvent Frmプリント範囲_Rbn2Chg(n))
            rbn3 = sub選択作成(Of RadioButton)(gudtラジオボックス項目Data(3), Sub(n) RaiseEvent Frmプリント範囲_Rbn3Chg(n))
            rbn1_1 = rbn1(1)
            rbn2_1 = rbn2(1) : rbn2_2 = rbn2(2) : rbn2_3 = rbn2(3) : rbn2_4 = rbn2(4) : rbn2_5 = rbn2(5) : rbn2_6 = rbn2(6)
            rbn3_1 = rbn3(1)
            sub選択作成(Of CheckBox)(gudtチェックボックス項目Data(1), Sub(n) RaiseEvent Frmプリント範囲_Chk1Chg(n))
            sub選択作成(Of CheckBox)(gudtチェックボックス項目Data(2), Sub(n) RaiseEvent Frmプリント範囲_Chk2chg(n))
            ' The base OnLoad runs last, so Load handlers already see every row and option
            ' control.
            MyBase.OnLoad(e)
        End Sub

        Protected Overrides Sub OnShown(ByVal e As EventArgs)
            ' ShownGo fires before Disp_New_Go, and both fire before the base Shown event.
            RaiseEvent Frmプリント範囲_ShownGo()
            RaiseEvent Frmプリント範囲_Disp_New_Go()
            MyBase.OnShown(e)
        End Sub

        '１行分のラベル、From、To（または自由選択リスト）
        Private Sub sub項目作成(ByVal intRow As Integer, ByRef txtFrom As NnsTextBox.NnsTextBox, ByRef txtTo As NnsTextBox.NnsTextBox,
                             Optional ByVal lst自由選択 As Cnt自由選択 = Nothing, Optional ByVal intGot As Integer = 0)
            With gudt項目Data(intRow)
                Dim intX As Integer = .mintPosX, intY As Integer = .mintPosY
                ' Note flag 2 marks a date row, which gets a fixed 90 px width. Other rows use 9
                ' px per byte plus 10, with at least 2 bytes, so a 6-byte field is 64 px and a
                ' 0-byte field is 28 px.
                Dim bln日付 As Boolean = (.mintNoteFlag = 2)
                Dim intWidth As Integer = If(bln日付, 90, Math.Max(.mintNnsMaxByte, 2) * 9 + 10)
                ' From is visible only when the row flag is 1. To additionally needs the To flag
                ' to be 1 and sits 25 px to the right of From.
                txtFrom = fncテキスト作成(intRow, .mintPosX, .mintPosY, intWidth, .mintFlag = 1)
                txtTo = fncテキスト作成(intRow, .mintPosX + intWidth + 25, .mintPosY, intWidth, .mintFlag = 1 And .mintToTxtFlag = 1)
                If bln日付 Then
                    ' The escaped slash keeps a literal "/" whatever the current culture, which
                    ' matches the exact format that fnc入力チェック requires.
                    txtFrom.Text = Format(Today, "yyyy\/MM\/dd")
                    txtTo.Text = txtFrom.Text
                ElseIf intRow = 16 Then
                    txtFrom.Text = .mstrInitFrom.Trim
                    txtTo.Text = .mstrInitTo
                Else
                    txtFrom.mintMaxByte = .mintNnsMaxByte
                    txtTo.mintMaxByte = .mintNnsMaxByte
                    ' The Long initial values are converted to text here.
                    txtFrom.Text = .mlngInitFrom
                    txtTo.Text = .mlngInitTo
                End If
                ' Flags 10 and 11 get a label but hidden text boxes, because their input is the
                ' free-selection list instead.
                If .mintFlag = 1 Or .mintFlag = 10 Or .mintFlag = 11 Then
                    ' The label ends 5 px left of the From box and is right-aligned against it.
                    Controls.Add(New Label With {.Text = gudt項目Data(intRow).mstrName.Trim, .TextAlign = ContentAlignment.MiddleRight,
                                                 .Location = New Point(intX - 150, intY), .Size = New Size(145, 20)})
                End If
                If .mintToTxtFlag = 1 And .mintFlag = 1 Then
                    Controls.Add(New Label With {.Text = "～", .Location = New Point(intX + intWidth + 4, intY + 3), .AutoSize = True})
                End If
                ' A list is placed only when one was passed and the row flag selects free
                ' selection. It uses the row's tab position and a fixed 750×46 size.
                If lst自由選択 IsNot Nothing And (.mintFlag = 10 Or .mintFlag = 11) Then
                    lst自由選択.Location = New Point(.mintPosX, .mintPosY)
                    lst自由選択.Size = New Size(750, 46)
                    lst自由選択.TabIndex = .mintIndex
                    AddHandler lst自由選択.Enter, Sub() RaiseEvent Frmプリント範囲_Got(intGot)
                    Controls.Add(lst自由選択)
                End If
            End With
        End Sub

        Private Function fncテキスト作成(ByVal intRow As Integer, ByVal intX As Integer, ByVal intY As Integer, ByVal intWidth As Integer, ByVal blnVisible As Boolean) As NnsTextBox.NnsTextBox
            ' Tag holds the row number, which the Enter, Validating and check code use to find the
            ' row definition. From and To of a row share its TabIndex.
            Dim txt As New NnsTextBox.NnsTextBox With {.Tag = intRow, .Location = New Point(intX, intY), .Width = intWidth,
                                                       .Visible = blnVisible, .TabIndex = gudt項目Data(intRow).mintIndex}
            AddHandler txt.Enter, AddressOf subテキスト_Enter
            AddHandler txt.Validating, AddressOf subテキスト_Validating
            AddHandler txt.Leave, Sub() RaiseEvent Frmプリント範囲_Lost(intRow)
            AddHandler txt.TextChanged, Sub() RaiseEvent Frmプリント範囲_Txtchg(intRow)
            Controls.Add(txt)
            Return txt
        End Function

        'グループボックスと選択肢 1～8（ラジオボタン、チェックボックス）
        Private Function sub選択作成(Of T As {ButtonBase, New})(ByVal udt As udtチェックボックス項目Data, ByVal sub変更 As Action(Of Integer)) As T()
            Dim ctl(8) As T
            Dim gbx As New GroupBox With {.Text = udt.mstrGbxNm, .Location = New Point(udt.mintLocationX, udt.mintLocationY),
                                          .Size = New Size(udt.mintSizeWidth, udt.mintSizeHeight), .Visible = udt.mintFlag = 1}
            For intI As Integer = 1 To 8
                Dim intN As Integer = intI
                ' Field values are looked up by building names such as mstrchkNm3, mintchkNm3_X
                ' and mblnchkNm3Flag, so these names must match the structure fields exactly.
                ctl(intI) = New T With {.Text = fnc定義値(udt, "mstrchkNm" & intI), .AutoSize = True,
                                        .Location = New Point(fnc定義値(udt, "mintchkNm" & intI & "_X"), fnc定義値(udt, "mintchkNm" & intI & "_Y")),
                                        .Visible = fnc定義値(udt, "mblnchkNm" & intI & "Flag")}
                ' Checked is set by name because ButtonBase has no Checked property. It is set
                ' before the handler is attached, so the initial state raises no change event.
                CallByName(ctl(intI), "Checked", CallType.Set, fnc定義値(udt, "mblnchkNm" & intI & "_Chk"))
                If TypeOf ctl(intI) Is RadioButton Then
                    ' A radio button reports only when it becomes checked, so its group raises one
                    ' event per change. A check box reports both checking and unchecking.
                    AddHandler CType(CType(ctl(intI), Object), RadioButton).CheckedChanged, Sub(s, e) If s.Checked Then sub変更(intN)
                Else
                    AddHandler CType(CType(ctl(intI), Object), CheckBox).CheckedChanged, Sub() sub変更(intN)
                End If
                gbx.Controls.Add(ctl(intI))
            Next
            Controls.Add(gbx)
            Return ctl
        End Function

        Private Function fnc定義値(ByVal udt As udtチェックボックス項目Data, ByVal strName As String) As Object
            ' The field is read by reflection from the structure copy passed in.
            Return GetType(udtチェックボックス項目Data).GetField(strName).GetValue(udt)
        End Function

#End Region

#Region "入力チェック"

        Private Sub subテキスト_Enter(ByVal sender As Object, ByVal e As EventArgs)
            Dim intRow As Integer = CType(sender, Control).Tag
            ' Entering a box shows its row message in the footer. Got is raised before TxtIn.
            CntFP.mcntFPstrMsg = Trim(gudt項目Data(intRow).mstrMemo1)
            CntFP.cntsubFP_Disp(enumFPMsg_Type.ZZ_STRINFO)
            RaiseEvent Frmプリント範囲_Got(intRow)
            RaiseEvent Frmプリント範囲_TxtIn(intRow)
        End Sub

        Private Sub subテキスト_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
            ' After F1 sets mblnChk_Cancel, every box passes validation so focus can leave freely.
            If mblnChk_Cancel Then Exit Sub
            ' Cancelling keeps the focus in the box until its row is valid.
            e.Cancel = Not fnc入力チェック(sender)
        End Sub

        '数値行は整数（空白はエラー）、To 表示時は From ≦ To、日付行は yyyy/MM/dd
        Public Function fnc入力チェック(ByVal txt As NnsTextBox.NnsTextBox) As Boolean
            Dim intRow As Integer = txt.Tag
            Dim blnOK As Boolean = True
            With gudt項目Data(intRow)
                ' From is created before To, so the first box with this Tag is From and the last
                ' is To. On a row with only one box, both names refer to the same box.
                Dim txtFrom As Control = Controls.OfType(Of NnsTextBox.NnsTextBox).First(Function(c) c.Tag = intRow)
                Dim txtTo As Control = Controls.OfType(Of NnsTextBox.NnsTextBox).Last(Function(c) c.Tag = intRow)
                Dim dtm As Date, lngFrom, lngTo As Long
                If .mintNoteFlag = 2 Then
                    ' Date rows check only the box being validated, in exact zero-padded form. A
                    ' month or day without a leading zero fails.
                    blnOK = Date.TryParseExact(txt.Text, "yyyy/MM/dd", CultureInfo.InvariantCulture, DateTimeStyles.None, dtm)
                ElseIf intRow <> 16 Then
                    ' Both texts must parse as Long, so a blank or non-numeric box fails. When To
                    ' is visible, From must not exceed To: From 10 and To 5 fail, while 5 and 5
                    ' pass. Row 16 is always accepted.
                    blnOK = Long.TryParse(txtFrom.Text, lngFrom) And Long.TryParse(txtTo.Text, lngTo)
                    If blnOK And txtTo.Visible Then blnOK = (lngFrom <= lngTo)
                End If
                ' Holds the result of the most recent check for any row, so Out handlers can read
                ' it.
                mblnERR_On = Not blnOK
                If Not blnOK Then
                    CntFP.mcntFPstrMsg = Trim(.mstrMemo1)
                    CntFP.cntsubFP_Disp(enumFPMsg_Type.ZZ_STRINFO)
                End If
            End With
            Return blnOK
        End Function

#End Region

#Region "ファンクションキー"

        Public Sub subFkey_Function()
            For intI As Integer = 1 To 24
                CntFP.mbtnFkey(intI).Enabled = Fkey(intI)
            Next
        End Sub

        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            ' Keys.F1 to F12 are consecutive codes, so F3 gives 3 and Shift+F3 gives 3 + 12 = 15.
            If e.KeyCode >= Keys.F1 And e.KeyCode <= Keys.F12 Then
                e.Handled = True
                subFkey_Out(e.KeyCode - Keys.F1 + 1 + If(e.Shift, 12, 0))
            End If
            MyBase.OnKeyDown(e)
        End Sub

        Private Sub CntFP_FkeyClick(ByVal intKey As Integer) Handles CntFP.FkeyClick
            subFkey_Out(intKey)
        End Sub

        'キー押下：F1 は入力チェックなし、F13（担当者）は画面で処理、他は入力中の項目をチェックしてから通知
        Public Sub subFkey_Out(ByVal intKey As Integer)
            If Not Fkey(intKey) Then Exit Sub
            ' Shift+F1 (13) opens the staff prompt here and raises no Out event.
            If intKey = 13 Then
                Call sub担当者入力()
                Exit Sub
            End If
            If intKey = 1 Then
                ' F1 raises no check of its own. It sets the flag that makes later Validating
                ' calls pass.
                mblnChk_Cancel = True
            ElseIf TypeOf ActiveControl Is NnsTextBox.NnsTextBox Then
                ' The check shows the row message and sets mblnERR_On, but Out is raised whatever
                ' the result.
                fnc入力チェック(ActiveControl)
            End If
            RaiseEvent Frmプリント範囲_Out(intKey)
        End Sub

        Private Sub sub担当者入力()
            Dim lng担当者 As Long
            ' The prompt defaults to the current number padded to five digits. Cancel returns an
            ' empty string, which fails TryParse, so nothing changes, and negative numbers are
            ' rejected. Entering 123 puts "00123" in header slot 8.
            If Long.TryParse(InputBox("担当者番号を入力してください。", Text, Format(glngIni担当者, "00000")), lng担当者) And lng担当者 >= 0 Then
                glngIni担当者 = lng担当者
                CntHP.mcntHP_NAME(8) = Format(lng担当者, "00000")
                CntHP.mcntHP_Disp()
            End If
        End Sub

#End Region

#Region "自由選択"

        Public Sub Sub店舗自由選択()
            ' Loads every row of the master into the list, with the master's code column as CD and
            ' its name column as NM.
            sub自由選択(gFrm店舗選択, New clsTenpo)
        End Sub

        Public Sub Sub部門自由選択()
            sub自由選択(gFrm部門選択, New clsBumon)
        End Sub

        Public Sub Subメーカー自由選択()
            sub自由選択(gFrmメーカー選択, New clsMaker)
        End Sub

        '季節は規格名称の KIKAKCD 2 のコード
        Public Sub Sub季節自由選択()
            ' All three named columns are typed Integer before the master fills the table.
            Dim dtb As DataTable = fncマスター(New clsKikak, "BUMON", "KIKAKCD", "KIKAKMEIS")
            ' Keeps only rows with KIKAKCD 2, sorted by KIKAKMEIS, and removes duplicate
            ' KIKAKMEIS/NM pairs.
            dtb = New DataView(dtb, "KIKAKCD = 2", "KIKAKMEIS", DataViewRowState.CurrentRows).ToTable(True, "KIKAKMEIS", "NM")
            ' Renamed because sub読込 reads the code from a column named CD.
            dtb.Columns("KIKAKMEIS").ColumnName = "CD"
            gFrm季節選択.sub読込(dtb)
        End Sub

        Private Sub sub自由選択(ByVal lst As Cnt自由選択, ByVal objMaster As clsMaster)
            lst.sub読込(fncマスター(objMaster, "CD"))
        End Sub

        Private Function fncマスター(ByVal objMaster As clsMaster, ByVal ParamArray strCol() As String) As DataTable
            ' The caller's columns are all Integer, and NM is added last as text. The master
            ' object fills this prepared schema using this form's connection and the configured
            ' company.
            Dim dtb As New DataTable
            For Each strName As String In strCol
                dtb.Columns.Add(strName, GetType(Integer))
            Next
            dtb.Columns.Add("NM", GetType(String))
            objMaster.mcnnMate = mcnnMate
            objMaster.mintKaisya = gobjCommDB.Xml初期設定.Xml会社
            objMaster.fncSQL_DataTable_Index_Get(dtb)
            Return dtb
        End Function

#End Region

    End Class

End Namespace
