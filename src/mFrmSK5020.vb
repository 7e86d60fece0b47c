' This code is a tiny, disabled startup form that never takes input itself. It prepares shared
' state and then hands control to the print-range form. Main runs it; Load opens or reuses the
' database connection, shares it and gobjCommDB with the global helper objects, copies the initial
' settings into globals, reads the screen-definition XML and builds the data tables. Shown
' registers this code's handlers on gFrmプリント範囲, sets up its header and function keys, and shows it
' modally. Once that dialog returns, this form closes itself, and FormClosed writes settings back,
' ends common processing and clears the globals.
Imports System.IO
Imports System.Drawing
Imports System.Text
Imports System.Xml
Imports System.Xml.Serialization


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class mFrmSK5020

#Region " Windows フォーム デザイナで生成されたコード "

    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Application.Run keeps the message loop going until this form closes, so closing it after the
    ''' print-range dialog returns ends the program.
    ''' </summary>
    Public Shared Sub Main()
        System.Windows.Forms.Application.Run(New mFrmSK5020)
    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The designer container is released only on an explicit dispose; the base class always
        ' gets the call.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'mFrmSK5020
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(104, 19)
        Me.ControlBox = False
        Me.Enabled = False
        Me.ForeColor = System.Drawing.Color.White
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "mFrmSK5020"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = ""
        Me.TransparencyKey = System.Drawing.Color.White
        Me.ResumeLayout(False)

    End Sub

#End Region


    ''' <summary>
    ''' Load sets this to True only when it opened the connection itself through pfcDBOpen, so
    ''' FormClosed closes only a connection this form owns and leaves one supplied from elsewhere
    ''' open.
    ''' </summary>
    Private mblnDBOpen As Boolean

    'ﾌｧｲﾙ
    Dim mstr画面定義_File As String = "\INI\SK5020_品番別ﾍﾞｽﾄﾗﾝｸ.xml"
    ''' <summary>
    ''' Built in subXml_画面定義_Read by putting gstrAPL_PATH in front of the relative path above.
    ''' </summary>
    Dim mstrXml画面定義_File As String

    '文字コード
    Dim Shift_JIS As Encoding = Encoding.GetEncoding("Shift_JIS")

    ''' <summary>
    ''' Stays Nothing until subXml_画面定義_Read fills it; Shown later reads Xmlプリンター from it.
    ''' </summary>
    Public mXml画面定義 As mFrmSK5020.XmlData = Nothing 'クラス

    ''' <summary>
    ''' Created once per form and reused for each deserialization of XmlData.
    ''' </summary>
    Dim serializer As XmlSerializer = New XmlSerializer(GetType(XmlData))

    ''' <summary>
    ''' The operator, level and last CSV write path are copied into Xml初期設定 before psb共通終了 runs.
    ''' Format pads the operator to five digits (42 becomes "00042") and writes the level as a bare
    ''' digit.
    ''' </summary>
    Private Sub mFrmSK5020_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        gobjCommDB.Xml初期設定.Xml担当者 = Format(glngIni担当者, "00000")
        gobjCommDB.Xml初期設定.Xml担当Level = Format(gintIni担当Level, "0")
        gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast = gstrIniCSV_WRITE_PATHLast

        gobjCommDB.psb共通終了()

        '今回、Accessのconnectionを開いていたら閉じる
        If mblnDBOpen Then
            ' A connection this form only borrowed is left open for its owner.
            gobjCommDB.mcnnMate.Close()
        End If

        '各クラスの開放処理呼び出し（Dispose)
        gobjCommDB = Nothing
        gobjTenpo = Nothing
        gobjBumon = Nothing
        gobjTanto = Nothing
        gobjSystm = Nothing
        gobjMaker = Nothing
        gobjSName = Nothing
        gobjHinban = Nothing
        gobjKikak = Nothing
        gFrmMs_Get = Nothing
        gFrm集計明細 = Nothing
        gFrmプリント範囲 = Nothing

    End Sub

    ''' <summary>
    ''' The order of steps matters: the Xml初期設定 values are read only after pfc共通開始 succeeds, and the
    ''' XML and data tables are loaded only after the connection is shared. Either failure shows a
    ''' message and calls End, which stops the process at once.
    ''' </summary>
    Private Sub mFrmSK5020_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        gstrAPL_PATH = System.Windows.Forms.Application.StartupPath

        gobjCommDB.mstrPATH = gstrAPL_PATH

        If gobjCommDB.pfc共通開始(Nothing) = False Then
            MsgBox("プログラム開始できませんでした。強制終了いたします。")
            End
        End If

        ' If the unqualified mcnnMate is closed, gobjCommDB opens its own connection and that
        ' connection is adopted. Otherwise the open one is handed to gobjCommDB and marked as not
        ' owned.
        If mcnnMate.State = ConnectionState.Closed Then

            If gobjCommDB.pfcDBOpen = False Then
                MsgBox("データベースに接続できませんでした。強制終了いたします。")
                End
            End If

            mcnnMate = gobjCommDB.mcnnMate
            mblnDBOpen = True
        Else
            gobjCommDB.mcnnMate = mcnnMate
            mblnDBOpen = False
        End If

        ' Every helper object and sub-form below gets the same connection object, so they all work
        ' on one session.
        gobjTenpo.mcnnMate = gobjCommDB.mcnnMate
        gobjBumon.mcnnMate = gobjCommDB.mcnnMate
        gobjTanto.mcnnMate = gobjCommDB.mcnnMate
        gobjSystm.mcnnMate = gobjCommDB.mcnnMate
        gobjMaker.mcnnMate = gobjCommDB.mcnnMate
        gobjHinban.mcnnMate = gobjCommDB.mcnnMate
        gobjSName.mcnnMate = gobjCommDB.mcnnMate
        gobjKikak.mcnnMate = gobjCommDB.mcnnMate

        gFrmMs_Get.mcnnMate = gobjCommDB.mcnnMate

        gFrm集計明細.gcnnMate = gobjCommDB.mcnnMate

        gFrmプリント範囲.mcnnMate = gobjCommDB.mcnnMate

        gobjTenpo.mobjcommDB = gobjCommDB
        gobjBumon.mobjcommDB = gobjCommDB
        gobjTanto.mobjcommDB = gobjCommDB
        gobjSName.mobjcommDB = gobjCommDB
        gobjMaker.mobjcommDB = gobjCommDB
        gobjHinban.mobjcommDB = gobjCommDB
        gobjKikak.mobjcommDB = gobjCommDB

        gFrmプリント範囲.gobjCommDB = gobjCommDB

        '起動日付、時間を取得
        gobjCommDB.pfcGetSysdate()
        ' These values come from the database clock, but the start date and time are later
        ' replaced with the local clock just before the data tables are set.
        gintSTART_Date = gobjCommDB.mintSYSDATE
        gintSTART_Time = gobjCommDB.mintSYSDATE_Time

        '使用Ini値をセット
        gintIni会社 = gobjCommDB.Xml初期設定.Xml会社
        gintIni店舗 = gobjCommDB.Xml初期設定.Xml店舗
        gstrIni名称 = gobjCommDB.Xml初期設定.Xml名称
        gintIni端末 = gobjCommDB.Xml初期設定.Xml端末
        gstrIni端末名称 = gobjCommDB.Xml初期設定.Xml端末名称
        glngIni担当者 = gobjCommDB.Xml初期設定.Xml担当者
        gintIni複数起動 = gobjCommDB.Xml初期設定.Xml複数起動
        gstrIniオラクル = gobjCommDB.Xml初期設定.Xmlオラクル
        gstrIniCSV_READ_PATH = gobjCommDB.Xml初期設定.XmlCSV_READ_PATH
        gstrIniCSV_READ_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_READ_PATHLast
        gintIniCSV_READ_Last = gobjCommDB.Xml初期設定.XmlCSV_READ_Last
        gstrIniCSV_WRITE_PATH = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATH
        gstrIniCSV_WRITE_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast
        gintIniCSV_WRITE_Last = gobjCommDB.Xml初期設定.XmlCSV_WRITE_Last
        gstrIniEXCEL_PATH = gobjCommDB.Xml初期設定.XmlEXCEL_PATH
        gstrIniPDF_PATH = gobjCommDB.Xml初期設定.XmlPDF_PATH
        gstrIniLOG_PATH = gobjCommDB.Xml初期設定.XmlLOG_PATH
        gstrIniLOG = gobjCommDB.Xml初期設定.XmlLOG
        gintIni端末Level = gobjCommDB.Xml初期設定.Xml端末Level
        gintIni担当Level = gobjCommDB.Xml初期設定.Xml担当Level
        gintIniメンテMode = gobjCommDB.Xml初期設定.XmlメンテMode
        gblnIni実行chk = gobjCommDB.Xml初期設定.Xml実行チェック
        gintIniSuperPassWord = gobjCommDB.Xml初期設定.XmlSuperPassWord
        gintIniPrintNo = gobjCommDB.Xml初期設定.XmlPrintNo
        gintIni検索 = gobjCommDB.Xml初期設定.Xml検索
        gintIni処理店舗 = gobjCommDB.Xml初期設定.Xml処理店舗
        gstrIniプリンター = gobjCommDB.Xml初期設定.Xmlプリンター
        gintIni週開始曜日 = gobjCommDB.Xml初期設定.Xml週開始曜日
        gintIni下代表示 = gobjCommDB.Xml初期設定.Xml下代表示
        gintIniTotalPage = gobjCommDB.Xml初期設定.XmlTotalPage
        ' Whatever XmlTotalPage held, the total-page setting is forced to 1.
        gintIniTotalPage = 1

        ' Command() returns the command-line text after the program name.
        mstrCommand = Command()

        '画面項目定義(XML)Read共通　2017/04/18
        Call subXml_画面定義_Read()

        '使用Ini値をセット
        gobjSystm.subシステム_Clear_All()
        ' The system record for the configured company is fetched into slot 0; its fiscal-start
        ' and closing-day values, together with the week-start day, set up gobj日付管理.
        gobjSystm.mudtSYSTM(0).mintKAISYA = gintIni会社
        gobjSystm.fncシステム_get()
        gint期首 = gobjSystm.mudtSYSTM(0).mintHAJIME
        gint締日 = gobjSystm.mudtSYSTM(0).mintSIME

        gobj日付管理.mint週開始 = gintIni週開始曜日
        gobj日付管理.mint期首 = gint期首
        gobj日付管理.mint締日 = gint締日

        '起動日付、時間を取得
        gintSTART_Date = Format(Now, "yyyyMMdd")
        gintSTART_Time = Format(Now, "HHmmss")

        Call subMainDataTable_Set()
        Call subSubDataTable_Set()
        Call subHinbanDataTable_Set()

    End Sub

    ''' <summary>
    ''' Shown fires once per form, so the handlers are added to gFrmプリント範囲 only once.
    ''' </summary>
    Private Sub FrmSK5020_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown

        Dim lngcnt As Integer

        With gFrmプリント範囲

            AddHandler .Frmプリント範囲_ShownGo, AddressOf gFrmプリント範囲_ShownGo
            AddHandler .Frmプリント範囲_Disp_New_Go, AddressOf gFrmプリント範囲_Disp_New_Go

            AddHandler .Frmプリント範囲_Out, AddressOf gFrmプリント範囲_Out
            AddHandler .Frmプリント範囲_TxtIn, AddressOf gFrmプリント範囲_TxtIn
            AddHandler .Frmプリント範囲_Lost, AddressOf gFrmプリント範囲_Lost
            AddHandler .Frmプリント範囲_Got, AddressOf gFrmプリント範囲_Got
            AddHandler .Frmプリント範囲_Txtchg, AddressOf gFrmプリント範囲_TxtChg

            AddHandler .Frmプリント範囲_Rbn1Chg, AddressOf gFrmプリント範囲_Rbn1Chg
            AddHandler .Frmプリント範囲_Rbn2Chg, AddressOf gFrmプリント範囲_Rbn2Chg
            AddHandler .Frmプリント範囲_Rbn3Chg, AddressOf gFrmプリント範囲_Rbn3Chg
            AddHandler .Frmプリント範囲_Chk1Chg, AddressOf gFrmプリント範囲_Chk1Chg
            AddHandler .Frmプリント範囲_Chk2chg, AddressOf gFrmプリント範囲_Chk2Chg

            .mstr画面定義_File = mstr画面定義_File
            ' ReDim allocates Length+1 elements, but the next line replaces that array with this
            ' code's own array object, so both forms then share one array. The same holds for the
            ' three pairs below.
            ReDim .gudtCommandData(gudtCommandData.Length)
            .gudtCommandData = gudtCommandData

            ReDim .gudtチェックボックス項目Data(gudtチェックボックス項目Data.Length)
            .gudtチェックボックス項目Data = gudtチェックボックス項目Data

            ReDim .gudtラジオボックス項目Data(gudtラジオボックス項目Data.Length)
            .gudtラジオボックス項目Data = gudtラジオボックス項目Data

            ReDim .gudt項目Data(gudt項目Data.Length)
            .gudt項目Data = gudt項目Data
            gHeaderTitle = gudt項目Data(0).mstrMemo1.TrimEnd
            .Text = gstrPGMID & Replace(Replace(gHeaderTitle, "　", ""), " ", "")

            'ヘッダー制御
            .CntHP.mcntHP_Init()
            .CntHP.mcntHP_NAME(0) = gHeaderTitle
            .CntHP.mcntHP_NAME(1) = gstrIni名称
            .CntHP.mcntHP_NAME(2) = gstrVER
            .CntHP.mcntHP_NAME(3) = "店舗番号:"

            ' "####0" pads nothing and always keeps one digit: 7 gives "7" and 0 gives "0".
            .CntHP.mcntHP_NAME(4) = Format(gintIni店舗, "####0")
            .CntHP.mcntHP_NAME(5) = "端末番号:"
            .CntHP.mcntHP_NAME(6) = Format(gintIni端末, "####0")
            .CntHP.mcntHP_NAME(7) = "担当者:"
            .CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "####0")

            ' The printer slot (11) is filled only when the screen definition names a non-blank
            ' printer.
            If Len(mXml画面定義.Xmlプリンター.Trim) > 0 Then
                .CntHP.mcntHP_NAME(11) = mXml画面定義.Xmlプリンター
            End If


            .CntHP.mcntHP_Disp()

            'ファンクションキー制御

            .CntFP.mcntFP_Init()

            ' Each index is the function-key number. Each key gets an enabled flag, a key label, a
            ' caption and colours.
            .CntFP.mcntFPintF_FUNC(0) = True
            .CntFP.mcntFPintF_FUNC(1) = True
            .CntFP.mcntFPstrL_NAME(1) = "F1"
            .CntFP.mcntFPstrB_NAME(1) = "終了"
            .CntFP.mcntFPcolBColor(1) = Color.LightCoral
            .CntFP.mcntFPcolFColor(1) = Color.Black

            .CntFP.mcntFPintF_FUNC(3) = False
            .CntFP.mcntFPstrL_NAME(3) = "F3"
            .CntFP.mcntFPstrB_NAME(3) = "中止"
            .CntFP.mcntFPcolBColor(3) = Color.LightPink
            .CntFP.mcntFPcolFColor(3) = Color.Red

            .CntFP.mcntFPintF_FUNC(5) = True
            .CntFP.mcntFPstrL_NAME(5) = "F5"
            .CntFP.mcntFPstrB_NAME(5) = "表示"
            .CntFP.mcntFPcolBColor(5) = gcolB表示
            .CntFP.mcntFPcolFColor(5) = gcolF表示

            .CntFP.mcntFPintF_FUNC(6) = True
            .CntFP.mcntFPstrL_NAME(6) = "F6"

            .CntFP.mcntFPstrB_NAME(6) = "即印字"
            .CntFP.mcntFPcolBColor(6) = gcolB即印字
            .CntFP.mcntFPcolFColor(6) = gcolF即印字

            .CntFP.mcntFPintF_FUNC(7) = True
            .CntFP.mcntFPstrL_NAME(7) = "F7"
            .CntFP.mcntFPstrB_NAME(7) = "ＰＤＦ"
            .CntFP.mcntFPcolBColor(7) = gcolBＰＤＦ
            .CntFP.mcntFPcolFColor(7) = gcolFＰＤＦ

            .CntFP.mcntFPintF_FUNC(8) = True
            .CntFP.mcntFPstrL_NAME(8) = "F8"
            .CntFP.mcntFPstrB_NAME(8) = "ＣＳＶ"
            .CntFP.mcntFPcolBColor(8) = gcolBＣＳＶ
            .CntFP.mcntFPcolFColor(8) = gcolFＣＳＶ

            .CntFP.mcntFPintF_FUNC(9) = False
            .CntFP.mcntFPstrL_NAME(9) = "F9"
            .CntFP.mcntFPstrB_NAME(9) = "再分析"
            .CntFP.mcntFPcolBColor(9) = gcolBＣＳＶ
            .CntFP.mcntFPcolFColor(9) = gcolFＣＳＶ


            .CntFP.mcntFPintF_FUNC(12) = False
            .CntFP.mcntFPstrL_NAME(12) = "F12"
            .CntFP.mcntFPstrB_NAME(12) = "実行"
            .CntFP.mcntFPcolBColor(12) = Color.White
            .CntFP.mcntFPcolFColor(12) = Color.Black

            .CntFP.mcntFPintF_FUNC(13) = False
            .CntFP.mcntFPstrL_NAME(13) = "F1 "
            .CntFP.mcntFPstrB_NAME(13) = "担当者"
            .CntFP.mcntFPcolBColor(13) = Color.LightGray
            .CntFP.mcntFPcolFColor(13) = Color.Black

            .CntFP.mcntFPintF_FUNC(17) = False
            .CntFP.mcntFPstrL_NAME(17) = "F5 "
            .CntFP.mcntFPstrB_NAME(17) = "設定"
            .CntFP.mcntFPcolBColor(17) = Color.LightGray
            .CntFP.mcntFPcolFColor(17) = Color.Black

            ' The enabled flags for keys 1 to 24 are copied into Fkey before the bar is drawn.
            For lngcnt = 1 To 24
                .Fkey(lngcnt) = .CntFP.mcntFPintF_FUNC(lngcnt)
            Next lngcnt

            .CntFP.cntsubFP_Disp(enumFPMsg_Type.ZZ_FKEY)

            .mblnChk_Cancel = False
            ' The operator is shown again zero-padded to five digits, replacing the "####0" form
            ' set above.
            .CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "00000")
            .CntHP.mcntHP_Disp()

            ' These overrides come after the bar is drawn, so keys 3, 13 and 17 end up enabled
            ' although their setup flag was False, and key 12 stays off.
            .Fkey(1) = True
            .Fkey(3) = True
            .Fkey(5) = True
            .Fkey(6) = True
            .Fkey(7) = True
            .Fkey(8) = True
            .Fkey(12) = False
            .Fkey(13) = True
            .Fkey(17) = True

            .subFkey_Function()

            subCommand_処理()

            Call SubMaster_NM_Set()

            ' Default radio-button choices are set in the shared item data before the dialog
            ' opens.
            .gudtラジオボックス項目Data(1).mblnchkNm1_Chk = True
            .gudtラジオボックス項目Data(2).mblnchkNm2_Chk = True

            .gudtラジオボックス項目Data(3).mblnchkNm1_Chk = True

            gbln表示完了 = False

            ' ShowDialog blocks here until the print-range form closes, and all user interaction
            ' happens there.
            .ShowDialog()

            ' Mono ignores Close on a disabled form.
            Me.Enabled = True
            ' Close raises FormClosed and then ends the Application.Run loop started in Main.
            Me.Close()

        End With

    End Sub

    ''' <summary>
    ''' An empty first command entry gives type 0. Otherwise Val reads leading digits only: "2"
    ''' gives 2, "3x" gives 3 and "abc" gives 0.
    ''' </summary>
    Private Sub subCommand_処理()

        '進度チェック（セミオートチェック）
        If gudtCommandData(1).mstrCommand = "" Then
            gint処理タイプ = 0
        Else
            gint処理タイプ = Val(gudtCommandData(1).mstrCommand)
        End If

    End Sub

    Dim mdecRec_Cnt As Decimal
    Dim mdecRec_Cnt_M As Decimal
    Dim mdecRec_Cnt_T As Decimal

#Region " メイン処理 "

    Public Sub New()
        MyBase.New()

        InitializeComponent()

    End Sub

    Private mTxtBox As NnsTextBox.NnsTextBox
    Private mintTag As Integer                               'ロストフォーカスのカーソル制御

    Private mstrCommand As String                       'ｺﾏﾝﾄﾞパラメータ

    '初期値
    Private mintBakGot_e As Integer


    Private mblnBumonFree_Get As Boolean = False
    Private mblnMakerFree_Get As Boolean = False
    Private mblnkisetFree_Get As Boolean = False

#End Region

#Region "XML制御"

    ''' <summary>
    ''' An existing file is read as Shift_JIS and deserialized, then copied into the item data. On
    ''' any exception, message 90/90 is shown if it can be fetched, the reader is closed (closing it
    ''' twice is harmless) and the form is closed. A missing file goes to subXML_NoFile before the
    ''' same copy step.
    ''' </summary>
    Private Sub subXml_画面定義_Read()

        mstrXml画面定義_File = gstrAPL_PATH & mstr画面定義_File

        If File.Exists(mstrXml画面定義_File) Then

            Dim objStreamReader As New StreamReader(mstrXml画面定義_File, Shift_JIS)

            Try
                'シリアル化解除 XMLファイル ⇒ オブジェクト
                Me.mXml画面定義 = CType(serializer.Deserialize(objStreamReader), mFrmSK5020.XmlData)

                objStreamReader.Close()

                '画面定義XML→項目クラスへ移送
                subXml_to_項目Data()

            Catch ex As Exception

                With gobjCommDB
                    If .FncGET_MSG(90, 90) = True Then
                        MsgBox(.mstrMsg_1)
                    End If
                End With

                objStreamReader.Close()

                Me.Close()

            End Try

        Else 'Xml設定ファイル無い場合

            Call subXML_NoFile()

            subXml_to_項目Data()

            Exit Sub

        End If

    End Sub

#End Region

End Class
