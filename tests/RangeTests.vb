''' <summary>
''' ジョブが頼る画面の規則：入力チェックとキー番号、期間の範囲、比率、店舗・仕入先の範囲、
''' 仕入先の０行、データなし。集計は F8 で走らせ、保存ダイアログは中止する。
''' </summary>
<Collection("画面")>
Public Class RangeTests

    ''' <summary>
    ''' Each test gets a new instance, so every test starts from freshly loaded test data and with
    ''' no screen definition file. The last test reads that file back after one run of the screen,
    ''' which shows that running the screen writes it again.
    ''' </summary>
    Public Sub New()
        subテストデータ()
        If File.Exists(gstr画面定義) Then File.Delete(gstr画面定義)
    End Sub

    ''' <summary>
    ''' The answer timer for the save dialog is started before F8 because a modal dialog opened
    ''' during the key press blocks until something closes it. The resulting rows are keyed as
    ''' "TENPO,SIIRE", so a duplicate store and supplier pair would make ToDictionary throw.
    ''' </summary>
    Private Function fnc集計(ByVal frm As Frmプリント範囲, ByVal strDate As String, ByVal rbn推移 As RadioButton, ByVal rbn比率 As RadioButton) As Dictionary(Of String, DataRow)
        frm.txt日付From.Text = strDate
        rbn推移.Checked = True
        rbn比率.Checked = True
        fnc保存応答(Nothing)
        subキー(frm, Keys.F8)
        Return gdtbMain.Rows.Cast(Of DataRow).ToDictionary(Function(r) CStr(r("TENPO") & "," & r("SIIRE")))
    End Function

    ''' <summary>
    ''' The returned list stays empty until a message is closed. It then holds that message's title,
    ''' so callers can inspect it after the dialog has gone.
    ''' </summary>
    Private Function fncメッセージ応答() As List(Of String)
        Return fnc応答(Function(f)
                         If f.GetType().Name <> "MessageBoxForm" Then Return False
                         f.Close()
                         Return True
                     End Function)
    End Function

    ''' <summary>
    ''' Formats one slot of gudtDataHani as "start-end", the form compared in the period test.
    ''' </summary>
    Private Function fnc範囲(ByVal intSlot As Integer) As String
        Return gudtDataHani(intSlot).intDate_S & "-" & gudtDataHani(intSlot).intDate_E
    End Function

    <Fact>
    Public Sub 入力チェックとキー番号()
        Dim lstKey As New List(Of String)
        sub画面実行(Sub(frm)
                        ' Each notification is recorded together with the error flag at that
                        ' moment, so the expected list shows both which number was sent and
                        ' whether an input error was pending.
                        AddHandler frm.Frmプリント範囲_Out, Sub(e) lstKey.Add(e & ":" & frm.mblnERR_On)
                        subキー(frm, Keys.F3)
                        ' Shift+F1 is reported as 13, which is the function number plus 12.
                        subキー(frm, Keys.Shift Or Keys.F1)
                        ' F2 adds no entry to the expected list, so it notifies nothing here.
                        subキー(frm, Keys.F2)
                        frm.txt店舗From.Text = "5"
                        frm.txt店舗To.Text = "3"
                        ' A store From greater than To is an error: the notification carries True
                        ' and focus returns to the store From box.
                        subキー(frm, Keys.F3)
                        Assert.True(frm.txt店舗From.Focused)
                        frm.txt店舗To.Text = "9"
                        frm.txt仕入先To.Text = "ab"
                        subキー(frm, Keys.F3)
                        frm.txt仕入先To.Text = "999"
                        frm.txt日付From.Text = "2026/13/45"
                        subキー(frm, Keys.F3)
                        '有効なボタンだけがキーと同じ番号を通知する（誤りがあるので F6 は実行されない）
                        For Each strKey In {"F2", "F6"}
                            frm.CntFP.Controls.OfType(Of Button).First(Function(b) b.Text.StartsWith(strKey & vbCrLf)).PerformClick()
                        Next
                    End Sub)
        ' The final "1:True" comes from the F1 that sub画面実行 sends after the action; the flag is
        ' still True because the bad date was never corrected.
        Assert.Equal({"3:False", "13:False", "3:True", "3:True", "3:True", "6:True", "1:True"}, lstKey)
    End Sub

    <Fact>
    Public Sub 期間は週開始曜日と締日と期首月から()
        ' Company 1 is given fiscal start month 4 and closing day 20, which the month and year
        ' ranges below reflect.
        subSQL("UPDATE systm SET hajime = 4, sime = 20 WHERE kaisya = 1")
        Dim lst As New List(Of String)
        sub画面実行(Sub(frm)
                        ' With rbn2_2 the slots step back a week at a time: slot 0 runs from
                        ' Monday 12/14 to the entered date, slot 1 is the week before, and slot 12
                        ' is 84 days earlier, 09/21–09/27.
                        fnc集計(frm, "2026/12/16", frm.rbn2_2, frm.rbn3_1)
                        lst.AddRange({fnc範囲(0), fnc範囲(1), fnc範囲(12)})
                        ' With rbn2_3, slot 0 runs from the day after the 20th to the entered
                        ' date, slot 1 is the previous closing month, and slot 12 is the same
                        ' month a year earlier.
                        fnc集計(frm, "2026/12/16", frm.rbn2_3, frm.rbn3_1)
                        lst.AddRange({fnc範囲(0), fnc範囲(1), fnc範囲(12)})
                        ' With rbn2_4, slot 11 holds the first fiscal month, closing 2026/04/20,
                        ' and slot 0 holds the twelfth, closing 2027/03/20.
                        fnc集計(frm, "2026/12/16", frm.rbn2_4, frm.rbn3_1)
                        lst.AddRange({fnc範囲(0), fnc範囲(11)})
                        ' There is no data for 2024, so this run shows a message that must be
                        ' closed.
                        fncメッセージ応答()
                        fnc集計(frm, "2024/03/01", frm.rbn2_1, frm.rbn3_2)
                        ' Slot 1 is the previous day, 2024/02/29; its prior-year range falls on
                        ' 2023/02/28 because 2023 has no February 29.
                        lst.AddRange({fnc範囲(0), fnc範囲(1), gudtDataHani(1).intDate_ZS & "-" & gudtDataHani(1).intDate_ZE})
                    End Sub)
        Assert.Equal({"20261214-20261216", "20261207-20261213", "20260921-20260927",
                      "20261121-20261216", "20261021-20261120", "20251121-20251220",
                      "20270221-20270320", "20260321-20260420",
                      "20240301-20240301", "20240229-20240229", "20230228-20230228"}, lst)
    End Sub

    <Fact>
    Public Sub 比率と店舗仕入先の範囲()
        Dim lst As New List(Of String)
        sub画面実行(Sub(frm)
                        For Each rbn In {frm.rbn3_1, frm.rbn3_2, frm.rbn3_3, frm.rbn3_4}
                            ' The results follow the November 2026 rows. DKEI for store 1 and
                            ' supplier 100 is 8000 + 1000 = 9000. Under rbn3_1 YOSAN is the UKEI
                            ' sum, 10000 + 1250 = 11250, and the 99999 row adds store 2's 2500 to
                            ' make 13750. Under rbn3_2 it is October's 4000. Under rbn3_3 it is
                            ' store 1's DKEI total, 9000 + 3000 = 12000. Under rbn3_4 it is
                            ' yos_s_dkei, 10000.
                            Dim dic = fnc集計(frm, "2026/11/30", frm.rbn2_3, rbn)
                            lst.Add(dic("1,100")("DKEI") & "/" & dic("1,100")("YOSAN") & " " & dic("99999,100")("YOSAN"))
                        Next
                        frm.txt店舗From.Text = "2"
                        frm.txt仕入先To.Text = "200"
                        ' Store 2 onward and suppliers up to 200 leave only store 2 with supplier
                        ' 100, plus the 99999 row.
                        lst.Add(String.Join(" ", fnc集計(frm, "2026/11/30", frm.rbn2_3, frm.rbn3_1).Keys))
                        frm.chk1_2.Checked = False
                        ' With chk1_2 cleared, the 99999 row is no longer produced.
                        lst.Add(String.Join(" ", fnc集計(frm, "2026/11/30", frm.rbn2_3, frm.rbn3_1).Keys))
                    End Sub)
        Assert.Equal({"9000/11250 13750", "9000/4000 4000", "9000/12000 14000", "9000/10000 14000", "2,100 99999,100", "2,100"}, lst)
    End Sub

    <Fact>
    Public Sub データなしと題名のフラグで仕入先の０行()
        Dim lst As New List(Of String)
        sub画面実行(Sub(frm)
                        fncメッセージ応答()
                        ' 2020/01 has no rows, so the result is empty and focus is sent back to
                        ' the store From box.
                        lst.Add(fnc集計(frm, "2020/01/31", frm.rbn2_3, frm.rbn3_1).Count & " " & frm.txt店舗From.Focused)
                    End Sub)
        ' The saved definition is Shift_JIS, so it is rewritten in that encoding. Changing the
        ' Dummy line's field from 0000 to 0001 makes the next run list every store and supplier
        ' pair, including pairs with no purchases.
        File.WriteAllText(gstr画面定義, File.ReadAllText(gstr画面定義, Shift_JIS).Replace("Dummy,           ,0000,", "Dummy,           ,0001,"), Shift_JIS)
        sub画面実行(Sub(frm) lst.Add(String.Join(" ", fnc集計(frm, "2026/11/30", frm.rbn2_3, frm.rbn3_1).Keys)))
        Assert.Equal({"0 True", "1,100 1,200 1,300 2,100 2,200 2,300 99999,100 99999,200 99999,300"}, lst)
    End Sub

End Class
