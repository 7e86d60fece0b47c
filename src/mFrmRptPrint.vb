Imports System.Drawing.Imaging
Imports System.Drawing.Printing
Imports System.IO
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf

'帳票（表示、即印字、ＰＤＦ）：gdtbMain（順位付け、表示数で切った後）を頁に割り付けて描く
Public Class mFrmRptPrint
    Inherits Form

    '１頁の明細行数（A4 でもレターでも入る行数）
    Public Const mint頁行数 As Integer = 66

    '位置は 1/100 インチ
    Private Const mint左 As Integer = 40
    ''' <summary>
    ''' The page number is right-aligned to this edge, and the header rule runs from mint左 to here.
    ''' </summary>
    Private Const mint右 As Integer = 787
    Private Const mint上 As Integer = 40
    Private Const mint行高 As Integer = 14
    ''' <summary>
    ''' 66 rows of 14 starting here end at 125 + 66 × 14 = 1049, under the 1100 of a Letter page and
    ''' the 1169 of A4.
    ''' </summary>
    Private Const mint明細Y As Integer = 125

    '列（品番、品番名称・カラー、メーカー（部門）・サイズ、上代、季節、前回、売上数、売上額、粗利率・対比、在庫）
    Private ReadOnly mint列X() As Integer = {40, 125, 265, 385, 445, 505, 560, 615, 690, 730}
    ''' <summary>
    ''' Column i ends at mint列X(i) + mint列幅(i), which anchors right-aligned text; the last column
    ''' ends at 730 + 57 = 787 = mint右.
    ''' </summary>
    Private ReadOnly mint列幅() As Integer = {85, 140, 120, 55, 60, 55, 55, 75, 40, 57}
    ''' <summary>
    ''' The three arrays are indexed together by column, so a row passed to sub行描画 must have no more
    ''' than ten entries.
    ''' </summary>
    Private ReadOnly mbln右寄() As Boolean = {False, False, False, True, False, True, True, True, True, True}

    '帳票の１行（intKind 1:グループ見出し 2:品番 3:カラー・サイズ）
    Public Structure udt帳票行
        Dim intKind As Integer
        ''' <summary>
        ''' Kind 1 rows fill only strCol(0); kinds 2 and 3 carry ten columns in the order of mint列X.
        ''' </summary>
        Dim strCol() As String
    End Structure

    ''' <summary>
    ''' One inner list per page, built by fnc帳票作成 and read by page index while drawing and paging.
    ''' </summary>
    Public mlst頁 As New List(Of List(Of udt帳票行))
    ''' <summary>
    ''' One document serves preview, direct print and PDF, all drawn by its PrintPage handler from
    ''' mlst頁.
    ''' </summary>
    Public WithEvents mobjDoc As New PrintDocument

    ''' <summary>
    ''' The zero-based page being drawn; reset in BeginPrint and advanced after each page.
    ''' </summary>
    Private mint印字頁 As Integer
    ''' <summary>
    ''' True only during sub即印字, where PrintPage draws through a bitmap.
    ''' </summary>
    Private mbln画像印字 As Boolean
    Private ReadOnly mfnt明細 As Font = fncフォント(8, FontStyle.Regular)
    Private ReadOnly mfnt見出し As Font = fncフォント(9, FontStyle.Bold)
    Private ReadOnly mfntタイトル As Font = fncフォント(14, FontStyle.Bold)
    Private mctlPreview As PrintPreviewControl
    Private mlbl頁 As Label

    '日本語の出るフォント（Mono は無い名前を黙って別のフォントにするので、付いた名前で確かめる）
    Private Shared Function fncフォント(ByVal sngSize As Single, ByVal objStyle As FontStyle) As Font
        Dim objFont As Font
        ' Keeps the first font whose reported Name matches the name asked for and disposes each
        ' rejected one; the generic monospace family is the last resort.
        For Each strName As String In {"IPAGothic", "MS Gothic"}
            objFont = New Font(strName, sngSize, objStyle)
            If objFont.Name = strName Then Return objFont
            objFont.Dispose()
        Next
        Return New Font(FontFamily.GenericMonospace, sngSize, objStyle)
    End Function

#Region "頁の割付け"

    '明細を行にして頁に割り付ける。品番とそのカラー・サイズの行は同じ頁に、グループの見出しは最初の品番と
    '同じ頁に置き、入らなければ改頁する。頁数を返す
    Public Function fnc帳票作成() As Integer
        Dim lst行 As List(Of udt帳票行)
        Dim lst頁 As List(Of udt帳票行) = Nothing
        Dim dRow As DataRow
        Dim intGroup As Integer
        Dim intBak As Integer
        Dim intSlot As Integer

        ' Cleared so each call rebuilds the pages from the current contents of gdtbMain.
        mlst頁.Clear()
        For intRow As Integer = 0 To gdtbMain.Rows.Count - 1
            dRow = gdtbMain.Rows(intRow)
            lst行 = New List(Of udt帳票行)

            'グループ（部門、ブランド別はメーカー）が変わったら見出し
            If gintRbn3_Type = 2 Then
                ' Type 2 groups by MAKER and shows the department in the other column; every other
                ' type does the reverse.
                intGroup = CInt(dRow("MAKER"))
            Else
                intGroup = CInt(dRow("BUMON"))
            End If
            ' Headings appear on the first row and wherever the group value differs from the
            ' previous row, so gdtbMain must be sorted by group to get one heading per group.
            If intRow = 0 OrElse intGroup <> intBak Then
                If gintRbn3_Type = 2 Then
                    lst行.Add(fnc行(1, "メーカー " & fncメーカー(dRow)))
                Else
                    lst行.Add(fnc行(1, "部門 " & fnc部門(dRow)))
                End If
            End If
            intBak = intGroup

            ' Slot lines follow the item: CO 4 gives slots 01 to 03, CO 1 or less gives none, and
            ' any CO above 11 still stops at 10.
            lst行.Add(fnc品番行(dRow))
            'カラー・サイズは CO-1 件（10 件まで）
            For intSlot = 1 To Math.Min(CInt(dRow("CO")) - 1, 10)
                lst行.Add(fncカラーサイズ行(dRow, Format(intSlot, "00")))
            Next

            ' A block never splits: with 60 rows on the page, a heading, the item and 6 slots make
            ' 68, which is over 66, so the block starts a new page; a block is at most 12 rows.
            If lst頁 Is Nothing OrElse lst頁.Count + lst行.Count > mint頁行数 Then
                lst頁 = New List(Of udt帳票行)
                mlst頁.Add(lst頁)
            End If
            lst頁.AddRange(lst行)
        Next

        ' Zero when gdtbMain is empty; the drawing code still prints one page with headers only,
        ' labelled 1 / 1.
        Return mlst頁.Count
    End Function

    'ＣＳＶの明細行と同じ値（品番、名称、他方のグループ、上代、季節、前回、売上数、売上額、粗利率、在庫）
    Private Function fnc品番行(ByVal dRow As DataRow) As udt帳票行
        Dim intUri As Integer = CInt(dRow("URKEI"))
        Dim intD As Integer = CInt(dRow("DKEI"))
        Dim str粗利 As String = "0"
        Dim str他 As String

        '粗利率：売上額か下代が０なら０
        If intUri <> 0 And intD <> 0 Then
            ' Gross margin is (sales - cost) / sales × 100, rounded by #0: 10,000 sales and 6,500
            ' cost give 35.
            str粗利 = Format((intUri - intD) / intUri * 100, "#0")
        End If
        If gintRbn3_Type = 2 Then
            str他 = fnc部門(dRow)
        Else
            str他 = fncメーカー(dRow)
        End If

        ' The With block below reads gobjHinban.mudtHINBAN(0), so this lookup must leave the item
        ' there; the trimmed code is looked up while the untrimmed one is printed.
        Call SubHINBAN_Get(CInt(dRow("MAKER")), CStr(dRow("HINBAN")).Trim)
        With gobjHinban.mudtHINBAN(0)
            ' The season name comes from BUMON_M, kind 2 and the item's KIKAKCD2; the ten values
            ' match the ten columns in order.
            Return fnc行(2, CStr(dRow("HINBAN")), .mstrHINBAN_Nm, str他, Format(.mdecUKIN, "#,##0"),
                         fncKIKAK_Nm_Get(CInt(dRow("BUMON_M")), 2, .mintKIKAKCD2),
                         fnc数(dRow("MKOSU")), fnc数(dRow("KOSU")), fnc数(dRow("URKEI")), str粗利, fnc数(dRow("ZKOSU")))
        End With
    End Function

    'カラー・サイズの１件（カラー、サイズ、前回、売上数、対比、在庫）
    Private Function fncカラーサイズ行(ByVal dRow As DataRow, ByVal strNo As String) As udt帳票行
        Dim intM As Integer = CInt(dRow("MKOSU" & strNo))
        Dim intU As Integer = CInt(dRow("UKOSU" & strNo))
        Dim intColor As Integer = CInt(dRow("COLO" & strNo))
        Dim intSize As Integer = CInt(dRow("SIZE" & strNo))
        Dim str対比 As String = "0"

        '対比（消化率）：前回か売上数が０なら０
        If intM <> 0 And intU <> 0 Then
            ' Sell-through is sold / previous × 100: 20 sold against 25 gives 80.
            str対比 = Format(intU / intM * 100, "#0")
        End If
        ' Blank strings keep the slot row aligned with the item columns; colour and size each show
        ' the code, then the name.
        Return fnc行(3, "", intColor & " " & fncColor_Nm_Get(intColor), intSize & " " & fncSize_Nm_Get(intSize), "", "",
                     fnc数(intM), fnc数(intU), "", str対比, fnc数(dRow("ZKOSU" & strNo)))
    End Function

    Private Function fnc部門(ByVal dRow As DataRow) As String
        Return CInt(dRow("BUMON_M")) & "-" & CInt(dRow("BUMON_S")) & " " & fncBumon_Nm_Get(CInt(dRow("BUMON_M")), CInt(dRow("BUMON_S")))
    End Function

    Private Function fncメーカー(ByVal dRow As DataRow) As String
        Return CInt(dRow("MAKER")) & " " & fncmaker_Nm_Get(CInt(dRow("MAKER")))
    End Function

    Private Function fnc数(ByVal objValue As Object) As String
        Return Format(CInt(objValue), "#,##0")
    End Function

    Private Function fnc行(ByVal intKind As Integer, ByVal ParamArray strCol() As String) As udt帳票行
        Return New udt帳票行 With {.intKind = intKind, .strCol = strCol}
    End Function

#End Region

#Region "描画"

    Private Sub mobjDoc_BeginPrint(ByVal sender As Object, ByVal e As PrintEventArgs) Handles mobjDoc.BeginPrint
        mint印字頁 = 0
    End Sub

    Private Sub mobjDoc_PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs) Handles mobjDoc.PrintPage
        If mbln画像印字 Then
            'Mono の印刷（cairo）は文字だけ 1/72 インチで置くので、頁を 200dpi の画像に描いてから貼る
            Using bmp As New Bitmap(e.PageBounds.Width * 2, e.PageBounds.Height * 2)
                ' At 100 dpi a point-sized font comes out in pixels that match 1/100-inch units
                ' before the doubling; at 96 dpi the text would come out about 4% smaller.
                bmp.SetResolution(100, 100)
                Using g As Graphics = Graphics.FromImage(bmp)
                    g.Clear(Color.White)
                    ' The bitmap is twice the page size in pixels, and this doubling lets sub頁描画
                    ' keep its 1/100-inch coordinates at 200 pixels per inch.
                    g.ScaleTransform(2, 2)
                    sub頁描画(g)
                End Using
                e.Graphics.DrawImage(bmp, New Rectangle(0, 0, e.PageBounds.Width, e.PageBounds.Height))
            End Using
        Else
            sub頁描画(e.Graphics)
        End If
        mint印字頁 += 1
        ' The check follows drawing, so with no pages one page is still printed.
        e.HasMorePages = mint印字頁 < mlst頁.Count
    End Sub

    '１頁（mint印字頁）を描く。位置は 1/100 インチ
    Private Sub sub頁描画(ByVal g As Graphics)
        Dim intY As Integer = mint明細Y
        Dim str他 As String = If(gintRbn3_Type = 2, "部門", "メーカー")

        'ヘッダー：タイトル、頁、期間、列名
        g.DrawString(gHeaderTitle.Trim, mfntタイトル, Brushes.Black, mint左, mint上)
        Using fmt As New StringFormat With {.Alignment = StringAlignment.Far}
            g.DrawString((mint印字頁 + 1) & " / " & Math.Max(mlst頁.Count, 1) & " 頁", mfnt明細, Brushes.Black, mint右, mint上, fmt)
        End Using
        ' The dates are yyyyMMdd integers; the 0000/00/00 format places the slashes by digit
        ' position.
        g.DrawString("期間 " & Format(gintTS_Date, "0000/00/00") & " ～ " & Format(gintTE_Date, "0000/00/00"), mfnt明細, Brushes.Black, mint左, 70)
        sub行描画(g, 92, {"品番", "品番名称", str他, "上代", "季節", "前回売上", "売上個数", "売上金額", "粗利率", "在庫個数"})
        sub行描画(g, 106, {"", "カラー", "サイズ", "", "", "前回個数", "売上個数", "", "対比", "在庫個数"})
        g.DrawLine(Pens.Black, mint左, 121, mint右, 121)

        If mint印字頁 < mlst頁.Count Then
            For Each udt行 As udt帳票行 In mlst頁(mint印字頁)
                ' Headings span the line in bold at the left margin; every kind still advances one
                ' row.
                If udt行.intKind = 1 Then
                    g.DrawString(udt行.strCol(0), mfnt見出し, Brushes.Black, mint左, intY)
                Else
                    sub行描画(g, intY, udt行.strCol)
                End If
                intY += mint行高
            Next
        End If
    End Sub

    '列に描く（数字は列の右端に揃え、文字は列の幅で切る）
    Private Sub sub行描画(ByVal g As Graphics, ByVal intY As Integer, ByVal strCol() As String)
        For intI As Integer = 0 To strCol.Length - 1
            ' NoWrap with a bounding rectangle clips left-aligned text to its column;
            ' right-aligned text is anchored at the column's right edge instead.
            Using fmt As New StringFormat(StringFormatFlags.NoWrap)
                If mbln右寄(intI) Then
                    fmt.Alignment = StringAlignment.Far
                    g.DrawString(strCol(intI), mfnt明細, Brushes.Black, mint列X(intI) + mint列幅(intI), intY, fmt)
                Else
                    g.DrawString(strCol(intI), mfnt明細, Brushes.Black, New RectangleF(mint列X(intI), intY, mint列幅(intI), mint行高), fmt)
                End If
            End Using
        Next
    End Sub

#End Region

#Region "出力"

    '即印字：gstrPrinterNm（空白は既定のプリンター）へ
    Public Sub sub即印字()
        If Trim(gstrPrinterNm) <> "" Then
            mobjDoc.PrinterSettings.PrinterName = gstrPrinterNm
        End If
        ' StandardPrintController prints without the status dialog that the default controller
        ' shows.
        mobjDoc.PrintController = New StandardPrintController
        mbln画像印字 = True
        mobjDoc.Print()
        mbln画像印字 = False
    End Sub

    'ＰＤＦ：PreviewPrintController で頁を画像にし、PDFsharp の頁に貼って書く。頁数を返す
    Public Function fncPDF出力(ByVal strFile As String) As Integer
        ' Printing with this controller renders every page into an image kept in memory instead of
        ' sending it to a printer.
        Dim objCtl As New PreviewPrintController With {.UseAntiAlias = True}
        Dim objPage As PdfPage

        mobjDoc.PrintController = objCtl
        mobjDoc.Print()
        Using objPdf As New PdfDocument
            For Each objInfo As PreviewPageInfo In objCtl.GetPreviewPageInfo()
                objPage = objPdf.AddPage()
                ' PhysicalSize is in hundredths of an inch and × 0.72 gives points; for example,
                ' 850 × 0.72 = 612 for an 8.5-inch width.
                objPage.Width = XUnit.FromPoint(objInfo.PhysicalSize.Width * 0.72)
                objPage.Height = XUnit.FromPoint(objInfo.PhysicalSize.Height * 0.72)
                Using objStream As New MemoryStream
                    objInfo.Image.Save(objStream, ImageFormat.Png)
                    objStream.Position = 0
                    Using objImage As XImage = XImage.FromStream(objStream), gfx As XGraphics = XGraphics.FromPdfPage(objPage)
                        gfx.DrawImage(objImage, 0, 0, objPage.Width.Point, objPage.Height.Point)
                    End Using
                End Using
            Next
            fncPDF出力 = objPdf.PageCount
            objPdf.Save(strFile)
        End Using
    End Function

#End Region

#Region "画面"

    Private Sub mFrmRptPrint_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Me.Text = gstrPGMID & " " & Replace(Replace(gHeaderTitle, "　", ""), " ", "")
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.KeyPreview = True
        mobjDoc.DocumentName = Me.Text
        ' Pages are built here, before any mode is chosen, so preview and output use the same
        ' layout.
        Call fnc帳票作成()

        ' Any type other than 1 shows only a small label; direct print or PDF then runs from
        ' Shown.
        If gintPrintType <> 1 Then
            Me.ClientSize = New Size(320, 60)
            Me.Controls.Add(New Label With {.Dock = DockStyle.Fill, .Text = Me.Text, .TextAlign = ContentAlignment.MiddleCenter})
            Exit Sub
        End If

        '表示：プレビューと頁送り
        Me.ClientSize = New Size(860, 1000)
        mctlPreview = New PrintPreviewControl With {.Dock = DockStyle.Fill, .Document = mobjDoc, .Zoom = 1.0, .UseAntiAlias = True}
        mlbl頁 = New Label With {.AutoSize = True, .Padding = New Padding(8, 6, 0, 0)}
        Dim pnl As New FlowLayoutPanel With {.Dock = DockStyle.Top, .Height = 32}
        Dim btn終了 As New Button With {.Text = "F1 終了", .Width = 90}
        Dim btn前頁 As New Button With {.Text = "前頁", .Width = 90}
        Dim btn次頁 As New Button With {.Text = "次頁", .Width = 90}
        AddHandler btn終了.Click, Sub() Me.DialogResult = DialogResult.Cancel
        AddHandler btn前頁.Click, Sub() sub頁送り(-1)
        AddHandler btn次頁.Click, Sub() sub頁送り(1)
        pnl.Controls.AddRange({btn終了, btn前頁, btn次頁, mlbl頁})
        Me.Controls.Add(mctlPreview)
        Me.Controls.Add(pnl)
        sub頁送り(0)
    End Sub

    Private Sub sub頁送り(ByVal intStep As Integer)
        ' Clamped to the range 0 through the last page; with no pages, Min gives -1 and Max brings
        ' it back to 0.
        mctlPreview.StartPage = Math.Max(0, Math.Min(mlst頁.Count - 1, mctlPreview.StartPage + intStep))
        mlbl頁.Text = (mctlPreview.StartPage + 1) & " / " & Math.Max(mlst頁.Count, 1) & " 頁"
    End Sub

    Private Sub mFrmRptPrint_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.F1, Keys.Escape
                Me.DialogResult = DialogResult.Cancel
            Case Keys.PageUp
                ' The preview control exists only in display mode, so the paging keys do nothing
                ' otherwise.
                If mctlPreview IsNot Nothing Then sub頁送り(-1)
            Case Keys.PageDown
                If mctlPreview IsNot Nothing Then sub頁送り(1)
        End Select
    End Sub

    '即印字、ＰＤＦは表示の後に出力して閉じる
    Private Sub mFrmRptPrint_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        If gintPrintType = 1 Then
            'Mono のプレビューは頁を作る間の Printing 画面にキー入力を移したままにするので、頁を作らせてから戻す
            mctlPreview.Refresh()
            mctlPreview.Focus()
            Exit Sub
        End If
        Me.Refresh()
        Try
            If gintPrintType = 2 Then
                Call sub即印字()
            Else
                ' The PDF goes to the name left by the last CSV save dialog, so that dialog must
                ' have chosen the file first.
                Call fncPDF出力(gobjCommDB.mstrCSV_Write_File_Name)
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        ' Set even after an error message, so the form closes either way.
        Me.DialogResult = DialogResult.OK
    End Sub

#End Region

End Class
