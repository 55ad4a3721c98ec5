''' <summary>
''' MT2313 仕入先別仕入推移表の開始モジュール。共通の構造体・変数・オブジェクトを持ち、
''' Sub Main で mFrmMT2313 を起動する。
''' </summary>
Public Module ModMT2313_Main

#Region "構造体定義"
    '入力項目（画面定義の各項目）
    Public Structure udt項目Data
        Public mstrName As String
        ''' <summary>
        ''' 1 shows the item on the print range form.
        ''' </summary>
        Public mintFlag As Integer
        Public mintKey As Integer
        Public mintPosX As Integer
        Public mintPosY As Integer
        Public mintIndex As Integer
        Public mintTabStop As Integer
        Public mintHome As Integer
        Public mintOrder As Integer
        Public mintNoteFlag As Integer
        Public mstrNoteContents As String
        ''' <summary>
        ''' 1 adds the tilde and To box; otherwise only From is shown and checked.
        ''' </summary>
        Public mintToTxtFlag As Integer
        Public mlngInitFrom As Long
        Public mlngInitTo As Long
        ''' <summary>
        ''' Shift_JIS byte limit of both boxes, also used for their width.
        ''' </summary>
        Public mintNnsMaxByte As Integer
        Public mintCopyFlag As Integer
        Public mstrMemo1 As String
        Public mstrMemo2 As String
    End Structure

    'チェックボックス・ラジオボックスのグループ
    Public Structure udtボックス項目Data
        ''' <summary>
        ''' 1 shows the group. Fields 1–6 of Flag, _X, _Y, mstrchkNm and _Chk are read by name
        ''' through CallByName, so renaming any of them breaks the group layout.
        ''' </summary>
        Public mintFlag As Integer
        Public mstrGbxNm As String
        Public mintLocationX As Integer
        Public mintLocationY As Integer
        Public mintSizeWidth As Integer
        Public mintSizeHeight As Integer
        Public mblnchkNm1Flag As Boolean
        Public mblnchkNm2Flag As Boolean
        Public mblnchkNm3Flag As Boolean
        Public mblnchkNm4Flag As Boolean
        Public mblnchkNm5Flag As Boolean
        Public mblnchkNm6Flag As Boolean
        Public mintchkNm1_X As Integer
        Public mintchkNm1_Y As Integer
        Public mintchkNm2_X As Integer
        Public mintchkNm2_Y As Integer
        Public mintchkNm3_X As Integer
        Public mintchkNm3_Y As Integer
        Public mintchkNm4_X As Integer
        Public mintchkNm4_Y As Integer
        Public mintchkNm5_X As Integer
        Public mintchkNm5_Y As Integer
        Public mintchkNm6_X As Integer
        Public mintchkNm6_Y As Integer
        Public mstrchkNm1 As String
        Public mstrchkNm2 As String
        Public mstrchkNm3 As String
        Public mstrchkNm4 As String
        Public mstrchkNm5 As String
        Public mstrchkNm6 As String
        Public mstrchkNm7 As String
        Public mstrchkNm8 As String
        Public mblnchkNm1_Chk As Boolean
        Public mblnchkNm2_Chk As Boolean
        Public mblnchkNm3_Chk As Boolean
        Public mblnchkNm4_Chk As Boolean
        Public mblnchkNm5_Chk As Boolean
        Public mblnchkNm6_Chk As Boolean
    End Structure

    '帳票ヘッダー見出し
    Public Structure udt帳票ヘッダー項目Data
        Public mstrHeaderNm1 As String
        Public mstrHeaderNm2 As String
        Public mstrHeaderNm3 As String
        Public mstrHeaderNm4 As String
        Public mstrHeaderNm5 As String
        Public mstrHeaderNm6 As String
        Public mstrHeaderNm7 As String
        Public mstrHeaderNm8 As String
        Public mstrHeaderNm9 As String
        Public mstrHeaderNm10 As String
        Public mstrHeaderNm11 As String
        Public mstrHeaderNm12 As String
        Public mstrHeaderNm13 As String
        Public mstrHeaderNm14 As String
        Public mstrHeaderNm15 As String
        Public mstrHeaderNm16 As String
        Public mstrHeaderNm17 As String
        Public mstrHeaderNm18 As String
        Public mstrHeaderNm19 As String
        Public mstrHeaderNm20 As String
        Public mstrHeaderNm21 As String
        Public mstrHeaderNm22 As String
        Public mstrHeaderNm23 As String
        Public mstrHeaderNm24 As String
        Public mstrHeaderNm25 As String
        Public mstrHeaderNm26 As String
        Public mstrHeaderNm27 As String
        Public mstrHeaderNm28 As String
        Public mstrHeaderNm29 As String
        Public mstrHeaderNm30 As String
    End Structure

    'コマンドライン引数
    Public Structure udtCommandData
        ''' <summary>
        ''' One command-line value; Nothing or empty leaves the field's initial value.
        ''' </summary>
        Public mstrConnand As String
    End Structure

    '集計期間（yyyyMMdd）と前年の同期間
    Public Structure udtDataHani
        Public intDate_S As Integer
        Public intDate_E As Integer
        Public intDate_ZS As Integer
        Public intDate_ZE As Integer
    End Structure

    '集計結果１行分
    Public Structure udtItemData
        Public intTENPO As Integer
        Public intSiire As Integer
        Public decKosu As Decimal
        Public decDkei As Decimal
        Public decYosan As Decimal
    End Structure
#End Region

#Region "変数定義域"
    ''' <summary>
    ''' Also the prefix of the settings form's title.
    ''' </summary>
    Public Const gstrPGMID As String = "MT2313"
    Public gstrName As String = "MT2313"
    Public gstrVER As String = "Ver.1.00"
    Public gHeaderTitle As String = ""
    ''' <summary>
    ''' Current printer name; the settings form saves it and copies it to header slot 11.
    ''' </summary>
    Public gstrPrinterNm As String = ""
    ''' <summary>
    ''' Joined directly with the screen definition file name by the settings form.
    ''' </summary>
    Public gstrAPL_PATH As String = ""

    '-- 共通設定の写し
    Public gintIni会社 As Integer
    Public gintIni店舗 As Integer
    Public gstrIni名称 As String
    Public gintIni端末 As Integer
    Public gstrIni端末名称 As String
    ''' <summary>
    ''' The print range form's Load copies this into its same-named field, naming the module to get
    ''' past that field.
    ''' </summary>
    Public glngIni担当者 As Long
    Public gintInt複数起動 As Integer
    Public gstrIniオラクル As String
    Public gstrIniCSV_READ_PATH As String
    Public gstrIniCSV_READ_PATHLast As String
    Public gintIniCSV_READ_Last As Integer
    Public gstrIniCSV_WRITE_PATH As String
    Public gstrIniCSV_WRITE_PATHLast As String
    Public gintIniCSV_WRITE_Last As Integer
    Public gstrIniEXCEL_PATH As String
    Public gstrIniPDF_PATH As String
    Public gstrIniLOG_PATH As String
    Public gstrIniLOG As String
    Public gintIni端末Level As Integer
    Public gintIni担当Level As Integer
    Public gintIniメンテMode As Integer
    Public gblnIni実行chk As Boolean
    Public gintIniSuperPassWord As Integer
    Public gintIniPrintNo As Integer
    Public gintIni検索 As Integer
    ''' <summary>
    ''' 99999 means no fixed store; any other value is put in the store field and locks both store
    ''' boxes.
    ''' </summary>
    Public gintIni処理店舗 As Integer
    Public gstrIniプリンター As String
    Public gintIni週開始曜日 As Integer
    Public gintIniTotalPage As Integer

    Public gint期首 As Integer
    Public gint締日 As Integer
    Public gintSTART_Date As Integer
    Public gintSTART_Time As Integer

    '-- ファンクションボタンの色
    Public gcolB表示 As Color = Color.LightSkyBlue
    Public gcolF表示 As Color = Color.Black
    Public gcolB即印字 As Color = Color.LightGreen
    Public gcolF即印字 As Color = Color.Black
    Public gcolBＰＤＦ As Color = Color.Khaki
    Public gcolFＰＤＦ As Color = Color.Black
    Public gcolBＣＳＶ As Color = Color.PaleGoldenrod
    Public gcolFＣＳＶ As Color = Color.Black

    '-- 画面定義
    Public gudt項目Data(23) As udt項目Data
    ''' <summary>
    ''' Inside Frmプリント範囲 the form's own same-named fields take precedence over these module arrays.
    ''' </summary>
    Public gudtチェックボックス項目Data(2) As udtボックス項目Data
    Public gudtラジオボックス項目Data(3) As udtボックス項目Data
    Public gudt帳票ヘッダー項目Data(4) As udt帳票ヘッダー項目Data
    Public gudtCommandData(5) As udtCommandData

    '-- 集計
    Public gudtDataHani(12) As udtDataHani
    Public gItemData As udtItemData
    Public gdecTotal(12) As Decimal
    Public gdtbMain As DataTable
    Public gdtbTenpo As DataTable

    Public gint推移Type As Integer
    Public gintRituType As Integer
    Public gintRbnFlag1 As Integer
    Public gintPrintType As Integer
    Public gblnItemTenpo As Boolean
    Public gblnAllTenpo As Boolean

    '-- 共通オブジェクト
    Public mcnnMate As Npgsql.NpgsqlConnection
    Public gobjCommDB As clsCommDB
    Public gobjTenpo As clsTenpo
    Public gobjDbnri As clsMaster
    Public gobjBunri As clsMaster
    Public gobjBumon As clsMaster
    Public gobjTanto As clsMaster
    Public gobjSiire As clsSiire
    Public gobjMaker As clsMaster
    Public gobjSyohn As clsMaster
    Public gobjKmf As clsMaster
    Public gobjClass As clsMaster
    Public gobjSNAME As clsMaster
    Public gobjRegmf As clsMaster
    Public gobjSystm As clsSystm
    Public gobj日付管理 As cls日付管理
    Public gFrmプリント範囲 As Frmプリント範囲
    Public gFrm集計明細 As Frm集計明細
    Public gFrmMs_Get As FrmMs_Get
    Public gcntFP As ctlCntFP
#End Region

    Public Sub Main()
        ' Creates every shared object before the main form is built.
        Call sub共通オブジェクト生成()
        Application.EnableVisualStyles()
        'Mono は使用不可のフォームの Close を無視し、Application.Run は印刷範囲画面のモーダルの
        '中からの Close で終わらないため、使用可にしてモーダルで起動する（入力は印刷範囲画面が受ける）
        Dim frmMain As New mFrmMT2313
        frmMain.Enabled = True
        ' Main, and so the program, ends when this dialog closes.
        frmMain.ShowDialog()
    End Sub

    ''' <summary>
    ''' Load が使う共通オブジェクト・画面・テーブルを作成する。接続は閉じた状態で渡す。
    ''' </summary>
    Public Sub sub共通オブジェクト生成()
        mcnnMate = New Npgsql.NpgsqlConnection
        gobjCommDB = New clsCommDB
        gobjTenpo = New clsTenpo
        gobjDbnri = New clsMaster
        gobjBunri = New clsMaster
        gobjBumon = New clsMaster
        gobjTanto = New clsMaster
        gobjSiire = New clsSiire
        gobjMaker = New clsMaster
        gobjSyohn = New clsMaster
        gobjKmf = New clsMaster
        gobjClass = New clsMaster
        gobjSNAME = New clsMaster
        gobjRegmf = New clsMaster
        gobjSystm = New clsSystm
        gobj日付管理 = New cls日付管理
        ' Forms are constructed here but not shown; the print range form's controls already exist,
        ' so its CntFP can be shared below.
        gFrmプリント範囲 = New Frmプリント範囲
        ' gcntFP refers to the same panel instance inside the print range form.
        gcntFP = gFrmプリント範囲.CntFP
        ' A single aggregate form reused for every run.
        gFrm集計明細 = New Frm集計明細
        gFrmMs_Get = New FrmMs_Get
        gdtbMain = New DataTable
        gdtbTenpo = New DataTable
    End Sub

    ''' <summary>
    ''' 店舗名称（店舗マスタ）。未登録の店舗は空文字。
    ''' </summary>
    Public Function gFnc店舗名称取得(ByVal intTenpo As Integer) As String
        Return gobjTenpo.fnc名称取得(intTenpo)
    End Function

    ''' <summary>
    ''' 仕入先名称（仕入先マスタ）。未登録の仕入先は空文字。
    ''' </summary>
    Public Function gFnc仕入名称取得(ByVal intSiire As Integer) As String
        Return gobjSiire.fnc名称取得(intSiire)
    End Function

End Module
