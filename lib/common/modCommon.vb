Namespace common

    'ファンクションパネル表示区分
    Public Enum enumFPMsg_Type
        ''' <summary>
        ''' Values are fixed at 1, 5 and 6 with gaps between them, so an integer cast to this type
        ''' may match no member.
        ''' </summary>
        ZZ_FKEY = 1             'ファンクションキー再表示
        ZZ_STRINFO = 5          'メッセージ行
        ZZ_PBAR = 6             'プログレスバー
    End Enum

    '画面項目定義（１行分）
    Public Structure udt項目Data
        ''' <summary>
        ''' Being a Structure, a row taken out of an array is a copy; changing it does not change
        ''' the array element.
        ''' </summary>
        Dim mstrName As String
        Dim mintFlag As Integer
        Dim mintKey As Integer
        Dim mintPosX As Integer
        Dim mintPosY As Integer
        Dim mintIndex As Integer
        Dim mintTabStop As Integer
        Dim mintHome As Integer
        Dim mintOrder As Integer
        Dim mintNoteFlag As Integer
        Dim mstrNoteContents As String
        Dim mintToTxtFlag As Integer
        Dim mstrInitFrom As String
        Dim mstrInitTo As String
        ''' <summary>
        ''' These Long fields start at zero in a new instance, while the String fields beside them
        ''' start as Nothing.
        ''' </summary>
        Dim mlngInitFrom As Long
        Dim mlngInitTo As Long
        Dim mintNnsMaxByte As Integer
        Dim mintCopyFlag As Integer
        Dim mstrMemo1 As String
        Dim mstrMemo2 As String
    End Structure

    'コマンドパラメータ
    Public Structure udtCommandData
        ''' <summary>
        ''' This is the only field, so a default instance holds Nothing as the command.
        ''' </summary>
        Dim mstrCommand As String
    End Structure

    'チェックボックス・ラジオボタン定義（１グループ分）
    Public Structure udtチェックボックス項目Data
        ''' <summary>
        ''' Each of the eight check boxes has the same five fields (a flag, X, Y, a name and a
        ''' checked value), written out by number rather than as an array, so a ninth box needs new
        ''' fields and code that names them.
        ''' </summary>
        Dim mintFlag As Integer
        Dim mstrGbxNm As String
        Dim mintLocationX As Integer
        Dim mintLocationY As Integer
        Dim mintSizeWidth As Integer
        Dim mintSizeHeight As Integer
        ''' <summary>
        ''' Unset Booleans are False and unset strings are Nothing, so an untouched slot reads as
        ''' unflagged and unchecked.
        ''' </summary>
        Dim mblnchkNm1Flag As Boolean
        Dim mintchkNm1_X As Integer
        Dim mintchkNm1_Y As Integer
        Dim mstrchkNm1 As String
        Dim mblnchkNm1_Chk As Boolean
        Dim mblnchkNm2Flag As Boolean
        Dim mintchkNm2_X As Integer
        Dim mintchkNm2_Y As Integer
        Dim mstrchkNm2 As String
        Dim mblnchkNm2_Chk As Boolean
        Dim mblnchkNm3Flag As Boolean
        Dim mintchkNm3_X As Integer
        Dim mintchkNm3_Y As Integer
        Dim mstrchkNm3 As String
        Dim mblnchkNm3_Chk As Boolean
        Dim mblnchkNm4Flag As Boolean
        Dim mintchkNm4_X As Integer
        Dim mintchkNm4_Y As Integer
        Dim mstrchkNm4 As String
        Dim mblnchkNm4_Chk As Boolean
        Dim mblnchkNm5Flag As Boolean
        Dim mintchkNm5_X As Integer
        Dim mintchkNm5_Y As Integer
        Dim mstrchkNm5 As String
        Dim mblnchkNm5_Chk As Boolean
        Dim mblnchkNm6Flag As Boolean
        Dim mintchkNm6_X As Integer
        Dim mintchkNm6_Y As Integer
        Dim mstrchkNm6 As String
        Dim mblnchkNm6_Chk As Boolean
        Dim mblnchkNm7Flag As Boolean
        Dim mintchkNm7_X As Integer
        Dim mintchkNm7_Y As Integer
        Dim mstrchkNm7 As String
        Dim mblnchkNm7_Chk As Boolean
        Dim mblnchkNm8Flag As Boolean
        Dim mintchkNm8_X As Integer
        Dim mintchkNm8_Y As Integer
        Dim mstrchkNm8 As String
        Dim mblnchkNm8_Chk As Boolean
    End Structure

    '帳票ヘッダー定義
    Public Structure udt帳票ヘッダー項目Data
        ''' <summary>
        ''' Thirty separate fields rather than an array; any left unset is Nothing, so calling a
        ''' String method such as Trim on it throws, while &amp; treats it as empty.
        ''' </summary>
        Dim mstrHeaderNm1 As String
        Dim mstrHeaderNm2 As String
        Dim mstrHeaderNm3 As String
        Dim mstrHeaderNm4 As String
        Dim mstrHeaderNm5 As String
        Dim mstrHeaderNm6 As String
        Dim mstrHeaderNm7 As String
        Dim mstrHeaderNm8 As String
        Dim mstrHeaderNm9 As String
        Dim mstrHeaderNm10 As String
        Dim mstrHeaderNm11 As String
        Dim mstrHeaderNm12 As String
        Dim mstrHeaderNm13 As String
        Dim mstrHeaderNm14 As String
        Dim mstrHeaderNm15 As String
        Dim mstrHeaderNm16 As String
        Dim mstrHeaderNm17 As String
        Dim mstrHeaderNm18 As String
        Dim mstrHeaderNm19 As String
        Dim mstrHeaderNm20 As String
        Dim mstrHeaderNm21 As String
        Dim mstrHeaderNm22 As String
        Dim mstrHeaderNm23 As String
        Dim mstrHeaderNm24 As String
        Dim mstrHeaderNm25 As String
        Dim mstrHeaderNm26 As String
        Dim mstrHeaderNm27 As String
        Dim mstrHeaderNm28 As String
        Dim mstrHeaderNm29 As String
        Dim mstrHeaderNm30 As String
    End Structure

End Namespace
