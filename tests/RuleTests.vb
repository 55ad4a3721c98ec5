''' <summary>
''' ジョブが頼る規則：日付管理、集計明細、共通オブジェクト、マスタ。
''' </summary>
<Collection("画面")>
Public Class RuleTests

    ''' <summary>
    ''' Start and end are both intDate, and both range methods run before any caller reads the week,
    ''' month or year fields.
    ''' </summary>
    Private Function fnc日付管理(ByVal int週開始 As Integer, ByVal int締日 As Integer, ByVal int期首 As Integer, ByVal intDate As Integer) As cls日付管理
        Dim obj As New cls日付管理 With {.mint週開始 = int週開始, .mint締日 = int締日, .mint期首 = int期首, .mintStartDate = intDate, .mintEndDate = intDate}
        obj.Fnc日付範囲取得()
        obj.Fnc年月範囲取得()
        Return obj
    End Function

    <Fact>
    Public Sub 週は開始曜日から７日()
        Dim obj = fnc日付管理(2, 0, 4, 20261216)   '水曜、月曜始まり
        Assert.Equal({20261214, 20261220}, {obj.mintStart週日付, obj.mintEnd週日付})
        obj = fnc日付管理(1, 0, 4, 20261213)       '日曜、日曜始まり
        Assert.Equal({20261213, 20261219}, {obj.mintStart週日付, obj.mintEnd週日付})
    End Sub

    '締め月の初日（締日 int締日S で）と締日（締日 int締日E で）
    Private Function fnc月(ByVal int締日S As Integer, ByVal int締日E As Integer, ByVal intDate As Integer) As Integer()
        ' The start and end come from separate runs so that one call can test different closing
        ' days for each edge, such as 0 versus 31.
        Return {fnc日付管理(1, int締日S, 4, intDate).mintStart月日付, fnc日付管理(1, int締日E, 4, intDate).mintEnd月日付}
    End Function

    <Fact>
    Public Sub 締日の月は締日の翌日から()
        ' With closing day 20, 2026/12/20 still belongs to the month that began 11/21, and 12/21
        ' opens the month ending 2027/01/20.
        Assert.Equal({20261121, 20261220}, fnc月(20, 20, 20261220))
        Assert.Equal({20261221, 20270120}, fnc月(20, 20, 20261221))
        '月末締め（0 と 31）、うるう年、月末を過ぎる締日
        Assert.Equal({20240201, 20240229}, fnc月(0, 31, 20240215))
        ' With closing day 30 in a leap year, February has no 30th, so its month ends on 02/29 and
        ' begins on 01/31, the day after January's close.
        Assert.Equal({20240131, 20240229}, fnc月(30, 30, 20240229))
        Assert.Equal({20240301, 20240330}, fnc月(30, 30, 20240301))
    End Sub

    <Fact>
    Public Sub 年度は期首月から１２締め月()
        Dim obj = fnc日付管理(1, 0, 4, 20261216)
        ' December 2026 belongs to the fiscal year 2026/04/01–2027/03/31, while March 2026 belongs
        ' to the year before.
        Assert.Equal({20260401, 20270331}, {obj.mintStart年日付, obj.mintEnd年日付})
        obj = fnc日付管理(1, 0, 4, 20260315)
        Assert.Equal({20250401, 20260331}, {obj.mintStart年日付, obj.mintEnd年日付})
        obj = fnc日付管理(1, 20, 4, 20260321)     '４月締めの月に入る
        Assert.Equal({20260321, 20270320}, {obj.mintStart年日付, obj.mintEnd年日付})
        ' With start month 1 the fiscal year is the calendar year, including leap day.
        obj = fnc日付管理(1, 0, 1, 20240229)
        Assert.Equal({20240101, 20241231}, {obj.mintStart年日付, obj.mintEnd年日付})
    End Sub

    ''' <summary>
    ''' Builds Frm集計明細 over its own connection and lets subPara set the conditions before
    ''' ShowDialog. The Visible check shows that the form hides itself once it has run. The output
    ''' table is read before the connection is disposed.
    ''' </summary>
    Private Function fnc集計(ByVal subPara As Action(Of Frm集計明細)) As DataTable
        subテストデータ()
        Using cnn As New Npgsql.NpgsqlConnection(gstrTestDB)
            cnn.Open()
            Dim frm As New Frm集計明細 With {.gcnnMate = cnn}
            frm.subPara_new()
            frm.WindowState = FormWindowState.Minimized
            frm.gParaヒント(4).strHinto = " /*+ INDEX(urtzm urtzm_idx_1) */ "
            subPara(frm)
            frm.ShowDialog()
            Assert.False(frm.Visible)
            Return frm.gudtOutTable_1
        End Using
    End Function

    <Fact>
    Public Sub 集計は条件と集計キーと取得項目から()
        ' Slot 1 filters on the date. The resulting columns show that slot 7 produces GSIIRE and
        ' slot 3 produces GTENPO, with intGroup 0 ordered ahead of 1. Each measure column is named
        ' after a gPara取得 prefix and a gPara明細 suffix, so 53 with 明細 2 and 3 gives SIRALL_DKEI and
        ' SIRALL_UKEI. Only November counts, so supplier 100 at store 1 totals 8000 + 1000 = 9000.
        Dim dtb = fnc集計(Sub(frm)
                            frm.gPara基本(1).blnWhereFlag = True
                            frm.gPara基本(1).lngFrom = 20261101
                            frm.gPara基本(1).lngTo = 20261130
                            frm.gPara基本(7).intGroup = 0
                            frm.gPara基本(3).intGroup = 1
                            frm.gPara取得(53).blnGetFlag = True
                            frm.gPara明細(2).blnGetFlag = True
                            frm.gPara明細(3).blnGetFlag = True
                        End Sub)
        Assert.Equal({"GSIIRE", "GTENPO", "SIRALL_DKEI", "SIRALL_UKEI"}, dtb.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName).ToArray())
        Assert.Equal({"100,1,9000", "100,2,2000", "200,1,3000"}, dtb.Rows.Cast(Of DataRow).Select(Function(r) r(0) & "," & r(1) & "," & CDec(r(2))).ToArray())

        ' There is no date condition here, so store 2's two rows both count: KOSU 2 + 1 = 3.
        ' Adding 取得(28) produces YOS_S_KOSU, and the columns are compared sorted because their
        ' order is not asserted.
        dtb = fnc集計(Sub(frm)
                        frm.gPara基本(3).blnWhereFlag = True
                        frm.gPara基本(3).lngFrom = 2
                        frm.gPara基本(3).lngTo = 2
                        frm.gPara基本(3).intGroup = 0
                        frm.gPara取得(28).blnGetFlag = True
                        frm.gPara取得(53).blnGetFlag = True
                        frm.gPara明細(1).blnGetFlag = True
                    End Sub)
        Assert.Equal({"GTENPO", "YOS_S_KOSU", "SIRALL_KOSU"}.OrderBy(Function(s) s), dtb.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName).OrderBy(Function(s) s))
        Assert.Equal(1, dtb.Rows.Count)
        Assert.Equal(3D, CDec(dtb.Rows(0)("SIRALL_KOSU")))
    End Sub

    ''' <summary>
    ''' The settings file is written first, and then both start and database open must succeed
    ''' before a test uses the object.
    ''' </summary>
    Private Function fnc共通() As clsCommDB
        sub設定準備()
        Dim obj As New clsCommDB With {.mstrPATH = Application.StartupPath}
        Assert.True(obj.pfc共通開始(Nothing))
        Assert.True(obj.pfcDBOpen())
        Return obj
    End Function

    <Fact>
    Public Sub 共通設定は読んで書き戻す()
        ' psb共通終了 writes the settings back, so a second instance reads the changed CSV path. A
        ' missing folder makes start fail, and an unreachable port makes the open fail, with
        ' Timeout=2 keeping the wait short.
        Dim obj = fnc共通()
        Assert.Equal("1", obj.Xml初期設定.Xml会社)
        Assert.Equal(CInt(obj.Xml初期設定.XmlPrintNo), obj.mintPrintSEQ_999)
        obj.Xml初期設定.XmlCSV_WRITE_PATHLast = "/tmp/往復"
        obj.psb共通終了()
        Dim obj2 As New clsCommDB With {.mstrPATH = Application.StartupPath}
        Assert.True(obj2.pfc共通開始(Nothing))
        Assert.Equal("/tmp/往復", obj2.Xml初期設定.XmlCSV_WRITE_PATHLast)
        Assert.False(New clsCommDB With {.mstrPATH = "/tmp/存在しない"}.pfc共通開始(Nothing))
        obj.Xml初期設定.Xmlオラクル = "Host=127.0.0.1;Port=1;Username=postgres;Database=mt2313;Timeout=2"
        Assert.False(obj.pfcDBOpen())
    End Sub

    <Fact>
    Public Sub メッセージはメッセージ表から()
        Dim obj = fnc共通()
        Assert.True(obj.FncGET_MSG(17, 17))
        Assert.Equal("入力に誤りがあります。", obj.mstrMsg_1)
        ' An unknown message number returns False and also clears mstrMsg_1.
        Assert.False(obj.FncGET_MSG(99, 99))
        Assert.Equal("", obj.mstrMsg_1)
        obj.pfcGetSysdate()
        Assert.Equal(CInt(Format(Now, "yyyyMMdd")), obj.mintSYSDATE)
    End Sub

    <Fact>
    Public Sub 保存先の選択と１行書出し()
        Dim obj = fnc共通()
        Dim strDir = Path.Combine(Path.GetTempPath(), "mt2313保存")
        Directory.CreateDirectory(strDir)
        obj.mstrCSV_Write_Filter = "CSVファイル(*.csv)|*.CSV"
        obj.mstrCSV_Write_Filter_Chk = ".CSV"
        obj.mstrCSV_Write_Name = "a.csv"

        ' Answering with b.csv gives status 0 and stores the folder path. Writing with False
        ' starts the file over, while True appends to it.
        fnc保存応答(Path.Combine(strDir, "b.csv"))
        obj.pfcCSV_Write_Main()
        Assert.Equal(0, obj.mintCSV_Write_Status)
        Assert.Equal(strDir, obj.mstrCSV_Write_Path)
        Assert.True(obj.pfcCSV_Write_Item("MT2313", False, "店舗,仕入先"))
        Assert.True(obj.pfcCSV_Write_Item("MT2313", True, "1,100"))
        Assert.Equal({"店舗,仕入先", "1,100"}, File.ReadAllLines(obj.mstrCSV_Write_File_Name, Shift_JIS))
        Assert.True(obj.pfcCSV_Write_Item("MT2313", False, "新規"))
        Assert.Equal({"新規"}, File.ReadAllLines(obj.mstrCSV_Write_File_Name, Shift_JIS))

        ' Cancelling gives status 1. A name that fails the ".CSV" check gives status 2.
        fnc保存応答(Nothing)
        obj.pfcCSV_Write_Main()
        Assert.Equal(1, obj.mintCSV_Write_Status)
        fnc保存応答(Path.Combine(strDir, "b.txt"))
        obj.pfcCSV_Write_Main()
        Assert.Equal(2, obj.mintCSV_Write_Status)

        obj.mstrCSV_Write_File_Name = Path.Combine(strDir, "無い", "c.csv")
        ' A folder that does not exist makes the write return False.
        Assert.False(obj.pfcCSV_Write_Item("MT2313", False, "x"))
    End Sub

    <Fact>
    Public Sub マスタの名称と０行とシステム()
        subテストデータ()
        Dim objComm = fnc共通()
        Dim objTenpo As New clsTenpo With {.mcnnMate = objComm.mcnnMate, .mobjcommDB = objComm}
        Dim objSiire As New clsSiire With {.mcnnMate = objComm.mcnnMate, .mobjcommDB = objComm, .mintKAISYA = 1}
        Assert.Equal("駅前店", objTenpo.fnc名称取得(2))
        ' An unknown code yields an empty name rather than failing.
        Assert.Equal("", objTenpo.fnc名称取得(9))
        Assert.Equal("鮮魚仕入", objSiire.fnc名称取得(200))
        Assert.Equal("", objSiire.fnc名称取得(999))

        Dim dtb As New DataTable
        dtb.Columns.Add("TENPO", GetType(Integer))
        dtb.Columns.Add("SIIRE", GetType(Integer))
        dtb.Columns.Add("DKEI", GetType(Decimal)).DefaultValue = 0D
        dtb.PrimaryKey = {dtb.Columns(0), dtb.Columns(1)}
        dtb.Rows.Add(1, 100, 5D)
        ' The existing row 1,100 is kept as it is. Each missing pair of store 2 or 99999 with
        ' supplier 100 or 200 is added with DKEI at its default of 0. Supplier 300 lies outside
        ' the range, so it gets no rows.
        objSiire.FncSIIRE_DataTable_Get_A(dtb, True, True, "2", "99999", "100", "200")
        Assert.Equal({"1,100,5", "2,100,0", "2,200,0", "99999,100,0", "99999,200,0"},
                     dtb.Rows.Cast(Of DataRow).Select(Function(r) r(0) & "," & r(1) & "," & r(2)).OrderBy(Function(s) s).ToArray())

        subSQL("UPDATE systm SET hajime = 3, sime = 20 WHERE kaisya = 1")
        Dim objSystm As New clsSystm With {.mcnnMate = objComm.mcnnMate, .mobjcommDB = objComm}
        objSystm.subシステム_Clear_All()
        objSystm.mudtSYSTM(0).mintKAISYA = 1
        ' The row for company 1 is read into mintHAJIME and mintSIME, and the test expects False
        ' for company 2.
        Assert.True(objSystm.fncシステム_get())
        Assert.Equal({3, 20}, {objSystm.mudtSYSTM(0).mintHAJIME, objSystm.mudtSYSTM(0).mintSIME})
        objSystm.mudtSYSTM(0).mintKAISYA = 2
        Assert.False(objSystm.fncシステム_get())
    End Sub

End Class
