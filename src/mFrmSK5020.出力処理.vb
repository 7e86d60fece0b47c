' Handles the function-key actions of the print-range form: a settings dialog, closing, print, a
' messaged print variant, PDF output and CSV export, chosen by the integer key code. Every output
' branch follows the same chain: fnc実行条件チェック validates the form and copies its choices into shared
' globals, Fncデータ取得実行 loads gdtbMain, and an empty table shows message 15 instead of producing
' output. Report branches set gintPrintType to 1, 2 or 3 before showing mFrmRptPrint modally. The
' PDF branch calls fncPDFFile_Out first, and the CSV branch calls subＣＳＶ書出処理 without opening the
' report form.
Imports System.Data.OracleClient
Imports Microsoft.VisualBasic.FileIO

Partial Public Class mFrmSK5020
    Inherits Form

#Region "プリント範囲フォーム用処理"
    '************************************************************************************************
    '* メソッド名     : gFrmプリント範囲_Out
    '*
    '* 機能           : プリント範囲フォーム用処理(プリント,PDF,キャンセル)
    '*
    '* 構文           : gFrmプリント範囲_Out(ByVal e as integer)
    '*
    '* 戻り値         : なし
    '************************************************************************************************
    Private Sub gFrmプリント範囲_Out(ByVal e As Integer)    'Add 2014/09/29
        ' A report form instance is created on every call, even for key codes that never show it;
        ' only the branches that show it dispose it.
        Dim フォーム As New mFrmRptPrint
        'Add Start 2014/09/29
        Dim intpdfRtn As Integer
        Dim frm設定 As FrmSK5020_設定
        'Add End 2014/09/29

        With gFrmプリント範囲
            ' Before any branch runs, progress bar index 0 is set to 20 and index 1 to 0, and the
            ' info message is cleared, so status left over from a previous action is not
            ' displayed.
            .CntFP.mcntFPintPbar(0) = 20
            .CntFP.mcntFPintPbar(1) = 0
            .CntFP.cntsubFP_Disp(enumFPMsg_Type.ZZ_PBAR)
            .CntFP.mcntFPstrMsg = ""
            .CntFP.cntsubFP_Disp(enumFPMsg_Type.ZZ_STRINFO)

            Select Case e  'Mod 2014/09/29
                ' Key 17 shows the settings dialog modally, disposes it, then redraws the
                ' function-key area.
                Case 17
                    frm設定 = New FrmSK5020_設定
                    Call frm設定.ShowDialog()
                    Call frm設定.Dispose()
                    frm設定 = Nothing
                    Call .CntFP.cntsubFP_Disp(enumFPMsg_Type.ZZ_FKEY)

                Case 1
                    ' Key 1 copies the range form's staff value into the shared global before
                    ' closing the range form and then this form.
                    glngIni担当者 = .glngIni担当者
                    Call .Close()
                    Call Me.Close()


                Case 5
                    If fnc実行条件チェック() Then

                        If Fncデータ取得実行() Then

                            If gdtbMain.Rows.Count = 0 Then
                                If gobjCommDB.FncGET_MSG(15, 15) Then
                                    MsgBox(gobjCommDB.mstrMsg_1)
                                End If

                            Else
                                ' Key 5 is the plain print path: type 1, with no info messages set
                                ' around the report form.
                                gintPrintType = 1
                                'Mod Start 2014/09/29
                                Call フォーム.ShowDialog()
                                Call フォーム.Dispose()
                                フォーム = Nothing
                                'Mod End 2014/09/29

                            End If
                        End If
                    End If


                Case 6
                    If fnc実行条件チェック() Then

                        If Fncデータ取得実行() Then

                            If gdtbMain.Rows.Count = 0 Then
                                If gobjCommDB.FncGET_MSG(15, 15) Then
                                    MsgBox(gobjCommDB.mstrMsg_1)
                                End If

                            Else
                                ' Key 6 uses type 2 and brackets the modal report with message 24
                                ' before and message 25 after.
                                gintPrintType = 2

                                'メッセージの設定 & 表示
                                With gobjCommDB
                                    If .FncGET_MSG(24, 24) Then
                                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                                    End If
                                End With
                                Call .CntFP.cntsubFP_Disp(enumFPMsg_Type.ZZ_STRINFO)
                                ' Refresh paints message 24 immediately, because ShowDialog blocks
                                ' until the report form closes.
                                Call .CntFP.Refresh()

                                'Mod Start 2014/09/29
                                Call フォーム.ShowDialog()
                                Call フォーム.Dispose()
                                フォーム = Nothing
                                'Mod End 2014/09/29

                                'メッセージの設定 & 表示
                                With gobjCommDB
                                    If .FncGET_MSG(25, 25) Then
                                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                                    End If
                                End With
                                Call .CntFP.cntsubFP_Disp(enumFPMsg_Type.ZZ_STRINFO)
                            End If
                        End If
                    End If

                ' Key 7 runs the same validation and data retrieval, shows message 28, and only
                ' then writes the PDF file.
                Case 7  'Add 2014/09/29
                    If fnc実行条件チェック() Then

                        If Fncデータ取得実行() Then

                            If gdtbMain.Rows.Count = 0 Then
                                If gobjCommDB.FncGET_MSG(15, 15) Then
                                    MsgBox(gobjCommDB.mstrMsg_1)
                                End If

                            Else
                                'メッセージの設定 & 表示
                                With gobjCommDB
                                    If .FncGET_MSG(28, 28) Then
                                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                                    End If
                                End With
                                gFrmプリント範囲.CntFP.cntsubFP_Disp(enumFPMsg_Type.ZZ_STRINFO)

                                'PDFファイル出力関数の呼び出し
                                intpdfRtn = fncPDFFile_Out()

                                ' The report form opens only when fncPDFFile_Out returns 0. Any
                                ' other return leaves it unshown.
                                If intpdfRtn = 0 Then
                                    ' Type 3 is set only after a zero return, so the report form
                                    ' is shown with this value only in that case.
                                    gintPrintType = 3

                                    Call フォーム.ShowDialog()
                                    Call フォーム.Dispose()
                                    フォーム = Nothing
                                End If

                            End If
                        Else
                            '出力データがない場合
                            With gobjCommDB
                                ' When data retrieval returns False in the PDF branch, the info
                                ' message is cleared rather than left at its earlier text; the
                                ' other branches leave it as it was.
                                gFrmプリント範囲.CntFP.mcntFPstrMsg = ""
                            End With
                            Call .CntFP.cntsubFP_Disp(enumFPMsg_Type.ZZ_STRINFO)

                        End If
                    End If

                ' Key 8 writes CSV directly from gdtbMain, so gintPrintType is not changed.
                Case 8
                    If fnc実行条件チェック() Then

                        If Fncデータ取得実行() Then

                            If gdtbMain.Rows.Count = 0 Then
                                If gobjCommDB.FncGET_MSG(15, 15) Then
                                    MsgBox(gobjCommDB.mstrMsg_1)
                                End If

                            Else
                                'ＣＳＶ書出し処理
                                Call subＣＳＶ書出処理()

                            End If
                        End If
                    End If

            End Select

        End With
    End Sub

    '************************************************************************************************
    '* メソッド名     : fnc実行条件チェック
    '*
    '* 機能           : パラメータの設定
    '*
    '* 構文           : fnc実行条件チェック()
    '*
    '* 戻り値         : True : 正常終了
    '*                  False : エラー
    '************************************************************************************************
    Private Function fnc実行条件チェック() As Boolean

        ' The result defaults to True, and only the input-error flag can turn it False; the radio
        ' and text settings below are not checked further.
        fnc実行条件チェック = True

        ' Settings go into shared globals rather than being returned, so they must be set here
        ' before Fncデータ取得実行 reads the data. The last step converts txtレポートFrom with CInt, which
        ' throws on non-numeric text instead of returning False.
        With gFrmプリント範囲

            '入力値チェック
            If .mblnERR_On Then
                'エラーメッセージの設定
                With gobjCommDB
                    ' On an input error, message 17 goes to the info line, and no globals are
                    ' written, so they keep their values from the previous run.
                    If .FncGET_MSG(17, 17) Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                Call .CntFP.cntsubFP_Disp(enumFPMsg_Type.ZZ_STRINFO)

                fnc実行条件チェック = False 'エラー終了
                Exit Function
            End If


            'パラメータ「差異発生していない伝票の発行」の設定
            If .rbn1_1.Checked = True Then
                ' A two-choice group maps to 1 when the first button is checked and to 2
                ' otherwise, even if neither button is checked.
                gintRbn1_Type = 1

            Else
                gintRbn1_Type = 2

            End If

            'パラメータ「伝票区分指定」の設定
            If .rbn2_1.Checked = True Then
                ' The six buttons are tested in order, so the first checked one wins. For example,
                ' rbn2_3 checked gives 3.
                gintRbn2_Type = 1

            ElseIf .rbn2_2.Checked = True Then
                gintRbn2_Type = 2

            ElseIf .rbn2_3.Checked = True Then
                gintRbn2_Type = 3

            ElseIf .rbn2_4.Checked = True Then
                gintRbn2_Type = 4

            ElseIf .rbn2_5.Checked = True Then
                gintRbn2_Type = 5

            ElseIf .rbn2_6.Checked = True Then
                gintRbn2_Type = 6

            Else
                ' 9 is the fallback used when none of rbn2_1 to rbn2_6 is checked.
                gintRbn2_Type = 9
            End If

            'パラメータ「発注区分」の設定
            If .rbn3_1.Checked = True Then
                ' Same two-way mapping as the first group: rbn3_1 gives 1, and anything else gives
                ' 2.
                gintRbn3_Type = 1

            Else
                gintRbn3_Type = 2

            End If

            'パラメータ「並び順」の設定
            gintMax = CInt(.txtレポートFrom.Text)

        End With

    End Function

#End Region

End Class
