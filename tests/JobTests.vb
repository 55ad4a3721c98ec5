''' <summary>
''' 利用者の操作どおりのジョブ：開始、F5 表示、F6 即印字、F7 ＰＤＦ、F8 ＣＳＶ、F1 終了、Shift+F5 設定。
''' </summary>
<Collection("画面")>
Public Class JobTests

    ''' <summary>
    ''' Shared output folder for the CSV and PDF file names given to the save dialog. The F8 test
    ''' also expects the last-CSV-folder setting to end up as exactly this path.
    ''' </summary>
    Private ReadOnly mstrDir As String = Path.Combine(Path.GetTempPath(), "mt2313ジョブ")

    ''' <summary>
    ''' xUnit builds a new instance for every test, so this runs before each one. It prepares the
    ''' folder and test data, then deletes the screen definition file. Each test therefore starts
    ''' without that file, and the first test can show that starting the screen creates it.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(mstrDir)
        subテストデータ()
        If File.Exists(gstr画面定義) Then File.Delete(gstr画面定義)
    End Sub

    ''' <summary>
    ''' Fixes the base date so period headers do not depend on today. It returns the form so the
    ''' call can be passed straight to subキー. With 2026/11/30, the CSV's first period header reads
    ''' 2025/11/01-2025/11/30.
    ''' </summary>
    Private Function fnc基準日(ByVal frm As Frmプリント範囲) As Frmプリント範囲
        frm.txt日付From.Text = "2026/11/30"
        Return frm
    End Function

    <Fact>
    Public Sub 開始で設定と画面定義を読み印刷範囲画面が出る()
        sub画面実行(Sub(frm)
                        Assert.Equal(1, gintIni会社)
                        Assert.Equal(gstrTestDB, gstrIniオラクル)
                        Assert.Equal(4, gint期首)
                        Assert.True(File.Exists(gstr画面定義))
                        Assert.Equal("MT2313仕入先別仕入推移表", frm.Text)
                        Assert.Equal("仕入先別仕入推移表", frm.CntHP.mcntHP_NAME(0))
                        Assert.True(frm.txt店舗From.Visible And frm.txt店舗To.Visible And frm.txt仕入先From.Visible And frm.txt日付From.Visible)
                        Assert.False(frm.txt年月From.Visible Or frm.lbl年月.Visible Or frm.txt日付To.Visible Or frm.txt部門From.Visible)
                        ' Without an argument the store range defaults to 0 through 99999 and the
                        ' date field to today in yyyy/MM/dd form.
                        Assert.Equal({"0", "99999"}, {frm.txt店舗From.Text, frm.txt店舗To.Text})
                        Assert.Equal(Format(Now, "yyyy/MM/dd"), frm.txt日付From.Text)
                        Assert.True(frm.chk1_1.Checked And frm.chk1_2.Checked And frm.rbn2_3.Checked And frm.rbn3_1.Checked)
                        Assert.Equal("ＣＳＶ", frm.CntFP.mcntFPstrB_NAME(8))
                    End Sub)
        '引数は期間指定のラジオと店舗欄
        sub画面実行(Sub(frm) Assert.True(frm.rbn2_2.Checked And frm.txt店舗From.Text = "2"), "2")
    End Sub

    <Fact>
    Public Sub F8でＣＳＶを書く()
        Dim strFile = Path.Combine(mstrDir, "推移.csv")
        Dim strMsg As String = ""
        sub画面実行(Sub(frm)
                        ' The save response is set before F8 so that the save dialog opened by the
                        ' key is answered with this path. The message is read inside the run,
                        ' while the form still exists.
                        fnc保存応答(strFile)
                        subキー(fnc基準日(frm), Keys.F8)
                        strMsg = frm.CntFP.mcntFPstrMsg
                    End Sub)
        Assert.Equal("ＣＳＶを書出しました。", strMsg)
        Assert.Equal(mstrDir, gstrIniCSV_WRITE_PATHLast)
        Dim strLines = File.ReadAllLines(strFile, Shift_JIS)
        ' Nine lines: a title line, the column header and seven data rows. Indexes 4, 7 and 8 are
        ' not checked.
        Assert.Equal(9, strLines.Length)
        Assert.Equal("仕入先別仕入推移表(MT2313)[前１２月]", strLines(0))
        Assert.StartsWith("店舗,店舗名称,仕入先,仕入先名称,2025/11/01-2025/11/30_数量,", strLines(1))
        ' Ten repeated 0,0,0 groups sit between the first three-value group and the last two
        ' groups in each fully checked row.
        Dim strZero = String.Concat(Enumerable.Repeat("0,0,0,", 10))
        Assert.Equal("1,本店,100,青果仕入,4,4000,80.00," & strZero & "5,4000,80.00,11,9000,80.00,", strLines(2))
        Assert.StartsWith("1,本店,200,鮮魚仕入,", strLines(3))
        ' The store 2 row has a non-zero first group only; every later group is zero.
        Assert.Equal("2,駅前店,300,精肉仕入,1,1000,80.00," & strZero & "0,0,0,0,0,0,", strLines(5))
        ' The store total row leaves the store column empty. It differs from row 2 only in the
        ' last group: 13,11000 against 11,9000.
        Assert.Equal(",店舗合計,100,青果仕入,4,4000,80.00," & strZero & "5,4000,80.00,13,11000,80.00,", strLines(6))
    End Sub

    <Fact>
    Public Sub ＣＳＶとＰＤＦの中止と誤り()
        Dim lstMsg As New List(Of String)
        sub画面実行(Sub(frm)
                        fnc基準日(frm)
                        ' A Nothing response behaves as a cancelled dialog, which gives the cancel
                        ' message.
                        fnc保存応答(Nothing)
                        subキー(frm, Keys.F8)
                        lstMsg.Add(frm.CntFP.mcntFPstrMsg)
                        ' The same .txt name is refused once by F8 with the .csv message and once
                        ' by F7 with the .pdf message, so each output checks its own extension.
                        fnc保存応答(Path.Combine(mstrDir, "推移.txt"))
                        subキー(frm, Keys.F8)
                        lstMsg.Add(frm.CntFP.mcntFPstrMsg)
                        fnc保存応答(Path.Combine(mstrDir, "推移.txt"))
                        subキー(frm, Keys.F7)
                        lstMsg.Add(frm.CntFP.mcntFPstrMsg)
                        '店舗欄が空、店舗のチェックなし：実行しない
                        Dim lstDialog = fnc保存応答(Nothing)
                        frm.txt店舗From.Text = ""
                        subキー(frm, Keys.F8)
                        ' Appending mblnERR_On adds "True" to the text, so one expected string
                        ' checks both the message and the error flag.
                        lstMsg.Add(frm.CntFP.mcntFPstrMsg & frm.mblnERR_On)
                        frm.txt店舗From.Text = "0"
                        ' With the store field restored, unchecking chk1_1 and chk1_2 on its own
                        ' must still be refused.
                        frm.chk1_1.Checked = False
                        frm.chk1_2.Checked = False
                        subキー(frm, Keys.F8)
                        lstMsg.Add(frm.CntFP.mcntFPstrMsg & lstDialog.Count)
                    End Sub)
        Assert.Equal({"書出しを中止しました。", "ファイル名の拡張子は .csv にしてください。", "ファイル名の拡張子は .pdf にしてください。",
                      "入力に誤りがあります。True", "入力に誤りがあります。0"}, lstMsg)
    End Sub

    <Fact>
    Public Sub F5で帳票を表示する()
        Dim strText As String = ""
        sub画面実行(Sub(frm)
                        fnc応答(Function(f)
                                  ' Only mFrmRptPrint is handled. Its whole document text is taken
                                  ' through GetText, which separates pages with a form-feed line,
                                  ' and the preview is then closed.
                                  If Not TypeOf f Is mFrmRptPrint Then Return False
                                  strText = f.Controls.OfType(Of DataDynamics.ActiveReports.Viewer.Viewer).First().Document.GetText()
                                  f.Close()
                                  Return True
                              End Function)
                        subキー(fnc基準日(frm), Keys.F5)
                    End Sub)
        Assert.Contains("仕入先別仕入推移表(前１２月)", strText)
        Assert.Contains("青果仕入", strText)
        Assert.Contains("[ 店舗計 ]", strText)
        ' The line ending in 4,000 and 12,000 must be followed directly by a line holding 80.00%
        ' and 78.69%, so the percentages sit right under their amounts.
        Assert.Matches("4,000 +12,000 *\r?\n.*80\.00% +78\.69%", strText)
        Assert.Contains("店舗合計", strText)
        Assert.Contains("80.00%", strText)
    End Sub

    <Fact>
    Public Sub F6で即印字しF7でＰＤＦを書く()
        Dim strPdf = Path.Combine(mstrDir, "推移.pdf")
        ' The path uses the same folder and printer-name file as Document.Print. Deleting it and
        ' the PDF first keeps files from an earlier run from passing the checks.
        Dim strSpool = Path.Combine(Path.GetTempPath(), DataDynamics.ActiveReports.Document.SpoolFolderName, "テストプリンター.txt")
        If File.Exists(strSpool) Then File.Delete(strSpool)
        If File.Exists(strPdf) Then File.Delete(strPdf)
        Dim strMsg As String = ""
        sub画面実行(Sub(frm)
                        ' The printer name is set before F6, so the printed text goes to the spool
                        ' file checked below.
                        gstrPrinterNm = "テストプリンター"
                        subキー(fnc基準日(frm), Keys.F6)
                        strMsg = frm.CntFP.mcntFPstrMsg
                        fnc保存応答(strPdf)
                        subキー(frm, Keys.F7)
                    End Sub)
        Assert.Equal("印刷しました。", strMsg)
        Assert.Contains("鮮魚仕入", File.ReadAllText(strSpool))
        ' Only the %PDF- header is checked here, not the pages.
        Assert.StartsWith("%PDF-", File.ReadAllText(strPdf))
    End Sub

    <Fact>
    Public Sub F1で担当者を保存しShiftF5でプリンターを登録する()
        sub画面実行(Sub(frm)
                        fnc応答(Function(f)
                                  If Not TypeOf f Is FrmMT2313_設定 Then Return False
                                  ' The settings form opened by Shift+F5 is answered by typing a
                                  ' name into its first ComboBox and clicking the first button
                                  ' whose text contains 登録.
                                  f.Controls.OfType(Of ComboBox).First().Text = "経理プリンター"
                                  f.Controls.OfType(Of Button).First(Function(b) b.Text.Contains("登録")).PerformClick()
                                  Return True
                              End Function)
                        subキー(frm, Keys.Shift Or Keys.F5)
                        ' The registered name takes effect at once, both in gstrPrinterNm and in
                        ' CntHP.mcntHP_NAME(11).
                        Assert.Equal("経理プリンター", gstrPrinterNm)
                        Assert.Equal("経理プリンター", frm.CntHP.mcntHP_NAME(11))
                        ' Set before the run ends. The common settings file checked afterwards
                        ' must hold it padded to five digits, so 42 becomes 00042.
                        frm.glngIni担当者 = 42
                    End Sub)
        Assert.Contains("<Xml担当者>00042</Xml担当者>", File.ReadAllText(gstr共通設定, Shift_JIS))
        Assert.Contains("<Xmlプリンター>経理プリンター</Xmlプリンター>", File.ReadAllText(gstr画面定義, Shift_JIS))
        ' The constructor deletes the screen definition only before the test, so this fresh run
        ' reads the file written above and shows the registered printer again.
        sub画面実行(Sub(frm) Assert.Equal("経理プリンター", frm.CntHP.mcntHP_NAME(11)))
    End Sub

End Class
