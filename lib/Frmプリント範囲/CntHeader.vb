Namespace Frmプリント範囲

    'ヘッダー表示（0:タイトル 1:名称 2:バージョン 3～8:店舗、端末、担当者 11:プリンター）
    Public Class CntHeader
        Inherits UserControl

        ''' <summary>
        ''' Header texts indexed 0–11. They only reach the screen through mcntHP_Disp.
        ''' </summary>
        Public mcntHP_NAME(11) As String

        Private mlblName(11) As Label

        Public Sub New()
            Dim pnl As New FlowLayoutPanel With {.Location = New Point(10, 34), .Size = New Size(980, 22)}
            Height = 60
            Dock = DockStyle.Top
            BackColor = Color.SteelBlue
            ForeColor = Color.White
            ' Every label is first placed in the flow panel.
            For intI As Integer = 0 To 11
                mlblName(intI) = New Label With {.AutoSize = True}
                pnl.Controls.Add(mlblName(intI))
            Next
            mlblName(0).Font = New Font(Font.FontFamily, 14, FontStyle.Bold)
            mlblName(0).Location = New Point(10, 4)
            ' Adding label 0 to this control moves it out of the panel. The title then sits alone
            ' at the top in the larger font, and labels 1–11 flow left to right below it.
            Controls.Add(mlblName(0))
            Controls.Add(pnl)
        End Sub

        ''' <summary>
        ''' Clears all twelve texts and redraws immediately, which blanks the header.
        ''' </summary>
        Public Sub mcntHP_Init()
            ReDim mcntHP_NAME(11)
            mcntHP_Disp()
        End Sub

        ''' <summary>
        ''' Copies the array into the labels. A Nothing entry shows as empty text.
        ''' </summary>
        Public Sub mcntHP_Disp()
            For intI As Integer = 0 To 11
                mlblName(intI).Text = mcntHP_NAME(intI)
            Next
        End Sub

    End Class

End Namespace
