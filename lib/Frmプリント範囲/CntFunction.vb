Imports common

Namespace Frmプリント範囲

    'ファンクションキー（1～12:F1～F12 13～24:シフト＋F1～F12）、メッセージ、プログレスバー表示
    Public Class CntFunction
        Inherits UserControl

        ''' <summary>
        ''' Raised with the key number 1–24 when an on-screen key button is clicked; 13–24 stand for
        ''' Shift+F1 to Shift+F12.
        ''' </summary>
        Public Event FkeyClick(ByVal intKey As Integer)

        ''' <summary>
        ''' These arrays have 25 slots. Only indices 1–24 are read by cntsubFP_Disp, so slot 0 is
        ''' ignored.
        ''' </summary>
        Public mcntFPintF_FUNC(24) As Boolean
        Public mcntFPstrL_NAME(24) As String
        Public mcntFPstrB_NAME(24) As String
        Public mcntFPcolBColor(24) As Color
        Public mcntFPcolFColor(24) As Color
        Public mcntFPstrMsg As String
        ''' <summary>
        ''' cntsubFP_Disp(ZZ_PBAR) copies slot 0 into the bar's Maximum and slot 1 into its Value.
        ''' </summary>
        Public mcntFPintPbar(1) As Integer               '0:最大 1:現在

        Public mbtnFkey(24) As Button
        Private mlblMsg As New Label With {.Location = New Point(8, 4), .Size = New Size(980, 18), .ForeColor = Color.DarkBlue}
        Private mpbrBar As New ProgressBar With {.Location = New Point(8, 24), .Size = New Size(980, 10)}

        Public Sub New()
            Height = 112
            Dock = DockStyle.Bottom
            Controls.Add(mlblMsg)
            Controls.Add(mpbrBar)
            For intI As Integer = 1 To 24
                ' Each pass gets its own copy of the loop counter. Without it, the click lambdas
                ' could all see the counter's final value instead of their own key number.
                Dim intKey As Integer = intI
                ' Twelve buttons per row, 82 px apart, with a second row 37 px lower. For example,
                ' key 14 gives X = 8 + 1*82 = 90 and Y = 38 + 37 = 75.
                mbtnFkey(intI) = New Button With {.Location = New Point(8 + ((intI - 1) Mod 12) * 82, 38 + ((intI - 1) \ 12) * 37),
                                                  .Size = New Size(80, 35), .CausesValidation = False, .Visible = False, .TabStop = False}
                AddHandler mbtnFkey(intI).Click, Sub() RaiseEvent FkeyClick(intKey)
                Controls.Add(mbtnFkey(intI))
            Next
        End Sub

        ''' <summary>
        ''' Reallocates the key arrays to defaults (False, Nothing, default Color) and clears the
        ''' message. Nothing is redrawn and the progress values are left as they are, so
        ''' cntsubFP_Disp must be called afterwards.
        ''' </summary>
        Public Sub mcntFP_Init()
            ReDim mcntFPintF_FUNC(24)
            ReDim mcntFPstrL_NAME(24)
            ReDim mcntFPstrB_NAME(24)
            ReDim mcntFPcolBColor(24)
            ReDim mcntFPcolFColor(24)
            mcntFPstrMsg = ""
        End Sub

        Public Sub cntsubFP_Disp(ByVal intType As Integer)
            Select Case intType
                Case enumFPMsg_Type.ZZ_FKEY
                    For intI As Integer = 1 To 24
                        With mbtnFkey(intI)
                            .Text = mcntFPstrL_NAME(intI) & vbCrLf & mcntFPstrB_NAME(intI)
                            .BackColor = mcntFPcolBColor(intI)
                            .ForeColor = mcntFPcolFColor(intI)
                            ' A key's button is shown only when its lower caption is non-empty.
                            ' Len of Nothing is 0, so a reset key stays hidden.
                            .Visible = Len(mcntFPstrB_NAME(intI)) > 0
                        End With
                    Next
                Case enumFPMsg_Type.ZZ_STRINFO
                    mlblMsg.Text = mcntFPstrMsg
                Case enumFPMsg_Type.ZZ_PBAR
                    ' Maximum is set first so that Value is clamped against the new limit. A
                    ' negative maximum becomes 0, and a current value of 150 with a maximum of 100
                    ' becomes 100.
                    mpbrBar.Maximum = Math.Max(mcntFPintPbar(0), 0)
                    mpbrBar.Value = Math.Min(Math.Max(mcntFPintPbar(1), 0), mpbrBar.Maximum)
            End Select
        End Sub

    End Class

End Namespace
