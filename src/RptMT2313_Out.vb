Imports DataDynamics.ActiveReports


''' <summary>
''' This ActiveReports report prints one detail row per store and supplier from gdtbMain, with a
''' footer per store. It reads its data and settings from globals, including gdtbMain, gdtbTenpo,
''' gint推移Type, gintRituType, gintRbnFlag1 and the header and radio item data. The row data and
''' header names must be in place before the report is constructed.
''' </summary>
Public Class RptMT2313_Out
    Inherits DataDynamics.ActiveReports.ActiveReport

#Region "クラス変数定義"
    ''' <summary>
    ''' This is the index of the next gdtbMain row for FetchData. Only FetchData advances it and
    ''' nothing resets it, so it covers a single run of the report.
    ''' </summary>
    Private mintI As Integer = 0
    ''' <summary>
    ''' This is the row counter for the alternating background in Detail_Format. DataInitialize and
    ''' every store footer reset it to 0, so the first detail row after each store break is always
    ''' shaded.
    ''' </summary>
    Private mint行色Cnt As Integer = 1
    Private mintGyo As Integer
    Private mintDataMax As Integer
    ''' <summary>
    ''' Field initializers run when the report is constructed, so gdtbMain must already hold all its
    ''' rows by then. The count is fixed here, and any row added afterwards is never fetched.
    ''' </summary>
    Private mintDitailMax As Integer = gdtbMain.Rows.Count
    Private mintMaxPage As Integer
    Private mintPage As Integer
    Private mbln1LinePrint As Boolean
    ''' <summary>
    ''' Holds the row FetchData is currently copying. It is reassigned on every successful fetch,
    ''' keeps the last row after EOF, and no other handler reads it.
    ''' </summary>
    Private mRow_Main As DataRow

    ''' <summary>
    ''' This is read at construction, like the row count, so gudt帳票ヘッダー項目Data(2) must be filled
    ''' before New. strTenpo names the store header, the store footer caption and the grand-total
    ''' row; strSiire names the supplier part of each bookmark.
    ''' </summary>
    Private strTenpo As String = gudt帳票ヘッダー項目Data(2).mstrHeaderNm1
    ''' <summary>
    ''' Taken from the same header entry as the lblH14 heading (mstrHeaderNm3 of item 2), so the
    ''' supplier label in each bookmark always matches that column heading text.
    ''' </summary>
    Private strSiire As String = gudt帳票ヘッダー項目Data(2).mstrHeaderNm3
#End Region


#Region "印字処理"
    ''' <summary>
    ''' The Handles clause ties this method to DataInitialize whatever its name. It runs once before
    ''' the first FetchData, setting the header labels and creating the bound fields that FetchData
    ''' fills.
    ''' </summary>
    Private Sub RptMT2313_Out_DataInitialize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.DataInitialize

        '小計によるページ数設定処理
        If gintIniTotalPage = 1 Then
            ' When gintIniTotalPage is 1, the page number and its label are hidden and Label6
            ' moves to a fixed left position. txtTotalPage then runs its summary over the whole
            ' report instead of restarting per group.
            Me.Label6.Left = 9.66
            Me.txtTotalPage.SummaryRunning = SummaryRunning.All
            Me.txtPage.Visible = False
            Me.Label5.Visible = False
        End If

        '検索条件を設定
        Call sub検索条件設定処理()

        'ヘッダー見出し設定処理
        Call subヘッダー項目設定処理()

        'ヘッダー見出し表示設定
        Me.lblH1.Visible = True
        Me.lblH1S.Visible = True
        Me.txtKOSU_12.Visible = True
        Me.txtURKEI_12.Visible = True
        Me.txtTASSEI_12.Visible = True
        Me.txtTENPO_KOSU_12.Visible = True
        Me.txtTENPO_URKEI_12.Visible = True
        Me.txtTENPO_TASSEI_12.Visible = True
        Select Case gint推移Type '1:前１２日、2:前１２週、3:前１２月、4:本年度
            ' The fiscal-year type (4) hides the _12 column in the header, the detail and the store
            ' footer. The lines above set the column visible first, so every other type shows it
            ' regardless of the layout default.
            Case 4
                Me.lblH1.Visible = False
                Me.lblH1S.Visible = False
                Me.txtKOSU_12.Visible = False
                Me.txtURKEI_12.Visible = False
                Me.txtTASSEI_12.Visible = False
                Me.txtTENPO_KOSU_12.Visible = False
                Me.txtTENPO_URKEI_12.Visible = False
                Me.txtTENPO_TASSEI_12.Visible = False
        End Select
        ' The store footer is always shown and the report footer always hidden, so the txtTOTAL_*
        ' boxes in the report footer never print.
        Me.GrpFTENPO.Visible = True
        Me.ReportFooter.Visible = False

        '項目の初期化
        Fields.Add("PGMID")
        Fields.Add("VER")
        Fields.Add("SEQ")
        Fields.Add("DATE")
        Fields.Add("TITLE")
        Fields.Add("H_TENPO_CD")
        Fields.Add("H_TENPO_NM")
        ' Detail_Format reads txtTENPO_KEY.Text for the store code in each bookmark, so whatever
        ' this field holds reaches the bookmark tree.
        Fields.Add("TENPO_KEY")
        ' KOSU_1 to KOSU_12 hold one count per period and KOSU holds the total. FetchData copies
        ' them straight from the row's KOSU columns with thousands separators.
        Fields.Add("KOSU_1")
        Fields.Add("KOSU_2")
        Fields.Add("KOSU_3")
        Fields.Add("KOSU_4")
        Fields.Add("KOSU_5")
        Fields.Add("KOSU_6")
        Fields.Add("KOSU_7")
        Fields.Add("KOSU_8")
        Fields.Add("KOSU_9")
        Fields.Add("KOSU_10")
        Fields.Add("KOSU_11")
        Fields.Add("KOSU_12")
        Fields.Add("KOSU")
        ' The URKEI fields are filled from the row's DKEI columns, not from columns named URKEI,
        ' so the two names refer to the same amounts.
        Fields.Add("URKEI_1")
        Fields.Add("URKEI_2")
        Fields.Add("URKEI_3")
        Fields.Add("URKEI_4")
        Fields.Add("URKEI_5")
        Fields.Add("URKEI_6")
        Fields.Add("URKEI_7")
        Fields.Add("URKEI_8")
        Fields.Add("URKEI_9")
        Fields.Add("URKEI_10")
        Fields.Add("URKEI_11")
        Fields.Add("URKEI_12")
        Fields.Add("URKEI")
        ' The TASSEI fields are the only computed ones. FetchData derives each from the matching
        ' DKEI and YOSAN values of the row, and leaves it as an empty string when either value is
        ' zero.
        Fields.Add("TASSEI_1")
        Fields.Add("TASSEI_2")
        Fields.Add("TASSEI_3")
        Fields.Add("TASSEI_4")
        Fields.Add("TASSEI_5")
        Fields.Add("TASSEI_6")
        Fields.Add("TASSEI_7")
        Fields.Add("TASSEI_8")
        Fields.Add("TASSEI_9")
        Fields.Add("TASSEI_10")
        Fields.Add("TASSEI_11")
        Fields.Add("TASSEI_12")
        Fields.Add("TASSEI")

        ' YOSAN_n carries the row's budget for period n. The detail rates divide the row's own
        ' DKEI and YOSAN values, which are the same numbers these fields show.
        Fields.Add("YOSAN_1")
        Fields.Add("YOSAN_2")
        Fields.Add("YOSAN_3")
        Fields.Add("YOSAN_4")
        Fields.Add("YOSAN_5")
        Fields.Add("YOSAN_6")
        Fields.Add("YOSAN_7")
        Fields.Add("YOSAN_8")
        Fields.Add("YOSAN_9")
        Fields.Add("YOSAN_10")
        Fields.Add("YOSAN_11")
        Fields.Add("YOSAN_12")
        Fields.Add("YOSAN")

        ' TENPO_CD and TENPO_NM carry the code and name of the row's store. For the 99999 total
        ' row both name fields get strTenpo & "合計" instead of a looked-up name.
        Fields.Add("BUMON_CD")
        Fields.Add("BUMON_NM")
        Fields.Add("BUNRI_CD")
        Fields.Add("BUNRI_NM")
        Fields.Add("DBNRI_CD")
        Fields.Add("DBNRI_NM")
        Fields.Add("TENPO_CD")
        Fields.Add("TENPO_NM")

        ' The shading counter is reset to 0 here, although its declaration starts it at 1,
        ' together with the page and line counters.
        mint行色Cnt = 0
        mintPage = 0
        mintGyo = 0


        'カウント初期化
        mbln1LinePrint = True

        'タイトル
        Select Case gint推移Type
            Case 1
                ' The title is the header title plus the label of the chosen trend type. A
                ' gint推移Type outside 1 to 4 leaves TITLE unset.
                Fields("TITLE").Value = gHeaderTitle & "(" & gudtラジオボックス項目Data(2).mstrchkNm1.Trim & ")"
            Case 2
                Fields("TITLE").Value = gHeaderTitle & "(" & gudtラジオボックス項目Data(2).mstrchkNm2.Trim & ")"
            Case 3
                Fields("TITLE").Value = gHeaderTitle & "(" & gudtラジオボックス項目Data(2).mstrchkNm3.Trim & ")"
            Case 4
                Fields("TITLE").Value = gHeaderTitle & "(" & gudtラジオボックス項目Data(2).mstrchkNm4.Trim & ")"
        End Select
        ' PGMID, VER, SEQ, DATE and TITLE are set once here, and FetchData never overwrites them,
        ' so they keep these values for the whole run.
        Fields("PGMID").Value = gstrPGMID                   'プログラムID
        Fields("VER").Value = gstrVER                       'プログラムバージョン
        ' "#######0" prints at least one digit and no separators, so zero prints as "0".
        Fields("SEQ").Value = Format(gobjCommDB.mintPrintSEQ_999, "#######0")
        ' The leading text is part of the date pattern, so any date specifier added to it (y, M,
        ' d, H, m, s) would be replaced by a date part instead of printed. The ':' already prints
        ' as the culture's time separator.
        Fields("DATE").Value = Format(Now, "印字日時 : yyyy年MM月dd日 HH:mm:ss")

        'プログレスバー初期値セット
        gcntFP.mcntFPintPbar(0) = mintDitailMax                                  'レコード数セット

        ' lblHtenpo is the caption in front of the store code in the group header. It is set only
        ' once, because strTenpo does not change during the run.
        Me.lblHtenpo.Text = strTenpo & ":"
        ' The store footer caption reads "[ <store label>計 ]", using the header name captured at
        ' construction.
        Me.txtTenpo.Text = "[ " & strTenpo & "計 ]"

    End Sub

    ''' <summary>
    ''' ActiveReports raises FetchData over and over until a handler sets EOF to True. Each call
    ''' that finds a row copies gdtbMain row mintI into the Fields collection as formatted text and
    ''' then advances mintI. With three rows the calls see mintI as 0, 1 and 2, and the fourth call
    ''' ends the data. With an empty table mintDitailMax is 0, so the first call finds 0 &gt; -1 and
    ''' no detail row prints.
    ''' </summary>
    Private Sub RptMT2313_Out_FetchData(ByVal sender As Object, ByVal eArgs As DataDynamics.ActiveReports.ActiveReport.FetchEventArgs) Handles MyBase.FetchData
        '範囲外なら終了
        If mintI > mintDitailMax - 1 Then
            eArgs.EOF = True
            Exit Sub
        End If

        'データセット
        mRow_Main = gdtbMain.Rows(mintI)

        ' "####0" writes the code as plain digits, with no separators or leading zeros, so 123
        ' becomes "123". The same text lands in the key, header and footer code fields. The store
        ' footer parses lblH_TENPO_CD.Text back with CInt.
        Fields("TENPO_KEY").Value = Format(mRow_Main("TENPO"), "####0")
        Fields("H_TENPO_CD").Value = Format(mRow_Main("TENPO"), "####0")
        ' GrpFTENPO_Format later compares the footer code text with "99999". "####0" prints 99999
        ' as "99999", so that test matches exactly the total row flagged below.
        Fields("TENPO_CD").Value = Format(mRow_Main("TENPO"), "####0")
        ' Store 99999 marks the all-store total row: it is named strTenpo & "合計", and its code
        ' controls are hidden. Both branches set Visible, so one row's state never carries into
        ' the next; the store footer, formatted after this fetch, sets its code box again from the
        ' code it prints. CInt throws if TENPO is DBNull.
        If CInt(mRow_Main("TENPO")) = 99999 Then
            Me.lblH_TENPO_CD.Visible = False
            Fields("H_TENPO_NM").Value = strTenpo & "合計"
            Me.txtTENPO_CD.Visible = False
            Fields("TENPO_NM").Value = strTenpo & "合計"
        Else
            Me.lblH_TENPO_CD.Visible = True
            ' For a real store both name fields come from separate gFnc店舗名称取得 calls with the same
            ' integer code: one for the group header and one for the store footer.
            Fields("H_TENPO_NM").Value = gFnc店舗名称取得(CInt(mRow_Main("TENPO")))
            Me.txtTENPO_CD.Visible = True
            Fields("TENPO_NM").Value = gFnc店舗名称取得(CInt(mRow_Main("TENPO")))
        End If
        ' The supplier code and name go into the BUMON_* fields, so the detail's BUMON controls
        ' print the supplier. The bookmark reads them back as its supplier part.
        Fields("BUMON_CD").Value = Format(mRow_Main("SIIRE"), "###0")
        ' CInt throws when SIIRE is DBNull, and "###0" drops leading zeros, so a supplier code of
        ' 42 prints as "42" both in the detail and in the bookmark.
        Fields("BUMON_NM").Value = gFnc仕入名称取得(CInt(mRow_Main("SIIRE")))

        ' "####,##0" adds thousands separators and prints zero as "0", so 1234567 becomes
        ' "1,234,567". The row's DKEI columns feed the URKEI fields, and the same pattern is used
        ' for every period below.
        Fields("KOSU_12").Value = Format(mRow_Main("KOSU_12"), "####,##0")
        Fields("URKEI_12").Value = Format(mRow_Main("DKEI_12"), "####,##0")
        ' The rates further down divide the raw row values, not these formatted strings, so the
        ' thousands separators never pass back through CDec in this method.
        Fields("YOSAN_12").Value = Format(mRow_Main("YOSAN_12"), "####,##0")

        Fields("KOSU_11").Value = Format(mRow_Main("KOSU_11"), "####,##0")
        Fields("URKEI_11").Value = Format(mRow_Main("DKEI_11"), "####,##0")

        Fields("YOSAN_11").Value = Format(mRow_Main("YOSAN_11"), "####,##0")
        Fields("KOSU_10").Value = Format(mRow_Main("KOSU_10"), "####,##0")
        Fields("URKEI_10").Value = Format(mRow_Main("DKEI_10"), "####,##0")
        Fields("YOSAN_10").Value = Format(mRow_Main("YOSAN_10"), "####,##0")
        Fields("KOSU_9").Value = Format(mRow_Main("KOSU_9"), "####,##0")
        Fields("URKEI_9").Value = Format(mRow_Main("DKEI_9"), "####,##0")
        Fields("YOSAN_9").Value = Format(mRow_Main("YOSAN_9"), "####,##0")
        Fields("KOSU_8").Value = Format(mRow_Main("KOSU_8"), "####,##0")
        Fields("URKEI_8").Value = Format(mRow_Main("DKEI_8"), "####,##0")
        Fields("YOSAN_8").Value = Format(mRow_Main("YOSAN_8"), "####,##0")
        Fields("KOSU_7").Value = Format(mRow_Main("KOSU_7"), "####,##0")
        Fields("URKEI_7").Value = Format(mRow_Main("DKEI_7"), "####,##0")
        Fields("YOSAN_7").Value = Format(mRow_Main("YOSAN_7"), "####,##0")
        Fields("KOSU_6").Value = Format(mRow_Main("KOSU_6"), "####,##0")
        Fields("URKEI_6").Value = Format(mRow_Main("DKEI_6"), "####,##0")
        Fields("YOSAN_6").Value = Format(mRow_Main("YOSAN_6"), "####,##0")
        Fields("KOSU_5").Value = Format(mRow_Main("KOSU_5"), "####,##0")
        Fields("URKEI_5").Value = Format(mRow_Main("DKEI_5"), "####,##0")
        Fields("YOSAN_5").Value = Format(mRow_Main("YOSAN_5"), "####,##0")
        Fields("KOSU_4").Value = Format(mRow_Main("KOSU_4"), "####,##0")
        Fields("URKEI_4").Value = Format(mRow_Main("DKEI_4"), "####,##0")
        Fields("YOSAN_4").Value = Format(mRow_Main("YOSAN_4"), "####,##0")
        Fields("KOSU_3").Value = Format(mRow_Main("KOSU_3"), "####,##0")
        Fields("URKEI_3").Value = Format(mRow_Main("DKEI_3"), "####,##0")
        Fields("YOSAN_3").Value = Format(mRow_Main("YOSAN_3"), "####,##0")
        Fields("KOSU_2").Value = Format(mRow_Main("KOSU_2"), "####,##0")
        Fields("URKEI_2").Value = Format(mRow_Main("DKEI_2"), "####,##0")
        Fields("YOSAN_2").Value = Format(mRow_Main("YOSAN_2"), "####,##0")
        Fields("KOSU_1").Value = Format(mRow_Main("KOSU_1"), "####,##0")
        Fields("URKEI_1").Value = Format(mRow_Main("DKEI_1"), "####,##0")
        Fields("YOSAN_1").Value = Format(mRow_Main("YOSAN_1"), "####,##0")

        ' The total columns come from the row's own KOSU, DKEI and YOSAN values, not from adding
        ' up the twelve period fields.
        Fields("KOSU").Value = Format(mRow_Main("KOSU"), "####,##0")
        Fields("URKEI").Value = Format(mRow_Main("DKEI"), "####,##0")
        Fields("YOSAN").Value = Format(mRow_Main("YOSAN"), "####,##0")

        '達成率
        If CDec(mRow_Main("DKEI_12")) = 0 Or CDec(mRow_Main("YOSAN_12")) = 0 Then
            ' VB's Or evaluates both sides, so CDec runs on both DKEI_12 and YOSAN_12 every time,
            ' and a DBNull in either one throws. Returning a blank here also means the Else branch
            ' never divides by zero.
            Fields("TASSEI_12").Value = ""
        Else
            ' gintRituType 9999 inverts the ratio to budget over sales: 1,000 / 1,200 prints as
            ' "83.33%". The same two rules repeat for every period below and for the total.
            If gintRituType = 9999 Then
                Fields("TASSEI_12").Value = Format(CDec(mRow_Main("YOSAN_12")) / CDec(mRow_Main("DKEI_12")), "###0.00%")
            Else
                ' For every other rate type the ratio is sales over budget. DKEI_12 of 1,200
                ' against YOSAN_12 of 1,000 gives 1.2, and the "%" in the pattern multiplies by
                ' 100, so it prints "120.00%".
                Fields("TASSEI_12").Value = Format(CDec(mRow_Main("DKEI_12")) / CDec(mRow_Main("YOSAN_12")), "###0.00%")
            End If
        End If
        ' Period 11 and every later block repeat the period-12 rule with their own column pair. A
        ' change to the rule has to be made in all thirteen blocks, the total included.
        If CDec(mRow_Main("DKEI_11")) = 0 Or CDec(mRow_Main("YOSAN_11")) = 0 Then
            Fields("TASSEI_11").Value = ""
        Else
            If gintRituType = 9999 Then
                Fields("TASSEI_11").Value = Format(CDec(mRow_Main("YOSAN_11")) / CDec(mRow_Main("DKEI_11")), "###0.00%")
            Else
                Fields("TASSEI_11").Value = Format(CDec(mRow_Main("DKEI_11")) / CDec(mRow_Main("YOSAN_11")), "###0.00%")
            End If
        End If
        If CDec(mRow_Main("DKEI_10")) = 0 Or CDec(mRow_Main("YOSAN_10")) = 0 Then
            Fields("TASSEI_10").Value = ""
        Else
            If gintRituType = 9999 Then
                Fields("TASSEI_10").Value = Format(CDec(mRow_Main("YOSAN_10")) / CDec(mRow_Main("DKEI_10")), "###0.00%")
            Else
                Fields("TASSEI_10").Value = Format(CDec(mRow_Main("DKEI_10")) / CDec(mRow_Main("YOSAN_10")), "###0.00%")
            End If
        End If
        If CDec(mRow_Main("DKEI_9")) = 0 Or CDec(mRow_Main("YOSAN_9")) = 0 Then
            Fields("TASSEI_9").Value = ""
        Else
            If gintRituType = 9999 Then
                Fields("TASSEI_9").Value = Format(CDec(mRow_Main("YOSAN_9")) / CDec(mRow_Main("DKEI_9")), "###0.00%")
            Else
                Fields("TASSEI_9").Value = Format(CDec(mRow_Main("DKEI_9")) / CDec(mRow_Main("YOSAN_9")), "###0.00%")
            End If
        End If
        If CDec(mRow_Main("DKEI_8")) = 0 Or CDec(mRow_Main("YOSAN_8")) = 0 Then
            Fields("TASSEI_8").Value = ""
        Else
            If gintRituType = 9999 Then
                Fields("TASSEI_8").Value = Format(CDec(mRow_Main("YOSAN_8")) / CDec(mRow_Main("DKEI_8")), "###0.00%")
            Else
                Fields("TASSEI_8").Value = Format(CDec(mRow_Main("DKEI_8")) / CDec(mRow_Main("YOSAN_8")), "###0.00%")
            End If
        End If
        If CDec(mRow_Main("DKEI_7")) = 0 Or CDec(mRow_Main("YOSAN_7")) = 0 Then
            Fields("TASSEI_7").Value = ""
        Else
            If gintRituType = 9999 Then
                Fields("TASSEI_7").Value = Format(CDec(mRow_Main("YOSAN_7")) / CDec(mRow_Main("DKEI_7")), "###0.00%")
            Else
                Fields("TASSEI_7").Value = Format(CDec(mRow_Main("DKEI_7")) / CDec(mRow_Main("YOSAN_7")), "###0.00%")
            End If
        End If
        If CDec(mRow_Main("DKEI_6")) = 0 Or CDec(mRow_Main("YOSAN_6")) = 0 Then
            Fields("TASSEI_6").Value = ""
        Else
            If gintRituType = 9999 Then
                Fields("TASSEI_6").Value = Format(CDec(mRow_Main("YOSAN_6")) / CDec(mRow_Main("DKEI_6")), "###0.00%")
            Else
                Fields("TASSEI_6").Value = Format(CDec(mRow_Main("DKEI_6")) / CDec(mRow_Main("YOSAN_6")), "###0.00%")
            End If
        End If
        If CDec(mRow_Main("DKEI_5")) = 0 Or CDec(mRow_Main("YOSAN_5")) = 0 Then
            Fields("TASSEI_5").Value = ""
        Else
            If gintRituType = 9999 Then
                Fields("TASSEI_5").Value = Format(CDec(mRow_Main("YOSAN_5")) / CDec(mRow_Main("DKEI_5")), "###0.00%")
            Else
                Fields("TASSEI_5").Value = Format(CDec(mRow_Main("DKEI_5")) / CDec(mRow_Main("YOSAN_5")), "###0.00%")
            End If
        End If
        If CDec(mRow_Main("DKEI_4")) = 0 Or CDec(mRow_Main("YOSAN_4")) = 0 Then
            Fields("TASSEI_4").Value = ""
        Else
            If gintRituType = 9999 Then
                Fields("TASSEI_4").Value = Format(CDec(mRow_Main("YOSAN_4")) / CDec(mRow_Main("DKEI_4")), "###0.00%")
            Else
                Fields("TASSEI_4").Value = Format(CDec(mRow_Main("DKEI_4")) / CDec(mRow_Main("YOSAN_4")), "###0.00%")
            End If
        End If
        If CDec(mRow_Main("DKEI_3")) = 0 Or CDec(mRow_Main("YOSAN_3")) = 0 Then
            Fields("TASSEI_3").Value = ""
        Else
            If gintRituType = 9999 Then
                Fields("TASSEI_3").Value = Format(CDec(mRow_Main("YOSAN_3")) / CDec(mRow_Main("DKEI_3")), "###0.00%")
            Else
                Fields("TASSEI_3").Value = Format(CDec(mRow_Main("DKEI_3")) / CDec(mRow_Main("YOSAN_3")), "###0.00%")
            End If
        End If
        If CDec(mRow_Main("DKEI_2")) = 0 Or CDec(mRow_Main("YOSAN_2")) = 0 Then
            Fields("TASSEI_2").Value = ""
        Else
            If gintRituType = 9999 Then
                Fields("TASSEI_2").Value = Format(CDec(mRow_Main("YOSAN_2")) / CDec(mRow_Main("DKEI_2")), "###0.00%")
            Else
                Fields("TASSEI_2").Value = Format(CDec(mRow_Main("DKEI_2")) / CDec(mRow_Main("YOSAN_2")), "###0.00%")
            End If
        End If
        If CDec(mRow_Main("DKEI_1")) = 0 Or CDec(mRow_Main("YOSAN_1")) = 0 Then
            Fields("TASSEI_1").Value = ""
        Else
            If gintRituType = 9999 Then
                Fields("TASSEI_1").Value = Format(CDec(mRow_Main("YOSAN_1")) / CDec(mRow_Main("DKEI_1")), "###0.00%")
            Else
                Fields("TASSEI_1").Value = Format(CDec(mRow_Main("DKEI_1")) / CDec(mRow_Main("YOSAN_1")), "###0.00%")
            End If
        End If
        ' The total rate uses the row's own DKEI and YOSAN totals rather than combining the period
        ' rates.
        If CDec(mRow_Main("DKEI")) = 0 Or CDec(mRow_Main("YOSAN")) = 0 Then
            Fields("TASSEI").Value = ""
        Else
            If gintRituType = 9999 Then
                ' A row with DKEI 500 and YOSAN 2,000 prints "400.00%" here under type 9999 (2,000
                ' / 500 = 4) and "25.00%" under any other type (500 / 2,000 = 0.25).
                Fields("TASSEI").Value = Format(CDec(mRow_Main("YOSAN")) / CDec(mRow_Main("DKEI")), "###0.00%")
            Else
                Fields("TASSEI").Value = Format(CDec(mRow_Main("DKEI")) / CDec(mRow_Main("YOSAN")), "###0.00%")
            End If
        End If

        ' The cursor advances only after every field of the current row is set. Progress slot 1
        ' then holds the rows fetched so far, against the total placed in slot 0 during
        ' DataInitialize.
        mintI += 1
        gcntFP.mcntFPintPbar(1) = mintI
        gcntFP.cntsubFP_Disp(6)

        ' EOF False tells the engine that the fields now hold a row to print.
        eArgs.EOF = False
    End Sub
#End Region

#Region "レイアウト別印字処理"
    ''' <summary>
    ''' A bookmark is added only when gintRbnFlag1 is 1. Its path is "(store
    ''' label：code)name\(supplier label：code)name", and the backslash makes the supplier entry a
    ''' child of the store entry in the bookmark tree. The path reads the controls' Text while the
    ''' row formats, so it uses the values of the row now being printed.
    ''' </summary>
    Private Sub Detail_Format(ByVal sender As Object, ByVal e As EventArgs) Handles Detail.Format
        '********************************************************************************************************
        '検索ダイアログへのジャンプ（店舗、仕入、部門）させる
        '********************************************************************************************************
        If gintRbnFlag1 = 1 Then
            '集計順(日付順、点数順)：日付順
            Detail.AddBookmark("(" + strTenpo + "：" + txtTENPO_KEY.Text + ")" + lblH_TENPO_NM.Text & "\" & "(" + strSiire + "：" + txtBUMON_CD.Text + ")" + txtBUMON_NM.Text)
        End If

        '背景色(行色)
        If mint行色Cnt Mod 2 = 0 Then
            ' Because it starts at 0, rows 0, 2, 4 and so on within each store are shaded. It counts
            ' formatted detail rows, not fetched rows.
            Me.Detail.BackColor = Color.Gainsboro
        Else
            ' Rows with an odd counter get the default, empty Color as their background.
            Me.Detail.BackColor = Color.Empty
        End If

        ' The counter moves after the colour is chosen, so within a store it runs 0, 1, 2 and the
        ' rows come out shaded, plain, shaded. Only DataInitialize and GrpFTENPO_Format set it
        ' back to 0.
        mint行色Cnt += 1

    End Sub

#End Region

    ''' <summary>
    ''' Runs as each store group closes, and works only from control text, never from Fields. For
    ''' rate type 3 it first replaces the thirteen budget boxes with totals from gdtbTenpo. It then
    ''' recomputes all thirteen rates from the URKEI and YOSAN box text with CDec, which accepts the
    ''' current culture's thousands separators but throws on empty text, so each of those boxes must
    ''' hold a number when this runs.
    ''' </summary>
    Private Sub GrpFTENPO_Format(sender As Object, e As EventArgs) Handles GrpFTENPO.Format
        '店舗フッターは次の行を読んだ後に出るため、コードの表示は出すコード（閉じる店舗）で決める
        Me.txtTENPO_CD.Visible = (Me.txtTENPO_CD.Text <> "99999")

        ' Only for rate type 3 are the store budget boxes overwritten from gdtbTenpo. For any
        ' other type they keep the values the layout gives them.
        If gintRituType = 3 Then
            '合計金額取得
            Call subTenpo_Total_Get(CInt(lblH_TENPO_CD.Text))

            '画面項目へセット
            Me.txtTENPO_YOSAN_12.Text = Format(gdecTotal(12), "#0")
            ' "#0" prints the whole number with no separators, so a total of 1234567 appears as
            ' "1234567" here, unlike the "####,##0" text of the detail rows. CDec below reads
            ' either form.
            Me.txtTENPO_YOSAN_11.Text = Format(gdecTotal(11), "#0")
            Me.txtTENPO_YOSAN_10.Text = Format(gdecTotal(10), "#0")
            Me.txtTENPO_YOSAN_9.Text = Format(gdecTotal(9), "#0")
            Me.txtTENPO_YOSAN_8.Text = Format(gdecTotal(8), "#0")
            Me.txtTENPO_YOSAN_7.Text = Format(gdecTotal(7), "#0")
            Me.txtTENPO_YOSAN_6.Text = Format(gdecTotal(6), "#0")
            Me.txtTENPO_YOSAN_5.Text = Format(gdecTotal(5), "#0")
            Me.txtTENPO_YOSAN_4.Text = Format(gdecTotal(4), "#0")
            Me.txtTENPO_YOSAN_3.Text = Format(gdecTotal(3), "#0")
            Me.txtTENPO_YOSAN_2.Text = Format(gdecTotal(2), "#0")
            Me.txtTENPO_YOSAN_1.Text = Format(gdecTotal(1), "#0")
            ' Slot 0, the TOTAL column of gdtbTenpo, feeds the store's overall budget box, and
            ' slots 1 to 12 fed the period boxes above.
            Me.txtTENPO_YOSAN.Text = Format(gdecTotal(0), "#0")
        End If

        '達成率
        If CDec(Me.txtTENPO_URKEI_12.Text) = 0 Or CDec(Me.txtTENPO_YOSAN_12.Text) = 0 Then
            ' The rate box is blank whenever the store's sales or budget for the period is zero.
            ' With rate type 3 and a store missing from gdtbTenpo, every budget is 0, so every
            ' footer rate is blank.
            Me.txtTENPO_TASSEI_12.Text = ""
        Else
            If gintRituType = 9999 Then
                Me.txtTENPO_TASSEI_12.Text = Format(CDec(Me.txtTENPO_YOSAN_12.Text) / CDec(Me.txtTENPO_URKEI_12.Text), "###0.00%")
            Else
                ' For example, a footer URKEI_12 text of "2,400" and a YOSAN_12 text of "2000"
                ' give 2400 / 2000 = 1.2, which prints as "120.00%".
                Me.txtTENPO_TASSEI_12.Text = Format(CDec(Me.txtTENPO_URKEI_12.Text) / CDec(Me.txtTENPO_YOSAN_12.Text), "###0.00%")
            End If
        End If
        If CDec(Me.txtTENPO_URKEI_11.Text) = 0 Or CDec(Me.txtTENPO_YOSAN_11.Text) = 0 Then
            Me.txtTENPO_TASSEI_11.Text = ""
        Else
            If gintRituType = 9999 Then
                Me.txtTENPO_TASSEI_11.Text = Format(CDec(Me.txtTENPO_YOSAN_11.Text) / CDec(Me.txtTENPO_URKEI_11.Text), "###0.00%")
            Else
                Me.txtTENPO_TASSEI_11.Text = Format(CDec(Me.txtTENPO_URKEI_11.Text) / CDec(Me.txtTENPO_YOSAN_11.Text), "###0.00%")
            End If
        End If
        If CDec(Me.txtTENPO_URKEI_10.Text) = 0 Or CDec(Me.txtTENPO_YOSAN_10.Text) = 0 Then
            Me.txtTENPO_TASSEI_10.Text = ""
        Else
            If gintRituType = 9999 Then
                Me.txtTENPO_TASSEI_10.Text = Format(CDec(Me.txtTENPO_YOSAN_10.Text) / CDec(Me.txtTENPO_URKEI_10.Text), "###0.00%")
            Else
                Me.txtTENPO_TASSEI_10.Text = Format(CDec(Me.txtTENPO_URKEI_10.Text) / CDec(Me.txtTENPO_YOSAN_10.Text), "###0.00%")
            End If
        End If
        If CDec(Me.txtTENPO_URKEI_9.Text) = 0 Or CDec(Me.txtTENPO_YOSAN_9.Text) = 0 Then
            Me.txtTENPO_TASSEI_9.Text = ""
        Else
            If gintRituType = 9999 Then
                Me.txtTENPO_TASSEI_9.Text = Format(CDec(Me.txtTENPO_YOSAN_9.Text) / CDec(Me.txtTENPO_URKEI_9.Text), "###0.00%")
            Else
                Me.txtTENPO_TASSEI_9.Text = Format(CDec(Me.txtTENPO_URKEI_9.Text) / CDec(Me.txtTENPO_YOSAN_9.Text), "###0.00%")
            End If
        End If
        If CDec(Me.txtTENPO_URKEI_8.Text) = 0 Or CDec(Me.txtTENPO_YOSAN_8.Text) = 0 Then
            Me.txtTENPO_TASSEI_8.Text = ""
        Else
            If gintRituType = 9999 Then
                Me.txtTENPO_TASSEI_8.Text = Format(CDec(Me.txtTENPO_YOSAN_8.Text) / CDec(Me.txtTENPO_URKEI_8.Text), "###0.00%")
            Else
                Me.txtTENPO_TASSEI_8.Text = Format(CDec(Me.txtTENPO_URKEI_8.Text) / CDec(Me.txtTENPO_YOSAN_8.Text), "###0.00%")
            End If
        End If
        If CDec(Me.txtTENPO_URKEI_7.Text) = 0 Or CDec(Me.txtTENPO_YOSAN_7.Text) = 0 Then
            Me.txtTENPO_TASSEI_7.Text = ""
        Else
            If gintRituType = 9999 Then
                Me.txtTENPO_TASSEI_7.Text = Format(CDec(Me.txtTENPO_YOSAN_7.Text) / CDec(Me.txtTENPO_URKEI_7.Text), "###0.00%")
            Else
                Me.txtTENPO_TASSEI_7.Text = Format(CDec(Me.txtTENPO_URKEI_7.Text) / CDec(Me.txtTENPO_YOSAN_7.Text), "###0.00%")
            End If
        End If
        If CDec(Me.txtTENPO_URKEI_6.Text) = 0 Or CDec(Me.txtTENPO_YOSAN_6.Text) = 0 Then
            Me.txtTENPO_TASSEI_6.Text = ""
        Else
            If gintRituType = 9999 Then
                Me.txtTENPO_TASSEI_6.Text = Format(CDec(Me.txtTENPO_YOSAN_6.Text) / CDec(Me.txtTENPO_URKEI_6.Text), "###0.00%")
            Else
                Me.txtTENPO_TASSEI_6.Text = Format(CDec(Me.txtTENPO_URKEI_6.Text) / CDec(Me.txtTENPO_YOSAN_6.Text), "###0.00%")
            End If
        End If
        If CDec(Me.txtTENPO_URKEI_5.Text) = 0 Or CDec(Me.txtTENPO_YOSAN_5.Text) = 0 Then
            Me.txtTENPO_TASSEI_5.Text = ""
        Else
            If gintRituType = 9999 Then
                Me.txtTENPO_TASSEI_5.Text = Format(CDec(Me.txtTENPO_YOSAN_5.Text) / CDec(Me.txtTENPO_URKEI_5.Text), "###0.00%")
            Else
                Me.txtTENPO_TASSEI_5.Text = Format(CDec(Me.txtTENPO_URKEI_5.Text) / CDec(Me.txtTENPO_YOSAN_5.Text), "###0.00%")
            End If
        End If
        If CDec(Me.txtTENPO_URKEI_4.Text) = 0 Or CDec(Me.txtTENPO_YOSAN_4.Text) = 0 Then
            Me.txtTENPO_TASSEI_4.Text = ""
        Else
            If gintRituType = 9999 Then
                Me.txtTENPO_TASSEI_4.Text = Format(CDec(Me.txtTENPO_YOSAN_4.Text) / CDec(Me.txtTENPO_URKEI_4.Text), "###0.00%")
            Else
                Me.txtTENPO_TASSEI_4.Text = Format(CDec(Me.txtTENPO_URKEI_4.Text) / CDec(Me.txtTENPO_YOSAN_4.Text), "###0.00%")
            End If
        End If
        If CDec(Me.txtTENPO_URKEI_3.Text) = 0 Or CDec(Me.txtTENPO_YOSAN_3.Text) = 0 Then
            Me.txtTENPO_TASSEI_3.Text = ""
        Else
            If gintRituType = 9999 Then
                Me.txtTENPO_TASSEI_3.Text = Format(CDec(Me.txtTENPO_YOSAN_3.Text) / CDec(Me.txtTENPO_URKEI_3.Text), "###0.00%")
            Else
                Me.txtTENPO_TASSEI_3.Text = Format(CDec(Me.txtTENPO_URKEI_3.Text) / CDec(Me.txtTENPO_YOSAN_3.Text), "###0.00%")
            End If
        End If
        If CDec(Me.txtTENPO_URKEI_2.Text) = 0 Or CDec(Me.txtTENPO_YOSAN_2.Text) = 0 Then
            Me.txtTENPO_TASSEI_2.Text = ""
        Else
            If gintRituType = 9999 Then
                Me.txtTENPO_TASSEI_2.Text = Format(CDec(Me.txtTENPO_YOSAN_2.Text) / CDec(Me.txtTENPO_URKEI_2.Text), "###0.00%")
            Else
                Me.txtTENPO_TASSEI_2.Text = Format(CDec(Me.txtTENPO_URKEI_2.Text) / CDec(Me.txtTENPO_YOSAN_2.Text), "###0.00%")
            End If
        End If
        If CDec(Me.txtTENPO_URKEI_1.Text) = 0 Or CDec(Me.txtTENPO_YOSAN_1.Text) = 0 Then
            Me.txtTENPO_TASSEI_1.Text = ""
        Else
            If gintRituType = 9999 Then
                Me.txtTENPO_TASSEI_1.Text = Format(CDec(Me.txtTENPO_YOSAN_1.Text) / CDec(Me.txtTENPO_URKEI_1.Text), "###0.00%")
            Else
                Me.txtTENPO_TASSEI_1.Text = Format(CDec(Me.txtTENPO_URKEI_1.Text) / CDec(Me.txtTENPO_YOSAN_1.Text), "###0.00%")
            End If
        End If
        If CDec(Me.txtTENPO_URKEI.Text) = 0 Or CDec(Me.txtTENPO_YOSAN.Text) = 0 Then
            Me.txtTENPO_TASSEI.Text = ""
        Else
            If gintRituType = 9999 Then
                Me.txtTENPO_TASSEI.Text = Format(CDec(Me.txtTENPO_YOSAN.Text) / CDec(Me.txtTENPO_URKEI.Text), "###0.00%")
            Else
                Me.txtTENPO_TASSEI.Text = Format(CDec(Me.txtTENPO_URKEI.Text) / CDec(Me.txtTENPO_YOSAN.Text), "###0.00%")
            End If
        End If
        ' This resets the shading counter, so each store's detail rows again start with a shaded
        ' row.
        mint行色Cnt = 0
    End Sub
    ''' <summary>
    ''' The result comes back only through the shared gdecTotal array, not as a return value. The
    ''' method zeroes slots 0 to 12, looks up the store with Rows.Find, and copies TOTAL and TOTAL_1
    ''' to TOTAL_12 of the found row into slots 0 to 12. GrpFTENPO_Format reads the slots right
    ''' after the call.
    ''' </summary>
    Private Sub subTenpo_Total_Get(intTENPO As Integer)
        Dim dr_sel As DataRow
        Dim as_sel(0) As Object
        Dim i As Integer
        ' gdecTotal must have at least 13 slots. Slot 0 holds the overall total, matching TOTAL,
        ' and slots 1 to 12 hold the periods, matching TOTAL_1 to TOTAL_12.
        For i = 0 To 12 Step 1
            gdecTotal(i) = 0
        Next i
        ' Rows.Find needs gdtbTenpo to have a primary key of exactly one column holding the store
        ' code. Without a key it throws, and the one-element array must match the key's column
        ' count.
        as_sel(0) = intTENPO
        dr_sel = gdtbTenpo.Rows.Find(as_sel)
        ' An unknown store returns Nothing and leaves all thirteen totals at the zeros set above.
        ' The footer budgets then print 0, and their rates print blank.
        If dr_sel Is Nothing Then
            Exit Sub
        End If
        ' CDec throws on DBNull, so every TOTAL column of the found row must hold a value.
        gdecTotal(0) = CDec(dr_sel("TOTAL"))
        ' TOTAL_n goes to slot n, and the footer writes slot n into txtTENPO_YOSAN_n, so the
        ' period number is kept the same from table column to printed box.
        gdecTotal(1) = CDec(dr_sel("TOTAL_1"))
        gdecTotal(2) = CDec(dr_sel("TOTAL_2"))
        gdecTotal(3) = CDec(dr_sel("TOTAL_3"))
        gdecTotal(4) = CDec(dr_sel("TOTAL_4"))
        gdecTotal(5) = CDec(dr_sel("TOTAL_5"))
        gdecTotal(6) = CDec(dr_sel("TOTAL_6"))
        gdecTotal(7) = CDec(dr_sel("TOTAL_7"))
        gdecTotal(8) = CDec(dr_sel("TOTAL_8"))
        gdecTotal(9) = CDec(dr_sel("TOTAL_9"))
        gdecTotal(10) = CDec(dr_sel("TOTAL_10"))
        gdecTotal(11) = CDec(dr_sel("TOTAL_11"))
        gdecTotal(12) = CDec(dr_sel("TOTAL_12"))
    End Sub

#Region "ヘッダー・検索条件設定処理"
    'ヘッダー見出し設定処理
    Private Sub subヘッダー項目設定処理()
        ' The daily type (1) leaves the start-date labels blank and shows only the end dates; every
        ' other type shows both.
        If gint推移Type = 1 Then
            Me.lblH1.Text = ""
            Me.lblH2.Text = ""
            Me.lblH3.Text = ""
            Me.lblH4.Text = ""
            Me.lblH5.Text = ""
            Me.lblH6.Text = ""
            Me.lblH7.Text = ""
            Me.lblH8.Text = ""
            Me.lblH9.Text = ""
            Me.lblH10.Text = ""
            Me.lblH11.Text = ""
            Me.lblH12.Text = ""
            Me.lblH13.Text = ""
        Else
            ' lblH1 takes range 12 and lblH13 takes range 0, so header n pairs with range 13 - n.
            ' "0000/00/00" splits an eight-digit integer into 4, 2 and 2 digits and zero-pads
            ' shorter values, so 0 prints as "0000/00/00".
            Me.lblH1.Text = Format(gudtDataHani(12).intDate_S, "0000/00/00")
            Me.lblH2.Text = Format(gudtDataHani(11).intDate_S, "0000/00/00")
            Me.lblH3.Text = Format(gudtDataHani(10).intDate_S, "0000/00/00")
            Me.lblH4.Text = Format(gudtDataHani(9).intDate_S, "0000/00/00")
            Me.lblH5.Text = Format(gudtDataHani(8).intDate_S, "0000/00/00")
            Me.lblH6.Text = Format(gudtDataHani(7).intDate_S, "0000/00/00")
            Me.lblH7.Text = Format(gudtDataHani(6).intDate_S, "0000/00/00")
            Me.lblH8.Text = Format(gudtDataHani(5).intDate_S, "0000/00/00")
            Me.lblH9.Text = Format(gudtDataHani(4).intDate_S, "0000/00/00")
            Me.lblH10.Text = Format(gudtDataHani(3).intDate_S, "0000/00/00")
            Me.lblH11.Text = Format(gudtDataHani(2).intDate_S, "0000/00/00")
            Me.lblH12.Text = Format(gudtDataHani(1).intDate_S, "0000/00/00")
            Me.lblH13.Text = Format(gudtDataHani(0).intDate_S, "0000/00/00")
        End If
        Me.lblH1S.Text = Format(gudtDataHani(12).intDate_E, "0000/00/00")
        Me.lblH2S.Text = Format(gudtDataHani(11).intDate_E, "0000/00/00")
        Me.lblH3S.Text = Format(gudtDataHani(10).intDate_E, "0000/00/00")
        Me.lblH4S.Text = Format(gudtDataHani(9).intDate_E, "0000/00/00")
        Me.lblH5S.Text = Format(gudtDataHani(8).intDate_E, "0000/00/00")
        Me.lblH6S.Text = Format(gudtDataHani(7).intDate_E, "0000/00/00")
        Me.lblH7S.Text = Format(gudtDataHani(6).intDate_E, "0000/00/00")
        Me.lblH8S.Text = Format(gudtDataHani(5).intDate_E, "0000/00/00")
        Me.lblH9S.Text = Format(gudtDataHani(4).intDate_E, "0000/00/00")
        Me.lblH10S.Text = Format(gudtDataHani(3).intDate_E, "0000/00/00")
        Me.lblH11S.Text = Format(gudtDataHani(2).intDate_E, "0000/00/00")
        Me.lblH12S.Text = Format(gudtDataHani(1).intDate_E, "0000/00/00")
        Me.lblH13S.Text = Format(gudtDataHani(0).intDate_E, "0000/00/00")
        ' lblH14 shows the same header text that strSiire captured at construction, so the
        ' supplier column heading and the bookmark's supplier label match.
        Me.lblH14.Text = gudt帳票ヘッダー項目Data(2).mstrHeaderNm3
        Me.lblH16.Text = gudt帳票ヘッダー項目Data(2).mstrHeaderNm4
        ' lblH15 and lblH17 come from header item 1, while lblH14 and lblH16 come from item 2.
        Me.lblH15.Text = gudt帳票ヘッダー項目Data(1).mstrHeaderNm15
        Me.lblH17.Text = gudt帳票ヘッダー項目Data(1).mstrHeaderNm17
        ' Only rate types 1 to 4 relabel lblH18; 9999 and any other value leave the text from the
        ' layout.
        Select Case gintRituType
            Case 1
                Me.lblH18.Text = gudtラジオボックス項目Data(3).mstrchkNm1
            Case 2
                Me.lblH18.Text = gudtラジオボックス項目Data(3).mstrchkNm2
            Case 3
                Me.lblH18.Text = gudtラジオボックス項目Data(3).mstrchkNm3
            Case 4
                Me.lblH18.Text = gudtラジオボックス項目Data(3).mstrchkNm4
        End Select
    End Sub

    '検索条件設定処理
    Private Sub sub検索条件設定処理()
        Dim dtbSort As DataTable
        Dim dtbTitle As New DataTable
        Dim intJ As Integer
        ' The sort string names the POSY column, and DataView sorts ascending by default. The
        ' condition with the smallest POSY therefore ends up in row 0 and so in the lbl1 slot.
        Dim strSort As String = " POSY "

        '検索条件テーブル作成
        Call subdtbTilet_New_Set(dtbTitle)
        ' intJ counts the rows added and ends as the last row's index. With no conditions it stays
        ' -1, and the display loop then runs zero times.
        intJ = -1
        ' intJ is passed ByRef and comes back as the number of rows added minus one. For three
        ' added rows it returns 2, which is the last index Sub検索条件設定 will read.
        Call Sub検索条件格納(dtbTitle, intJ)

        '表示位置順に並べ替え
        Dim dvTitle As DataView = dtbTitle.DefaultView
        ' Clone copies only the schema. ImportRow then appends the rows in the DataView's POSY
        ' order, so the table passed on is physically sorted, and row n is the n-th condition from
        ' the top.
        dtbSort = dtbTitle.Clone
        dvTitle.Sort = strSort
        Dim drvTitle As DataRowView
        For Each drvTitle In dvTitle
            dtbSort.ImportRow(drvTitle.Row)
        Next
        ' The original table is emptied and the local variable now refers to the sorted copy, so
        ' everything after this point sees only the POSY order.
        dtbTitle.Clear()
        dtbTitle = dtbSort
        ' Only the first ten sorted rows reach the header, because Sub検索条件設定 has slots for indexes
        ' 0 to 9. Any further conditions are counted but not printed.
        Call Sub検索条件設定(dtbTitle, intJ)
        dtbTitle = Nothing

        'ラジオボックス項目
        With gudtラジオボックス項目Data(2)
            ' The radio-group summary shows only when that group is flagged. A selection outside 1
            ' to 8 leaves lbl11 visible with its layout text. lbl12 follows the same pattern for
            ' gintRbnFlag1, and lbl13 for gintRituType, where 9999 matches no case.
            If .mintFlag = 1 Then
                Me.lbl11.Visible = True
                Select Case gint推移Type
                    Case 1
                        ' Space(2) puts two blanks between the group name and the chosen item.
                        Me.lbl11.Text = .mstrGbxNm & Space(2) & .mstrchkNm1
                    Case 2
                        Me.lbl11.Text = .mstrGbxNm & Space(2) & .mstrchkNm2
                    Case 3
                        Me.lbl11.Text = .mstrGbxNm & Space(2) & .mstrchkNm3
                    Case 4
                        Me.lbl11.Text = .mstrGbxNm & Space(2) & .mstrchkNm4
                    Case 5
                        Me.lbl11.Text = .mstrGbxNm & Space(2) & .mstrchkNm5
                    Case 6
                        Me.lbl11.Text = .mstrGbxNm & Space(2) & .mstrchkNm6
                    Case 7
                        Me.lbl11.Text = .mstrGbxNm & Space(2) & .mstrchkNm7
                    Case 8
                        Me.lbl11.Text = .mstrGbxNm & Space(2) & .mstrchkNm8
                End Select
            End If
        End With

        With gudtラジオボックス項目Data(1)
            If .mintFlag = 1 Then
                Me.lbl12.Visible = True
                Select Case gintRbnFlag1
                    Case 1
                        Me.lbl12.Text = .mstrGbxNm & Space(2) & .mstrchkNm1
                    Case 2
                        Me.lbl12.Text = .mstrGbxNm & Space(2) & .mstrchkNm2
                    Case 3
                        Me.lbl12.Text = .mstrGbxNm & Space(2) & .mstrchkNm3
                    Case 4
                        Me.lbl12.Text = .mstrGbxNm & Space(2) & .mstrchkNm4
                    Case 5
                        Me.lbl12.Text = .mstrGbxNm & Space(2) & .mstrchkNm5
                    Case 6
                        Me.lbl12.Text = .mstrGbxNm & Space(2) & .mstrchkNm6
                    Case 7
                        Me.lbl12.Text = .mstrGbxNm & Space(2) & .mstrchkNm7
                    Case 8
                        Me.lbl12.Text = .mstrGbxNm & Space(2) & .mstrchkNm8
                End Select
            End If
        End With

        With gudtラジオボックス項目Data(3)
            If .mintFlag = 1 Then
                Me.lbl13.Visible = True
                Select Case gintRituType
                    Case 1
                        Me.lbl13.Text = .mstrGbxNm & Space(2) & .mstrchkNm1
                    Case 2
                        Me.lbl13.Text = .mstrGbxNm & Space(2) & .mstrchkNm2
                    Case 3
                        Me.lbl13.Text = .mstrGbxNm & Space(2) & .mstrchkNm3
                    Case 4
                        Me.lbl13.Text = .mstrGbxNm & Space(2) & .mstrchkNm4
                    Case 5
                        Me.lbl13.Text = .mstrGbxNm & Space(2) & .mstrchkNm5
                    Case 6
                        Me.lbl13.Text = .mstrGbxNm & Space(2) & .mstrchkNm6
                    Case 7
                        Me.lbl13.Text = .mstrGbxNm & Space(2) & .mstrchkNm7
                    Case 8
                        Me.lbl13.Text = .mstrGbxNm & Space(2) & .mstrchkNm8
                End Select
            End If
        End With
    End Sub

    '検索条件テーブル初期化
    Private Sub subdtbTilet_New_Set(ByRef dtbtitle As DataTable)
        ' Clear removes rows only. The table passed in must not already have these columns,
        ' because adding a duplicate column name throws.
        dtbtitle.Clear()
        dtbtitle.Columns.Add("NAME", GetType(String))
        dtbtitle.Columns.Add("POSY", GetType(Integer))
        dtbtitle.Columns.Add("FROM", GetType(String))
        ' This column is named "To", but the rows below write dr("TO"). That works because
        ' DataColumnCollection falls back to a case-insensitive name match when no exact match
        ' exists. A second column differing only in case would make the lookup ambiguous.
        dtbtitle.Columns.Add("To", GetType(String))
        ' TOFLAG 1 is the only value Sub検索条件設定 acts on: it shows the Kara label and the To text.
        ' Any other value leaves those two labels as the layout has them.
        dtbtitle.Columns.Add("TOFLAG", GetType(Integer))
        ' These defaults matter: rows that never set TO or TOFLAG get "" and 0, so the CStr and
        ' CInt reads in Sub検索条件設定 never meet DBNull.
        dtbtitle.Columns("NAME").DefaultValue = ""
        dtbtitle.Columns("POSY").DefaultValue = 0
        dtbtitle.Columns("FROM").DefaultValue = ""
        dtbtitle.Columns("To").DefaultValue = ""
        dtbtitle.Columns("TOFLAG").DefaultValue = 0
    End Sub

    '検索条件格納
    Private Sub Sub検索条件格納(ByRef dtbTitle As DataTable, ByRef intJ As Integer)
        Dim dr As DataRow
        Dim intI As Integer

        ' Items 1 to 23 are checked in index order. That order does not affect printing, because
        ' the caller sorts the rows by POSY before they reach the labels.
        For intI = 1 To 23
            ' gFrmプリント範囲.gudt項目Data must have entries 1 to 23. The form's text boxes are read as
            ' they stand when the report is built.
            With gFrmプリント範囲.gudt項目Data(intI)
                Select Case intI
                    Case 1  '店舗
                        ' The store row appears when the item is flagged or when a single store is
                        ' fixed (gintIni処理店舗 not 99999). The To side is filled only in the 99999
                        ' case, so a fixed store prints just its From code.
                        If .mintFlag = 1 Or Not (gintIni処理店舗 = 99999) Then
                            ' intJ rises by one for each row added, in step with Rows.Add, so it
                            ' always equals the index of the last row in the table.
                            intJ += 1
                            dr = dtbTitle.NewRow
                            dr("POSY") = .mintPosY
                            ' "*" is stripped from the item name before it is printed.
                            dr("NAME") = Replace(.mstrName, "*", "")
                            ' FROM and TO take the range form's text boxes as typed, with no
                            ' formatting, so the header shows exactly the text entered on the
                            ' form.
                            dr("FROM") = gFrmプリント範囲.txt店舗From.Text
                            If gintIni処理店舗 = 99999 Then
                                dr("TO") = gFrmプリント範囲.txt店舗To.Text
                                dr("TOFLAG") = .mintToTxtFlag
                            End If
                            dtbTitle.Rows.Add(dr)
                        End If
                        ' Flags 10 and 11 add a separate "自由選択" row with no range at the same
                        ' POSY. When a single store is also fixed, both rows appear.
                        If .mintFlag = 10 Or .mintFlag = 11 Then
                            intJ += 1
                            dr = dtbTitle.NewRow
                            dr("POSY") = .mintPosY
                            dr("NAME") = Replace(.mstrName, "*", "")
                            dr("FROM") = "自由選択"
                            dr("TO") = ""
                            dr("TOFLAG") = 0
                            dtbTitle.Rows.Add(dr)
                        End If
                    Case 2  '年月
                        ' The year-month condition follows the visibility of its label on the
                        ' range form, not mintFlag.
                        If gFrmプリント範囲.lbl年月.Visible Then
                            intJ += 1
                            dr = dtbTitle.NewRow
                            dr("POSY") = .mintPosY
                            dr("NAME") = Replace(.mstrName, "*", "")
                            dr("FROM") = gFrmプリント範囲.txt年月From.Text
                            ' The year-month row always takes both From and To texts and the
                            ' item's own TOFLAG. Whether the To side prints is then decided by
                            ' that flag alone.
                            dr("TO") = gFrmプリント範囲.txt年月To.Text
                            dr("TOFLAG") = .mintToTxtFlag
                            dtbTitle.Rows.Add(dr)
                        End If
                    ' Among the flag-driven items, item 3 is the only one whose To side also
                    ' depends on its To box being visible on the form.
                    Case 3  '日付
                        If .mintFlag = 1 Then
                            intJ += 1
                            dr = dtbTitle.NewRow
                            dr("POSY") = .mintPosY
                            dr("NAME") = Replace(.mstrName, "*", "")
                            dr("FROM") = gFrmプリント範囲.txt日付From.Text
                            ' When the To box is hidden, TO and TOFLAG keep their defaults, so
                            ' only the From date prints.
                            If gFrmプリント範囲.txt日付To.Visible Then
                                dr("TO") = gFrmプリント範囲.txt日付To.Text
                                dr("TOFLAG") = .mintToTxtFlag
                            End If
                            dtbTitle.Rows.Add(dr)
                        End If
                    ' Items 4 to 23 follow one pattern: flag 1 adds a row with the name, both
                    ' range texts and the item's mintToTxtFlag. Any other flag value adds no range
                    ' row for them.
                    Case 4  '大分類
                        If .mintFlag = 1 Then
                            intJ += 1
                            dr = dtbTitle.NewRow
                            dr("POSY") = .mintPosY
                            dr("NAME") = Replace(.mstrName, "*", "")
                            dr("FROM") = gFrmプリント範囲.txt大分類From.Text
                            dr("TO") = gFrmプリント範囲.txt大分類To.Text
                            dr("TOFLAG") = .mintToTxtFlag
                            dtbTitle.Rows.Add(dr)
                        End If
                    Case 5  '分類
                        If .mintFlag = 1 Then
                            intJ += 1
                            dr = dtbTitle.NewRow
                            dr("POSY") = .mintPosY
                            dr("NAME") = Replace(.mstrName, "*", "")
                            dr("FROM") = gFrmプリント範囲.txt分類From.Text
                            dr("TO") = gFrmプリント範囲.txt分類To.Text
                            dr("TOFLAG") = .mintToTxtFlag
                            dtbTitle.Rows.Add(dr)
                        End If
                    Case 6  '部門
                        If .mintFlag = 1 Then
                            intJ += 1
                            dr = dtbTitle.NewRow
                            dr("POSY") = .mintPosY
                            dr("NAME") = Replace(.mstrName, "*", "")
                            dr("FROM") = gFrmプリント範囲.txt部門From.Text
                            dr("TO") = gFrmプリント範囲.txt部門To.Text
                            dr("TOFLAG") = .mintToTxtFlag
                            dtbTitle.Rows.Add(dr)
                        End If
                        ' Free-selection rows for flags 10 and 11 are added only for items 1, 6,
                        ' 7, 8 and 19. For every other item those flags add no row at all.
                        If .mintFlag = 10 Or .mintFlag = 11 Then
                            intJ += 1
                            dr = dtbTitle.NewRow
                            dr("POSY") = .mintPosY
                            dr("NAME") = Replace(.mstrName, "*", "")
                            dr("FROM") = "自由選択"
                            dr("TO") = ""
                            dr("TOFLAG") = 0
                            dtbTitle.Rows.Add(dr)
                        End If
                    Case 7  '仕入先
                        If .mintFlag = 1 Then
                            intJ += 1
                            dr = dtbTitle.NewRow
                            dr("POSY") = .mintPosY
                            dr("NAME") = Replace(.mstrName, "*", "")
                            dr("FROM") = gFrmプリント範囲.txt仕入先From.Text
                            dr("TO") = gFrmプリント範囲.txt仕入先To.Text
                            dr("TOFLAG") = .mintToTxtFlag
                            dtbTitle.Rows.Add(dr)
                        End If
                        If .mintFlag = 10 Or .mintFlag = 11 Then
                            intJ += 1
                            dr = dtbTitle.NewRow
                            dr("POSY") = .mintPosY
                            dr("NAME") = Replace(.mstrName, "*", "")
                            dr("FROM") = "自由選択"
                            dr("TO") = ""
                            dr("TOFLAG") = 0
                            dtbTitle.Rows.Add(dr)
                        End If
                    Case 8  'メーカー
                        If .mintFlag = 1 Then
                            intJ += 1
                            dr = dtbTitle.NewRow
                            dr("POSY") = .mintPosY
                            dr("NAME") = Replace(.mstrName, "*", "")
                            dr("FROM") = gFrmプリント範囲.txtメーカーFrom.Text
                            dr("TO") = gFrmプリント範囲.txtメーカーTo.Text
                            dr("TOFLAG") = .mintToTxtFlag
                            dtbTitle.Rows.Add(dr)
                        End If
                        If .mintFlag = 10 Or .mintFlag = 11 Then
                            intJ += 1
                            dr = dtbTitle.NewRow
                            dr("POSY") = .mintPosY
                            dr("NAME") = Replace(.mstrName, "*", "")
                            dr("FROM") = "自由選択"
                            dr("TO") = ""
                            dr("TOFLAG") = 0
                            dtbTitle.Rows.Add(dr)
                        End If
                    Case 9  '商品
                        If .mintFlag = 1 Then
                            intJ += 1
                            dr = dtbTitle.NewRow
                            dr("POSY") = .mintPosY
                            dr("NAME") = Replace(.mstrName, "*", "")
                            dr("FROM") = gFrmプリント範囲.txt商品From.Text
                            dr("TO") = gFrmプリント範囲.txt商品To.Text
                            dr("TOFLAG") = .mintToTxtFlag
                            dtbTitle.Rows.Add(dr)
                        End If
                    Case 10 '得意先
                        If .mintFlag = 1 Then
                            intJ += 1
                            dr = dtbTitle.NewRow
                            dr("POSY") = .mintPosY
                            dr("NAME") = Replace(.mstrName, "*", "")
                            dr("FROM") = gFrmプリント範囲.txt得意先From.Text
                            dr("TO") = gFrmプリント範囲.txt得意先To.Text
                            dr("TOFLAG") = .mintToTxtFlag
                            dtbTitle.Rows.Add(dr)
                        End If
                    Case 11 '担当者
                        If .mintFlag = 1 Then
                            intJ += 1
                            dr = dtbTitle.NewRow
                            dr("POSY") = .mintPosY
                            dr("NAME") = Replace(.mstrName, "*", "")
                            dr("FROM") = gFrmプリント範囲.txt担当者From.Text
                            dr("TO") = gFrmプリント範囲.txt担当者To.Text
                            dr("TOFLAG") = .mintToTxtFlag
                            dtbTitle.Rows.Add(dr)
                        End If
                    Case 12 'クラス
                        If .mintFlag = 1 Then
                            intJ += 1
                            dr = dtbTitle.NewRow
                            dr("POSY") = .mintPosY
                            dr("NAME") = Replace(.mstrName, "*", "")
                            dr("FROM") = gFrmプリント範囲.txtクラスFrom.Text
                            dr("TO") = gFrmプリント範囲.txtクラスTo.Text
                            dr("TOFLAG") = .mintToTxtFlag
                            dtbTitle.Rows.Add(dr)
                        End If
                    Case 13 '委託
                        If .mintFlag = 1 Then
                            intJ += 1
                            dr = dtbTitle.NewRow
                            dr("POSY") = .mintPosY
                            dr("NAME") = Replace(.mstrName, "*", "")
                            dr("FROM") = gFrmプリント範囲.txt委託From.Text
                            dr("TO") = gFrmプリント範囲.txt委託To.Text
                            dr("TOFLAG") = .mintToTxtFlag
                            dtbTitle.Rows.Add(dr)
                        End If
                    Case 14 'レポート
                        If .mintFlag = 1 Then
                            intJ += 1
                            dr = dtbTitle.NewRow
                            dr("POSY") = .mintPosY
                            dr("NAME") = Replace(.mstrName, "*", "")
                            dr("FROM") = gFrmプリント範囲.txtレポートFrom.Text
                            dr("TO") = gFrmプリント範囲.txtレポートTo.Text
                            dr("TOFLAG") = .mintToTxtFlag
                            dtbTitle.Rows.Add(dr)
                        End If
                    Case 15 'レジ
                        If .mintFlag = 1 Then
                            intJ += 1
                            dr = dtbTitle.NewRow
                            dr("POSY") = .mintPosY
                            dr("NAME") = Replace(.mstrName, "*", "")
                            dr("FROM") = gFrmプリント範囲.txtレジFrom.Text
                            dr("TO") = gFrmプリント範囲.txtレジTo.Text
                            dr("TOFLAG") = .mintToTxtFlag
                            dtbTitle.Rows.Add(dr)
                        End If
                    Case 16 '品番
                        If .mintFlag = 1 Then
                            intJ += 1
                            dr = dtbTitle.NewRow
                            dr("POSY") = .mintPosY
                            dr("NAME") = Replace(.mstrName, "*", "")
                            dr("FROM") = gFrmプリント範囲.txt品番From.Text
                            dr("TO") = gFrmプリント範囲.txt品番to.Text
                            dr("TOFLAG") = .mintToTxtFlag
                            dtbTitle.Rows.Add(dr)
                        End If
                    Case 17 'カラー
                        If .mintFlag = 1 Then
                            intJ += 1
                            dr = dtbTitle.NewRow
                            dr("POSY") = .mintPosY
                            dr("NAME") = Replace(.mstrName, "*", "")
                            dr("FROM") = gFrmプリント範囲.txtカラーFrom.Text
                            dr("TO") = gFrmプリント範囲.txtカラーTo.Text
                            dr("TOFLAG") = .mintToTxtFlag
                            dtbTitle.Rows.Add(dr)
                        End If
                    Case 18 'サイズ
                        If .mintFlag = 1 Then
                            intJ += 1
                            dr = dtbTitle.NewRow
                            dr("POSY") = .mintPosY
                            dr("NAME") = Replace(.mstrName, "*", "")
                            dr("FROM") = gFrmプリント範囲.txtサイズFrom.Text
                            dr("TO") = gFrmプリント範囲.txtサイズTo.Text
                            dr("TOFLAG") = .mintToTxtFlag
                            dtbTitle.Rows.Add(dr)
                        End If
                    Case 19 '季節
                        If .mintFlag = 1 Then
                            intJ += 1
                            dr = dtbTitle.NewRow
                            dr("POSY") = .mintPosY
                            dr("NAME") = Replace(.mstrName, "*", "")
                            dr("FROM") = gFrmプリント範囲.txt季節From.Text
                            dr("TO") = gFrmプリント範囲.txt季節To.Text
                            dr("TOFLAG") = .mintToTxtFlag
                            dtbTitle.Rows.Add(dr)
                        End If
                        If .mintFlag = 10 Or .mintFlag = 11 Then
                            intJ += 1
                            dr = dtbTitle.NewRow
                            dr("POSY") = .mintPosY
                            dr("NAME") = Replace(.mstrName, "*", "")
                            dr("FROM") = "自由選択"
                            dr("TO") = ""
                            dr("TOFLAG") = 0
                            dtbTitle.Rows.Add(dr)
                        End If
                    Case 20 '年月日
                        If .mintFlag = 1 Then
                            intJ += 1
                            dr = dtbTitle.NewRow
                            dr("POSY") = .mintPosY
                            dr("NAME") = Replace(.mstrName, "*", "")
                            dr("FROM") = gFrmプリント範囲.txt年月日From.Text
                            dr("TO") = gFrmプリント範囲.txt年月日To.Text
                            dr("TOFLAG") = .mintToTxtFlag
                            dtbTitle.Rows.Add(dr)
                        End If
                    Case 21 '年月日２
                        If .mintFlag = 1 Then
                            intJ += 1
                            dr = dtbTitle.NewRow
                            dr("POSY") = .mintPosY
                            dr("NAME") = Replace(.mstrName, "*", "")
                            dr("FROM") = gFrmプリント範囲.txt年月日２From.Text
                            dr("TO") = gFrmプリント範囲.txt年月日２To.Text
                            dr("TOFLAG") = .mintToTxtFlag
                            dtbTitle.Rows.Add(dr)
                        End If
                    Case 22 '年月日３
                        If .mintFlag = 1 Then
                            intJ += 1
                            dr = dtbTitle.NewRow
                            dr("POSY") = .mintPosY
                            dr("NAME") = Replace(.mstrName, "*", "")
                            dr("FROM") = gFrmプリント範囲.txt年月日３From.Text
                            dr("TO") = gFrmプリント範囲.txt年月日３To.Text
                            dr("TOFLAG") = .mintToTxtFlag
                            dtbTitle.Rows.Add(dr)
                        End If
                    Case 23 '年月日４
                        If .mintFlag = 1 Then
                            intJ += 1
                            dr = dtbTitle.NewRow
                            dr("POSY") = .mintPosY
                            dr("NAME") = Replace(.mstrName, "*", "")
                            dr("FROM") = gFrmプリント範囲.txt年月日４From.Text
                            dr("TO") = gFrmプリント範囲.txt年月日４To.Text
                            dr("TOFLAG") = .mintToTxtFlag
                            dtbTitle.Rows.Add(dr)
                        End If
                End Select
            End With
        Next intI
    End Sub

    '検索条件を帳票へセット
    Private Sub Sub検索条件設定(ByVal dtbTitle As DataTable, ByVal intmax As Integer)
        ' Copies the sorted condition rows into the ten fixed label sets of the group header. Row
        ' n goes to lbl(n+1) and lbl(n+1)From, and, when TOFLAG is 1, also to lbl(n+1)Kara and
        ' lbl(n+1)To. Taking the table ByVal copies only the reference, so the rows read are those
        ' of the caller's sorted table.
        Dim dr As DataRow
        Dim intI As Integer

        ' intmax must not exceed Rows.Count - 1, or Rows(intI) throws. The caller passes the final
        ' intJ, which meets this.
        For intI = 0 To intmax
            ' Rows are read by position, so the caller must pass the physically sorted table and
            ' not the unsorted original.
            dr = dtbTitle.Rows(intI)
            Select Case intI
                Case 0
                    ' TOFLAG 1 turns on lbl1Kara and the To label; otherwise only the name and
                    ' From show. Labels are only ever made visible here, so a slot that is not
                    ' reached keeps the visibility it has in the layout.
                    If CInt(dr("TOFLAG")) = 1 Then
                        Me.lbl1Kara.Visible = True
                        Me.lbl1To.Visible = True
                        Me.lbl1To.Text = CStr(dr("TO"))
                    End If
                    Me.lbl1.Visible = True
                    Me.lbl1From.Visible = True
                    Me.lbl1.Text = CStr(dr("NAME"))
                    Me.lbl1From.Text = CStr(dr("FROM"))
                Case 1
                    If CInt(dr("TOFLAG")) = 1 Then
                        Me.lbl2Kara.Visible = True
                        Me.lbl2To.Visible = True
                        Me.lbl2To.Text = CStr(dr("TO"))
                    End If
                    Me.lbl2.Visible = True
                    Me.lbl2From.Visible = True
                    Me.lbl2.Text = CStr(dr("NAME"))
                    Me.lbl2From.Text = CStr(dr("FROM"))
                Case 2
                    If CInt(dr("TOFLAG")) = 1 Then
                        Me.lbl3Kara.Visible = True
                        Me.lbl3To.Visible = True
                        Me.lbl3To.Text = CStr(dr("TO"))
                    End If
                    Me.lbl3.Visible = True
                    Me.lbl3From.Visible = True
                    Me.lbl3.Text = CStr(dr("NAME"))
                    Me.lbl3From.Text = CStr(dr("FROM"))
                Case 3
                    If CInt(dr("TOFLAG")) = 1 Then
                        Me.lbl4Kara.Visible = True
                        Me.lbl4To.Visible = True
                        Me.lbl4To.Text = CStr(dr("TO"))
                    End If
                    Me.lbl4.Visible = True
                    Me.lbl4From.Visible = True
                    Me.lbl4.Text = CStr(dr("NAME"))
                    Me.lbl4From.Text = CStr(dr("FROM"))
                Case 4
                    If CInt(dr("TOFLAG")) = 1 Then
                        Me.lbl5Kara.Visible = True
                        Me.lbl5To.Visible = True
                        Me.lbl5To.Text = CStr(dr("TO"))
                    End If
                    Me.lbl5.Visible = True
                    Me.lbl5From.Visible = True
                    Me.lbl5.Text = CStr(dr("NAME"))
                    Me.lbl5From.Text = CStr(dr("FROM"))
                Case 5
                    If CInt(dr("TOFLAG")) = 1 Then
                        Me.lbl6Kara.Visible = True
                        Me.lbl6To.Visible = True
                        Me.lbl6To.Text = CStr(dr("TO"))
                    End If
                    Me.lbl6.Visible = True
                    Me.lbl6From.Visible = True
                    Me.lbl6.Text = CStr(dr("NAME"))
                    Me.lbl6From.Text = CStr(dr("FROM"))
                Case 6
                    If CInt(dr("TOFLAG")) = 1 Then
                        Me.lbl7Kara.Visible = True
                        Me.lbl7To.Visible = True
                        Me.lbl7To.Text = CStr(dr("TO"))
                    End If
                    Me.lbl7.Visible = True
                    Me.lbl7From.Visible = True
                    Me.lbl7.Text = CStr(dr("NAME"))
                    Me.lbl7From.Text = CStr(dr("FROM"))
                Case 7
                    If CInt(dr("TOFLAG")) = 1 Then
                        Me.lbl8Kara.Visible = True
                        Me.lbl8To.Visible = True
                        Me.lbl8To.Text = CStr(dr("TO"))
                    End If
                    Me.lbl8.Visible = True
                    Me.lbl8From.Visible = True
                    Me.lbl8.Text = CStr(dr("NAME"))
                    Me.lbl8From.Text = CStr(dr("FROM"))
                Case 8
                    If CInt(dr("TOFLAG")) = 1 Then
                        Me.lbl9Kara.Visible = True
                        Me.lbl9To.Visible = True
                        Me.lbl9To.Text = CStr(dr("TO"))
                    End If
                    Me.lbl9.Visible = True
                    Me.lbl9From.Visible = True
                    Me.lbl9.Text = CStr(dr("NAME"))
                    Me.lbl9From.Text = CStr(dr("FROM"))
                ' Slot 9 is the last label set. An intI of 10 or more matches no case, so the loop
                ' still reads those rows but prints nothing for them.
                Case 9
                    If CInt(dr("TOFLAG")) = 1 Then
                        Me.lbl10Kara.Visible = True
                        Me.lbl10To.Visible = True
                        Me.lbl10To.Text = CStr(dr("TO"))
                    End If
                    Me.lbl10.Visible = True
                    Me.lbl10From.Visible = True
                    Me.lbl10.Text = CStr(dr("NAME"))
                    Me.lbl10From.Text = CStr(dr("FROM"))
            End Select
        Next intI
    End Sub
#End Region

#Region "ActiveReports Designer generated code"
    ''' <summary>
    ''' Instance field initializers run right after MyBase.New and before InitializeReport, so the
    ''' row count and header names are captured before the layout is even loaded.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        ' Every section and control variable that the event handlers use is assigned inside
        ' InitializeReport, so the report must not run before this call returns.
        InitializeReport()
    End Sub

    ''' <summary>
    ''' The sections are declared WithEvents so the Handles clauses bind. The handlers attach only
    ''' when InitializeReport assigns each section, so that assignment must happen before the report
    ''' runs.
    ''' </summary>
    Private WithEvents ReportHeader As DataDynamics.ActiveReports.ReportHeader = Nothing
    Public WithEvents PageHeader As DataDynamics.ActiveReports.PageHeader = Nothing
    Private WithEvents GrpHead As DataDynamics.ActiveReports.GroupHeader = Nothing
    Private WithEvents GrpHTENPO As DataDynamics.ActiveReports.GroupHeader = Nothing
    Private WithEvents Detail As DataDynamics.ActiveReports.Detail = Nothing
    Private WithEvents GrpFTENPO As DataDynamics.ActiveReports.GroupFooter = Nothing
    Private WithEvents GroupFooter1 As DataDynamics.ActiveReports.GroupFooter = Nothing
    Private WithEvents PageFooter As DataDynamics.ActiveReports.PageFooter = Nothing
    Private WithEvents ReportFooter As DataDynamics.ActiveReports.ReportFooter = Nothing
    ''' <summary>
    ''' The group header labels are filled in subヘッダー項目設定処理: lblH1 to lblH13 take the period start
    ''' dates, lblH1S to lblH13S the end dates, and lblH14 to lblH18 the column headings.
    ''' </summary>
    Private lblH13S As DataDynamics.ActiveReports.Label
    Private lblH5 As DataDynamics.ActiveReports.Label
    Private lblH1 As DataDynamics.ActiveReports.Label
    Private lblH2 As DataDynamics.ActiveReports.Label
    Private lblH3 As DataDynamics.ActiveReports.Label
    Private lblH14 As DataDynamics.ActiveReports.Label
    Private lblH13 As DataDynamics.ActiveReports.Label
    Private lblH12 As DataDynamics.ActiveReports.Label
    Private lblH11 As DataDynamics.ActiveReports.Label
    Private lblH10 As DataDynamics.ActiveReports.Label
    Private lblH9 As DataDynamics.ActiveReports.Label
    Private lblH8 As DataDynamics.ActiveReports.Label
    Private lblH7 As DataDynamics.ActiveReports.Label
    Private lblH6 As DataDynamics.ActiveReports.Label
    Private lblH4 As DataDynamics.ActiveReports.Label
    Private lblH15 As DataDynamics.ActiveReports.Label
    Private lblH16 As DataDynamics.ActiveReports.Label
    Private lblH17 As DataDynamics.ActiveReports.Label
    Private lblH18 As DataDynamics.ActiveReports.Label
    Private txtHead As DataDynamics.ActiveReports.TextBox
    Private lblDATE As DataDynamics.ActiveReports.Label
    Private Label1 As DataDynamics.ActiveReports.Label
    Private Label3 As DataDynamics.ActiveReports.Label
    Private Label4 As DataDynamics.ActiveReports.Label
    Private txtPGMID As DataDynamics.ActiveReports.TextBox
    Private txtVer As DataDynamics.ActiveReports.TextBox
    Private txtSEQ As DataDynamics.ActiveReports.TextBox
    Private txtPage As DataDynamics.ActiveReports.TextBox
    Private txtTotalPage As DataDynamics.ActiveReports.TextBox
    Private Label5 As DataDynamics.ActiveReports.Label
    Private Label6 As DataDynamics.ActiveReports.Label
    Private Line1 As DataDynamics.ActiveReports.Line
    ''' <summary>
    ''' lblHtenpo, lblH_TENPO_CD and lblH_TENPO_NM form the store line of the group header.
    ''' GrpFTENPO_Format parses lblH_TENPO_CD.Text with CInt, so that label must show a plain
    ''' integer code when the footer formats.
    ''' </summary>
    Private lblHtenpo As DataDynamics.ActiveReports.Label
    Private lblH_TENPO_CD As DataDynamics.ActiveReports.Label
    Private lblH_TENPO_NM As DataDynamics.ActiveReports.Label
    ''' <summary>
    ''' lbl1 to lbl10, each with its From, Kara and To partners, are the ten search-condition slots
    ''' that Sub検索条件設定 fills.
    ''' </summary>
    Private lbl1 As DataDynamics.ActiveReports.Label
    Private lbl2 As DataDynamics.ActiveReports.Label
    Private lbl3 As DataDynamics.ActiveReports.Label
    Private lbl4 As DataDynamics.ActiveReports.Label
    Private lbl5 As DataDynamics.ActiveReports.Label
    Private lbl6 As DataDynamics.ActiveReports.Label
    Private lbl1Kara As DataDynamics.ActiveReports.Label
    Private lbl2Kara As DataDynamics.ActiveReports.Label
    Private lbl4Kara As DataDynamics.ActiveReports.Label
    Private lbl3Kara As DataDynamics.ActiveReports.Label
    Private lbl1From As DataDynamics.ActiveReports.Label
    Private lbl1To As DataDynamics.ActiveReports.Label
    Private lbl2From As DataDynamics.ActiveReports.Label
    Private lbl2To As DataDynamics.ActiveReports.Label
    Private lbl3From As DataDynamics.ActiveReports.Label
    Private lbl4From As DataDynamics.ActiveReports.Label
    Private lbl3To As DataDynamics.ActiveReports.Label
    Private lbl4To As DataDynamics.ActiveReports.Label
    Private lbl5Kara As DataDynamics.ActiveReports.Label
    Private lbl6Kara As DataDynamics.ActiveReports.Label
    Private lbl5From As DataDynamics.ActiveReports.Label
    Private lbl6From As DataDynamics.ActiveReports.Label
    Private lbl5To As DataDynamics.ActiveReports.Label
    Private lbl6To As DataDynamics.ActiveReports.Label
    Private lbl7 As DataDynamics.ActiveReports.Label
    Private lbl8 As DataDynamics.ActiveReports.Label
    Private lbl7Kara As DataDynamics.ActiveReports.Label
    Private lbl8Kara As DataDynamics.ActiveReports.Label
    Private lbl7From As DataDynamics.ActiveReports.Label
    Private lbl8From As DataDynamics.ActiveReports.Label
    Private lbl7To As DataDynamics.ActiveReports.Label
    Private lbl8To As DataDynamics.ActiveReports.Label
    Private lbl9 As DataDynamics.ActiveReports.Label
    Private lbl10 As DataDynamics.ActiveReports.Label
    Private lbl9Kara As DataDynamics.ActiveReports.Label
    Private lbl9From As DataDynamics.ActiveReports.Label
    Private lbl10From As DataDynamics.ActiveReports.Label
    Private lbl9To As DataDynamics.ActiveReports.Label
    Private lbl10To As DataDynamics.ActiveReports.Label
    Private lbl10Kara As DataDynamics.ActiveReports.Label
    Private LineHead As DataDynamics.ActiveReports.Line
    ''' <summary>
    ''' lbl11, lbl12 and lbl13 show the radio-group summaries for entries 2, 1 and 3 of
    ''' gudtラジオボックス項目Data.
    ''' </summary>
    Private lbl12 As DataDynamics.ActiveReports.Label
    Private lbl11 As DataDynamics.ActiveReports.Label
    Private Line11 As DataDynamics.ActiveReports.Line
    Private Line10 As DataDynamics.ActiveReports.Line
    Private lblH5S As DataDynamics.ActiveReports.Label
    Private lblH1S As DataDynamics.ActiveReports.Label
    Private lblH2S As DataDynamics.ActiveReports.Label
    Private lblH3S As DataDynamics.ActiveReports.Label
    Private lblH12S As DataDynamics.ActiveReports.Label
    Private lblH11S As DataDynamics.ActiveReports.Label
    Private lblH10S As DataDynamics.ActiveReports.Label
    Private lblH9S As DataDynamics.ActiveReports.Label
    Private lblH8S As DataDynamics.ActiveReports.Label
    Private lblH7S As DataDynamics.ActiveReports.Label
    Private lblH6S As DataDynamics.ActiveReports.Label
    Private lblH4S As DataDynamics.ActiveReports.Label
    Private lbl13 As DataDynamics.ActiveReports.Label
    ''' <summary>
    ''' These are the detail boxes. txtKOSU_12, txtURKEI_12 and txtTASSEI_12 form the detail column
    ''' that DataInitialize hides for trend type 4.
    ''' </summary>
    Private txtKOSU_12 As DataDynamics.ActiveReports.TextBox
    Private txtURKEI_11 As DataDynamics.ActiveReports.TextBox
    Private txtKOSU_11 As DataDynamics.ActiveReports.TextBox
    Private txtURKEI_12 As DataDynamics.ActiveReports.TextBox
    Private txtBUMON_CD As DataDynamics.ActiveReports.TextBox
    Private txtBUMON_NM As DataDynamics.ActiveReports.TextBox
    Private txtBUNRI_KEY As DataDynamics.ActiveReports.TextBox
    Private txtDBNRI_KEY As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_KEY As DataDynamics.ActiveReports.TextBox
    Private txtKOSU_10 As DataDynamics.ActiveReports.TextBox
    Private txtURKEI_9 As DataDynamics.ActiveReports.TextBox
    Private txtURKEI_10 As DataDynamics.ActiveReports.TextBox
    Private txtKOSU_9 As DataDynamics.ActiveReports.TextBox
    Private txtURKEI_6 As DataDynamics.ActiveReports.TextBox
    Private txtKOSU_8 As DataDynamics.ActiveReports.TextBox
    Private txtURKEI_7 As DataDynamics.ActiveReports.TextBox
    Private txtKOSU_7 As DataDynamics.ActiveReports.TextBox
    Private txtURKEI_8 As DataDynamics.ActiveReports.TextBox
    Private txtKOSU_6 As DataDynamics.ActiveReports.TextBox
    Private txtURKEI_4 As DataDynamics.ActiveReports.TextBox
    Private txtKOSU_5 As DataDynamics.ActiveReports.TextBox
    Private txtURKEI_5 As DataDynamics.ActiveReports.TextBox
    Private txtKOSU_4 As DataDynamics.ActiveReports.TextBox
    Private txtKOSU_3 As DataDynamics.ActiveReports.TextBox
    Private txtURKEI_3 As DataDynamics.ActiveReports.TextBox
    Private txtKOSU_2 As DataDynamics.ActiveReports.TextBox
    Private txtURKEI_2 As DataDynamics.ActiveReports.TextBox
    Private txtKOSU_1 As DataDynamics.ActiveReports.TextBox
    Private txtURKEI_1 As DataDynamics.ActiveReports.TextBox
    Private txtKOSU As DataDynamics.ActiveReports.TextBox
    Private txtURKEI As DataDynamics.ActiveReports.TextBox
    Private txtTASSEI_12 As DataDynamics.ActiveReports.TextBox
    Private txtTASSEI_11 As DataDynamics.ActiveReports.TextBox
    Private txtTASSEI_9 As DataDynamics.ActiveReports.TextBox
    Private txtTASSEI_10 As DataDynamics.ActiveReports.TextBox
    Private txtTASSEI_6 As DataDynamics.ActiveReports.TextBox
    Private txtTASSEI_7 As DataDynamics.ActiveReports.TextBox
    Private txtTASSEI_8 As DataDynamics.ActiveReports.TextBox
    Private txtTASSEI_4 As DataDynamics.ActiveReports.TextBox
    Private txtTASSEI_5 As DataDynamics.ActiveReports.TextBox
    Private txtTASSEI_3 As DataDynamics.ActiveReports.TextBox
    Private txtTASSEI_2 As DataDynamics.ActiveReports.TextBox
    Private txtTASSEI_1 As DataDynamics.ActiveReports.TextBox
    Private txtTASSEI As DataDynamics.ActiveReports.TextBox
    Private TextBox2 As DataDynamics.ActiveReports.TextBox
    Private TextBox3 As DataDynamics.ActiveReports.TextBox
    Private TextBox4 As DataDynamics.ActiveReports.TextBox
    Private TextBox5 As DataDynamics.ActiveReports.TextBox
    Private TextBox6 As DataDynamics.ActiveReports.TextBox
    Private TextBox7 As DataDynamics.ActiveReports.TextBox
    Private TextBox8 As DataDynamics.ActiveReports.TextBox
    Private TextBox9 As DataDynamics.ActiveReports.TextBox
    Private TextBox10 As DataDynamics.ActiveReports.TextBox
    Private TextBox11 As DataDynamics.ActiveReports.TextBox
    Private TextBox12 As DataDynamics.ActiveReports.TextBox
    Private TextBox13 As DataDynamics.ActiveReports.TextBox
    Private TextBox14 As DataDynamics.ActiveReports.TextBox
    ''' <summary>
    ''' These are the store footer boxes. This class writes only the YOSAN, TASSEI, CD and caption
    ''' boxes; it reads the URKEI boxes but never writes them, and it does not touch the KOSU boxes.
    ''' </summary>
    Private txtTENPO_KOSU_2 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_KOSU As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_URKEI As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_KOSU_1 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_URKEI_1 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_URKEI_2 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_KOSU_3 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_URKEI_3 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_KOSU_4 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_URKEI_4 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_URKEI_6 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_KOSU_5 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_URKEI_5 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_KOSU_6 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_URKEI_9 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_KOSU_12 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_URKEI_11 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_KOSU_11 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_URKEI_12 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_KOSU_10 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_URKEI_10 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_KOSU_9 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_URKEI_7 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_KOSU_8 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_URKEI_8 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_KOSU_7 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_TASSEI_1 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_TASSEI_2 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_TASSEI_3 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_TASSEI_4 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_TASSEI_6 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_TASSEI_5 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_TASSEI_9 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_TASSEI_11 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_TASSEI_12 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_TASSEI_10 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_TASSEI_7 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_TASSEI_8 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_TASSEI As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_CD As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_NM As DataDynamics.ActiveReports.TextBox
    Private txtTenpo As DataDynamics.ActiveReports.TextBox
    Private Line2 As DataDynamics.ActiveReports.Line
    Private txtTENPO_YOSAN As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_YOSAN_1 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_YOSAN_2 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_YOSAN_3 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_YOSAN_4 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_YOSAN_6 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_YOSAN_5 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_YOSAN_9 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_YOSAN_11 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_YOSAN_12 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_YOSAN_10 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_YOSAN_7 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_YOSAN_8 As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_URIAGE_YOSAN As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_ARARI_YOSAN As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_ARARI_ARA As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_ARARI_ARAKIN As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_ARARI_ZENNEN As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_KINGAKU_P_TANKA As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_KINGAKU_K_TANKA As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_KINGAKU_NEBIK As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_KINGAKU_ZENNEN As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_KINGAKU_KINGAKU As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_KYAKU_ZENNEN As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_KYAKU_KYAKU As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_KOSU_K_POINT As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_KOSU_ZENNEN As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_KOSU_KOSU As DataDynamics.ActiveReports.TextBox
    Private Label7 As DataDynamics.ActiveReports.Label
    Private Line4 As DataDynamics.ActiveReports.Line

    '-------------------------------------------------------------
    '   Rpx LoadLayout
    '-------------------------------------------------------------
    Public Sub InitializeReport()
        ' The resource name must equal the namespace-qualified name of the embedded rpx. If the
        ' layout file is renamed or moved, loading fails and every section and control lookup
        ' below has nothing to find.
        Me.LoadLayout(Me.GetType, "MT2313.RptMT2313_Out.rpx")

        ' Sections are looked up by the names saved in the rpx; a section renamed there no longer
        ' matches these strings.
        ReportHeader = CType(Me.Sections("ReportHeader"), DataDynamics.ActiveReports.ReportHeader)
        PageHeader = CType(Me.Sections("PageHeader"), DataDynamics.ActiveReports.PageHeader)
        GrpHead = CType(Me.Sections("GrpHead"), DataDynamics.ActiveReports.GroupHeader)
        GrpHTENPO = CType(Me.Sections("GrpHTENPO"), DataDynamics.ActiveReports.GroupHeader)
        Detail = CType(Me.Sections("Detail"), DataDynamics.ActiveReports.Detail)
        GrpFTENPO = CType(Me.Sections("GrpFTENPO"), DataDynamics.ActiveReports.GroupFooter)
        GroupFooter1 = CType(Me.Sections("GroupFooter1"), DataDynamics.ActiveReports.GroupFooter)
        PageFooter = CType(Me.Sections("PageFooter"), DataDynamics.ActiveReports.PageFooter)
        ReportFooter = CType(Me.Sections("ReportFooter"), DataDynamics.ActiveReports.ReportFooter)
        ' Controls are fetched by their position within each section, so this list must follow the
        ' control order stored in the rpx. Adding, removing or reordering a control in the
        ' designer shifts every later index. The CType cast then either fails or ties a variable
        ' to the wrong box.
        lblH13S = CType(GrpHead.Controls(0), DataDynamics.ActiveReports.Label)
        lblH5 = CType(GrpHead.Controls(1), DataDynamics.ActiveReports.Label)
        lblH1 = CType(GrpHead.Controls(2), DataDynamics.ActiveReports.Label)
        lblH2 = CType(GrpHead.Controls(3), DataDynamics.ActiveReports.Label)
        lblH3 = CType(GrpHead.Controls(4), DataDynamics.ActiveReports.Label)
        lblH14 = CType(GrpHead.Controls(5), DataDynamics.ActiveReports.Label)
        lblH13 = CType(GrpHead.Controls(6), DataDynamics.ActiveReports.Label)
        lblH12 = CType(GrpHead.Controls(7), DataDynamics.ActiveReports.Label)
        lblH11 = CType(GrpHead.Controls(8), DataDynamics.ActiveReports.Label)
        lblH10 = CType(GrpHead.Controls(9), DataDynamics.ActiveReports.Label)
        lblH9 = CType(GrpHead.Controls(10), DataDynamics.ActiveReports.Label)
        lblH8 = CType(GrpHead.Controls(11), DataDynamics.ActiveReports.Label)
        lblH7 = CType(GrpHead.Controls(12), DataDynamics.ActiveReports.Label)
        lblH6 = CType(GrpHead.Controls(13), DataDynamics.ActiveReports.Label)
        lblH4 = CType(GrpHead.Controls(14), DataDynamics.ActiveReports.Label)
        lblH15 = CType(GrpHead.Controls(15), DataDynamics.ActiveReports.Label)
        lblH16 = CType(GrpHead.Controls(16), DataDynamics.ActiveReports.Label)
        lblH17 = CType(GrpHead.Controls(17), DataDynamics.ActiveReports.Label)
        lblH18 = CType(GrpHead.Controls(18), DataDynamics.ActiveReports.Label)
        txtHead = CType(GrpHead.Controls(19), DataDynamics.ActiveReports.TextBox)
        lblDATE = CType(GrpHead.Controls(20), DataDynamics.ActiveReports.Label)
        Label1 = CType(GrpHead.Controls(21), DataDynamics.ActiveReports.Label)
        Label3 = CType(GrpHead.Controls(22), DataDynamics.ActiveReports.Label)
        Label4 = CType(GrpHead.Controls(23), DataDynamics.ActiveReports.Label)
        txtPGMID = CType(GrpHead.Controls(24), DataDynamics.ActiveReports.TextBox)
        txtVer = CType(GrpHead.Controls(25), DataDynamics.ActiveReports.TextBox)
        txtSEQ = CType(GrpHead.Controls(26), DataDynamics.ActiveReports.TextBox)
        txtPage = CType(GrpHead.Controls(27), DataDynamics.ActiveReports.TextBox)
        ' txtTotalPage sits at position 28. DataInitialize switches its SummaryRunning to All when
        ' gintIniTotalPage is 1.
        txtTotalPage = CType(GrpHead.Controls(28), DataDynamics.ActiveReports.TextBox)
        Label5 = CType(GrpHead.Controls(29), DataDynamics.ActiveReports.Label)
        ' Label6 is the label DataInitialize moves to Left 9.66 when the page number is hidden.
        Label6 = CType(GrpHead.Controls(30), DataDynamics.ActiveReports.Label)
        Line1 = CType(GrpHead.Controls(31), DataDynamics.ActiveReports.Line)
        lblHtenpo = CType(GrpHead.Controls(32), DataDynamics.ActiveReports.Label)
        ' lblH_TENPO_CD is hidden by FetchData for the 99999 total row and parsed by
        ' GrpFTENPO_Format for the gdtbTenpo lookup.
        lblH_TENPO_CD = CType(GrpHead.Controls(33), DataDynamics.ActiveReports.Label)
        lblH_TENPO_NM = CType(GrpHead.Controls(34), DataDynamics.ActiveReports.Label)
        lbl1 = CType(GrpHead.Controls(35), DataDynamics.ActiveReports.Label)
        lbl2 = CType(GrpHead.Controls(36), DataDynamics.ActiveReports.Label)
        lbl3 = CType(GrpHead.Controls(37), DataDynamics.ActiveReports.Label)
        lbl4 = CType(GrpHead.Controls(38), DataDynamics.ActiveReports.Label)
        lbl5 = CType(GrpHead.Controls(39), DataDynamics.ActiveReports.Label)
        lbl6 = CType(GrpHead.Controls(40), DataDynamics.ActiveReports.Label)
        lbl1Kara = CType(GrpHead.Controls(41), DataDynamics.ActiveReports.Label)
        lbl2Kara = CType(GrpHead.Controls(42), DataDynamics.ActiveReports.Label)
        ' lbl4Kara sits at position 43 and lbl3Kara at 44, because the positions follow the rpx
        ' control order, not the names.
        lbl4Kara = CType(GrpHead.Controls(43), DataDynamics.ActiveReports.Label)
        lbl3Kara = CType(GrpHead.Controls(44), DataDynamics.ActiveReports.Label)
        lbl1From = CType(GrpHead.Controls(45), DataDynamics.ActiveReports.Label)
        lbl1To = CType(GrpHead.Controls(46), DataDynamics.ActiveReports.Label)
        lbl2From = CType(GrpHead.Controls(47), DataDynamics.ActiveReports.Label)
        lbl2To = CType(GrpHead.Controls(48), DataDynamics.ActiveReports.Label)
        lbl3From = CType(GrpHead.Controls(49), DataDynamics.ActiveReports.Label)
        lbl4From = CType(GrpHead.Controls(50), DataDynamics.ActiveReports.Label)
        lbl3To = CType(GrpHead.Controls(51), DataDynamics.ActiveReports.Label)
        lbl4To = CType(GrpHead.Controls(52), DataDynamics.ActiveReports.Label)
        lbl5Kara = CType(GrpHead.Controls(53), DataDynamics.ActiveReports.Label)
        lbl6Kara = CType(GrpHead.Controls(54), DataDynamics.ActiveReports.Label)
        lbl5From = CType(GrpHead.Controls(55), DataDynamics.ActiveReports.Label)
        lbl6From = CType(GrpHead.Controls(56), DataDynamics.ActiveReports.Label)
        lbl5To = CType(GrpHead.Controls(57), DataDynamics.ActiveReports.Label)
        lbl6To = CType(GrpHead.Controls(58), DataDynamics.ActiveReports.Label)
        lbl7 = CType(GrpHead.Controls(59), DataDynamics.ActiveReports.Label)
        lbl8 = CType(GrpHead.Controls(60), DataDynamics.ActiveReports.Label)
        lbl7Kara = CType(GrpHead.Controls(61), DataDynamics.ActiveReports.Label)
        lbl8Kara = CType(GrpHead.Controls(62), DataDynamics.ActiveReports.Label)
        lbl7From = CType(GrpHead.Controls(63), DataDynamics.ActiveReports.Label)
        lbl8From = CType(GrpHead.Controls(64), DataDynamics.ActiveReports.Label)
        lbl7To = CType(GrpHead.Controls(65), DataDynamics.ActiveReports.Label)
        lbl8To = CType(GrpHead.Controls(66), DataDynamics.ActiveReports.Label)
        lbl9 = CType(GrpHead.Controls(67), DataDynamics.ActiveReports.Label)
        lbl10 = CType(GrpHead.Controls(68), DataDynamics.ActiveReports.Label)
        lbl9Kara = CType(GrpHead.Controls(69), DataDynamics.ActiveReports.Label)
        lbl9From = CType(GrpHead.Controls(70), DataDynamics.ActiveReports.Label)
        lbl10From = CType(GrpHead.Controls(71), DataDynamics.ActiveReports.Label)
        lbl9To = CType(GrpHead.Controls(72), DataDynamics.ActiveReports.Label)
        lbl10To = CType(GrpHead.Controls(73), DataDynamics.ActiveReports.Label)
        lbl10Kara = CType(GrpHead.Controls(74), DataDynamics.ActiveReports.Label)
        LineHead = CType(GrpHead.Controls(75), DataDynamics.ActiveReports.Line)
        ' lbl12 comes before lbl11 in the layout order, for the same reason.
        lbl12 = CType(GrpHead.Controls(76), DataDynamics.ActiveReports.Label)
        lbl11 = CType(GrpHead.Controls(77), DataDynamics.ActiveReports.Label)
        Line11 = CType(GrpHead.Controls(78), DataDynamics.ActiveReports.Line)
        Line10 = CType(GrpHead.Controls(79), DataDynamics.ActiveReports.Line)
        lblH5S = CType(GrpHead.Controls(80), DataDynamics.ActiveReports.Label)
        lblH1S = CType(GrpHead.Controls(81), DataDynamics.ActiveReports.Label)
        lblH2S = CType(GrpHead.Controls(82), DataDynamics.ActiveReports.Label)
        lblH3S = CType(GrpHead.Controls(83), DataDynamics.ActiveReports.Label)
        lblH12S = CType(GrpHead.Controls(84), DataDynamics.ActiveReports.Label)
        lblH11S = CType(GrpHead.Controls(85), DataDynamics.ActiveReports.Label)
        lblH10S = CType(GrpHead.Controls(86), DataDynamics.ActiveReports.Label)
        lblH9S = CType(GrpHead.Controls(87), DataDynamics.ActiveReports.Label)
        lblH8S = CType(GrpHead.Controls(88), DataDynamics.ActiveReports.Label)
        lblH7S = CType(GrpHead.Controls(89), DataDynamics.ActiveReports.Label)
        lblH6S = CType(GrpHead.Controls(90), DataDynamics.ActiveReports.Label)
        lblH4S = CType(GrpHead.Controls(91), DataDynamics.ActiveReports.Label)
        ' lbl13, at position 92, is the last group header control mapped here.
        lbl13 = CType(GrpHead.Controls(92), DataDynamics.ActiveReports.Label)
        ' Detail control indexes follow the rpx order. txtTENPO_KEY, txtBUMON_CD and txtBUMON_NM
        ' are the boxes read back to build the bookmark.
        txtKOSU_12 = CType(Detail.Controls(0), DataDynamics.ActiveReports.TextBox)
        txtURKEI_11 = CType(Detail.Controls(1), DataDynamics.ActiveReports.TextBox)
        txtKOSU_11 = CType(Detail.Controls(2), DataDynamics.ActiveReports.TextBox)
        txtURKEI_12 = CType(Detail.Controls(3), DataDynamics.ActiveReports.TextBox)
        txtBUMON_CD = CType(Detail.Controls(4), DataDynamics.ActiveReports.TextBox)
        txtBUMON_NM = CType(Detail.Controls(5), DataDynamics.ActiveReports.TextBox)
        txtBUNRI_KEY = CType(Detail.Controls(6), DataDynamics.ActiveReports.TextBox)
        txtDBNRI_KEY = CType(Detail.Controls(7), DataDynamics.ActiveReports.TextBox)
        ' txtTENPO_KEY is at position 8 of the detail. Detail_Format reads its Text for the store
        ' code in the bookmark.
        txtTENPO_KEY = CType(Detail.Controls(8), DataDynamics.ActiveReports.TextBox)
        txtKOSU_10 = CType(Detail.Controls(9), DataDynamics.ActiveReports.TextBox)
        txtURKEI_9 = CType(Detail.Controls(10), DataDynamics.ActiveReports.TextBox)
        txtURKEI_10 = CType(Detail.Controls(11), DataDynamics.ActiveReports.TextBox)
        txtKOSU_9 = CType(Detail.Controls(12), DataDynamics.ActiveReports.TextBox)
        txtURKEI_6 = CType(Detail.Controls(13), DataDynamics.ActiveReports.TextBox)
        txtKOSU_8 = CType(Detail.Controls(14), DataDynamics.ActiveReports.TextBox)
        txtURKEI_7 = CType(Detail.Controls(15), DataDynamics.ActiveReports.TextBox)
        txtKOSU_7 = CType(Detail.Controls(16), DataDynamics.ActiveReports.TextBox)
        txtURKEI_8 = CType(Detail.Controls(17), DataDynamics.ActiveReports.TextBox)
        txtKOSU_6 = CType(Detail.Controls(18), DataDynamics.ActiveReports.TextBox)
        txtURKEI_4 = CType(Detail.Controls(19), DataDynamics.ActiveReports.TextBox)
        txtKOSU_5 = CType(Detail.Controls(20), DataDynamics.ActiveReports.TextBox)
        txtURKEI_5 = CType(Detail.Controls(21), DataDynamics.ActiveReports.TextBox)
        txtKOSU_4 = CType(Detail.Controls(22), DataDynamics.ActiveReports.TextBox)
        txtKOSU_3 = CType(Detail.Controls(23), DataDynamics.ActiveReports.TextBox)
        txtURKEI_3 = CType(Detail.Controls(24), DataDynamics.ActiveReports.TextBox)
        txtKOSU_2 = CType(Detail.Controls(25), DataDynamics.ActiveReports.TextBox)
        txtURKEI_2 = CType(Detail.Controls(26), DataDynamics.ActiveReports.TextBox)
        txtKOSU_1 = CType(Detail.Controls(27), DataDynamics.ActiveReports.TextBox)
        txtURKEI_1 = CType(Detail.Controls(28), DataDynamics.ActiveReports.TextBox)
        txtKOSU = CType(Detail.Controls(29), DataDynamics.ActiveReports.TextBox)
        txtURKEI = CType(Detail.Controls(30), DataDynamics.ActiveReports.TextBox)
        ' The TASSEI boxes are not in period order: position 33 is period 9 and position 34 is
        ' period 10. Any edit to this list has to be checked name by name.
        txtTASSEI_12 = CType(Detail.Controls(31), DataDynamics.ActiveReports.TextBox)
        txtTASSEI_11 = CType(Detail.Controls(32), DataDynamics.ActiveReports.TextBox)
        txtTASSEI_9 = CType(Detail.Controls(33), DataDynamics.ActiveReports.TextBox)
        txtTASSEI_10 = CType(Detail.Controls(34), DataDynamics.ActiveReports.TextBox)
        txtTASSEI_6 = CType(Detail.Controls(35), DataDynamics.ActiveReports.TextBox)
        txtTASSEI_7 = CType(Detail.Controls(36), DataDynamics.ActiveReports.TextBox)
        txtTASSEI_8 = CType(Detail.Controls(37), DataDynamics.ActiveReports.TextBox)
        txtTASSEI_4 = CType(Detail.Controls(38), DataDynamics.ActiveReports.TextBox)
        txtTASSEI_5 = CType(Detail.Controls(39), DataDynamics.ActiveReports.TextBox)
        txtTASSEI_3 = CType(Detail.Controls(40), DataDynamics.ActiveReports.TextBox)
        txtTASSEI_2 = CType(Detail.Controls(41), DataDynamics.ActiveReports.TextBox)
        txtTASSEI_1 = CType(Detail.Controls(42), DataDynamics.ActiveReports.TextBox)
        txtTASSEI = CType(Detail.Controls(43), DataDynamics.ActiveReports.TextBox)
        TextBox2 = CType(Detail.Controls(44), DataDynamics.ActiveReports.TextBox)
        TextBox3 = CType(Detail.Controls(45), DataDynamics.ActiveReports.TextBox)
        TextBox4 = CType(Detail.Controls(46), DataDynamics.ActiveReports.TextBox)
        TextBox5 = CType(Detail.Controls(47), DataDynamics.ActiveReports.TextBox)
        TextBox6 = CType(Detail.Controls(48), DataDynamics.ActiveReports.TextBox)
        TextBox7 = CType(Detail.Controls(49), DataDynamics.ActiveReports.TextBox)
        TextBox8 = CType(Detail.Controls(50), DataDynamics.ActiveReports.TextBox)
        TextBox9 = CType(Detail.Controls(51), DataDynamics.ActiveReports.TextBox)
        TextBox10 = CType(Detail.Controls(52), DataDynamics.ActiveReports.TextBox)
        TextBox11 = CType(Detail.Controls(53), DataDynamics.ActiveReports.TextBox)
        TextBox12 = CType(Detail.Controls(54), DataDynamics.ActiveReports.TextBox)
        TextBox13 = CType(Detail.Controls(55), DataDynamics.ActiveReports.TextBox)
        TextBox14 = CType(Detail.Controls(56), DataDynamics.ActiveReports.TextBox)
        ' The store footer boxes are mapped by position as well; GrpFTENPO_Format writes the YOSAN
        ' and TASSEI boxes and reads the URKEI ones.
        txtTENPO_KOSU_2 = CType(GrpFTENPO.Controls(0), DataDynamics.ActiveReports.TextBox)
        txtTENPO_KOSU = CType(GrpFTENPO.Controls(1), DataDynamics.ActiveReports.TextBox)
        txtTENPO_URKEI = CType(GrpFTENPO.Controls(2), DataDynamics.ActiveReports.TextBox)
        txtTENPO_KOSU_1 = CType(GrpFTENPO.Controls(3), DataDynamics.ActiveReports.TextBox)
        txtTENPO_URKEI_1 = CType(GrpFTENPO.Controls(4), DataDynamics.ActiveReports.TextBox)
        txtTENPO_URKEI_2 = CType(GrpFTENPO.Controls(5), DataDynamics.ActiveReports.TextBox)
        txtTENPO_KOSU_3 = CType(GrpFTENPO.Controls(6), DataDynamics.ActiveReports.TextBox)
        txtTENPO_URKEI_3 = CType(GrpFTENPO.Controls(7), DataDynamics.ActiveReports.TextBox)
        txtTENPO_KOSU_4 = CType(GrpFTENPO.Controls(8), DataDynamics.ActiveReports.TextBox)
        txtTENPO_URKEI_4 = CType(GrpFTENPO.Controls(9), DataDynamics.ActiveReports.TextBox)
        ' The footer positions are out of order too: position 10 is URKEI_6, which comes before
        ' KOSU_5 at position 11.
        txtTENPO_URKEI_6 = CType(GrpFTENPO.Controls(10), DataDynamics.ActiveReports.TextBox)
        txtTENPO_KOSU_5 = CType(GrpFTENPO.Controls(11), DataDynamics.ActiveReports.TextBox)
        txtTENPO_URKEI_5 = CType(GrpFTENPO.Controls(12), DataDynamics.ActiveReports.TextBox)
        txtTENPO_KOSU_6 = CType(GrpFTENPO.Controls(13), DataDynamics.ActiveReports.TextBox)
        txtTENPO_URKEI_9 = CType(GrpFTENPO.Controls(14), DataDynamics.ActiveReports.TextBox)
        txtTENPO_KOSU_12 = CType(GrpFTENPO.Controls(15), DataDynamics.ActiveReports.TextBox)
        txtTENPO_URKEI_11 = CType(GrpFTENPO.Controls(16), DataDynamics.ActiveReports.TextBox)
        txtTENPO_KOSU_11 = CType(GrpFTENPO.Controls(17), DataDynamics.ActiveReports.TextBox)
        txtTENPO_URKEI_12 = CType(GrpFTENPO.Controls(18), DataDynamics.ActiveReports.TextBox)
        txtTENPO_KOSU_10 = CType(GrpFTENPO.Controls(19), DataDynamics.ActiveReports.TextBox)
        txtTENPO_URKEI_10 = CType(GrpFTENPO.Controls(20), DataDynamics.ActiveReports.TextBox)
        txtTENPO_KOSU_9 = CType(GrpFTENPO.Controls(21), DataDynamics.ActiveReports.TextBox)
        txtTENPO_URKEI_7 = CType(GrpFTENPO.Controls(22), DataDynamics.ActiveReports.TextBox)
        txtTENPO_KOSU_8 = CType(GrpFTENPO.Controls(23), DataDynamics.ActiveReports.TextBox)
        txtTENPO_URKEI_8 = CType(GrpFTENPO.Controls(24), DataDynamics.ActiveReports.TextBox)
        txtTENPO_KOSU_7 = CType(GrpFTENPO.Controls(25), DataDynamics.ActiveReports.TextBox)
        txtTENPO_TASSEI_1 = CType(GrpFTENPO.Controls(26), DataDynamics.ActiveReports.TextBox)
        txtTENPO_TASSEI_2 = CType(GrpFTENPO.Controls(27), DataDynamics.ActiveReports.TextBox)
        txtTENPO_TASSEI_3 = CType(GrpFTENPO.Controls(28), DataDynamics.ActiveReports.TextBox)
        txtTENPO_TASSEI_4 = CType(GrpFTENPO.Controls(29), DataDynamics.ActiveReports.TextBox)
        txtTENPO_TASSEI_6 = CType(GrpFTENPO.Controls(30), DataDynamics.ActiveReports.TextBox)
        txtTENPO_TASSEI_5 = CType(GrpFTENPO.Controls(31), DataDynamics.ActiveReports.TextBox)
        txtTENPO_TASSEI_9 = CType(GrpFTENPO.Controls(32), DataDynamics.ActiveReports.TextBox)
        txtTENPO_TASSEI_11 = CType(GrpFTENPO.Controls(33), DataDynamics.ActiveReports.TextBox)
        txtTENPO_TASSEI_12 = CType(GrpFTENPO.Controls(34), DataDynamics.ActiveReports.TextBox)
        txtTENPO_TASSEI_10 = CType(GrpFTENPO.Controls(35), DataDynamics.ActiveReports.TextBox)
        txtTENPO_TASSEI_7 = CType(GrpFTENPO.Controls(36), DataDynamics.ActiveReports.TextBox)
        txtTENPO_TASSEI_8 = CType(GrpFTENPO.Controls(37), DataDynamics.ActiveReports.TextBox)
        txtTENPO_TASSEI = CType(GrpFTENPO.Controls(38), DataDynamics.ActiveReports.TextBox)
        ' txtTENPO_CD, at position 39, is hidden by FetchData for the total row and shown again by
        ' GrpFTENPO_Format unless its text is "99999".
        txtTENPO_CD = CType(GrpFTENPO.Controls(39), DataDynamics.ActiveReports.TextBox)
        txtTENPO_NM = CType(GrpFTENPO.Controls(40), DataDynamics.ActiveReports.TextBox)
        ' txtTenpo is the footer caption that DataInitialize sets to "[ <store label>計 ]".
        txtTenpo = CType(GrpFTENPO.Controls(41), DataDynamics.ActiveReports.TextBox)
        Line2 = CType(GrpFTENPO.Controls(42), DataDynamics.ActiveReports.Line)
        ' The budget boxes start at position 43. GrpFTENPO_Format overwrites them for rate type 3
        ' and reads them back as the divisor or dividend of every footer rate.
        txtTENPO_YOSAN = CType(GrpFTENPO.Controls(43), DataDynamics.ActiveReports.TextBox)
        txtTENPO_YOSAN_1 = CType(GrpFTENPO.Controls(44), DataDynamics.ActiveReports.TextBox)
        txtTENPO_YOSAN_2 = CType(GrpFTENPO.Controls(45), DataDynamics.ActiveReports.TextBox)
        txtTENPO_YOSAN_3 = CType(GrpFTENPO.Controls(46), DataDynamics.ActiveReports.TextBox)
        txtTENPO_YOSAN_4 = CType(GrpFTENPO.Controls(47), DataDynamics.ActiveReports.TextBox)
        txtTENPO_YOSAN_6 = CType(GrpFTENPO.Controls(48), DataDynamics.ActiveReports.TextBox)
        txtTENPO_YOSAN_5 = CType(GrpFTENPO.Controls(49), DataDynamics.ActiveReports.TextBox)
        txtTENPO_YOSAN_9 = CType(GrpFTENPO.Controls(50), DataDynamics.ActiveReports.TextBox)
        txtTENPO_YOSAN_11 = CType(GrpFTENPO.Controls(51), DataDynamics.ActiveReports.TextBox)
        txtTENPO_YOSAN_12 = CType(GrpFTENPO.Controls(52), DataDynamics.ActiveReports.TextBox)
        txtTENPO_YOSAN_10 = CType(GrpFTENPO.Controls(53), DataDynamics.ActiveReports.TextBox)
        txtTENPO_YOSAN_7 = CType(GrpFTENPO.Controls(54), DataDynamics.ActiveReports.TextBox)
        txtTENPO_YOSAN_8 = CType(GrpFTENPO.Controls(55), DataDynamics.ActiveReports.TextBox)
        ' These report-footer boxes are mapped, but DataInitialize hides the report footer, so
        ' they never print.
        txtTOTAL_URIAGE_YOSAN = CType(ReportFooter.Controls(0), DataDynamics.ActiveReports.TextBox)
        txtTOTAL_ARARI_YOSAN = CType(ReportFooter.Controls(1), DataDynamics.ActiveReports.TextBox)
        txtTOTAL_ARARI_ARA = CType(ReportFooter.Controls(2), DataDynamics.ActiveReports.TextBox)
        txtTOTAL_ARARI_ARAKIN = CType(ReportFooter.Controls(3), DataDynamics.ActiveReports.TextBox)
        txtTOTAL_ARARI_ZENNEN = CType(ReportFooter.Controls(4), DataDynamics.ActiveReports.TextBox)
        txtTOTAL_KINGAKU_P_TANKA = CType(ReportFooter.Controls(5), DataDynamics.ActiveReports.TextBox)
        txtTOTAL_KINGAKU_K_TANKA = CType(ReportFooter.Controls(6), DataDynamics.ActiveReports.TextBox)
        txtTOTAL_KINGAKU_NEBIK = CType(ReportFooter.Controls(7), DataDynamics.ActiveReports.TextBox)
        txtTOTAL_KINGAKU_ZENNEN = CType(ReportFooter.Controls(8), DataDynamics.ActiveReports.TextBox)
        txtTOTAL_KINGAKU_KINGAKU = CType(ReportFooter.Controls(9), DataDynamics.ActiveReports.TextBox)
        txtTOTAL_KYAKU_ZENNEN = CType(ReportFooter.Controls(10), DataDynamics.ActiveReports.TextBox)
        txtTOTAL_KYAKU_KYAKU = CType(ReportFooter.Controls(11), DataDynamics.ActiveReports.TextBox)
        txtTOTAL_KOSU_K_POINT = CType(ReportFooter.Controls(12), DataDynamics.ActiveReports.TextBox)
        txtTOTAL_KOSU_ZENNEN = CType(ReportFooter.Controls(13), DataDynamics.ActiveReports.TextBox)
        txtTOTAL_KOSU_KOSU = CType(ReportFooter.Controls(14), DataDynamics.ActiveReports.TextBox)
        ' Label7 and Line4 also belong to the report footer that DataInitialize hides.
        Label7 = CType(ReportFooter.Controls(15), DataDynamics.ActiveReports.Label)
        Line4 = CType(ReportFooter.Controls(16), DataDynamics.ActiveReports.Line)

    End Sub
#End Region

End Class
