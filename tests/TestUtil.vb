Imports System.Linq
Imports System.Reflection

''' <summary>
''' テストの共通処理：テスト用データベース、共通設定、画面の起動、モーダル画面への応答。
''' </summary>
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Module TestUtil

    ''' <summary>
    ''' MT2313_TEST_DB overrides the local database on port 55432.
    ''' </summary>
    Public ReadOnly gstrTestDB As String = If(Environment.GetEnvironmentVariable("MT2313_TEST_DB"), "Host=127.0.0.1;Port=55432;Username=postgres;Database=mt2313")
    Public ReadOnly gstrINI As String = Path.Combine(Application.StartupPath, "INI")
    Public ReadOnly gstr画面定義 As String = Path.Combine(gstrINI, "MT2313_仕入先仕入推移表.xml")
    Public ReadOnly gstr共通設定 As String = Path.Combine(gstrINI, "共通初期設定.xml")
    Public ReadOnly Shift_JIS As Text.Encoding = Text.Encoding.GetEncoding("Shift_JIS")

    ''' <summary>
    ''' Each call opens and disposes its own connection. One command can carry several statements
    ''' separated by semicolons, as subテストデータ does.
    ''' </summary>
    Public Sub subSQL(ByVal strSQL As String)
        Using cnn As New Npgsql.NpgsqlConnection(gstrTestDB)
            cnn.Open()
            Using cmd As New Npgsql.NpgsqlCommand(strSQL, cnn)
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' 店舗 1・2、仕入先 100・200・300 と 2026/11 を基準にした仕入・予算・前年の実績。
    ''' </summary>
    Public Sub subテストデータ()
        ' Company 1 is reset to start month 4 and month-end closing, so changes made by a test do
        ' not carry into the next one. The November 2026 rows are the main data, October 2026 and
        ' November 2025 feed the previous-month and prior-year figures, and 20261201 sits just
        ' past November to test the end of the range.
        subSQL("TRUNCATE tenpo, siire, urtzm; UPDATE systm SET hajime = 4, sime = 0 WHERE kaisya = 1;" &
               "INSERT INTO tenpo VALUES (1, 1, '本店'), (1, 2, '駅前店');" &
               "INSERT INTO siire VALUES (1, 100, '青果仕入'), (1, 200, '鮮魚仕入'), (1, 300, '精肉仕入');" &
               "INSERT INTO urtzm (hiduke, tenpo, siire, sirall_kosu, sirall_dkei, sirall_ukei, yos_s_dkei) VALUES " &
               "(20261105, 1, 100, 10, 8000, 10000, 10000), (20261120, 1, 100, 1, 1000, 1250, 0), (20261020, 1, 100, 5, 4000, 5000, 5000)," &
               "(20261110, 1, 200, 3, 3000, 4000, 2000), (20261115, 2, 100, 2, 2000, 2500, 4000)," &
               "(20251120, 2, 300, 1, 1000, 1250, 0), (20251105, 1, 100, 4, 4000, 5000, 0), (20261201, 1, 100, 9, 9000, 9999, 0)")
    End Sub

    ''' <summary>
    ''' プログラムの場所（Application.StartupPath、テストではテスト実行ホストの場所）の INI に
    ''' 出荷した共通設定をテスト用データベースの接続で置く。
    ''' </summary>
    Public Sub sub設定準備()
        ' The shipped copy sits next to the test assembly. The pattern does not cross line breaks,
        ' so the Xmlオラクル element must stay on one line to be replaced.
        Dim strXml As String = File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "INI", "共通初期設定.xml"), Shift_JIS)
        Directory.CreateDirectory(gstrINI)
        strXml = Text.RegularExpressions.Regex.Replace(strXml, "<Xmlオラクル>.*</Xmlオラクル>", "<Xmlオラクル>" & gstrTestDB & "</Xmlオラクル>")
        File.WriteAllText(gstr共通設定, strXml, Shift_JIS)
    End Sub

    ''' <summary>
    ''' Calls a non-public instance method by name; an unknown name fails because GetMethod returns
    ''' Nothing.
    ''' </summary>
    Public Function fnc非公開(ByVal obj As Object, ByVal strName As String, ParamArray objArgs() As Object) As Object
        Return obj.GetType().GetMethod(strName, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(obj, objArgs)
    End Function

    ''' <summary>
    ''' Sub Main と同じく共通オブジェクトを作って mFrmMT2313 を動かし、印刷範囲画面が出たら
    ''' subAction を実行して最後に F1 で終わる。コマンドラインはテスト実行の引数なので、
    ''' Load の後で strCommand（第１引数）に置き換える。
    ''' </summary>
    Public Sub sub画面実行(ByVal subAction As Action(Of Frmプリント範囲), Optional ByVal strCommand As String = Nothing)
        ' The error starts as a timeout and is cleared only when the print range screen appears,
        ' so a screen that never shows is reported after ShowDialog returns.
        Dim exErr As Exception = New TimeoutException("印刷範囲画面が出ない")
        Dim intTick As Integer
        sub設定準備()
        sub共通オブジェクト生成()
        'プロセスに１回の起動と同じく、画面定義の配列を新しくする
        ReDim gudtチェックボックス項目Data(2), gudtラジオボックス項目Data(3), gudtCommandData(5)
        Dim frm As New mFrmMT2313
        AddHandler frm.Load, Sub()
                                 For intI As Integer = 1 To 5
                                     gudtCommandData(intI).mstrConnand = Nothing
                                 Next
                                 gudtCommandData(1).mstrConnand = strCommand
                             End Sub
        ' The timer polls every 300 ms and closes the main form after 200 ticks, about a minute.
        ' It stops before running the action so the action runs only once. Exceptions are held and
        ' rethrown after ShowDialog, and F1 is sent even after a failure so that the screen still
        ' closes.
        Dim tmr As New Timer With {.Interval = 300}
        AddHandler tmr.Tick, Sub()
                                 intTick += 1
                                 If intTick > 200 Then frm.Close()
                                 If gFrmプリント範囲 Is Nothing OrElse Not gFrmプリント範囲.Visible Then Exit Sub
                                 tmr.Stop()
                                 exErr = Nothing
                                 Try
                                     subAction(gFrmプリント範囲)
                                 Catch ex As Exception
                                     exErr = ex
                                 End Try
                                 subキー(gFrmプリント範囲, Keys.F1)
                             End Sub
        tmr.Start()
        frm.Enabled = True
        frm.ShowDialog()
        tmr.Dispose()
        ' Answer timers that never fired are disposed as well, so one cannot answer a dialog in a
        ' later test.
        mlst応答.ForEach(Sub(t) t.Dispose())
        mlst応答.Clear()
        If exErr IsNot Nothing Then Throw New Exception(exErr.ToString())
    End Sub

    Private ReadOnly mlst応答 As New List(Of Timer)

    Public Sub subキー(ByVal frm As Form, ByVal keyData As Keys)
        ' Calling the protected OnKeyDown runs the form's own key handling without needing
        ' keyboard focus.
        fnc非公開(frm, "OnKeyDown", New KeyEventArgs(keyData))
    End Sub

    ''' <summary>
    ''' 次に開くモーダル画面（保存ダイアログ・メッセージ）に fncAnswer で答える。答えた画面の題名を返す。
    ''' </summary>
    Public Function fnc応答(ByVal fncAnswer As Func(Of Form, Boolean)) As List(Of String)
        ' Stopping after the first form that fncAnswer accepts means each call answers at most one
        ' form. Forms it rejects are left for other timers. The OpenForms snapshot is taken
        ' because answering a form can close it while the loop is running.
        Dim lstTitle As New List(Of String)
        Dim tmr As New Timer With {.Interval = 200}
        AddHandler tmr.Tick, Sub()
                                 For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
                                     If f.Modal AndAlso f.Visible AndAlso fncAnswer(f) Then
                                         lstTitle.Add(f.Text)
                                         tmr.Stop()
                                         Exit For
                                     End If
                                 Next
                             End Sub
        tmr.Start()
        mlst応答.Add(tmr)
        Return lstTitle
    End Function

    ''' <summary>
    ''' 保存ダイアログにファイル名を入れて保存する（Nothing ならキャンセル）。
    ''' </summary>
    Public Function fnc保存応答(ByVal strFile As String) As List(Of String)
        Return fnc応答(Function(f)
                         If f.GetType().Name <> "DialogForm" Then Return False
                         If strFile Is Nothing Then
                             f.CancelButton.PerformClick()
                         Else
                             ' The exact ComboBox type with DropDown style selects the editable
                             ' file name box.
                             f.Controls.OfType(Of ComboBox).First(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown).Text = strFile
                             f.AcceptButton.PerformClick()
                         End If
                         Return True
                     End Function)
    End Function

End Module

''' <summary>
''' テストの間だけ INI フォルダーを置き、終わりに消す。
''' </summary>
Public Class 画面環境
    Implements IDisposable

    ''' <summary>
    ''' Recorded at construction, so Dispose removes the INI folder only if it did not exist when
    ''' the fixture was created.
    ''' </summary>
    Private ReadOnly mblnNew As Boolean = Not Directory.Exists(gstrINI)

    Public Sub Dispose() Implements IDisposable.Dispose
        If mblnNew AndAlso Directory.Exists(gstrINI) Then Directory.Delete(gstrINI, True)
    End Sub
End Class

''' <summary>
''' Both test classes share one 画面環境, and with parallel runs disabled they execute one after
''' another.
''' </summary>
<CollectionDefinition("画面")>
Public Class 画面Collection
    Implements ICollectionFixture(Of 画面環境)
End Class
