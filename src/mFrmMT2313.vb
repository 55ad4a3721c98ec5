Imports System.IO
Imports System.Xml.Serialization
Imports MT2313.ModMT2313_Main

''' <summary>
''' Hosts the supplier purchase-trend report run. Load connects to the database and reads the
''' settings and the screen definition. Shown configures the shared range dialog gFrmプリント範囲 and
''' shows it modally. The dialog's Frmプリント範囲_Out event brings each function key back to
''' gFrmプリント範囲_Out. A run fills gdtbMain with one row per store and supplier, holding 13 periods of
''' quantity, amount and comparison base. That table then feeds the report form, the PDF path or the
''' CSV writer.
''' </summary>
Public Class mFrmMT2313

#Region "XMLデータクラスの定義"
    ''' <summary>
    ''' Holds the screen definition as comma-separated strings: one per input item, check group,
    ''' radio group and report header. XmlSerializer writes each public field as an element named
    ''' after the field. Renaming a field therefore changes the file format, and an existing file
    ''' would no longer fill the renamed field.
    ''' </summary>
    Public Structure XmlData
        ''' <summary>
        ''' A guide line that names each comma field of the item strings below, in the order
        ''' sub各項目定義変換処理 reads them by position.
        ''' </summary>
        Public Xml名称 As String
        ''' <summary>
        ''' Converted into gudt項目Data(0). Its Memo1 field gives the report title in Shown. Its Flag
        ''' field decides in subプリント実行処理 whether gdtbMain is preloaded with suppliers, and with
        ''' which supplier range.
        ''' </summary>
        Public Xmlタイトル As String
        ''' <summary>
        ''' Each item string from here to Xmlレジ fills the gudt項目Data slot named by the matching C_
        ''' constant. For example, Xml店舗 goes into slot 1 and Xmlレジ into slot 15.
        ''' </summary>
        Public Xml店舗 As String
        Public Xml年月 As String
        Public Xml日付 As String
        Public Xml大分類 As String
        Public Xml分類 As String
        Public Xml部門 As String
        Public Xml仕入先 As String
        Public Xmlメーカー As String
        Public Xml商品 As String
        Public Xml得意先 As String
        Public Xml担当者 As String
        Public Xmlクラス As String
        Public Xml委託 As String
        Public Xmlレポート As String
        Public Xmlレジ As String

        ''' <summary>
        ''' Check groups use the 31-field layout read by subチェックボックス定義変換処理. Group 1 holds the
        ''' per-store and all-stores boxes, which decide which rows subRowData_Syori builds.
        ''' </summary>
        Public Xmlチェック1 As String
        Public Xmlチェック2 As String

        ''' <summary>
        ''' Radio groups share the check layout. Group 2 picks the period type and group 3 the ratio
        ''' type; fnc実行条件チェック turns them into gint推移Type and gintRituType.
        ''' </summary>
        Public Xmlラジオ1 As String
        Public Xmlラジオ2 As String
        Public Xmlラジオ3 As String

        ''' <summary>
        ''' Header strings are split by position into gudt帳票ヘッダー項目Data slots 1 to 4. Column text can
        ''' therefore be changed in the definition file without touching code.
        ''' </summary>
        Public Xml帳票ヘッダーA As String
        Public Xml帳票ヘッダーB As String
        Public Xml帳票ヘッダーC As String
        Public Xml帳票ヘッダーD As String

        ''' <summary>
        ''' An empty name leaves header slot 11 as mcntHP_Init set it. gstrPrinterNm is set from
        ''' this field either way, including when it is empty.
        ''' </summary>
        Public Xmlプリンター As String

    End Structure
#End Region

#Region "変数定義域"
    ''' <summary>
    ''' True only when Load opened the connection itself through pfcDBOpen. False when Load took
    ''' over a connection that was already open.
    ''' </summary>
    Private mblnDBOpen As Boolean

    ''' <summary>
    ''' Appended to gstrAPL_PATH. Application.StartupPath gives that path without a trailing
    ''' separator, so the leading backslash is needed. The same relative path is also handed to the
    ''' range dialog in Shown.
    ''' </summary>
    Private mstr画面定義_File As String = "\INI\MT2313_仕入先仕入推移表.xml"
    ''' <summary>
    ''' The full path is built in subXml_画面定義_Read. subXML_NoFile writes the default definition to
    ''' this same path when the file is absent.
    ''' </summary>
    Private mstrXml画面定義_File As String

    ''' <summary>
    ''' One encoding object serves both the reader and the writer, so a file written by
    ''' subXML_NoFile is read back with the same byte rules.
    ''' </summary>
    Private Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
    ''' <summary>
    ''' Filled either from the file or from the defaults in subXML_NoFile, then split into the
    ''' shared item, check, radio and header arrays.
    ''' </summary>
    Public mXml画面定義 As XmlData
    ''' <summary>
    ''' Built once for XmlData and reused for both Deserialize and Serialize.
    ''' </summary>
    Private serializer As XmlSerializer = New XmlSerializer(GetType(XmlData))

    ''' <summary>
    ''' Row count of gdtbMain after the last run, set at the end of subプリント実行処理. Each output key
    ''' checks it before going on, so an empty result produces no report and no file.
    ''' </summary>
    Private mdecRec_Cnt As Decimal
    Private mdecRec_Cnt_M As Decimal
    Private mdecRec_Cnt_T As Decimal

    Private mTxtBox As NnsTextBox.NnsTextBox
    Private mintTag As Integer
    ''' <summary>
    ''' Raw argument text from Command(), which excludes the program name. It is split on commas at
    ''' the end of subXml_to_項目Data.
    ''' </summary>
    Private mstrCommand As String

    '-- const
    Private Const C_F終了 As Integer = 1
    ''' <summary>
    ''' Function-key numbers. They index the CntFP arrays and Fkey, and they are the values
    ''' gFrmプリント範囲_Out receives from the dialog event. Changing one changes both the button layout
    ''' and the dispatch.
    ''' </summary>
    Private Const C_F中止 As Integer = 3
    Private Const C_F印刷 As Integer = 5
    Private Const C_F即印刷 As Integer = 6
    Private Const C_FＰＤＦ As Integer = 7
    Private Const C_FＣＳＶ As Integer = 8
    Private Const C_F実行 As Integer = 12
    Private Const C_F担当 As Integer = 13
    Private Const C_F設定 As Integer = 17

    ''' <summary>
    ''' Item numbers index gudt項目Data and gudtCommandData. 大分類, 分類, 部門, 仕入先, メーカー and 担当者 also index
    ''' gFrm集計明細.gPara基本 directly. Class, product, customer, 委託, report and register use other
    ''' parameter numbers in sub集計明細_共通項目作成.
    ''' </summary>
    Private Const C_店舗 As Integer = 1
    Private Const C_年月 As Integer = 2
    Private Const C_日付 As Integer = 3
    Private Const C_大分 As Integer = 4
    Private Const C_分類 As Integer = 5
    Private Const C_部門 As Integer = 6
    Private Const C_仕入先 As Integer = 7
    Private Const C_メーカー As Integer = 8
    Private Const C_商品 As Integer = 9
    Private Const C_得意先 As Integer = 10
    Private Const C_担当者 As Integer = 11
    Private Const C_担当者変更 As Integer = 91
    Private Const C_クラス As Integer = 12
    Private Const C_委託 As Integer = 13
    Private Const C_レポート As Integer = 14
    Private Const C_レジ As Integer = 15

    ''' <summary>
    ''' Index gudtチェックボックス項目Data. In group C_チェック1, box 1 is the per-store box and box 2 is the
    ''' all-stores box.
    ''' </summary>
    Private Const C_チェック1 As Integer = 1
    Private Const C_チェック2 As Integer = 2

    ''' <summary>
    ''' Index gudtラジオボックス項目Data. Group 1 is the detail option, group 2 the period and group 3 the
    ''' ratio.
    ''' </summary>
    Private Const C_ラジオ1 As Integer = 1
    Private Const C_ラジオ2 As Integer = 2
    Private Const C_ラジオ3 As Integer = 3

    ''' <summary>
    ''' Index gudt帳票ヘッダー項目Data for header strings A to D, in that order.
    ''' </summary>
    Private Const C_ヘッダー1 As Integer = 1
    Private Const C_ヘッダー2 As Integer = 2
    Private Const C_ヘッダー3 As Integer = 3
    Private Const C_ヘッダー4 As Integer = 4

    ''' <summary>
    ''' Assigned to gFrm集計明細.gintBaraType in sub集計明細_共通項目作成.
    ''' </summary>
    Private Const C_基本 As Integer = 0
    Private Const C_バラ As Integer = 1


#End Region

    ''' <summary>
    ''' Values to keep are copied into Xml初期設定 before psb共通終了 runs and before gobjCommDB is
    ''' released. For example, operator 42 is stored as 00042.
    ''' </summary>
    Private Sub mFrmMT2313_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ''終了処理
        '基本設定書き込み
        gobjCommDB.Xml初期設定.Xml担当者 = Format(glngIni担当者, "00000")
        ' Of all the settings copied out in Load, this form writes back only the operator, the
        ' operator level and the last CSV folder. The level uses the format "0", so level 3 is
        ' stored as 3.
        gobjCommDB.Xml初期設定.Xml担当Level = Format(gintIni担当Level, "0")
        gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast = gstrIniCSV_WRITE_PATHLast

        gobjCommDB.psb共通終了()
        ' Only a connection this form opened itself is closed.
        If mblnDBOpen = True Then
            gobjCommDB.mcnnMate.Close()
        End If
        ' Once these shared objects are released, nothing in this program may use them after
        ' FormClosed; a later use would find Nothing.
        gobjCommDB = Nothing
        gobjTenpo = Nothing
        gobjDbnri = Nothing
        gobjBunri = Nothing
        gobjBumon = Nothing
        gobjTanto = Nothing
        gobjSiire = Nothing
        gobjMaker = Nothing
        gobjRegmf = Nothing
        gobjSystm = Nothing
        gobjClass = Nothing
        gobjSNAME = Nothing
        gFrmMs_Get = Nothing
        gFrm集計明細 = Nothing
        gFrmプリント範囲 = Nothing
    End Sub

    ''' <summary>
    ''' Runs the start-up steps in a fixed order: paths, common start, connection, wiring of the
    ''' shared objects, system date, settings, command line, screen definition, company system
    ''' record, then table schemas. Each step reads values set by an earlier one, so the steps
    ''' cannot be reordered freely.
    ''' </summary>
    Private Sub mFrmMT2313_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Set first because both gobjCommDB.mstrPATH and the screen-definition path are built from
        ' it.
        gstrAPL_PATH = Application.StartupPath
        gobjCommDB.mstrPATH = gstrAPL_PATH

        ' End stops the process at once, so FormClosed does not run and no settings are saved.
        If gobjCommDB.pfc共通開始(Nothing) = False Then
            MsgBox("プログラム開始できませんでした。強制終了いたします。")
            End
        End If

        'DataBaseとの接続
        If mcnnMate.State = ConnectionState.Closed Then
            ' A closed module-level connection means no earlier form passed one in. This form
            ' opens its own and then publishes it back to mcnnMate for later users.
            If gobjCommDB.pfcDBOpen() = False Then
                MsgBox("データベースに接続できませんでした。強制終了いたします。")
                End
            End If
            mcnnMate = gobjCommDB.mcnnMate
            mblnDBOpen = True
        Else
            '前フォームよりコネクションを受け取る
            gobjCommDB.mcnnMate = mcnnMate
            ' The connection belongs to the form that passed it, so FormClosed leaves it open.
            mblnDBOpen = False
        End If
        ' Every master object and sub-form shares this one connection. All of them must be wired
        ' before any query runs.
        gobjTenpo.mcnnMate = gobjCommDB.mcnnMate
        gobjDbnri.mcnnMate = gobjCommDB.mcnnMate

        gobjBunri.mcnnMate = gobjCommDB.mcnnMate
        gobjBumon.mcnnMate = gobjCommDB.mcnnMate
        gobjTanto.mcnnMate = gobjCommDB.mcnnMate
        gobjSiire.mcnnMate = gobjCommDB.mcnnMate
        gobjMaker.mcnnMate = gobjCommDB.mcnnMate
        gobjSyohn.mcnnMate = gobjCommDB.mcnnMate
        gobjKmf.mcnnMate = gobjCommDB.mcnnMate

        gobjClass.mcnnMate = gobjCommDB.mcnnMate
        gobjSNAME.mcnnMate = gobjCommDB.mcnnMate

        gobjRegmf.mcnnMate = gobjCommDB.mcnnMate
        gobjSystm.mcnnMate = gobjCommDB.mcnnMate

        gFrmMs_Get.mcnnMate = gobjCommDB.mcnnMate
        ' gFrm集計明細 takes the connection through its gcnnMate field, while every other object here
        ' uses mcnnMate.
        gFrm集計明細.gcnnMate = gobjCommDB.mcnnMate

        gFrmプリント範囲.mcnnMate = gobjCommDB.mcnnMate

        ' Each master object also gets the common object itself, so they share the message and
        ' settings source this form uses.
        gobjTenpo.mobjcommDB = gobjCommDB
        gobjDbnri.mobjcommDB = gobjCommDB
        gobjBunri.mobjcommDB = gobjCommDB
        gobjBumon.mobjcommDB = gobjCommDB
        gobjTanto.mobjcommDB = gobjCommDB
        gobjSiire.mobjcommDB = gobjCommDB
        gobjMaker.mobjcommDB = gobjCommDB
        gobjRegmf.mobjcommDB = gobjCommDB
        gobjSystm.mobjcommDB = gobjCommDB
        gobjSyohn.mobjcommDB = gobjCommDB
        gobjKmf.mobjcommDB = gobjCommDB
        gobjClass.mobjcommDB = gobjCommDB
        gobjSNAME.mobjcommDB = gobjCommDB

        gFrmプリント範囲.gobjCommDB = gobjCommDB
        ' Fills mintSYSDATE and mintSYSDATE_Time, which are then kept as the start date and time
        ' of this run.
        gobjCommDB.pfcGetSysdate()
        gintSTART_Date = gobjCommDB.mintSYSDATE
        gintSTART_Time = gobjCommDB.mintSYSDATE_Time

        '引数
        gintIni会社 = gobjCommDB.Xml初期設定.Xml会社
        gintIni店舗 = gobjCommDB.Xml初期設定.Xml店舗
        gstrIni名称 = gobjCommDB.Xml初期設定.Xml名称
        gintIni端末 = gobjCommDB.Xml初期設定.Xml端末
        gstrIni端末名称 = gobjCommDB.Xml初期設定.Xml端末名称
        ' The operator can change in the dialog. gFrmプリント範囲_Out copies the dialog's value back
        ' into this global before closing, so FormClosed saves the latest operator.
        glngIni担当者 = gobjCommDB.Xml初期設定.Xml担当者
        gintInt複数起動 = gobjCommDB.Xml初期設定.Xml複数起動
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

        ''--
        gintIni検索 = gobjCommDB.Xml初期設定.Xml検索
        ' 99999 means all stores may be chosen. Any other value fixes processing to that one
        ' store, which changes the defaults in Shown, the store condition in sub集計明細_共通項目作成 and
        ' the store bounds in subプリント実行処理.
        gintIni処理店舗 = gobjCommDB.Xml初期設定.Xml処理店舗
        gstrIniプリンター = gobjCommDB.Xml初期設定.Xmlプリンター
        ' Week start day. sub日付範囲_Set hands it to gobj日付管理 to find the week around each stepped
        ' date.
        gintIni週開始曜日 = gobjCommDB.Xml初期設定.Xml週開始曜日
        gintIniTotalPage = gobjCommDB.Xml初期設定.XmlTotalPage

        ' The command line must be read before subXml_画面定義_Read, which splits it at the end of the
        ' item conversion.
        mstrCommand = Command()

        Call subXml_画面定義_Read()

        ' The company must be set before fncシステム_get. The fiscal start and closing day read here
        ' drive the month and fiscal-year ranges.
        gobjSystm.subシステム_Clear_All()
        gobjSystm.mudtSYSTM(0).mintKAISYA = gintIni会社
        ' Reads the company's system record into mudtSYSTM(0), using the key fields set just
        ' above.
        gobjSystm.fncシステム_get()
        gint期首 = gobjSystm.mudtSYSTM(0).mintHAJIME
        gint締日 = gobjSystm.mudtSYSTM(0).mintSIME

        ' The table schemas are built once here. Running these again on the same table would add
        ' duplicate column names, which Columns.Add rejects.
        Call subMainDataTable_Set()
        Call subTenpoDataTable_Set()

    End Sub

    ''' <summary>
    ''' With a fixed processing store the store range needs no input, so the date field gets the
    ''' selection.
    ''' </summary>
    Private Sub gFrmプリント範囲_ShownGo()

        If gintIni処理店舗 <> 99999 Then
            '個別店舗指定の場合は、店舗となるため、店舗指定は自動orフォーカス移動
            gFrmプリント範囲.gudt項目Data(C_店舗).mintToTxtFlag = 0
            gFrmプリント範囲.txt日付From.SelectAll()
        End If

    End Sub

    '*******************************************************************************
    '処 理 名 : Shown処理
    '関 数 名 : FrmMT2313_Shown
    '引    数 : sender As Object
    '           e As System.EventArgs
    '戻 り 値 : なし
    '*******************************************************************************
    Private Sub FrmMT2313_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Dim wCnt As Integer
        With gFrmプリント範囲
            ' Shown is raised only on a form's first display, so each handler is attached once per
            ' form instance.
            AddHandler gFrmプリント範囲.Frmプリント範囲_Out, AddressOf gFrmプリント範囲_Out
            AddHandler gFrmプリント範囲.Frmプリント範囲_ShownGo, AddressOf gFrmプリント範囲_ShownGo
            .mstr画面定義_File = mstr画面定義_File

            ReDim .gudtCommandData(UBound(gudtCommandData) + 1) 'チェックボックスの大きさを設定する()
            ' After this assignment the dialog and this module refer to the same array, so
            ' settings made through either side are seen by both.
            .gudtCommandData = gudtCommandData

            ReDim .gudtチェックボックス項目Data(UBound(gudtチェックボックス項目Data) + 1) 'チェックボックスの大きさを設定する()
            ' The checkbox, radio and item arrays are shared in the same way. That is why
            ' subCommand_処理 can set flags on the dialog's copy while fncCSV_Write_Head later reads
            ' captions from the module's copy.
            .gudtチェックボックス項目Data = gudtチェックボックス項目Data

            ReDim .gudtラジオボックス項目Data(UBound(gudtラジオボックス項目Data) + 1) 'チェックボックスの大きさを設定する()
            .gudtラジオボックス項目Data = gudtラジオボックス項目Data

            ReDim .gudt項目Data(UBound(gudt項目Data) + 1) '入力項目の大きさを設定する()
            .gudt項目Data = gudt項目Data

            ' Full-width spaces are removed from the title; the window title also drops half-width
            ' spaces.
            gHeaderTitle = Replace(gudt項目Data(0).mstrMemo1.TrimEnd, "　", "")
            .Text = gstrPGMID & Replace(gHeaderTitle, " ", "") 'ウィンドウタイトル
            'ヘッダーの初期設定
            .CntHP.mcntHP_Init()
            .CntHP.mcntHP_NAME(0) = gHeaderTitle
            .CntHP.mcntHP_NAME(1) = gstrName
            .CntHP.mcntHP_NAME(2) = gstrVER
            .CntHP.mcntHP_NAME(3) = "店舗番号:"
            ' The "####0" format shows at least one digit and no leading zeros, so store 7 shows
            ' as 7 and store 0 as 0.
            .CntHP.mcntHP_NAME(4) = Format(gintIni店舗, "####0")

            .CntHP.mcntHP_NAME(5) = "端末番号:"
            .CntHP.mcntHP_NAME(6) = Format(gintIni端末, "####0")
            .CntHP.mcntHP_NAME(7) = "担当者:"
            .CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "####0")
            ' A printer name from the screen definition replaces header slot 11.
            If Len(mXml画面定義.Xmlプリンター.Trim) > 0 Then
                .CntHP.mcntHP_NAME(11) = mXml画面定義.Xmlプリンター
            End If

            .CntHP.mcntHP_Disp()
            '終了中止ボタンの設定
            .CntFP.mcntFP_Init()
            ' Slot 0 is switched on together with the keys, but Fkey is copied only from slot 1
            ' upward.
            .CntFP.mcntFPintF_FUNC(0) = True
            .CntFP.mcntFPintF_FUNC(C_F終了) = True

            .CntFP.mcntFPstrL_NAME(C_F終了) = "F1"
            .CntFP.mcntFPstrB_NAME(C_F終了) = "終了"
            .CntFP.mcntFPcolBColor(C_F終了) = Color.LightCoral
            .CntFP.mcntFPcolFColor(C_F終了) = Color.Black


            ' 中止, 担当者 and 設定 start disabled in CntFP. The Fkey assignments after the copy loop
            ' still turn these keys on.
            .CntFP.mcntFPintF_FUNC(C_F中止) = False
            .CntFP.mcntFPstrL_NAME(C_F中止) = "F3"
            .CntFP.mcntFPstrB_NAME(C_F中止) = "中止"
            .CntFP.mcntFPcolBColor(C_F中止) = Color.LightPink
            .CntFP.mcntFPcolFColor(C_F中止) = Color.Red

            .CntFP.mcntFPintF_FUNC(C_F印刷) = True
            .CntFP.mcntFPstrL_NAME(C_F印刷) = "F5"
            .CntFP.mcntFPstrB_NAME(C_F印刷) = "表示"
            ' The colours of 表示, 即印字, ＰＤＦ and ＣＳＶ come from shared globals rather than fixed
            ' colours.
            .CntFP.mcntFPcolBColor(C_F印刷) = gcolB表示
            .CntFP.mcntFPcolFColor(C_F印刷) = gcolF表示

            .CntFP.mcntFPintF_FUNC(C_F即印刷) = True
            .CntFP.mcntFPstrL_NAME(C_F即印刷) = "F6"
            .CntFP.mcntFPstrB_NAME(C_F即印刷) = "即印字"
            .CntFP.mcntFPcolBColor(C_F即印刷) = gcolB即印字
            .CntFP.mcntFPcolFColor(C_F即印刷) = gcolF即印字

            .CntFP.mcntFPintF_FUNC(C_FＰＤＦ) = True
            .CntFP.mcntFPstrL_NAME(C_FＰＤＦ) = "F7"
            .CntFP.mcntFPstrB_NAME(C_FＰＤＦ) = "ＰＤＦ"
            .CntFP.mcntFPcolBColor(C_FＰＤＦ) = gcolBＰＤＦ
            .CntFP.mcntFPcolFColor(C_FＰＤＦ) = gcolFＰＤＦ

            .CntFP.mcntFPintF_FUNC(C_FＣＳＶ) = True
            .CntFP.mcntFPstrL_NAME(C_FＣＳＶ) = "F8"
            .CntFP.mcntFPstrB_NAME(C_FＣＳＶ) = "ＣＳＶ"
            .CntFP.mcntFPcolBColor(C_FＣＳＶ) = gcolBＣＳＶ
            .CntFP.mcntFPcolFColor(C_FＣＳＶ) = gcolFＣＳＶ

            .CntFP.mcntFPintF_FUNC(C_F担当) = False
            .CntFP.mcntFPstrL_NAME(C_F担当) = "F1 "
            .CntFP.mcntFPstrB_NAME(C_F担当) = "担当者"
            .CntFP.mcntFPcolBColor(C_F担当) = System.Drawing.Color.LightGray
            .CntFP.mcntFPcolFColor(C_F担当) = System.Drawing.Color.Black

            .CntFP.mcntFPintF_FUNC(C_F設定) = False
            .CntFP.mcntFPstrL_NAME(C_F設定) = "F5 "
            .CntFP.mcntFPstrB_NAME(C_F設定) = "設定"
            .CntFP.mcntFPcolBColor(C_F設定) = System.Drawing.Color.LightGray
            .CntFP.mcntFPcolFColor(C_F設定) = System.Drawing.Color.Black

            ' Fkey 1 to 24 copy the enabled flags set above. The eight keys below are then forced
            ' on.
            For wCnt = 1 To 24
                .Fkey(wCnt) = .CntFP.mcntFPintF_FUNC(wCnt)
            Next
            ' Throughout this form, cntsubFP_Disp is called with 1 after key setup, with 5 after a
            ' message change and with 6 after a progress change.
            .CntFP.cntsubFP_Disp(1)
            ' Starts the dialog with no cancel request pending.
            .mblnChk_Cancel = False

            ' Replaces the "####0" form with "#0" and redraws the header. For operator 42 both
            ' formats give 42.
            .CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "#0")
            .CntHP.mcntHP_Disp()

            'Fkeyのオンカウンドの数とfunctionKeyInfの数が合わない場合プログラムが落ちる
            .Fkey(C_F終了) = True
            .Fkey(C_F中止) = True
            .Fkey(C_F印刷) = True
            .Fkey(C_F即印刷) = True
            .Fkey(C_FＰＤＦ) = True
            .Fkey(C_FＣＳＶ) = True
            .Fkey(C_F担当) = True
            .Fkey(C_F設定) = True

            ' Applies the Fkey flags to the dialog's keys. It must come after every Fkey
            ' assignment above.
            .subFkey_Function()

            ' When all stores are processed, both the per-store box and the total box start
            ' ticked. With one fixed store, only the per-store box starts ticked.
            If gintIni処理店舗 = 99999 Then
                gFrmプリント範囲.gudtチェックボックス項目Data(C_チェック1).mblnchkNm1_Chk = True
                gFrmプリント範囲.gudtチェックボックス項目Data(C_チェック1).mblnchkNm2_Chk = True
            Else
                gFrmプリント範囲.gudtチェックボックス項目Data(C_チェック1).mblnchkNm1_Chk = True
                gFrmプリント範囲.gudtチェックボックス項目Data(C_チェック1).mblnchkNm2_Chk = False
            End If


            ' Ticks the first detail button and the first ratio button, which is the cost rate in
            ' the default definition. The period button is left to subCommand_処理.
            gFrmプリント範囲.gudtラジオボックス項目Data(C_ラジオ1).mblnchkNm1_Chk = True
            gFrmプリント範囲.gudtラジオボックス項目Data(C_ラジオ3).mblnchkNm1_Chk = True

            ' Command-line presets are applied before the dialog opens. The dialog is modal, and
            ' when it closes this form closes too, which runs FormClosed.
            Call subCommand_処理()
            ' ShowDialog blocks here until the dialog closes. All output work happens meanwhile
            ' through gFrmプリント範囲_Out.
            .ShowDialog()
            Me.Close()
        End With
    End Sub

    ''' <summary>
    ''' When radio group 2 is enabled, the first command-line argument picks the period option.
    ''' Values 1 to 6 select that button. A missing, non-numeric or zero value selects the third
    ''' button, and any other number selects the sixth.
    ''' </summary>
    Private Sub subCommand_処理()

        With gFrmプリント範囲

            ' The default definition gives group 2 flag 1, so this branch runs unless the
            ' definition file turns the group off.
            If .gudtラジオボックス項目Data(C_ラジオ2).mintFlag = 1 Then
                ' The value comes from the store slot gudtCommandData(1), filled from the first
                ' comma part of the command line. With no arguments it holds an empty string, and
                ' each of the three tests here then leads to button 3.
                If gudtCommandData(1).mstrConnand = Nothing Then
                    .gudtラジオボックス項目Data(C_ラジオ2).mblnchkNm3_Chk = True
                ElseIf IsNumeric(gudtCommandData(1).mstrConnand) = False Then
                    .gudtラジオボックス項目Data(C_ラジオ2).mblnchkNm3_Chk = True
                ElseIf CInt(gudtCommandData(1).mstrConnand) = 0 Then
                    .gudtラジオボックス項目Data(C_ラジオ2).mblnchkNm3_Chk = True
                Else
                    ' CInt rounds a decimal argument to even, so 2.5 becomes 2 and picks button 2.
                    ' A negative value such as -1 falls into Case Else and picks button 6.
                    Select Case CInt(gudtCommandData(1).mstrConnand)
                        Case 1 : .gudtラジオボックス項目Data(C_ラジオ2).mblnchkNm1_Chk = True
                        Case 2 : .gudtラジオボックス項目Data(C_ラジオ2).mblnchkNm2_Chk = True
                        Case 3 : .gudtラジオボックス項目Data(C_ラジオ2).mblnchkNm3_Chk = True
                        Case 4 : .gudtラジオボックス項目Data(C_ラジオ2).mblnchkNm4_Chk = True
                        Case 5 : .gudtラジオボックス項目Data(C_ラジオ2).mblnchkNm5_Chk = True
                        Case 6 : .gudtラジオボックス項目Data(C_ラジオ2).mblnchkNm6_Chk = True
                        Case Else : .gudtラジオボックス項目Data(C_ラジオ2).mblnchkNm6_Chk = True
                    End Select
                End If


            End If
        End With


    End Sub


    ''' <summary>
    ''' Standard form constructor. InitializeComponent must run before any control is used.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        'InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub
#Region "ＣＳＶ書出処理"

    ''' <summary>
    ''' Asks for a target file through pfcCSV_Write_Main, then writes the heading line, the column
    ''' titles and the data lines, in that order. Status 0 goes on. Status 1 shows message 21,
    ''' status 2 shows message 22 and any other status shows message 20, with nothing written.
    ''' </summary>
    Private Sub subＣＳＶ書出処理()

        Dim intStatus As Integer

        '-- CSV書出し
        With gobjCommDB
            ' FncGET_MSG fills mstrMsg_1. Its text is used only when the call returns True;
            ' otherwise the footer keeps its earlier text.
            If .FncGET_MSG(26, 26) = True Then
                gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
            End If
        End With

        gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

        ' Both full-width and half-width spaces are removed. With the default title, the dialog
        ' title becomes 仕入先別仕入推移表ＣＳＶ書出し. The suggested file name is 仕入先別仕入推移表_ followed by the
        ' program ID and .csv.
        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＣＳＶ書出し"
        ' Setting 1 reopens the folder last written to. That folder is remembered only after a
        ' complete write and is saved when the form closes.
        If gintIniCSV_WRITE_Last = 1 Then
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATHLast
        Else
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATH
        End If
        gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".csv"
        gobjCommDB.mstrCSV_Write_Filter = "CSVファイル(*.csv)|*.CSV"
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".CSV"

        ' Reports its result through mintCSV_Write_Status and leaves the chosen folder in
        ' mstrCSV_Write_Path, which is read back after a complete write.
        Call gobjCommDB.pfcCSV_Write_Main()

        intStatus = gobjCommDB.mintCSV_Write_Status
        ' Only status 0 goes on to write. Any other status only shows its message.
        If intStatus = 0 Then
            ' Each stage runs only if the one before returned True. Success message 27 appears
            ' only after the last data line is written.
            If fncCSV_Write_Head() = True Then
                If fncCSV_Write_Item() = True Then
                    With gobjCommDB
                        If .FncGET_MSG(27, 27) = True Then
                            gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                        End If
                    End With
                    gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                    gstrIniCSV_WRITE_PATHLast = gobjCommDB.mstrCSV_Write_Path
                End If
            End If
        ElseIf intStatus = 1 Then
            With gobjCommDB
                If .FncGET_MSG(21, 21) = True Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
            End With
        ElseIf intStatus = 2 Then
            With gobjCommDB
                If .FncGET_MSG(22, 22) = True Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
            End With
        Else
            With gobjCommDB
                If .FncGET_MSG(20, 20) = True Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
            End With
        End If

    End Sub

    Private Function fncCSV_Write_Head() As Boolean

        Dim strData As String = ""


        '見出の作成
        strData = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "(" & gstrPGMID & ")"

        ' A gint推移Type outside 1 to 4 adds no bracketed part to the heading.
        Select Case gint推移Type

            Case 1

                With gudtラジオボックス項目Data(C_ラジオ2)
                    strData = strData & "[" & .mstrchkNm1.Trim & "]"
                End With

            Case 2

                With gudtラジオボックス項目Data(C_ラジオ2)
                    strData = strData & "[" & .mstrchkNm2.Trim & "]"
                End With

            Case 3

                With gudtラジオボックス項目Data(C_ラジオ2)
                    strData = strData & "[" & .mstrchkNm3.Trim & "]"
                End With

            Case 4

                With gudtラジオボックス項目Data(C_ラジオ2)
                    strData = strData & "[" & .mstrchkNm4.Trim & "]"
                End With

        End Select

        '//見出の作成
        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, False, strData) = True Then
            If fncCSV_Write_Title() = True Then
                fncCSV_Write_Head = True
            Else
                fncCSV_Write_Head = False
            End If
        Else
            With gobjCommDB
                If .FncGET_MSG(20, 20) = True Then
                    MsgBox(.mstrMsg_1)
                End If
            End With
            fncCSV_Write_Head = False
        End If


    End Function

    ''' <summary>
    ''' Builds the second CSV line: the four header-B headings, then three headings per period from
    ''' oldest to newest. With the month type that makes 4 + 13 × 3 = 43 fields, each followed by a
    ''' comma; the fiscal-year type gives 4 + 12 × 3 = 40. Every data line has the same count.
    ''' </summary>
    Private Function fncCSV_Write_Title() As Boolean

        Dim strData As String
        Dim header_max As Integer
        Dim intI As Integer

        ' The fiscal-year type writes 12 periods (slots 11 to 0) and the others write 13 (slots 12
        ' to 0). This must stay in step with fncCSV_Write_Item, which leaves out the _12 triple
        ' for type 4.
        If gint推移Type = 4 Then
            header_max = 11
        Else
            header_max = 12
        End If

        strData = ""
        ' In the default definition, header B fields 1 to 4 are 店舗, 店舗名称, 仕入先 and 仕入先名称. They
        ' match the first four values of each data line.
        strData = strData & gudt帳票ヘッダー項目Data(C_ヘッダー2).mstrHeaderNm1 & ","
        strData = strData & gudt帳票ヘッダー項目Data(C_ヘッダー2).mstrHeaderNm2 & ","
        strData = strData & gudt帳票ヘッダー項目Data(C_ヘッダー2).mstrHeaderNm3 & ","
        strData = strData & gudt帳票ヘッダー項目Data(C_ヘッダー2).mstrHeaderNm4 & ","

        Select Case gint推移Type

            Case 1
                ' The oldest period comes first. Each period has three headings: header A items 15
                ' and 17 (数量 and 金額 in the default definition), then the chosen ratio name. These
                ' match the three values per period in every data row.
                For intI = header_max To 0 Step -1
                    ' A single-day period prints only its end date, as in 2024/05/01_数量, because
                    ' start and end are the same day.
                    strData = strData & Format(gudtDataHani(intI).intDate_E, "0000/00/00") & "_" & gudt帳票ヘッダー項目Data(C_ヘッダー1).mstrHeaderNm15 & ","
                    strData = strData & Format(gudtDataHani(intI).intDate_E, "0000/00/00") & "_" & gudt帳票ヘッダー項目Data(C_ヘッダー1).mstrHeaderNm17 & ","
                    ' The third heading of each period uses the caption of the chosen ratio button
                    ' as stored in the definition, so a cost-rate run labels it with 原価率.
                    Select Case gintRituType
                        Case 1
                            strData = strData & Format(gudtDataHani(intI).intDate_E, "0000/00/00") & "_" & gudtラジオボックス項目Data(C_ラジオ3).mstrchkNm1 & ","
                        Case 2
                            strData = strData & Format(gudtDataHani(intI).intDate_E, "0000/00/00") & "_" & gudtラジオボックス項目Data(C_ラジオ3).mstrchkNm2 & ","
                        Case 3
                            strData = strData & Format(gudtDataHani(intI).intDate_E, "0000/00/00") & "_" & gudtラジオボックス項目Data(C_ラジオ3).mstrchkNm3 & ","
                        Case 4
                            strData = strData & Format(gudtDataHani(intI).intDate_E, "0000/00/00") & "_" & gudtラジオボックス項目Data(C_ラジオ3).mstrchkNm4 & ","
                    End Select
                Next intI
            Case Else
                ' Multi-day ranges are labelled with start and end dates. For example, the integer
                ' 20240501 formats as 2024/05/01.
                For intI = header_max To 0 Step -1
                    ' A month-type example is 2024/04/01-2024/04/30_金額.
                    strData = strData & Format(gudtDataHani(intI).intDate_S, "0000/00/00") & "-" & Format(gudtDataHani(intI).intDate_E, "0000/00/00") & "_" & gudt帳票ヘッダー項目Data(C_ヘッダー1).mstrHeaderNm15 & ","
                    strData = strData & Format(gudtDataHani(intI).intDate_S, "0000/00/00") & "-" & Format(gudtDataHani(intI).intDate_E, "0000/00/00") & "_" & gudt帳票ヘッダー項目Data(C_ヘッダー1).mstrHeaderNm17 & ","
                    Select Case gintRituType
                        Case 1
                            strData = strData & Format(gudtDataHani(intI).intDate_S, "0000/00/00") & "-" & Format(gudtDataHani(intI).intDate_E, "0000/00/00") & "_" & gudtラジオボックス項目Data(C_ラジオ3).mstrchkNm1 & ","
                        Case 2
                            strData = strData & Format(gudtDataHani(intI).intDate_S, "0000/00/00") & "-" & Format(gudtDataHani(intI).intDate_E, "0000/00/00") & "_" & gudtラジオボックス項目Data(C_ラジオ3).mstrchkNm2 & ","
                        Case 3
                            strData = strData & Format(gudtDataHani(intI).intDate_S, "0000/00/00") & "-" & Format(gudtDataHani(intI).intDate_E, "0000/00/00") & "_" & gudtラジオボックス項目Data(C_ラジオ3).mstrchkNm3 & ","
                        Case 4
                            strData = strData & Format(gudtDataHani(intI).intDate_S, "0000/00/00") & "-" & Format(gudtDataHani(intI).intDate_E, "0000/00/00") & "_" & gudtラジオボックス項目Data(C_ラジオ3).mstrchkNm4 & ","
                    End Select
                Next intI
        End Select


        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strData) = True Then
            fncCSV_Write_Title = True
        Else
            With gobjCommDB
                If .FncGET_MSG(20, 20) = True Then
                    MsgBox(.mstrMsg_1)
                End If
            End With
            fncCSV_Write_Title = False
        End If


    End Function

    ''' <summary>
    ''' Writes one CSV line per gdtbMain row in table order, which subプリント実行処理 has already sorted by
    ''' store and then supplier. Each line holds store, store name, supplier and supplier name, then
    ''' quantity, amount and ratio for each period, oldest first, in step with fncCSV_Write_Title.
    ''' </summary>
    Private Function fncCSV_Write_Item() As Boolean

        Dim strData As String
        Dim intColumn As Integer
        Dim intCount As Integer
        Dim drMain As DataRow
        Dim header As String

        intColumn = gdtbMain.Columns.Count
        intCount = 0
        ' With the default header B this is 店舗, so the name column of the all-stores line reads
        ' 店舗合計.
        header = gudt帳票ヘッダー項目Data(C_ヘッダー2).mstrHeaderNm1
        ' The progress maximum is the row count, and each row moves the bar on by one.
        gFrmプリント範囲.CntFP.mcntFPintPbar(0) = gdtbMain.Rows.Count
        gFrmプリント範囲.CntFP.mcntFPintPbar(1) = intCount
        ' Returns True unless a write fails. An empty table writes nothing and returns True.
        fncCSV_Write_Item = True
        For Each drMain In gdtbMain.Rows

            intCount = intCount + 1
            gFrmプリント範囲.CntFP.mcntFPintPbar(1) = intCount
            gFrmプリント範囲.CntFP.cntsubFP_Disp(6)

            strData = ""
            ' Store 99999 is the all-stores row. The store column stays empty, and the name is
            ' header B's first heading followed by 合計.
            If CInt(drMain.Item("TENPO")) = 99999 Then
                strData = strData & ","
                strData = strData & header & "合計,"
            Else
                ' Store and supplier names are looked up from their numeric keys through
                ' gFnc店舗名称取得 and gFnc仕入名称取得.
                strData = strData & drMain.Item("TENPO").ToString & ","
                strData = strData & gFnc店舗名称取得(CInt(drMain.Item("TENPO"))) & ","
            End If
            strData = strData & drMain.Item("SIIRE").ToString & ","
            strData = strData & gFnc仕入名称取得(CInt(drMain.Item("SIIRE"))) & ","

            ' The _12 triple exists only for the 13-period types, in step with header_max in
            ' fncCSV_Write_Title.
            If gint推移Type <> 4 Then
                '基本の場合金額も入れなければならないため
                strData = strData & drMain.Item("KOSU_12").ToString & ","
                ' Decimal values written with ToString carry no group separators, so no extra
                ' commas enter the line.
                strData = strData & drMain.Item("DKEI_12").ToString & ","
                ' A zero amount or a zero base prints 0 with no decimals instead of dividing.
                ' Otherwise the ratio is DKEI / YOSAN * 100 to two decimals; for example, 80000 /
                ' 100000 gives 80.00. Type 9999 divides the other way round.
                If CDec(drMain.Item("DKEI_12")) = 0 Or CDec(drMain.Item("YOSAN_12")) = 0 Then
                    strData = strData & Format(0, "###0") & ","
                Else
                    If gintRituType = 9999 Then
                        strData = strData & Format(CDec(drMain.Item("YOSAN_12")) / CDec(drMain.Item("DKEI_12")) * 100, "###0.00") & ","
                    Else
                        strData = strData & Format(CDec(drMain.Item("DKEI_12")) / CDec(drMain.Item("YOSAN_12")) * 100, "###0.00") & ","
                    End If
                End If
            End If
            ' The blocks from here repeat the same three fields for periods 11 down to 1, then for
            ' the unsuffixed base period. The base period is therefore the last triple on the
            ' line.
            strData = strData & drMain.Item("KOSU_11").ToString & ","
            strData = strData & drMain.Item("DKEI_11").ToString & ","
            ' Or evaluates both sides, so both columns are converted before the test, even when
            ' the first is already zero.
            If CDec(drMain.Item("DKEI_11")) = 0 Or CDec(drMain.Item("YOSAN_11")) = 0 Then
                strData = strData & Format(0, "###0") & ","
            Else
                If gintRituType = 9999 Then
                    ' With ratio type 9999 the base is divided by the amount. For example, YOSAN
                    ' 100000 over DKEI 80000 gives 125.00.
                    strData = strData & Format(CDec(drMain.Item("YOSAN_11")) / CDec(drMain.Item("DKEI_11")) * 100, "###0.00") & ","
                Else
                    strData = strData & Format(CDec(drMain.Item("DKEI_11")) / CDec(drMain.Item("YOSAN_11")) * 100, "###0.00") & ","
                End If
            End If
            strData = strData & drMain.Item("KOSU_10").ToString & ","
            strData = strData & drMain.Item("DKEI_10").ToString & ","
            If CDec(drMain.Item("DKEI_10")) = 0 Or CDec(drMain.Item("YOSAN_10")) = 0 Then
                strData = strData & Format(0, "###0") & ","
            Else
                If gintRituType = 9999 Then
                    strData = strData & Format(CDec(drMain.Item("YOSAN_10")) / CDec(drMain.Item("DKEI_10")) * 100, "###0.00") & ","
                Else
                    strData = strData & Format(CDec(drMain.Item("DKEI_10")) / CDec(drMain.Item("YOSAN_10")) * 100, "###0.00") & ","
                End If
            End If
            strData = strData & drMain.Item("KOSU_9").ToString & ","
            strData = strData & drMain.Item("DKEI_9").ToString & ","
            If CDec(drMain.Item("DKEI_9")) = 0 Or CDec(drMain.Item("YOSAN_9")) = 0 Then
                strData = strData & Format(0, "###0") & ","
            Else
                If gintRituType = 9999 Then
                    strData = strData & Format(CDec(drMain.Item("YOSAN_9")) / CDec(drMain.Item("DKEI_9")) * 100, "###0.00") & ","
                Else
                    strData = strData & Format(CDec(drMain.Item("DKEI_9")) / CDec(drMain.Item("YOSAN_9")) * 100, "###0.00") & ","
                End If
            End If
            strData = strData & drMain.Item("KOSU_8").ToString & ","
            strData = strData & drMain.Item("DKEI_8").ToString & ","
            ' In a cost-rate run YOSAN holds the cost side. For example, DKEI_8 of 45000 against
            ' YOSAN_8 of 60000 prints 75.00.
            If CDec(drMain.Item("DKEI_8")) = 0 Or CDec(drMain.Item("YOSAN_8")) = 0 Then
                strData = strData & Format(0, "###0") & ","
            Else
                If gintRituType = 9999 Then
                    strData = strData & Format(CDec(drMain.Item("YOSAN_8")) / CDec(drMain.Item("DKEI_8")) * 100, "###0.00") & ","
                Else
                    strData = strData & Format(CDec(drMain.Item("DKEI_8")) / CDec(drMain.Item("YOSAN_8")) * 100, "###0.00") & ","
                End If
            End If
            strData = strData & drMain.Item("KOSU_7").ToString & ","
            strData = strData & drMain.Item("DKEI_7").ToString & ","
            If CDec(drMain.Item("DKEI_7")) = 0 Or CDec(drMain.Item("YOSAN_7")) = 0 Then
                strData = strData & Format(0, "###0") & ","
            Else
                If gintRituType = 9999 Then
                    strData = strData & Format(CDec(drMain.Item("YOSAN_7")) / CDec(drMain.Item("DKEI_7")) * 100, "###0.00") & ","
                Else
                    strData = strData & Format(CDec(drMain.Item("DKEI_7")) / CDec(drMain.Item("YOSAN_7")) * 100, "###0.00") & ","
                End If
            End If
            strData = strData & drMain.Item("KOSU_6").ToString & ","
            strData = strData & drMain.Item("DKEI_6").ToString & ","
            If CDec(drMain.Item("DKEI_6")) = 0 Or CDec(drMain.Item("YOSAN_6")) = 0 Then
                strData = strData & Format(0, "###0") & ","
            Else
                If gintRituType = 9999 Then
                    strData = strData & Format(CDec(drMain.Item("YOSAN_6")) / CDec(drMain.Item("DKEI_6")) * 100, "###0.00") & ","
                Else
                    strData = strData & Format(CDec(drMain.Item("DKEI_6")) / CDec(drMain.Item("YOSAN_6")) * 100, "###0.00") & ","
                End If
            End If
            strData = strData & drMain.Item("KOSU_5").ToString & ","
            strData = strData & drMain.Item("DKEI_5").ToString & ","
            If CDec(drMain.Item("DKEI_5")) = 0 Or CDec(drMain.Item("YOSAN_5")) = 0 Then
                strData = strData & Format(0, "###0") & ","
            Else
                If gintRituType = 9999 Then
                    strData = strData & Format(CDec(drMain.Item("YOSAN_5")) / CDec(drMain.Item("DKEI_5")) * 100, "###0.00") & ","
                Else
                    strData = strData & Format(CDec(drMain.Item("DKEI_5")) / CDec(drMain.Item("YOSAN_5")) * 100, "###0.00") & ","
                End If
            End If
            strData = strData & drMain.Item("KOSU_4").ToString & ","
            strData = strData & drMain.Item("DKEI_4").ToString & ","
            If CDec(drMain.Item("DKEI_4")) = 0 Or CDec(drMain.Item("YOSAN_4")) = 0 Then
                strData = strData & Format(0, "###0") & ","
            Else
                If gintRituType = 9999 Then
                    strData = strData & Format(CDec(drMain.Item("YOSAN_4")) / CDec(drMain.Item("DKEI_4")) * 100, "###0.00") & ","
                Else
                    strData = strData & Format(CDec(drMain.Item("DKEI_4")) / CDec(drMain.Item("YOSAN_4")) * 100, "###0.00") & ","
                End If
            End If
            strData = strData & drMain.Item("KOSU_3").ToString & ","
            strData = strData & drMain.Item("DKEI_3").ToString & ","
            If CDec(drMain.Item("DKEI_3")) = 0 Or CDec(drMain.Item("YOSAN_3")) = 0 Then
                strData = strData & Format(0, "###0") & ","
            Else
                If gintRituType = 9999 Then
                    strData = strData & Format(CDec(drMain.Item("YOSAN_3")) / CDec(drMain.Item("DKEI_3")) * 100, "###0.00") & ","
                Else
                    strData = strData & Format(CDec(drMain.Item("DKEI_3")) / CDec(drMain.Item("YOSAN_3")) * 100, "###0.00") & ","
                End If
            End If
            strData = strData & drMain.Item("KOSU_2").ToString & ","
            strData = strData & drMain.Item("DKEI_2").ToString & ","
            If CDec(drMain.Item("DKEI_2")) = 0 Or CDec(drMain.Item("YOSAN_2")) = 0 Then
                strData = strData & Format(0, "###0") & ","
            Else
                If gintRituType = 9999 Then
                    strData = strData & Format(CDec(drMain.Item("YOSAN_2")) / CDec(drMain.Item("DKEI_2")) * 100, "###0.00") & ","
                Else
                    strData = strData & Format(CDec(drMain.Item("DKEI_2")) / CDec(drMain.Item("YOSAN_2")) * 100, "###0.00") & ","
                End If
            End If
            strData = strData & drMain.Item("KOSU_1").ToString & ","
            strData = strData & drMain.Item("DKEI_1").ToString & ","
            If CDec(drMain.Item("DKEI_1")) = 0 Or CDec(drMain.Item("YOSAN_1")) = 0 Then
                strData = strData & Format(0, "###0") & ","
            Else
                If gintRituType = 9999 Then
                    strData = strData & Format(CDec(drMain.Item("YOSAN_1")) / CDec(drMain.Item("DKEI_1")) * 100, "###0.00") & ","
                Else
                    strData = strData & Format(CDec(drMain.Item("DKEI_1")) / CDec(drMain.Item("YOSAN_1")) * 100, "###0.00") & ","
                End If
            End If
            ' The base-period triple reads the unsuffixed columns, which subMain_Update fills for
            ' type 0.
            strData = strData & drMain.Item("KOSU").ToString & ","
            strData = strData & drMain.Item("DKEI").ToString & ","
            If CDec(drMain.Item("DKEI")) = 0 Or CDec(drMain.Item("YOSAN")) = 0 Then
                strData = strData & Format(0, "###0") & ","
            Else
                If gintRituType = 9999 Then
                    strData = strData & Format(CDec(drMain.Item("YOSAN")) / CDec(drMain.Item("DKEI")) * 100, "###0.00") & ","
                Else
                    strData = strData & Format(CDec(drMain.Item("DKEI")) / CDec(drMain.Item("YOSAN")) * 100, "###0.00") & ","
                End If
            End If

            ' The first failed write stops the export and returns False. Lines already written are
            ' left as they are.
            If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strData) = True Then
            Else
                With gobjCommDB
                    If .FncGET_MSG(20, 20) = True Then
                        MsgBox(.mstrMsg_1)
                    End If
                End With
                fncCSV_Write_Item = False
                Exit For
            End If

        Next

    End Function

#End Region
#Region " サブルーチン群"

    ''' <summary>
    ''' Loads the screen definition, or writes and uses the defaults when the file is absent. In
    ''' both cases it then splits the definition into the shared item, check, radio and header
    ''' arrays and the command slots.
    ''' </summary>
    Private Sub subXml_画面定義_Read()
        Dim srdXml As StreamReader

        mstrXml画面定義_File = gstrAPL_PATH & mstr画面定義_File
        If File.Exists(mstrXml画面定義_File) Then
            srdXml = New StreamReader(mstrXml画面定義_File, Shift_JIS)
            ' The definition file is read and written as Shift_JIS. Errors while splitting its
            ' fields also land in the Catch, because the conversion runs inside the Try. In that
            ' case the form closes without the item data.
            Try
                Me.mXml画面定義 = CType(serializer.Deserialize(srdXml), XmlData)
                srdXml.Close()
                Call subXml_to_項目Data()
            Catch ex As Exception
                With gobjCommDB
                    If .FncGET_MSG(90, 90) = True Then
                        MsgBox(.mstrMsg_1)
                    End If
                End With
                ' Closing a StreamReader that is already closed does nothing, so this Close does
                ' no harm when the failure came from the conversion after the first Close.
                srdXml.Close()
                Me.Close()
            End Try
        Else
            ' The defaults are first written to disk and then converted exactly as a loaded file
            ' would be.
            Call subXML_NoFile()
            Call subXml_to_項目Data()
        End If

    End Sub

    ''' <summary>
    ''' Sets every XmlData field to a built-in default and saves the result as the definition file.
    ''' </summary>
    Private Sub subXML_NoFile()

        '//モードはつけてください（ハイフン1つ）
        'タイトル
        '〃(もしくは　　　)++
        '入力項目は下記↓
        '一列目          例
        '項目名称     [ 店舗コード   　　　]
        '半角区分	    [半角]
        '半角・全体区分 [構成]デフォ半角・自(自動)　未入力は______________________
        '小数点区分　   [有無]________________________________________________________
        '英数区分　     [英字] デフォ英数字・数字　未入力_____________________________
        'Key		      [キー]________________________________________________________
        '表示位置　     [Ｘ位置]______________________________________________________
        '表示位置　     [Ｙ位置]______________________________________________________
        'Ｔabstop　     [0] 0を入力しておけば自動で抜けない限り動作する___________________________
        '時刻区分　     [有無]　　 判断　　　時：分　　6桁or4桁　yyyyMMdd　8桁_____________
        'メッセージ有無 [有無] 　　日付　　　[区分]yyyyMMdd　__________________________________
        'メッセージ         　　　 その他　　　_____________________________________________________
        '日付初期値     [99999999]____________________________________________________
        'コピーF        [有無]
        'ToTxtFlag      [有無]


        mXml画面定義.Xml名称 = "Dummy,Name           ,Flag,Key,PosX,PosY,Inde,Tabs,Home,Order,Note,NoteContents          ,ToTxtFlag,InitFrom,     InitTo       ,NnsMaxByte,CopyFlag,Memo1                                                      ,Meno2             ,"

        'タイトル
        mXml画面定義.Xmlタイトル = "Dummy,           ,0000,000,0000,0000,0000,0000,0999,00000,0000,                      ,000000000,0000000000000,0000000000000,0000000000,00000000,仕入先別仕入推移表                                            ,                  ,"

        '項目
        mXml画面定義.Xml店舗 = "Dummy,店舗コード*:   ,0001,003,0220,0124,0001,0001,0003,00001,0000,店舗                  ,000000001,0000000000000,0000000099999,0000000005,00000001,店舗を設定してください。　０－９９９９９                   ,                  ,"
        ' Item strings follow the Xml名称 order: Name, Flag, Key, PosX, PosY, Index, TabStop, Home,
        ' Order, NoteFlag, NoteContents, ToTxtFlag, InitFrom, InitTo, NnsMaxByte, CopyFlag, Memo1
        ' and Meno2. The year-month Flag is 0000, so this item adds no query condition.
        mXml画面定義.Xml年月 = "Dummy,基準年月*:     ,0000,000,0220,0176,0000,0000,0900,00000,0002,年月                  ,000000001,0000000000000,0000000999999,0000000008,00000000,年月を設定してください。                                   ,                  ,"
        ' The date item's Flag is 1, but its range reaches the query through the per-period loop
        ' in subプリント実行処理, not through an item check in sub集計明細_共通項目作成.
        mXml画面定義.Xml日付 = "Dummy,基準日付*:     ,0001,001,0220,0202,0002,0001,0900,00000,0002,日付                  ,000000000,0000000000000,0000099999999,0000000010,00000000,日付を設定してください。                                   ,                  ,"
        ' 大分類, 分類 and 部門 have Flag 0 in these defaults, so their From/To checks in sub集計明細_共通項目作成
        ' are skipped unless the file sets Flag 1.
        mXml画面定義.Xml大分類 = "Dummy,大分類*:     ,0000,004,0220,0234,0000,0000,0007,00000,0000,大分類                ,000000001,0000000000000,0000000009999,0000000004,00000001,大分類を設定してください。　０－９９９９                   ,                  ,"
        mXml画面定義.Xml分類 = "Dummy,分類*:         ,0000,005,0220,0286,0000,0000,0006,00000,0000,分類                  ,000000001,0000000000000,0000000009999,0000000004,00000001,分類を設定してください。　０－９９９９                     ,                  ,"
        mXml画面定義.Xml部門 = "Dummy,部門*:         ,0000,006,0220,0336,0000,0000,0005,00001,0000,部門                  ,000000001,0000000000000,0000000009999,0000000004,00000001,部門を設定してください。　０－９９９９                     ,                  ,"

        ' Supplier Flag is 1, and InitTo is 999999, the upper end that sub集計明細_共通項目作成 treats as
        ' open for suppliers. The store line's InitTo of 99999 matches its own open end in the
        ' same way.
        mXml画面定義.Xml仕入先 = "Dummy,仕入先*:     ,0001,007,0220,0234,0003,0001,0008,00001,0000,仕入先                ,000000001,0000000000000,0000000999999,0000000006,00000001,仕入先を設定してください。　０－９９９９９９               ,                  ,"
        ' The メーカー InitTo of 999999999 matches its open upper end in sub集計明細_共通項目作成. Flag 0 keeps
        ' the item out of the query by default.
        mXml画面定義.Xmlメーカー = "Dummy,メーカー*: ,0000,008,0220,0442,0000,0000,0009,00001,0000,メーカー              ,000000001,0000000000000,0000999999999,0000000009,00000001,メーカーを設定してください。　０－９９９９９９９９９       ,                  ,"
        mXml画面定義.Xml商品 = "Dummy,商品*:         ,0000,010,0220,0498,0000,0000,0101,00001,0000,商品　　              ,000000001,0000000000000,0999999999999,0000000013,00000001,商品を設定してください。　０－９９９９９９９９９           ,                  ,"
        mXml画面定義.Xml得意先 = "Dummy,得意先*:     ,0000,012,0220,0554,0000,0000,0022,00001,0000,得意先　              ,000000001,0000000000000,0999999999999,0000000013,00000001,得意先を設定してください。　０－９９９９９９９９９         ,                  ,"
        mXml画面定義.Xml担当者 = "Dummy,担当者*:   　,0000,011,0220,0234,0000,0000,0014,00001,0000,担当者　　            ,000000001,0000000000000,0000000099999,0000000005,00000001,担当者を設定してください。　０－９９９９９９９９９         ,                  ,"
        mXml画面定義.Xmlクラス = "Dummy,クラス*:   　,0000,009,0220,0498,0000,0000,0023,00001,0000,クラス　　            ,000000001,0000000000000,0000000009999,0000000004,00000001,クラスを設定してください。　０－９９９９                   ,                  ,"

        mXml画面定義.Xml委託 = "Dummy,委託   :     　,0000,019,0220,0554,0000,0000,0999,00001,0000,委託　　　            ,000000001,0000000000000,0000000000009,0000000001,00000001,委託を設定してください。　０－９  　　               　　　,                  ,"
        mXml画面定義.Xmlレポート = "Dummy,レポート : ,0000,015,0220,0582,0000,0000,0999,00001,0000,レポート　            ,000000001,0000000000000,0000000009999,0000000004,00000001,レポート番号を設定してください。　０－９９９９  　　       ,                  ,"
        mXml画面定義.Xmlレジ = "Dummy,レジ番号 :     ,0000,020,0220,0480,0000,0000,0999,00001,0000,レジ番号　            ,000000001,0000000000000,0000000009999,0000000004,00000001,レジ番号を設定してください。　０－９９９９  　　      　　 ,                  ,"

        ' Box 1 (個別店舗) and box 2 (店舗合計) have flag 1 and the remaining four boxes have flag 0.
        ' Fields 8 and 9 place box 1 at X 152, Y 24.
        mXml画面定義.Xmlチェック1 = "Dummy,1,プリント店舗,220,410,590,062,1,152,024,個別店舗,1,388,024,店舗合計,0,588,024,box3    ,0,788,024,box4    ,0,588,024,box5    ,0,588,024,box6    ,"
        ' The second check group has group flag 0.
        mXml画面定義.Xmlチェック2 = "Dummy,0,プリント店舗,222,400,590,062,1,152,024,個別店舗,1,388,024,店舗合計,0,588,024,box3    ,0,788,024,box4    ,0,588,024,box5    ,0,588,024,box6    ,"

        ' The leading full-width space sits in the Dummy field at index 0, which no converter
        ' reads, so it shifts no value.
        mXml画面定義.Xmlラジオ1 = "　Dummy,0,プリント明細,220,480,590,062,1,152,024,部門別  ,1,388,024,分類別  ,0,588,024,box3    ,0,788,024,box4    ,0,588,024,box5    ,0,588,024,box6    ,"

        ' Buttons 1 to 4 become gint推移Type 1 to 4: day, week, month and fiscal year. Buttons 5 and
        ' 6 have flag 0.
        mXml画面定義.Xmlラジオ2 = "　Dummy,1,期間指定    ,010,114,200,200,1,040,040,前１２日,1,040,080,前１２週,1,040,120,前１２月,1,040,160,本年度　,0,060,200,年　次  ,0,060,240,期間指定,"
        ' Buttons 1 to 4 become gintRituType 1 to 4: cost rate, year-on-year, share and budget.
        mXml画面定義.Xmlラジオ3 = "　Dummy,1,タイプ指定  ,010,336,200,205,1,040,040,原価率  ,1,040,080,昨年比  ,1,040,120,構成比  ,1,040,160,予算比  ,0,060,200,年　次  ,0,060,240,期間指定,"

        ' In header A, fields 1 to 12 and 13 are period labels, and fields 15 and 17 are the
        ' quantity and amount headings used in the CSV title.
        mXml画面定義.Xml帳票ヘッダーA = "Dummy,月,月,月,月,月,月,月,月,月,月,月,月,当月,部門,数量,部門名称,金額,原価率,昨年比,構成比,予算比,,,,,,,,,,,"
        ' Header B gives the four leading CSV column names and the first word of the all-stores
        ' name.
        mXml画面定義.Xml帳票ヘッダーB = "Dummy,店舗,店舗名称,仕入先,仕入先名称,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーC = "Dummy,部門名称,金額　,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーD = "Dummy,        ,達成率,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"

        'プリンタ名称
        mXml画面定義.Xmlプリンター = ""

        ' This runs only when the file is missing, so the defaults are saved once and read from
        ' the file from then on.
        Dim wrt As New StreamWriter(mstrXml画面定義_File, False, Shift_JIS)
        ' Writes mXml画面定義 as XML through the shared serializer.
        Me.serializer.Serialize(wrt, Me.mXml画面定義)
        wrt.Close()

    End Sub

    ''' <summary>
    ''' Splits each definition string on commas and passes the parts to the converter for its type,
    ''' with the C_ constants as slots. Every string ends with a comma, so Split yields one extra
    ''' empty element, which the converters never index. A value that cannot convert to its field's
    ''' type throws during this step.
    ''' </summary>
    Private Sub subXml_to_項目Data()
        Dim wstrDataArry() As String


        '**************************************
        'タイトル
        gudt項目Data(0).mintHome = C_レポート

        'タイトル
        wstrDataArry = Split(mXml画面定義.Xmlタイトル, ",")
        Call sub各項目定義変換処理(wstrDataArry, 0)

        '店舗
        wstrDataArry = Split(mXml画面定義.Xml店舗, ",")
        Call sub各項目定義変換処理(wstrDataArry, C_店舗)

        '年月
        wstrDataArry = Split(mXml画面定義.Xml年月, ",")
        Call sub各項目定義変換処理(wstrDataArry, C_年月)

        '日付
        wstrDataArry = Split(mXml画面定義.Xml日付, ",")
        Call sub各項目定義変換処理(wstrDataArry, C_日付)

        '大分類
        wstrDataArry = Split(mXml画面定義.Xml大分類, ",")
        Call sub各項目定義変換処理(wstrDataArry, C_大分)

        '分類
        wstrDataArry = Split(mXml画面定義.Xml分類, ",")
        Call sub各項目定義変換処理(wstrDataArry, C_分類)

        '部門
        wstrDataArry = Split(mXml画面定義.Xml部門, ",")
        Call sub各項目定義変換処理(wstrDataArry, C_部門)

        '仕入先
        wstrDataArry = Split(mXml画面定義.Xml仕入先, ",")
        Call sub各項目定義変換処理(wstrDataArry, C_仕入先)

        'メーカー
        wstrDataArry = Split(mXml画面定義.Xmlメーカー, ",")
        Call sub各項目定義変換処理(wstrDataArry, C_メーカー)

        '商品
        wstrDataArry = Split(mXml画面定義.Xml商品, ",")
        Call sub各項目定義変換処理(wstrDataArry, C_商品)

        '得意先
        wstrDataArry = Split(mXml画面定義.Xml得意先, ",")
        Call sub各項目定義変換処理(wstrDataArry, C_得意先)

        '担当者
        wstrDataArry = Split(mXml画面定義.Xml担当者, ",")
        Call sub各項目定義変換処理(wstrDataArry, C_担当者)

        'クラス
        wstrDataArry = Split(mXml画面定義.Xmlクラス, ",")
        Call sub各項目定義変換処理(wstrDataArry, C_クラス)

        '委託
        wstrDataArry = Split(mXml画面定義.Xml委託, ",")
        Call sub各項目定義変換処理(wstrDataArry, C_委託)

        'レポート
        wstrDataArry = Split(mXml画面定義.Xmlレポート, ",")
        Call sub各項目定義変換処理(wstrDataArry, C_レポート)

        'レジ
        wstrDataArry = Split(mXml画面定義.Xmlレジ, ",")
        Call sub各項目定義変換処理(wstrDataArry, C_レジ)
        '---------------------------------------
        'チェックボックス
        '---------------------------------------

        'チェック1
        wstrDataArry = Split(mXml画面定義.Xmlチェック1, ",")
        Call subチェックボックス定義変換処理(wstrDataArry, C_チェック1)

        'チェック2
        wstrDataArry = Split(mXml画面定義.Xmlチェック2, ",")
        Call subチェックボックス定義変換処理(wstrDataArry, C_チェック2)

        '---------------------------------------
        'ラジオボックス
        '---------------------------------------

        'ラジオ1
        wstrDataArry = Split(mXml画面定義.Xmlラジオ1, ",")
        Call subラジオボックス定義変換処理(wstrDataArry, C_ラジオ1)

        'ラジオ2
        wstrDataArry = Split(mXml画面定義.Xmlラジオ2, ",")
        Call subラジオボックス定義変換処理(wstrDataArry, C_ラジオ2)

        'ラジオ3
        wstrDataArry = Split(mXml画面定義.Xmlラジオ3, ",")
        Call subラジオボックス定義変換処理(wstrDataArry, C_ラジオ3)


        'ヘッダーA
        wstrDataArry = Split(mXml画面定義.Xml帳票ヘッダーA, ",")
        Call sub帳票ヘッダー項目定義変換処理(wstrDataArry, C_ヘッダー1)

        'ヘッダーB
        wstrDataArry = Split(mXml画面定義.Xml帳票ヘッダーB, ",")
        Call sub帳票ヘッダー項目定義変換処理(wstrDataArry, C_ヘッダー2)

        'ヘッダーC
        wstrDataArry = Split(mXml画面定義.Xml帳票ヘッダーC, ",")
        Call sub帳票ヘッダー項目定義変換処理(wstrDataArry, C_ヘッダー3)

        'ヘッダーD
        wstrDataArry = Split(mXml画面定義.Xml帳票ヘッダーD, ",")
        Call sub帳票ヘッダー項目定義変換処理(wstrDataArry, C_ヘッダー4)

        'プリンター
        gstrPrinterNm = mXml画面定義.Xmlプリンター

        'コマンドライン引数
        wstrDataArry = Split(mstrCommand, ",")
        Call subＣｏｍｍａｎｄ項目定義変換処理(wstrDataArry)

    End Sub

    ''' <summary>
    ''' Only the first five comma-separated arguments are used: store, year-month, date, 大分類 and 分類.
    ''' Extra arguments are ignored, and missing ones leave their slots unchanged.
    ''' </summary>
    Private Sub subＣｏｍｍａｎｄ項目定義変換処理(ByVal strData() As String)
        Dim intI As Integer


        ' GetUpperBound(0) is one less than the part count. An empty command line, which Split
        ' turns into one empty part, therefore still runs the loop once and stores an empty string
        ' in the store slot.
        For intI = 0 To strData.GetUpperBound(0)
            Select Case intI

                Case 0
                    '０から始まる　第１引数
                    gudtCommandData(C_店舗).mstrConnand = strData(0)
                Case 1
                    '０から始まる　第２引数
                    gudtCommandData(C_年月).mstrConnand = strData(1)
                Case 2
                    gudtCommandData(C_日付).mstrConnand = strData(2)
                Case 3
                    gudtCommandData(C_大分).mstrConnand = strData(3)
                Case 4
                    gudtCommandData(C_分類).mstrConnand = strData(4)

            End Select

        Next

    End Sub

    '-- ヘッダー項目定義
    '	    ヘッダー1	    ヘッダー3
    '  ヘッダー2	    「指定部門」	「最低」 構成比	「最低」 構成比	 「最低」 構成比	   当月	   　当年	  　　当月日数 離⇒要売上 累月売上 累年売上　　達成率

    Private Sub sub帳票ヘッダー項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)
        ' Each definition string begins with a Dummy field, so values start at index 1. A header
        ' string needs at least 31 fields.

        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm1 = strData(1)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm2 = strData(2)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm3 = strData(3)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm4 = strData(4)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm5 = strData(5)

        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm6 = strData(6)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm7 = strData(7)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm8 = strData(8)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm9 = strData(9)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm10 = strData(10)

        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm11 = strData(11)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm12 = strData(12)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm13 = strData(13)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm14 = strData(14)
        ' The CSV code in this form reads Nm15 and Nm17 of header A and Nm1 to Nm4 of header B.
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm15 = strData(15)

        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm16 = strData(16)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm17 = strData(17)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm18 = strData(18)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm19 = strData(19)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm20 = strData(20)

        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm21 = strData(21)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm22 = strData(22)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm23 = strData(23)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm24 = strData(24)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm25 = strData(25)

        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm26 = strData(26)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm27 = strData(27)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm28 = strData(28)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm29 = strData(29)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm30 = strData(30)

    End Sub


    ''' <summary>
    ''' Layout: 1 is the flag, 2 the group caption and 3 to 6 the position and size. From index 7
    ''' come six boxes of four fields each: flag, X, Y and caption. At least 31 fields are needed.
    ''' </summary>
    Private Sub subチェックボックス定義変換処理(ByVal strData() As String, ByVal intI As Integer)

        ' Numeric and flag fields take strings by implicit conversion, so "0220" becomes 220 and a
        ' flag of "1" becomes True. For a definition read from the file, a non-numeric text in one
        ' of these fields ends in the Catch of subXml_画面定義_Read.
        gudtチェックボックス項目Data(intI).mintFlag = strData(1)
        gudtチェックボックス項目Data(intI).mstrGbxNm = strData(2)
        gudtチェックボックス項目Data(intI).mintLocationX = strData(3)
        gudtチェックボックス項目Data(intI).mintLocationY = strData(4)
        gudtチェックボックス項目Data(intI).mintSizeWidth = strData(5)
        gudtチェックボックス項目Data(intI).mintSizeHeight = strData(6)

        gudtチェックボックス項目Data(intI).mblnchkNm1Flag = strData(7)
        gudtチェックボックス項目Data(intI).mintchkNm1_X = strData(8)
        gudtチェックボックス項目Data(intI).mintchkNm1_Y = strData(9)
        ' Captions keep their padding, such as 部門別 followed by two spaces. fncCSV_Write_Head trims
        ' the period caption before using it.
        gudtチェックボックス項目Data(intI).mstrchkNm1 = strData(10)

        gudtチェックボックス項目Data(intI).mblnchkNm2Flag = strData(11)
        gudtチェックボックス項目Data(intI).mintchkNm2_X = strData(12)
        gudtチェックボックス項目Data(intI).mintchkNm2_Y = strData(13)
        gudtチェックボックス項目Data(intI).mstrchkNm2 = strData(14)

        gudtチェックボックス項目Data(intI).mblnchkNm3Flag = strData(15)
        gudtチェックボックス項目Data(intI).mintchkNm3_X = strData(16)
        gudtチェックボックス項目Data(intI).mintchkNm3_Y = strData(17)
        gudtチェックボックス項目Data(intI).mstrchkNm3 = strData(18)

        gudtチェックボックス項目Data(intI).mblnchkNm4Flag = strData(19)
        gudtチェックボックス項目Data(intI).mintchkNm4_X = strData(20)
        gudtチェックボックス項目Data(intI).mintchkNm4_Y = strData(21)
        gudtチェックボックス項目Data(intI).mstrchkNm4 = strData(22)

        gudtチェックボックス項目Data(intI).mblnchkNm5Flag = strData(23)
        gudtチェックボックス項目Data(intI).mintchkNm5_X = strData(24)
        gudtチェックボックス項目Data(intI).mintchkNm5_Y = strData(25)
        gudtチェックボックス項目Data(intI).mstrchkNm5 = strData(26)

        gudtチェックボックス項目Data(intI).mblnchkNm6Flag = strData(27)
        gudtチェックボックス項目Data(intI).mintchkNm6_X = strData(28)
        gudtチェックボックス項目Data(intI).mintchkNm6_Y = strData(29)
        gudtチェックボックス項目Data(intI).mstrchkNm6 = strData(30)



    End Sub

    ''' <summary>
    ''' Same layout as the checkboxes. For example, in Xmlラジオ2 index 10 is 前１２日.
    ''' </summary>
    Private Sub subラジオボックス定義変換処理(ByVal strData() As String, ByVal intI As Integer)

        gudtラジオボックス項目Data(intI).mintFlag = strData(1)
        gudtラジオボックス項目Data(intI).mstrGbxNm = strData(2)
        gudtラジオボックス項目Data(intI).mintLocationX = strData(3)
        gudtラジオボックス項目Data(intI).mintLocationY = strData(4)
        gudtラジオボックス項目Data(intI).mintSizeWidth = strData(5)
        gudtラジオボックス項目Data(intI).mintSizeHeight = strData(6)

        gudtラジオボックス項目Data(intI).mblnchkNm1Flag = strData(7)
        gudtラジオボックス項目Data(intI).mintchkNm1_X = strData(8)
        gudtラジオボックス項目Data(intI).mintchkNm1_Y = strData(9)
        ' For group 2 this is the period name that fncCSV_Write_Head puts in brackets when the day
        ' type is chosen.
        gudtラジオボックス項目Data(intI).mstrchkNm1 = strData(10)

        gudtラジオボックス項目Data(intI).mblnchkNm2Flag = strData(11)
        gudtラジオボックス項目Data(intI).mintchkNm2_X = strData(12)
        gudtラジオボックス項目Data(intI).mintchkNm2_Y = strData(13)
        gudtラジオボックス項目Data(intI).mstrchkNm2 = strData(14)

        gudtラジオボックス項目Data(intI).mblnchkNm3Flag = strData(15)
        gudtラジオボックス項目Data(intI).mintchkNm3_X = strData(16)
        gudtラジオボックス項目Data(intI).mintchkNm3_Y = strData(17)
        gudtラジオボックス項目Data(intI).mstrchkNm3 = strData(18)

        gudtラジオボックス項目Data(intI).mblnchkNm4Flag = strData(19)
        gudtラジオボックス項目Data(intI).mintchkNm4_X = strData(20)
        gudtラジオボックス項目Data(intI).mintchkNm4_Y = strData(21)
        gudtラジオボックス項目Data(intI).mstrchkNm4 = strData(22)

        gudtラジオボックス項目Data(intI).mblnchkNm5Flag = strData(23)
        gudtラジオボックス項目Data(intI).mintchkNm5_X = strData(24)
        gudtラジオボックス項目Data(intI).mintchkNm5_Y = strData(25)
        gudtラジオボックス項目Data(intI).mstrchkNm5 = strData(26)

        gudtラジオボックス項目Data(intI).mblnchkNm6Flag = strData(27)
        gudtラジオボックス項目Data(intI).mintchkNm6_X = strData(28)
        gudtラジオボックス項目Data(intI).mintchkNm6_Y = strData(29)
        gudtラジオボックス項目Data(intI).mstrchkNm6 = strData(30)


    End Sub

    ''' <summary>
    ''' The field order matches the Xml名称 line, from Name at 1 to Meno2 at 18, so each item string
    ''' needs at least 19 fields.
    ''' </summary>
    Private Sub sub各項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)

        ' For the default store line this gives Flag 1, Key 3, PosX 220, PosY 124, InitTo 99999
        ' and NnsMaxByte 5. Zero-padded texts such as 0000000099999 load as plain numbers through
        ' implicit conversion.
        gudt項目Data(intI).mstrName = strData(1)
        gudt項目Data(intI).mintFlag = strData(2)
        gudt項目Data(intI).mintKey = strData(3)
        gudt項目Data(intI).mintPosX = strData(4)
        gudt項目Data(intI).mintPosY = strData(5)
        gudt項目Data(intI).mintIndex = strData(6)
        gudt項目Data(intI).mintTabStop = strData(7)
        gudt項目Data(intI).mintHome = strData(8)
        gudt項目Data(intI).mintOrder = strData(9)
        gudt項目Data(intI).mintNoteFlag = strData(10)
        gudt項目Data(intI).mstrNoteContents = strData(11)
        gudt項目Data(intI).mintToTxtFlag = strData(12)
        gudt項目Data(intI).mlngInitFrom = strData(13)
        gudt項目Data(intI).mlngInitTo = strData(14)
        gudt項目Data(intI).mintNnsMaxByte = strData(15)
        gudt項目Data(intI).mintCopyFlag = strData(16)
        ' For slot 0, Memo1 holds the report title, which Shown trims into gHeaderTitle.
        gudt項目Data(intI).mstrMemo1 = strData(17)
        gudt項目Data(intI).mstrMemo2 = strData(18)

    End Sub


    ''' <summary>
    ''' Builds the schema of gdtbMain: the TENPO and SIIRE key, then KOSU, DKEI and YOSAN for
    ''' periods 1 to 12 and for the unsuffixed base period, 41 columns in all. Load calls it once
    ''' per form instance.
    ''' </summary>
    Private Sub subMainDataTable_Set()

        gdtbMain.Clear() 'データテーブルのクリア
        Dim colItenArray(1) As DataColumn

        ' Columns.Add returns the new column, which is kept in the primary-key array.
        colItenArray(0) = gdtbMain.Columns.Add("TENPO", GetType(Integer))
        colItenArray(1) = gdtbMain.Columns.Add("SIIRE", GetType(Integer))
        ' Every numeric column defaults to 0, so a new row can be summed with CDec straight away;
        ' a DBNull would make the conversion fail.
        gdtbMain.Columns("TENPO").DefaultValue = 0
        gdtbMain.Columns("SIIRE").DefaultValue = 0
        ' Rows.Find depends on this key. Key arrays passed to Find must list TENPO before SIIRE.
        gdtbMain.PrimaryKey = colItenArray

        ' Suffix n holds period slot n of gudtDataHani. _1 is the period just before the base
        ' period and _12 is the oldest.
        gdtbMain.Columns.Add("KOSU_1", GetType(Decimal))
        gdtbMain.Columns("KOSU_1").DefaultValue = 0
        gdtbMain.Columns.Add("DKEI_1", GetType(Decimal))
        gdtbMain.Columns("DKEI_1").DefaultValue = 0
        gdtbMain.Columns.Add("YOSAN_1", GetType(Decimal))
        gdtbMain.Columns("YOSAN_1").DefaultValue = 0

        gdtbMain.Columns.Add("KOSU_2", GetType(Decimal))
        gdtbMain.Columns("KOSU_2").DefaultValue = 0
        gdtbMain.Columns.Add("DKEI_2", GetType(Decimal))
        gdtbMain.Columns("DKEI_2").DefaultValue = 0
        gdtbMain.Columns.Add("YOSAN_2", GetType(Decimal))
        gdtbMain.Columns("YOSAN_2").DefaultValue = 0

        gdtbMain.Columns.Add("KOSU_3", GetType(Decimal))
        gdtbMain.Columns("KOSU_3").DefaultValue = 0
        gdtbMain.Columns.Add("DKEI_3", GetType(Decimal))
        gdtbMain.Columns("DKEI_3").DefaultValue = 0
        gdtbMain.Columns.Add("YOSAN_3", GetType(Decimal))
        gdtbMain.Columns("YOSAN_3").DefaultValue = 0

        gdtbMain.Columns.Add("KOSU_4", GetType(Decimal))
        gdtbMain.Columns("KOSU_4").DefaultValue = 0
        gdtbMain.Columns.Add("DKEI_4", GetType(Decimal))
        gdtbMain.Columns("DKEI_4").DefaultValue = 0
        gdtbMain.Columns.Add("YOSAN_4", GetType(Decimal))
        gdtbMain.Columns("YOSAN_4").DefaultValue = 0

        gdtbMain.Columns.Add("KOSU_5", GetType(Decimal))
        gdtbMain.Columns("KOSU_5").DefaultValue = 0
        gdtbMain.Columns.Add("DKEI_5", GetType(Decimal))
        gdtbMain.Columns("DKEI_5").DefaultValue = 0
        gdtbMain.Columns.Add("YOSAN_5", GetType(Decimal))
        gdtbMain.Columns("YOSAN_5").DefaultValue = 0

        gdtbMain.Columns.Add("KOSU_6", GetType(Decimal))
        gdtbMain.Columns("KOSU_6").DefaultValue = 0
        gdtbMain.Columns.Add("DKEI_6", GetType(Decimal))
        gdtbMain.Columns("DKEI_6").DefaultValue = 0
        gdtbMain.Columns.Add("YOSAN_6", GetType(Decimal))
        gdtbMain.Columns("YOSAN_6").DefaultValue = 0

        gdtbMain.Columns.Add("KOSU_7", GetType(Decimal))
        gdtbMain.Columns("KOSU_7").DefaultValue = 0
        gdtbMain.Columns.Add("DKEI_7", GetType(Decimal))
        gdtbMain.Columns("DKEI_7").DefaultValue = 0
        gdtbMain.Columns.Add("YOSAN_7", GetType(Decimal))
        gdtbMain.Columns("YOSAN_7").DefaultValue = 0

        gdtbMain.Columns.Add("KOSU_8", GetType(Decimal))
        gdtbMain.Columns("KOSU_8").DefaultValue = 0
        gdtbMain.Columns.Add("DKEI_8", GetType(Decimal))
        gdtbMain.Columns("DKEI_8").DefaultValue = 0
        gdtbMain.Columns.Add("YOSAN_8", GetType(Decimal))
        gdtbMain.Columns("YOSAN_8").DefaultValue = 0

        gdtbMain.Columns.Add("KOSU_9", GetType(Decimal))
        gdtbMain.Columns("KOSU_9").DefaultValue = 0
        gdtbMain.Columns.Add("DKEI_9", GetType(Decimal))
        gdtbMain.Columns("DKEI_9").DefaultValue = 0
        gdtbMain.Columns.Add("YOSAN_9", GetType(Decimal))
        gdtbMain.Columns("YOSAN_9").DefaultValue = 0

        gdtbMain.Columns.Add("KOSU_10", GetType(Decimal))
        gdtbMain.Columns("KOSU_10").DefaultValue = 0
        gdtbMain.Columns.Add("DKEI_10", GetType(Decimal))
        gdtbMain.Columns("DKEI_10").DefaultValue = 0
        gdtbMain.Columns.Add("YOSAN_10", GetType(Decimal))
        gdtbMain.Columns("YOSAN_10").DefaultValue = 0

        gdtbMain.Columns.Add("KOSU_11", GetType(Decimal))
        gdtbMain.Columns("KOSU_11").DefaultValue = 0
        gdtbMain.Columns.Add("DKEI_11", GetType(Decimal))
        gdtbMain.Columns("DKEI_11").DefaultValue = 0
        gdtbMain.Columns.Add("YOSAN_11", GetType(Decimal))
        gdtbMain.Columns("YOSAN_11").DefaultValue = 0

        gdtbMain.Columns.Add("KOSU_12", GetType(Decimal))
        gdtbMain.Columns("KOSU_12").DefaultValue = 0
        gdtbMain.Columns.Add("DKEI_12", GetType(Decimal))
        gdtbMain.Columns("DKEI_12").DefaultValue = 0
        gdtbMain.Columns.Add("YOSAN_12", GetType(Decimal))
        gdtbMain.Columns("YOSAN_12").DefaultValue = 0

        ' The unsuffixed columns hold slot 0, the period that ends on the base date.
        gdtbMain.Columns.Add("KOSU", GetType(Decimal))
        gdtbMain.Columns("KOSU").DefaultValue = 0
        gdtbMain.Columns.Add("DKEI", GetType(Decimal))
        gdtbMain.Columns("DKEI").DefaultValue = 0
        gdtbMain.Columns.Add("YOSAN", GetType(Decimal))
        gdtbMain.Columns("YOSAN").DefaultValue = 0
    End Sub

    ''' <summary>
    ''' Builds gdtbTenpo, which holds per-store DKEI totals for each of the 13 periods under the
    ''' single key TENPO. It is filled only for the share ratio.
    ''' </summary>
    Private Sub subTenpoDataTable_Set()

        gdtbTenpo.Clear() 'データテーブルのクリア
        Dim colItenArray(0) As DataColumn

        colItenArray(0) = gdtbTenpo.Columns.Add("TENPO", GetType(Integer))
        gdtbTenpo.Columns("TENPO").DefaultValue = 0
        gdtbTenpo.PrimaryKey = colItenArray

        ' TOTAL_n pairs with YOSAN_n of gdtbMain, and TOTAL with YOSAN, when
        ' subTenpo_Total_To_Main_Yosan copies the totals across.
        gdtbTenpo.Columns.Add("TOTAL_1", GetType(Decimal))
        gdtbTenpo.Columns("TOTAL_1").DefaultValue = 0
        gdtbTenpo.Columns.Add("TOTAL_2", GetType(Decimal))
        gdtbTenpo.Columns("TOTAL_2").DefaultValue = 0
        gdtbTenpo.Columns.Add("TOTAL_3", GetType(Decimal))
        gdtbTenpo.Columns("TOTAL_3").DefaultValue = 0
        gdtbTenpo.Columns.Add("TOTAL_4", GetType(Decimal))
        gdtbTenpo.Columns("TOTAL_4").DefaultValue = 0
        gdtbTenpo.Columns.Add("TOTAL_5", GetType(Decimal))
        gdtbTenpo.Columns("TOTAL_5").DefaultValue = 0
        gdtbTenpo.Columns.Add("TOTAL_6", GetType(Decimal))
        gdtbTenpo.Columns("TOTAL_6").DefaultValue = 0
        gdtbTenpo.Columns.Add("TOTAL_7", GetType(Decimal))
        gdtbTenpo.Columns("TOTAL_7").DefaultValue = 0
        gdtbTenpo.Columns.Add("TOTAL_8", GetType(Decimal))
        gdtbTenpo.Columns("TOTAL_8").DefaultValue = 0
        gdtbTenpo.Columns.Add("TOTAL_9", GetType(Decimal))
        gdtbTenpo.Columns("TOTAL_9").DefaultValue = 0
        gdtbTenpo.Columns.Add("TOTAL_10", GetType(Decimal))
        gdtbTenpo.Columns("TOTAL_10").DefaultValue = 0
        gdtbTenpo.Columns.Add("TOTAL_11", GetType(Decimal))
        gdtbTenpo.Columns("TOTAL_11").DefaultValue = 0
        gdtbTenpo.Columns.Add("TOTAL_12", GetType(Decimal))
        gdtbTenpo.Columns("TOTAL_12").DefaultValue = 0

        gdtbTenpo.Columns.Add("TOTAL", GetType(Decimal))
        gdtbTenpo.Columns("TOTAL").DefaultValue = 0

    End Sub
    ''' <summary>
    ''' intMode 1 is a current-period pass and intMode 2 is the last-year pass. Both feed
    ''' subRowData_Syori one result row at a time.
    ''' </summary>
    Private Sub subdtbData_To_dtbMain_Syori(ByVal intMode As Integer, ByVal intType As Integer)
        Dim intI As Integer

        With gFrm集計明細

            ' Copies every row of one period's result table into gdtbMain; intType is the period
            ' slot 0 to 12.
            For intI = 0 To .gudtOutTable_1.Rows.Count - 1
                Call subRowData_Syori(intMode, intType, .gudtOutTable_1.Rows(intI))
            Next

        End With


    End Sub

    ''' <summary>
    ''' Adds one aggregation result row to gdtbMain. Depending on the two store boxes, it is added
    ''' under its own store, under store 99999, or both. It also keeps the store totals needed for
    ''' the share ratio. Values reach the insert and update routines through the shared gItemData.
    ''' </summary>
    Private Sub subRowData_Syori(ByVal intMode As Integer, ByVal intType As Integer, ByVal dROW As DataRow)

        ' The two-value key matches the primary key of gdtbMain, and the one-value key matches
        ' that of gdtbTenpo.
        Dim objKey(1) As Object
        Dim objKey1(0) As Object
        Dim drMainFind As DataRow


        ' GTENPO and GSIIRE are present because each pass groups the query by store and supplier.
        gItemData.intTENPO = CInt(dROW.Item("GTENPO"))
        gItemData.intSiire = CInt(dROW.Item("GSIIRE"))

        '金額の取得
        If intMode = 1 Then
            ' Only mode 1 refreshes decKosu and decDkei; in mode 2 they keep the previous row's
            ' values. That does no harm, because mode 2 runs only for the year-on-year ratio,
            ' where subMain_Update adds only YOSAN and the store-total blocks (limited to ratio
            ' type 3) do not run.
            gItemData.decKosu = CDec(dROW.Item("SIRALL_KOSU"))
            gItemData.decDkei = CDec(dROW.Item("SIRALL_DKEI"))
            ' YOSAN is the base for the ratio printed later as DKEI / YOSAN * 100. Type 1 uses
            ' SIRALL_UKEI, giving the cost rate. Type 2 starts at 0 and is filled by the last-year
            ' pass. Type 3 is replaced by the store total at the end of the run. Type 4 uses the
            ' budget YOS_S_DKEI.
            Select Case gintRituType
                Case 1
                    gItemData.decYosan = CDec(dROW.Item("SIRALL_UKEI"))
                Case 2
                    gItemData.decYosan = 0
                Case 3
                    gItemData.decYosan = gItemData.decDkei
                Case 4
                    gItemData.decYosan = CDec(dROW.Item("YOS_S_DKEI"))
            End Select
        Else
            ' In the last-year pass, the amount for the same range one year earlier becomes the
            ' base. Example: DKEI_3 of 120000 this year against 100000 last year prints 120.00.
            gItemData.decYosan = CDec(dROW.Item("SIRALL_DKEI"))
        End If

        ' With both store boxes ticked, each result row is added twice: once under its own store
        ' and once under 99999.
        If gblnItemTenpo = True Then
            ' Example: store 3, supplier 100 with DKEI 5000 and both boxes ticked adds 5000 to row
            ' (3, 100) here and 5000 to row (99999, 100) below.
            objKey(0) = gItemData.intTENPO
            objKey(1) = gItemData.intSiire
            drMainFind = gdtbMain.Rows.Find(objKey)
            If drMainFind Is Nothing Then
                ' A missing pair is created with its amounts already added; an existing pair is
                ' added to in place.
                Call subMain_Insert(intMode, intType)
            Else
                Call subMain_Update(intMode, intType, drMainFind)
            End If
            ' Store totals of DKEI are kept only for the share ratio. They replace YOSAN after all
            ' periods are read.
            If gintRituType = 3 Then
                ' Store totals are keyed by store alone, so every supplier of a store adds into
                ' one row.
                objKey1(0) = gItemData.intTENPO
                drMainFind = gdtbTenpo.Rows.Find(objKey1)
                If drMainFind Is Nothing Then
                    Call subTenpo_Insert(intType)
                Else
                    Call subTenpo_Update(intType, drMainFind)
                End If
            End If
        End If
        If gblnAllTenpo = True Then
            ' The store number is overwritten with 99999 for the all-stores row, so the per-store
            ' block above must run first. Both blocks read the same gItemData.
            gItemData.intTENPO = 99999
            objKey(0) = gItemData.intTENPO
            objKey(1) = gItemData.intSiire
            drMainFind = gdtbMain.Rows.Find(objKey)
            If drMainFind Is Nothing Then
                Call subMain_Insert(intMode, intType)
            Else
                Call subMain_Update(intMode, intType, drMainFind)
            End If
            If gintRituType = 3 Then
                objKey1(0) = gItemData.intTENPO
                drMainFind = gdtbTenpo.Rows.Find(objKey1)
                If drMainFind Is Nothing Then
                    Call subTenpo_Insert(intType)
                Else
                    Call subTenpo_Update(intType, drMainFind)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' NewRow takes the column defaults of 0, so subMain_Update can add to every column of the new
    ''' row before the row joins the table.
    ''' </summary>
    Private Sub subMain_Insert(ByVal intMode As Integer, ByVal intType As Integer)
        Dim drMainFind As DataRow

        drMainFind = gdtbMain.NewRow
        drMainFind.Item("TENPO") = gItemData.intTENPO
        drMainFind.Item("SIIRE") = gItemData.intSiire
        ' Amounts are added before Rows.Add. The Find in subRowData_Syori keeps each (TENPO,
        ' SIIRE) pair unique, which Rows.Add would otherwise reject.
        Call subMain_Update(intMode, intType, drMainFind)

        gdtbMain.Rows.Add(drMainFind)
    End Sub

    ''' <summary>
    ''' For example, mode 1 with intType 5 adds quantity, amount and base to KOSU_5, DKEI_5 and
    ''' YOSAN_5. An intType outside 0 to 12 changes nothing.
    ''' </summary>
    Private Sub subMain_Update(ByVal intMode As Integer, ByVal intType As Integer, ByVal rowFind As DataRow)

        ' Mode 1 adds the quantity, amount and comparison base of the current run. Mode 2 is the
        ' last-year pass and adds only to YOSAN. Type 0 is the base period and goes to the
        ' unsuffixed columns, and type n goes to the _n columns, so the _12 columns hold the
        ' oldest period.
        If intMode = 1 Then
            Select Case intType
                Case 0
                    rowFind.Item("KOSU") = CDec(rowFind.Item("KOSU")) + gItemData.decKosu
                    rowFind.Item("DKEI") = CDec(rowFind.Item("DKEI")) + gItemData.decDkei
                    rowFind.Item("YOSAN") = CDec(rowFind.Item("YOSAN")) + gItemData.decYosan
                Case 1
                    rowFind.Item("KOSU_1") = CDec(rowFind.Item("KOSU_1")) + gItemData.decKosu
                    rowFind.Item("DKEI_1") = CDec(rowFind.Item("DKEI_1")) + gItemData.decDkei
                    rowFind.Item("YOSAN_1") = CDec(rowFind.Item("YOSAN_1")) + gItemData.decYosan
                Case 2
                    rowFind.Item("KOSU_2") = CDec(rowFind.Item("KOSU_2")) + gItemData.decKosu
                    rowFind.Item("DKEI_2") = CDec(rowFind.Item("DKEI_2")) + gItemData.decDkei
                    rowFind.Item("YOSAN_2") = CDec(rowFind.Item("YOSAN_2")) + gItemData.decYosan
                Case 3
                    rowFind.Item("KOSU_3") = CDec(rowFind.Item("KOSU_3")) + gItemData.decKosu
                    rowFind.Item("DKEI_3") = CDec(rowFind.Item("DKEI_3")) + gItemData.decDkei
                    rowFind.Item("YOSAN_3") = CDec(rowFind.Item("YOSAN_3")) + gItemData.decYosan
                Case 4
                    rowFind.Item("KOSU_4") = CDec(rowFind.Item("KOSU_4")) + gItemData.decKosu
                    rowFind.Item("DKEI_4") = CDec(rowFind.Item("DKEI_4")) + gItemData.decDkei
                    rowFind.Item("YOSAN_4") = CDec(rowFind.Item("YOSAN_4")) + gItemData.decYosan
                Case 5
                    rowFind.Item("KOSU_5") = CDec(rowFind.Item("KOSU_5")) + gItemData.decKosu
                    rowFind.Item("DKEI_5") = CDec(rowFind.Item("DKEI_5")) + gItemData.decDkei
                    rowFind.Item("YOSAN_5") = CDec(rowFind.Item("YOSAN_5")) + gItemData.decYosan
                Case 6
                    rowFind.Item("KOSU_6") = CDec(rowFind.Item("KOSU_6")) + gItemData.decKosu
                    rowFind.Item("DKEI_6") = CDec(rowFind.Item("DKEI_6")) + gItemData.decDkei
                    rowFind.Item("YOSAN_6") = CDec(rowFind.Item("YOSAN_6")) + gItemData.decYosan
                Case 7
                    rowFind.Item("KOSU_7") = CDec(rowFind.Item("KOSU_7")) + gItemData.decKosu
                    rowFind.Item("DKEI_7") = CDec(rowFind.Item("DKEI_7")) + gItemData.decDkei
                    rowFind.Item("YOSAN_7") = CDec(rowFind.Item("YOSAN_7")) + gItemData.decYosan
                Case 8
                    rowFind.Item("KOSU_8") = CDec(rowFind.Item("KOSU_8")) + gItemData.decKosu
                    rowFind.Item("DKEI_8") = CDec(rowFind.Item("DKEI_8")) + gItemData.decDkei
                    rowFind.Item("YOSAN_8") = CDec(rowFind.Item("YOSAN_8")) + gItemData.decYosan
                Case 9
                    rowFind.Item("KOSU_9") = CDec(rowFind.Item("KOSU_9")) + gItemData.decKosu
                    rowFind.Item("DKEI_9") = CDec(rowFind.Item("DKEI_9")) + gItemData.decDkei
                    rowFind.Item("YOSAN_9") = CDec(rowFind.Item("YOSAN_9")) + gItemData.decYosan
                Case 10
                    rowFind.Item("KOSU_10") = CDec(rowFind.Item("KOSU_10")) + gItemData.decKosu
                    rowFind.Item("DKEI_10") = CDec(rowFind.Item("DKEI_10")) + gItemData.decDkei
                    rowFind.Item("YOSAN_10") = CDec(rowFind.Item("YOSAN_10")) + gItemData.decYosan
                Case 11
                    rowFind.Item("KOSU_11") = CDec(rowFind.Item("KOSU_11")) + gItemData.decKosu
                    rowFind.Item("DKEI_11") = CDec(rowFind.Item("DKEI_11")) + gItemData.decDkei
                    rowFind.Item("YOSAN_11") = CDec(rowFind.Item("YOSAN_11")) + gItemData.decYosan
                Case 12
                    rowFind.Item("KOSU_12") = CDec(rowFind.Item("KOSU_12")) + gItemData.decKosu
                    rowFind.Item("DKEI_12") = CDec(rowFind.Item("DKEI_12")) + gItemData.decDkei
                    rowFind.Item("YOSAN_12") = CDec(rowFind.Item("YOSAN_12")) + gItemData.decYosan
            End Select
        Else
            '売⇒予
            Select Case intType
                Case 0
                    rowFind.Item("YOSAN") = CDec(rowFind.Item("YOSAN")) + gItemData.decYosan
                Case 1
                    rowFind.Item("YOSAN_1") = CDec(rowFind.Item("YOSAN_1")) + gItemData.decYosan
                Case 2
                    rowFind.Item("YOSAN_2") = CDec(rowFind.Item("YOSAN_2")) + gItemData.decYosan
                Case 3
                    rowFind.Item("YOSAN_3") = CDec(rowFind.Item("YOSAN_3")) + gItemData.decYosan
                Case 4
                    rowFind.Item("YOSAN_4") = CDec(rowFind.Item("YOSAN_4")) + gItemData.decYosan
                Case 5
                    rowFind.Item("YOSAN_5") = CDec(rowFind.Item("YOSAN_5")) + gItemData.decYosan
                Case 6
                    rowFind.Item("YOSAN_6") = CDec(rowFind.Item("YOSAN_6")) + gItemData.decYosan
                Case 7
                    rowFind.Item("YOSAN_7") = CDec(rowFind.Item("YOSAN_7")) + gItemData.decYosan
                Case 8
                    rowFind.Item("YOSAN_8") = CDec(rowFind.Item("YOSAN_8")) + gItemData.decYosan
                Case 9
                    rowFind.Item("YOSAN_9") = CDec(rowFind.Item("YOSAN_9")) + gItemData.decYosan
                Case 10
                    rowFind.Item("YOSAN_10") = CDec(rowFind.Item("YOSAN_10")) + gItemData.decYosan
                Case 11
                    rowFind.Item("YOSAN_11") = CDec(rowFind.Item("YOSAN_11")) + gItemData.decYosan
                Case 12
                    rowFind.Item("YOSAN_12") = CDec(rowFind.Item("YOSAN_12")) + gItemData.decYosan
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Follows the same pattern as subMain_Insert. The defaults of 0 let the first amount be added
    ''' before Rows.Add, and the Find in subRowData_Syori keeps TENPO unique.
    ''' </summary>
    Private Sub subTenpo_Insert(ByVal intType As Integer)

        Dim drMST As DataRow

        drMST = gdtbTenpo.NewRow
        drMST.Item("TENPO") = gItemData.intTENPO
        Call subTenpo_Update(intType, drMST)

        gdtbTenpo.Rows.Add(drMST)

    End Sub

    ''' <summary>
    ''' Adds the row's DKEI to the store's total for the same period slot. An intType outside 0 to
    ''' 12 changes nothing.
    ''' </summary>
    Private Sub subTenpo_Update(ByVal intType As Integer, ByVal rowFind As DataRow)

        Select Case intType
            Case 0
                rowFind.Item("TOTAL") = CDec(rowFind.Item("TOTAL")) + gItemData.decDkei
            Case 1
                rowFind.Item("TOTAL_1") = CDec(rowFind.Item("TOTAL_1")) + gItemData.decDkei
            Case 2
                rowFind.Item("TOTAL_2") = CDec(rowFind.Item("TOTAL_2")) + gItemData.decDkei
            Case 3
                rowFind.Item("TOTAL_3") = CDec(rowFind.Item("TOTAL_3")) + gItemData.decDkei
            Case 4
                rowFind.Item("TOTAL_4") = CDec(rowFind.Item("TOTAL_4")) + gItemData.decDkei
            Case 5
                rowFind.Item("TOTAL_5") = CDec(rowFind.Item("TOTAL_5")) + gItemData.decDkei
            Case 6
                rowFind.Item("TOTAL_6") = CDec(rowFind.Item("TOTAL_6")) + gItemData.decDkei
            Case 7
                rowFind.Item("TOTAL_7") = CDec(rowFind.Item("TOTAL_7")) + gItemData.decDkei
            Case 8
                rowFind.Item("TOTAL_8") = CDec(rowFind.Item("TOTAL_8")) + gItemData.decDkei
            Case 9
                rowFind.Item("TOTAL_9") = CDec(rowFind.Item("TOTAL_9")) + gItemData.decDkei
            Case 10
                rowFind.Item("TOTAL_10") = CDec(rowFind.Item("TOTAL_10")) + gItemData.decDkei
            Case 11
                rowFind.Item("TOTAL_11") = CDec(rowFind.Item("TOTAL_11")) + gItemData.decDkei
            Case 12
                rowFind.Item("TOTAL_12") = CDec(rowFind.Item("TOTAL_12")) + gItemData.decDkei

        End Select
    End Sub


    ''' <summary>
    ''' Handles every function key the range dialog reports. The four output keys share one path:
    ''' fnc実行条件チェック, then subプリント実行処理, then output only when mdecRec_Cnt is above zero.
    ''' </summary>
    Private Sub gFrmプリント範囲_Out(ByVal intNo As Integer)

        ' A new report form is made on each call; the branches that show it release it after
        ' ShowDialog.
        Dim frmRptPrint As New mFrmRptPrint
        Dim intPDF_Flag As Integer

        Dim frmS As FrmMT2313_設定

        With gFrmプリント範囲

            ' Each key press starts with an empty progress bar and an empty footer message.
            .CntFP.mcntFPintPbar(1) = 0
            .CntFP.cntsubFP_Disp(6)
            .CntFP.mcntFPstrMsg = ""
            .CntFP.cntsubFP_Disp(5)
            '以下は個別処理----------------

            gintRbnFlag1 = 0
            ' Records the detail option: 1 for the first button, 2 for the second, and 0 when
            ' neither is checked.
            If gFrmプリント範囲.rbn1_1.Checked = True Then
                gintRbnFlag1 = 1
            ElseIf gFrmプリント範囲.rbn1_2.Checked = True Then
                gintRbnFlag1 = 2
            End If

            Select Case intNo
                ' The settings form is modal; when it closes, the key row is redrawn.
                Case C_F設定
                    frmS = New FrmMT2313_設定
                    frmS.ShowDialog()
                    frmS = Nothing
                    .CntFP.cntsubFP_Disp(1)
                Case C_F終了
                    ' The operator chosen in the dialog is copied back so that FormClosed stores
                    ' it.
                    glngIni担当者 = .glngIni担当者
                    .Close()
                    Me.Close()

                Case C_F印刷
                    If fnc実行条件チェック() = True Then

                        Call subプリント実行処理()

                        If mdecRec_Cnt > 0 Then

                            ' gintPrintType must be set before ShowDialog: 1 for the preview (F5),
                            ' 2 for direct print (F6) and 3 for PDF (F7).
                            gintPrintType = 1

                            frmRptPrint.ShowDialog()
                            frmRptPrint = Nothing

                        End If

                    End If
                Case C_F即印刷
                    ' Direct print shows message 24 before the report form and message 25 after
                    ' it.
                    If fnc実行条件チェック() = True Then

                        Call subプリント実行処理()

                        If mdecRec_Cnt > 0 Then

                            With gobjCommDB
                                If .FncGET_MSG(24, 24) = True Then
                                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                                End If
                            End With

                            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

                            ' Refresh paints the footer at once instead of waiting for the next
                            ' paint cycle, so the message is visible before the modal report form
                            ' opens.
                            gFrmプリント範囲.CntFP.Refresh()
                            gintPrintType = 2
                            'プレビュー画面起動
                            frmRptPrint.ShowDialog()

                            frmRptPrint = Nothing

                            With gobjCommDB
                                If .FncGET_MSG(25, 25) = True Then
                                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                                End If
                            End With
                            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                            gFrmプリント範囲.CntFP.Refresh()

                        End If

                    End If

                Case C_FＰＤＦ
                    If fnc実行条件チェック() = True Then

                        Call subプリント実行処理()

                        If mdecRec_Cnt > 0 Then

                            With gobjCommDB
                                If .FncGET_MSG(28, 28) = True Then
                                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                                End If
                            End With

                            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

                            ' The PDF file and folder are chosen before the report runs; the
                            ' report form then works with gintPrintType 3.
                            intPDF_Flag = subPDFFile_Out()
                            ' Only status 0 from subPDFFile_Out continues to the report form.
                            ' Other statuses leave just the message shown by that function.
                            If intPDF_Flag = 0 Then
                                gintPrintType = 3
                                frmRptPrint.ShowDialog()
                                frmRptPrint = Nothing
                            End If
                        Else
                            'レポートに印刷するデータが無いとき
                            With gobjCommDB
                                ' With no data the footer message is cleared; subプリント実行処理 has
                                ' already shown message 15 in a message box.
                                gFrmプリント範囲.CntFP.mcntFPstrMsg = ""

                            End With
                            .CntFP.cntsubFP_Disp(5)
                        End If

                    End If

                Case C_FＣＳＶ

                    If fnc実行条件チェック() = True Then

                        Call subプリント実行処理()

                        If mdecRec_Cnt > 0 Then

                            Call subＣＳＶ書出処理()

                        Else
                            'レポートに印刷するデータが無いとき
                            .CntFP.mcntFPstrMsg = ""

                            ' Handles an empty result the same way as the PDF key.
                            .CntFP.cntsubFP_Disp(5)
                        End If
                    End If
            End Select
        End With

    End Sub

    ''' <summary>
    ''' Stops with a message when the dialog reports an input error or neither store box is ticked.
    ''' Otherwise it records the chosen period type and ratio type.
    ''' </summary>
    Private Function fnc実行条件チェック() As Boolean
        fnc実行条件チェック = True

        With gFrmプリント範囲
            ' mblnERR_On is the dialog's own input-error state. Message 17 is shown both for it
            ' and for an empty store selection.
            If .mblnERR_On = True Then
                With gobjCommDB
                    If .FncGET_MSG(17, 17) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                .CntFP.cntsubFP_Disp(5)
                fnc実行条件チェック = False
                Exit Function
            End If

            If (.chk1_1.Checked = False And .chk1_2.Checked = False) Then
                With gobjCommDB
                    If .FncGET_MSG(17, 17) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                .CntFP.cntsubFP_Disp(5)
                fnc実行条件チェック = False
                Exit Function
            End If

            ' gint推移Type selects the date stepping in sub日付範囲_Set, the heading in
            ' fncCSV_Write_Head and the period count in fncCSV_Write_Title.
            If .rbn2_1.Checked Then
                gint推移Type = 1
            ElseIf .rbn2_2.Checked Then
                gint推移Type = 2
            ElseIf .rbn2_3.Checked Then
                gint推移Type = 3
            ElseIf .rbn2_4.Checked Then
                gint推移Type = 4
            End If
            ' gintRituType decides what YOSAN holds, and whether the last-year pass and the store
            ' totals run.
            If .rbn3_1.Checked Then
                gintRituType = 1
            ElseIf .rbn3_2.Checked Then
                gintRituType = 2
            ElseIf .rbn3_3.Checked Then
                gintRituType = 3
            ElseIf .rbn3_4.Checked Then
                gintRituType = 4
            End If

        End With

    End Function

    ''' <summary>
    ''' Resets and fills the shared query parameters for one run. A From/To pair that covers the
    ''' whole range (0 up to the field maximum) is left out of the conditions. The date condition at
    ''' index 1 is filled in per period by the caller.
    ''' </summary>
    Private Sub sub集計明細_共通項目作成()

        With gFrm集計明細
            ' subPara_new resets every parameter. All conditions, groupings and get flags must
            ' therefore be set again after each call, as subプリント実行処理 does.
            Call .subPara_new()   '集計Paraの初期化

            ' Table 1 is the one read back as gudtOutTable_1 in subdtbData_To_dtbMain_Syori.
            .gintDataTableNo = 1 '第一テーブルの指定
            .gintBaraType = C_基本
            .gblnFrmDisp = True

            .gintTanaDate = 0

            ' The form stays minimized because it is opened once per period while the run goes on.
            .WindowState = FormWindowState.Minimized

            .gParaヒント(4).strHinto = " /*+ INDEX(urtzm urtzm_idx_1) */ "

            '--項目Toの設定
            If gudt項目Data(C_店舗).mintFlag = 1 Then
                If gintIni処理店舗 = 99999 Then
                    ' Example: From 0 and To 99999 add no store condition, while From 1 and To 5
                    ' limit the query to stores 1 to 5.
                    If CLng(gFrmプリント範囲.txt店舗From.Text) = 0 And CLng(gFrmプリント範囲.txt店舗To.Text) >= 99999 Then
                        .gPara基本(3).blnWhereFlag = False
                    Else
                        .gPara基本(3).blnWhereFlag = True
                        ' The text fields are converted implicitly into the Long parameter fields.
                        .gPara基本(3).lngFrom = gFrmプリント範囲.txt店舗From.Text()
                        .gPara基本(3).lngTo = gFrmプリント範囲.txt店舗To.Text()
                    End If
                Else
                    ' A fixed processing store always limits the query to that store, whatever the
                    ' input fields hold.
                    .gPara基本(3).blnWhereFlag = True

                    .gPara基本(3).lngFrom = gintIni処理店舗
                    .gPara基本(3).lngTo = gintIni処理店舗
                End If
            End If

            ' The date condition is switched on here, but its From and To are filled for each
            ' period in subプリント実行処理.
            .gPara基本(1).blnWhereFlag = True

            If gudt項目Data(C_大分).mintFlag = 1 Then
                ' The empty Then branch leaves the condition as subPara_new set it.
                If CLng(gFrmプリント範囲.txt大分類From.Text) = 0 And CLng(gFrmプリント範囲.txt大分類To.Text) >= 9999 Then

                Else
                    .gPara基本(C_大分).blnWhereFlag = True
                    .gPara基本(C_大分).lngFrom = gFrmプリント範囲.txt大分類From.Text()
                    .gPara基本(C_大分).lngTo = gFrmプリント範囲.txt大分類To.Text()

                End If
            End If
            If gudt項目Data(C_分類).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txt分類From.Text) = 0 And CLng(gFrmプリント範囲.txt分類To.Text) >= 9999 Then

                Else
                    .gPara基本(C_分類).blnWhereFlag = True
                    .gPara基本(C_分類).lngFrom = gFrmプリント範囲.txt分類From.Text()
                    .gPara基本(C_分類).lngTo = gFrmプリント範囲.txt分類To.Text()

                End If
            End If
            If gudt項目Data(C_部門).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txt部門From.Text) = 0 And CLng(gFrmプリント範囲.txt部門To.Text) >= 9999 Then
                Else
                    .gPara基本(C_部門).blnWhereFlag = True
                    .gPara基本(C_部門).lngFrom = gFrmプリント範囲.txt部門From.Text()
                    .gPara基本(C_部門).lngTo = gFrmプリント範囲.txt部門To.Text()
                End If
            End If

            If gudt項目Data(C_仕入先).mintFlag = 1 Then
                ' Example: From 100 and To 200 limit suppliers to 100 to 200, while From 0 with To
                ' of 999999 or more adds nothing.
                If CLng(gFrmプリント範囲.txt仕入先From.Text) = 0 And CLng(gFrmプリント範囲.txt仕入先To.Text) >= 999999 Then
                Else
                    .gPara基本(C_仕入先).blnWhereFlag = True
                    .gPara基本(C_仕入先).lngFrom = gFrmプリント範囲.txt仕入先From.Text()
                    .gPara基本(C_仕入先).lngTo = gFrmプリント範囲.txt仕入先To.Text()
                End If
            End If
            If gudt項目Data(C_メーカー).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txtメーカーFrom.Text) = 0 And CLng(gFrmプリント範囲.txtメーカーTo.Text) >= 999999999 Then
                Else
                    .gPara基本(C_メーカー).blnWhereFlag = True
                    .gPara基本(C_メーカー).lngFrom = gFrmプリント範囲.txtメーカーFrom.Text()
                    .gPara基本(C_メーカー).lngTo = gFrmプリント範囲.txtメーカーTo.Text()

                End If
            End If

            ' Class uses parameter 9, although its item number is 12.
            If gudt項目Data(C_クラス).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txtクラスFrom.Text) = 0 And CLng(gFrmプリント範囲.txtクラスTo.Text) >= 9999 Then
                Else
                    .gPara基本(9).blnWhereFlag = True
                    .gPara基本(9).lngFrom = gFrmプリント範囲.txtクラスFrom.Text()
                    .gPara基本(9).lngTo = gFrmプリント範囲.txtクラスTo.Text()
                End If
            End If
            ' Product uses parameter 10, although its item number is 9.
            If gudt項目Data(C_商品).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txt商品From.Text) = 0 And CLng(gFrmプリント範囲.txt商品To.Text) >= 9999999999999 Then
                Else
                    .gPara基本(10).blnWhereFlag = True
                    .gPara基本(10).lngFrom = gFrmプリント範囲.txt商品From.Text()
                    .gPara基本(10).lngTo = gFrmプリント範囲.txt商品To.Text()

                End If
            End If
            If gudt項目Data(C_担当者).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txt担当者From.Text) = 0 And CLng(gFrmプリント範囲.txt担当者To.Text) >= 9999999999999 Then
                Else
                    .gPara基本(C_担当者).blnWhereFlag = True
                    .gPara基本(C_担当者).lngFrom = gFrmプリント範囲.txt担当者From.Text()
                    .gPara基本(C_担当者).lngTo = gFrmプリント範囲.txt担当者To.Text()
                End If
            End If

            ' Customer uses parameter 12, although its item number is 10.
            If gudt項目Data(C_得意先).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txt得意先From.Text) = 0 And CLng(gFrmプリント範囲.txt得意先To.Text) >= 9999999999999 Then
                Else
                    .gPara基本(12).blnWhereFlag = True
                    .gPara基本(12).lngFrom = gFrmプリント範囲.txt得意先From.Text()
                    .gPara基本(12).lngTo = gFrmプリント範囲.txt得意先To.Text()

                End If
            End If

            ' 委託 uses parameter 19, although its item number is 13.
            If gudt項目Data(C_委託).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txt委託From.Text) = 0 And CLng(gFrmプリント範囲.txt委託To.Text) = 999999999 Then
                Else
                    .gPara基本(19).blnWhereFlag = True
                    .gPara基本(19).lngFrom = gFrmプリント範囲.txt委託From.Text
                    .gPara基本(19).lngTo = gFrmプリント範囲.txt委託To.Text()
                End If
            End If

            ' Report uses parameter 15, although its item number is 14.
            If gudt項目Data(C_レポート).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txtレポートFrom.Text) = 0 And CLng(gFrmプリント範囲.txtレポートTo.Text) >= 9999 Then
                Else
                    .gPara基本(15).blnWhereFlag = True
                    .gPara基本(15).lngFrom = gFrmプリント範囲.txtレポートFrom.Text()
                    .gPara基本(15).lngTo = gFrmプリント範囲.txtレポートTo.Text()


                End If
            End If
            ' Register uses parameter 20, although its item number is 15.
            If gudt項目Data(C_レジ).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txtレジFrom.Text) = 0 And CLng(gFrmプリント範囲.txtレジTo.Text) >= 9999 Then
                Else
                    .gPara基本(20).blnWhereFlag = True
                    .gPara基本(20).lngFrom = gFrmプリント範囲.txtレジFrom.Text
                    .gPara基本(20).lngTo = gFrmプリント範囲.txtレジTo.Text()
                End If
            End If

        End With

    End Sub
#End Region

#Region "ＰＤＦの書出処理"
    '**********************************************************************
    '処 理 名 : ＰＤＦの書出処理処理
    '関 数 名 : subPDFFile_Out()
    '**********************************************************************
    Private Function subPDFFile_Out() As Integer

        Dim intStatus As Integer

        ' Only full-width spaces are removed from the title here, so a half-width space inside
        ' gHeaderTitle stays in the PDF name.
        gobjCommDB.mstrCSV_Write_Title = Replace(gHeaderTitle, "　", "") & "ＰＤＦ書出し"
        gobjCommDB.mstrCSV_Write_Path = gstrIniPDF_PATH
        gobjCommDB.mstrCSV_Write_Name = Replace(gHeaderTitle, "　", "") & "_" & gstrPGMID & ".PDF"
        gobjCommDB.mstrCSV_Write_Filter = "PDFファイル(*.pdf)|*.PDF"
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".PDF"

        Call gobjCommDB.pfcCSV_Write_Main()

        intStatus = gobjCommDB.mintCSV_Write_Status
        ' Status 0 shows message 29 and lets the report run. Status 1 shows message 21, status 2
        ' shows message 23 and any other status shows message 20.
        If intStatus = 0 Then
            With gobjCommDB
                If .FncGET_MSG(29, 29) = True Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
        ElseIf intStatus = 1 Then
            With gobjCommDB
                If .FncGET_MSG(21, 21) = True Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
            End With
        ElseIf intStatus = 2 Then
            With gobjCommDB
                If .FncGET_MSG(23, 23) = True Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
            End With
        Else
            With gobjCommDB
                If .FncGET_MSG(20, 20) = True Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
            End With
        End If
        subPDFFile_Out = intStatus
    End Function
#End Region
    ''' <summary>
    ''' Runs one full aggregation. It clears the tables, optionally preloads suppliers, builds the
    ''' 13 date ranges and queries each period through gFrm集計明細. It adds last-year or store totals
    ''' when the ratio needs them, sorts the result and counts its rows into mdecRec_Cnt.
    ''' </summary>
    Private Sub subプリント実行処理()

        Dim intI As Integer
        ' Sort expression for the DataView: store first, then supplier.
        Dim mstrKey As String = "TENPO , SIIRE "
        Dim dtbWork As DataTable
        Dim dvMain As DataView
        Dim drvMain As DataRowView

        With gFrmプリント範囲
            If gintRituType = 2 Then
                ' Progress steps are 1 for the supplier list, 13 periods, then 2 finishing steps,
                ' which gives 16. Year-on-year adds 13 more periods, which gives 29.
                .CntFP.mcntFPintPbar(0) = 29
            Else
                .CntFP.mcntFPintPbar(0) = 16
            End If
            .CntFP.mcntFPintPbar(1) = 0
            .CntFP.cntsubFP_Disp(6)

            ' Read once per run; subRowData_Syori uses these for every result row.
            gblnItemTenpo = .chk1_1.Checked
            gblnAllTenpo = .chk1_2.Checked

            ' Clear removes only the previous run's rows; the columns and key remain.
            gdtbMain.Clear()
            gdtbTenpo.Clear()

            ' Title flag 1 passes gdtbMain to the supplier routine with the full supplier range 0
            ' to 999999, and flag 2 passes the entered supplier range. With flag 0, as in the
            ' default definition, neither call runs, and rows come only from the aggregated
            ' results.
            If gudt項目Data(0).mintFlag = 1 Then
                gobjSiire.mintKAISYA = gintIni会社
                If gintIni処理店舗 = 99999 Then
                    ' The store bounds are passed as the dialog's text.
                    gobjSiire.FncSIIRE_DataTable_Get_A(gdtbMain, gblnItemTenpo, gblnAllTenpo, .txt店舗From.Text, .txt店舗To.Text, 0, 999999)
                Else
                    ' A fixed processing store passes its own From value as both ends of the store
                    ' range.
                    gobjSiire.FncSIIRE_DataTable_Get_A(gdtbMain, gblnItemTenpo, gblnAllTenpo, .txt店舗From.Text, .txt店舗From.Text, 0, 999999)
                End If
            End If

            If gudt項目Data(0).mintFlag = 2 Then
                gobjSiire.mintKAISYA = gintIni会社
                If gintIni処理店舗 = 99999 Then
                    gobjSiire.FncSIIRE_DataTable_Get_A(gdtbMain, gblnItemTenpo, gblnAllTenpo, .txt店舗From.Text, .txt店舗To.Text, .txt仕入先From.Text, .txt仕入先To.Text)
                Else
                    gobjSiire.FncSIIRE_DataTable_Get_A(gdtbMain, gblnItemTenpo, gblnAllTenpo, .txt店舗From.Text, .txt店舗From.Text, .txt仕入先From.Text, .txt仕入先To.Text)
                End If
            End If


            .CntFP.mcntFPintPbar(1) = 1
            .CntFP.cntsubFP_Disp(6)
            ' The date ranges must exist before the loop reads gudtDataHani, and the common
            ' parameters are reset before the grouping below is added.
            Call sub日付範囲_Set()
            Call sub集計明細_共通項目作成()

            ' Grouping by store and supplier makes each result row carry GTENPO and GSIIRE, which
            ' together form the key of gdtbMain.
            gFrm集計明細.gPara基本(3).intGroup = 0
            gFrm集計明細.gPara基本(C_仕入先).intGroup = 1
            gFrm集計明細.gPara取得(53).blnGetFlag = True

            ' Budget figures are requested only for the budget ratio, the only case in which
            ' YOS_S_DKEI is read from the results.
            If gintRituType = 4 Then
                gFrm集計明細.gPara取得(28).blnGetFlag = True
            End If

            ' The current pass requests gPara明細 1 to 3. The last-year pass requests only 2 and
            ' reads only SIRALL_DKEI from its rows.
            gFrm集計明細.gPara明細(1).blnGetFlag = True
            gFrm集計明細.gPara明細(2).blnGetFlag = True
            gFrm集計明細.gPara明細(3).blnGetFlag = True

            ' Index 0 is the base period and lands in the unsuffixed columns; index 12 is the
            ' oldest. The progress bar shows 2 to 14 here.
            For intI = 0 To 12
                .CntFP.mcntFPintPbar(1) = intI + 2
                .CntFP.cntsubFP_Disp(6)
                With gFrm集計明細
                    .gPara基本(1).blnWhereFlag = True
                    .gPara基本(1).lngFrom = gudtDataHani(intI).intDate_S
                    .gPara基本(1).lngTo = gudtDataHani(intI).intDate_E
                    ' ShowDialog returns when gFrm集計明細 closes, and its result rows are read
                    ' straight after.
                    .ShowDialog()
                End With
                ' Mode 1 stores quantity, amount and base for period slot intI.
                Call subdtbData_To_dtbMain_Syori(1, intI)
            Next
            ' Year-on-year needs a second round of 13 queries over the ranges moved back one year.
            ' sub集計明細_共通項目作成 resets the parameters, so the grouping and get flags are set again
            ' after it. The budget flag is not needed in this pass.
            If gintRituType = 2 Then
                Call sub集計明細_共通項目作成()

                gFrm集計明細.gPara基本(3).intGroup = 0
                gFrm集計明細.gPara基本(C_仕入先).intGroup = 1
                gFrm集計明細.gPara取得(53).blnGetFlag = True

                gFrm集計明細.gPara明細(2).blnGetFlag = True

                For intI = 0 To 12

                    ' This pass shows 15 to 27.
                    .CntFP.mcntFPintPbar(1) = intI + 15
                    .CntFP.cntsubFP_Disp(6)
                    With gFrm集計明細
                        .gPara基本(1).blnWhereFlag = True
                        ' The year-earlier ranges come from intDate_ZS and intDate_ZE, which
                        ' sub日付範囲_Set fills only for this ratio.
                        .gPara基本(1).lngFrom = gudtDataHani(intI).intDate_ZS
                        .gPara基本(1).lngTo = gudtDataHani(intI).intDate_ZE
                        .ShowDialog()
                    End With
                    ' Mode 2 adds only into YOSAN, so last year's amount becomes the base for this
                    ' year's figure.
                    Call subdtbData_To_dtbMain_Syori(2, intI)
                Next
            End If


            If gintRituType = 2 Then
                .CntFP.mcntFPintPbar(1) = 28

            Else
                .CntFP.mcntFPintPbar(1) = 15

            End If
            .CntFP.cntsubFP_Disp(6)

            ' This runs after every period is read, so each store total covers all result rows of
            ' its period.
            If gintRituType = 3 Then
                '店舗ごとの実績合計を本体に集配する
                Call subTenpo_Total_To_Main_Yosan()
            End If

            dvMain = gdtbMain.DefaultView
            ' Rows are copied into a clone in store-then-supplier order, so each store's suppliers
            ' stay together and the 99999 rows come last. Clone keeps the columns, defaults and
            ' primary key, so the next run can still use Find and insert rows.
            dtbWork = gdtbMain.Clone

            dvMain.Sort = mstrKey
            For Each drvMain In dvMain
                ' ImportRow copies each row's values into the clone in view order.
                dtbWork.ImportRow(drvMain.Row)
            Next
            gdtbMain.Clear()
            ' From here on gdtbMain refers to the sorted table, which the report and the CSV code
            ' read.
            gdtbMain = dtbWork

            If gintRituType = 2 Then
                .CntFP.mcntFPintPbar(1) = 29

            Else
                .CntFP.mcntFPintPbar(1) = 16

            End If

            .CntFP.mcntFPstrMsg = ""
            .CntFP.cntsubFP_Disp(5)

            ' Callers continue only when this count is above zero. On zero, the message is shown,
            ' focus returns to the first enabled input and the progress bar is reset.
            mdecRec_Cnt = gdtbMain.Rows.Count

            If mdecRec_Cnt = 0 Then
                With gobjCommDB
                    If .FncGET_MSG(15, 15) = True Then
                        MsgBox(.mstrMsg_1)
                    End If
                End With

                ' Focus goes to the store From field when it is enabled, and to the date From
                ' field otherwise.
                If .txt店舗From.Enabled = True Then
                    .txt店舗From.Focus()
                Else
                    .txt日付From.Focus()
                End If
                .CntFP.mcntFPintPbar(1) = 0
                .CntFP.cntsubFP_Disp(6)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Fills gudtDataHani(0 to 12) with 13 period ranges, stored as yyyyMMdd integers and counted
    ''' back from the base date. The day type gives 13 single days. The week and month types use the
    ''' week or month containing each stepped-back date, except slot 0, which ends on the base date
    ''' itself. The fiscal-year type steps back 13 whole months.
    ''' </summary>
    Private Sub sub日付範囲_Set()
        Dim dte基準日 As Date
        Dim int日付 As Integer
        Dim wint As Integer
        Dim int前年日付 As Integer

        ' The base date is parsed from the dialog's date text with CDate, for example 2024/05/15.
        dte基準日 = CDate(gFrmプリント範囲.txt日付From.Text)
        ' Week start, fiscal start and closing day must be set before any range call.
        gobj日付管理.mint週開始 = gintIni週開始曜日
        gobj日付管理.mint期首 = gint期首
        gobj日付管理.mint締日 = gint締日

        ' For the fiscal-year type, stepping starts from mintEnd年日付 for the base date rather than
        ' from the base date itself.
        If gint推移Type = 4 Then
            int日付 = CInt(Format(dte基準日, "yyyyMMdd"))
            gobj日付管理.mintStartDate = int日付
            gobj日付管理.mintEndDate = int日付
            gobj日付管理.Fnc日付範囲取得()
            gobj日付管理.Fnc年月範囲取得()
            dte基準日 = CDate(Format(gobj日付管理.mintEnd年日付, "0000/00/00"))
        End If

        For wint = 0 To 12
            Select Case gint推移Type
                Case 1
                    ' Example with base 2024/05/15: slot 3 of the day type is 2024/05/12.
                    int日付 = CInt(Format(dte基準日.AddDays(wint * -1), "yyyyMMdd"))
                Case 2
                    ' With the same base, slot 2 of the week type steps back 14 days to 2024/05/01
                    ' before the week around that date is looked up.
                    int日付 = CInt(Format(dte基準日.AddDays(wint * -7), "yyyyMMdd"))
                Case 3
                    ' AddMonths clamps to the last day of the month. For example, 2024/03/31
                    ' stepped back one month gives 2024/02/29.
                    int日付 = CInt(Format(dte基準日.AddMonths(wint * -1), "yyyyMMdd"))
                Case 4
                    ' Each fiscal-year slot becomes the month range around its stepped date.
                    int日付 = CInt(Format(dte基準日.AddMonths(wint * -1), "yyyyMMdd"))
            End Select
            ' This is the same calendar date one year earlier, used only by the year-on-year
            ' ratio. AddYears turns 29 February into 28 February, so 20240229 gives 20230228.
            int前年日付 = CInt(Format(CDate(Format(int日付, "0000/00/00")).AddYears(-1), "yyyyMMdd"))

            ' Start and end are both set to the stepped date; the range calls then give the week
            ' and month around it.
            gobj日付管理.mintStartDate = int日付
            gobj日付管理.mintEndDate = int日付

            gobj日付管理.Fnc日付範囲取得()
            gobj日付管理.Fnc年月範囲取得()

            Select Case gint推移Type
                Case 1
                    ' For the day type, start and end stay the same date, so each period is a
                    ' single day.
                    gudtDataHani(wint).intDate_S = int日付
                    gudtDataHani(wint).intDate_E = int日付
                Case 2
                    gudtDataHani(wint).intDate_S = gobj日付管理.mintStart週日付
                    ' Slot 0 stops at the base date, so the current week counts only up to that
                    ' day.
                    If wint = 0 Then
                        gudtDataHani(wint).intDate_E = int日付
                    Else
                        gudtDataHani(wint).intDate_E = gobj日付管理.mintEnd週日付
                    End If
                Case 3
                    gudtDataHani(wint).intDate_S = gobj日付管理.mintStart月日付
                    ' Slot 0 stops at the base date, so the current month counts only up to that
                    ' day.
                    If wint = 0 Then
                        gudtDataHani(wint).intDate_E = int日付
                    Else

                        gudtDataHani(wint).intDate_E = gobj日付管理.mintEnd月日付
                    End If
                Case 4
                    '本年度の時
                    gudtDataHani(wint).intDate_S = gobj日付管理.mintStart月日付
                    gudtDataHani(wint).intDate_E = gobj日付管理.mintEnd月日付
            End Select

            '      前年度の日付の始まりと終わり
            If gintRituType = 2 Then
                gobj日付管理.mintStartDate = int前年日付
                gobj日付管理.mintEndDate = int前年日付

                gobj日付管理.Fnc日付範囲取得()
                gobj日付管理.Fnc年月範囲取得()

                Select Case gint推移Type
                    Case 1
                        ' For the day type, last year's period is the single shifted date.
                        gudtDataHani(wint).intDate_ZS = int前年日付
                        gudtDataHani(wint).intDate_ZE = int前年日付
                    Case 2
                        gudtDataHani(wint).intDate_ZS = gobj日付管理.mintStart週日付
                        If wint = 0 Then
                            ' Last year's slot 0 stops one year before the base date, matching the
                            ' partial current period.
                            gudtDataHani(wint).intDate_ZE = int前年日付
                        Else
                            gudtDataHani(wint).intDate_ZE = gobj日付管理.mintEnd週日付
                        End If
                    Case 3
                        gudtDataHani(wint).intDate_ZS = gobj日付管理.mintStart月日付
                        If wint = 0 Then
                            gudtDataHani(wint).intDate_ZE = int前年日付
                        Else

                            gudtDataHani(wint).intDate_ZE = gobj日付管理.mintEnd月日付
                        End If
                    Case 4
                        ' Fiscal-year slots take the full month around the shifted date, with no
                        ' partial slot 0.
                        gudtDataHani(wint).intDate_ZS = gobj日付管理.mintStart月日付
                        gudtDataHani(wint).intDate_ZE = gobj日付管理.mintEnd月日付
                End Select
            End If

        Next
    End Sub

    ''' <summary>
    ''' Share ratio: each row's YOSAN columns become its store's DKEI total for the same period, so
    ''' each supplier prints as a percentage of its store. Example: suppliers with 30000 and 70000
    ''' in one store print 30.00 and 70.00. The 99999 rows use the all-stores total. A row whose
    ''' store has no totals row gets zero bases, and a zero base prints as 0.
    ''' </summary>
    Private Sub subTenpo_Total_To_Main_Yosan()
        Dim wintCount As Integer
        Dim wDrMainFind As DataRow
        Dim wDrTENPO As DataRow
        Dim wKey(0) As Object

        For wintCount = 0 To gdtbMain.Rows.Count - 1
            wDrMainFind = gdtbMain.Rows(wintCount)
            ' gdtbMain rows with store 99999 find the 99999 totals row, which subRowData_Syori
            ' builds only when the all-stores box is ticked.
            wKey(0) = CInt(wDrMainFind.Item("TENPO"))
            wDrTENPO = gdtbTenpo.Rows.Find(wKey)
            If wDrTENPO Is Nothing Then
                wDrMainFind.Item("YOSAN") = 0
                wDrMainFind.Item("YOSAN_1") = 0
                wDrMainFind.Item("YOSAN_2") = 0
                wDrMainFind.Item("YOSAN_3") = 0
                wDrMainFind.Item("YOSAN_4") = 0
                wDrMainFind.Item("YOSAN_5") = 0
                wDrMainFind.Item("YOSAN_6") = 0
                wDrMainFind.Item("YOSAN_7") = 0
                wDrMainFind.Item("YOSAN_8") = 0
                wDrMainFind.Item("YOSAN_9") = 0
                wDrMainFind.Item("YOSAN_10") = 0
                wDrMainFind.Item("YOSAN_11") = 0
                wDrMainFind.Item("YOSAN_12") = 0

            Else
                ' These totals overwrite the temporary YOSAN that mode 1 filled with each row's
                ' own DKEI.
                wDrMainFind.Item("YOSAN") = CDec(wDrTENPO.Item("TOTAL"))
                wDrMainFind.Item("YOSAN_1") = CDec(wDrTENPO.Item("TOTAL_1"))
                wDrMainFind.Item("YOSAN_2") = CDec(wDrTENPO.Item("TOTAL_2"))
                wDrMainFind.Item("YOSAN_3") = CDec(wDrTENPO.Item("TOTAL_3"))
                wDrMainFind.Item("YOSAN_4") = CDec(wDrTENPO.Item("TOTAL_4"))
                wDrMainFind.Item("YOSAN_5") = CDec(wDrTENPO.Item("TOTAL_5"))
                wDrMainFind.Item("YOSAN_6") = CDec(wDrTENPO.Item("TOTAL_6"))
                wDrMainFind.Item("YOSAN_7") = CDec(wDrTENPO.Item("TOTAL_7"))
                wDrMainFind.Item("YOSAN_8") = CDec(wDrTENPO.Item("TOTAL_8"))
                wDrMainFind.Item("YOSAN_9") = CDec(wDrTENPO.Item("TOTAL_9"))
                wDrMainFind.Item("YOSAN_10") = CDec(wDrTENPO.Item("TOTAL_10"))
                wDrMainFind.Item("YOSAN_11") = CDec(wDrTENPO.Item("TOTAL_11"))
                wDrMainFind.Item("YOSAN_12") = CDec(wDrTENPO.Item("TOTAL_12"))

            End If
        Next

    End Sub
End Class
