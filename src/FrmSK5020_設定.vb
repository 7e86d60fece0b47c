Imports System.Drawing.Printing
Imports System.IO
Imports System.Text
Imports System.Xml.Serialization

'設定（プリンター）：インストール済みのプリンターから選び、ＯＫで画面定義ファイルと gstrPrinterNm に書き戻す
Public Class FrmSK5020_設定
    Inherits Form

    ''' <summary>
    ''' Filled on Load with the installed printer names; its selected item is what OK saves.
    ''' </summary>
    Public lstプリンター As New ListBox With {.Location = New Point(12, 32), .Size = New Size(336, 150)}
    Public WithEvents btnOK As New Button With {.Text = "ＯＫ", .Location = New Point(176, 194), .Size = New Size(80, 28)}
    Public WithEvents btnCancel As New Button With {.Text = "キャンセル", .Location = New Point(268, 194), .Size = New Size(80, 28)}

    Private ReadOnly Shift_JIS As Encoding = Encoding.GetEncoding("Shift_JIS")
    ''' <summary>
    ''' Uses the screen definition type mFrmSK5020.XmlData, so saving after a load writes the other
    ''' fields back as they were read.
    ''' </summary>
    Private ReadOnly serializer As New XmlSerializer(GetType(mFrmSK5020.XmlData))
    Private mstrXml画面定義_File As String
    Private mXml画面定義 As mFrmSK5020.XmlData
    ''' <summary>
    ''' True only when the definition file existed at Load; OK writes the file only then, so no file
    ''' is created here.
    ''' </summary>
    Private mbln定義有 As Boolean

    Public Sub New()
        Me.Text = gstrPGMID & " 設定"
        Me.ClientSize = New Size(360, 234)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.Controls.Add(New Label With {.Text = "プリンター", .Location = New Point(12, 10), .AutoSize = True})
        Me.Controls.AddRange({lstプリンター, btnOK, btnCancel})
        Me.AcceptButton = btnOK
        Me.CancelButton = btnCancel
    End Sub

    '一覧を作り、画面定義ファイルのプリンターを選ぶ
    Private Sub FrmSK5020_設定_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        mstrXml画面定義_File = gstrAPL_PATH & "\INI\SK5020_品番別ﾍﾞｽﾄﾗﾝｸ.xml"
        For Each strName As String In PrinterSettings.InstalledPrinters
            lstプリンター.Items.Add(strName)
        Next
        mbln定義有 = File.Exists(mstrXml画面定義_File)
        If mbln定義有 Then
            Using objReader As New StreamReader(mstrXml画面定義_File, Shift_JIS)
                mXml画面定義 = CType(serializer.Deserialize(objReader), mFrmSK5020.XmlData)
            End Using
            ' & "" turns a missing name into an empty string; a printer that is no longer
            ' installed gives IndexOf -1, which leaves nothing selected.
            lstプリンター.SelectedIndex = lstプリンター.Items.IndexOf(mXml画面定義.Xmlプリンター & "")
        End If
    End Sub

    'ＯＫ：選んだプリンター（未選択は空白＝既定のプリンター）を書き戻す
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        ' CStr of a missing selection is Nothing, which If turns into an empty string.
        Dim strPrinter As String = If(CStr(lstプリンター.SelectedItem), "")

        If mbln定義有 Then
            mXml画面定義.Xmlプリンター = strPrinter
            Using objWriter As New StreamWriter(mstrXml画面定義_File, False, Shift_JIS)
                serializer.Serialize(objWriter, mXml画面定義)
            End Using
        End If
        ' Set even when there is no definition file, so the choice still applies for this run.
        gstrPrinterNm = strPrinter
        ' Setting DialogResult on a modal dialog is what hands OK back to the caller.
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    'キャンセル：何も変えない
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

End Class
