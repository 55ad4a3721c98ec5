''' <summary>
''' プリント範囲の入力画面。呼び出し元が渡した画面定義（項目・チェックボックス・ラジオボックス）で
''' 入力欄を配置し、ファンクションキーとボタンの操作を Frmプリント範囲_Out で通知する。
''' </summary>
Public Class Frmプリント範囲
    Inherits System.Windows.Forms.Form

#Region "変数定義域"
    ''' <summary>
    ''' Raised with key number 1–24 after the input check; handlers read mblnERR_On to learn whether
    ''' a field failed.
    ''' </summary>
    Public Event Frmプリント範囲_Out(ByVal intNo As Integer)
    Public Event Frmプリント範囲_ShownGo()

    ''' <summary>
    ''' File name of the screen definition; the settings form joins it to the application path and
    ''' rewrites its printer field.
    ''' </summary>
    Public mstr画面定義_File As String
    ''' <summary>
    ''' Filled by the caller before the form loads; Load reads command data 1–5, items 1–23, check
    ''' groups 1–2 and radio groups 1–3.
    ''' </summary>
    Public gudtCommandData() As udtCommandData
    Public gudtチェックボックス項目Data() As udtボックス項目Data
    Public gudtラジオボックス項目Data() As udtボックス項目Data
    Public gudt項目Data() As udt項目Data
    ''' <summary>
    ''' Key enable table for keys 1–24; it takes effect only when subFkey_Function copies it into
    ''' mblnFkey.
    ''' </summary>
    Public Fkey(24) As Boolean
    ''' <summary>
    ''' True skips the input check, so mblnERR_On stays False for every key.
    ''' </summary>
    Public mblnChk_Cancel As Boolean
    Public glngIni担当者 As Long
    Public mcnnMate As Npgsql.NpgsqlConnection
    Public gobjCommDB As clsCommDB
    ''' <summary>
    ''' True after a key press means a shown field failed the check and now has the focus.
    ''' </summary>
    Public mblnERR_On As Boolean

    Friend WithEvents CntHP As New ctlCntHP
    Friend WithEvents CntFP As New ctlCntFP

    '-- 項目 1～23 の From/To
    Friend WithEvents txt店舗From As New NnsTextBox.NnsTextBox, txt店舗To As New NnsTextBox.NnsTextBox
    Friend WithEvents txt年月From As New NnsTextBox.NnsTextBox, txt年月To As New NnsTextBox.NnsTextBox
    Friend WithEvents txt日付From As New NnsTextBox.NnsTextBox, txt日付To As New NnsTextBox.NnsTextBox
    Friend WithEvents txt大分類From As New NnsTextBox.NnsTextBox, txt大分類To As New NnsTextBox.NnsTextBox
    Friend WithEvents txt分類From As New NnsTextBox.NnsTextBox, txt分類To As New NnsTextBox.NnsTextBox
    Friend WithEvents txt部門From As New NnsTextBox.NnsTextBox, txt部門To As New NnsTextBox.NnsTextBox
    Friend WithEvents txt仕入先From As New NnsTextBox.NnsTextBox, txt仕入先To As New NnsTextBox.NnsTextBox
    Friend WithEvents txtメーカーFrom As New NnsTextBox.NnsTextBox, txtメーカーTo As New NnsTextBox.NnsTextBox
    Friend WithEvents txt商品From As New NnsTextBox.NnsTextBox, txt商品To As New NnsTextBox.NnsTextBox
    Friend WithEvents txt得意先From As New NnsTextBox.NnsTextBox, txt得意先To As New NnsTextBox.NnsTextBox
    Friend WithEvents txt担当者From As New NnsTextBox.NnsTextBox, txt担当者To As New NnsTextBox.NnsTextBox
    Friend WithEvents txtクラスFrom As New NnsTextBox.NnsTextBox, txtクラスTo As New NnsTextBox.NnsTextBox
    Friend WithEvents txt委託From As New NnsTextBox.NnsTextBox, txt委託To As New NnsTextBox.NnsTextBox
    Friend WithEvents txtレポートFrom As New NnsTextBox.NnsTextBox, txtレポートTo As New NnsTextBox.NnsTextBox
    Friend WithEvents txtレジFrom As New NnsTextBox.NnsTextBox, txtレジTo As New NnsTextBox.NnsTextBox
    Friend WithEvents txt品番From As New NnsTextBox.NnsTextBox, txt品番to As New NnsTextBox.NnsTextBox
    Friend WithEvents txtカラーFrom As New NnsTextBox.NnsTextBox, txtカラーTo As New NnsTextBox.NnsTextBox
    Friend WithEvents txtサイズFrom As New NnsTextBox.NnsTextBox, txtサイズTo As New NnsTextBox.NnsTextBox
    Friend WithEvents txt季節From As New NnsTextBox.NnsTextBox, txt季節To As New NnsTextBox.NnsTextBox
    Friend WithEvents txt年月日From As New NnsTextBox.NnsTextBox, txt年月日To As New NnsTextBox.NnsTextBox
    Friend WithEvents txt年月日２From As New NnsTextBox.NnsTextBox, txt年月日２To As New NnsTextBox.NnsTextBox
    Friend WithEvents txt年月日３From As New NnsTextBox.NnsTextBox, txt年月日３To As New NnsTextBox.NnsTextBox
    Friend WithEvents txt年月日４From As New NnsTextBox.NnsTextBox, txt年月日４To As New NnsTextBox.NnsTextBox
    ''' <summary>
    ''' Used as the label of item 2 instead of a new Label, so the caller can reach it by name.
    ''' </summary>
    Friend WithEvents lbl年月 As New Label

    '-- チェックボックス・ラジオボタン（呼び出し元が参照するもの）
    Friend chk1_1, chk1_2 As CheckBox
    Friend rbn1_1, rbn1_2, rbn2_1, rbn2_2, rbn2_3, rbn2_4, rbn2_5, rbn2_6, rbn3_1, rbn3_2, rbn3_3, rbn3_4 As RadioButton

    ''' <summary>
    ''' Index 0 is Nothing so each index equals the item number 1–23.
    ''' </summary>
    Private mtxtFrom(), mtxtTo() As NnsTextBox.NnsTextBox
    Private mlbl(23), mlblKara(23) As Label
    Private mgbxChk(2), mgbxRbn(3) As GroupBox
    ''' <summary>
    ''' Inner arrays hold buttons at 1–6 with index 0 Nothing; outer index 0 is never filled, check
    ''' groups use 1–2 and radio groups 1–3.
    ''' </summary>
    Private mchk(2)() As CheckBox
    Private mrbn(3)() As RadioButton
    ''' <summary>
    ''' Private copy of Fkey, all False until the first subFkey_Function call, so no function key
    ''' works before it.
    ''' </summary>
    Private mblnFkey(24) As Boolean
#End Region

#Region "画面作成"
    Public Sub New()
        Dim intI As Integer

        Me.Font = New Font(Me.Font.FontFamily, 11)
        Me.ClientSize = New Size(1000, 700)
        Me.FormBorderStyle = FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.KeyPreview = True
        Me.Controls.Add(CntHP)
        Me.Controls.Add(CntFP)

        ' The order of this list fixes each item number: 3 is the date pair and 20–23 are the
        ' year-month-day pairs that the check treats as dates.
        mtxtFrom = New NnsTextBox.NnsTextBox() {Nothing, txt店舗From, txt年月From, txt日付From, txt大分類From, txt分類From, txt部門From, txt仕入先From, txtメーカーFrom, txt商品From, txt得意先From, txt担当者From, txtクラスFrom, txt委託From, txtレポートFrom, txtレジFrom, txt品番From, txtカラーFrom, txtサイズFrom, txt季節From, txt年月日From, txt年月日２From, txt年月日３From, txt年月日４From}
        mtxtTo = New NnsTextBox.NnsTextBox() {Nothing, txt店舗To, txt年月To, txt日付To, txt大分類To, txt分類To, txt部門To, txt仕入先To, txtメーカーTo, txt商品To, txt得意先To, txt担当者To, txtクラスTo, txt委託To, txtレポートTo, txtレジTo, txt品番to, txtカラーTo, txtサイズTo, txt季節To, txt年月日To, txt年月日２To, txt年月日３To, txt年月日４To}
        For intI = 1 To 23
            mlbl(intI) = If(intI = 2, lbl年月, New Label)
            mlbl(intI).AutoSize = True
            mlblKara(intI) = New Label
            mlblKara(intI).Text = "～"
            mlblKara(intI).AutoSize = True
            ' Tab order follows item number, e.g. item 5 gets From 10 and To 11, so Tab and Enter
            ' move through items in number order whatever the layout.
            mtxtFrom(intI).TabIndex = intI * 2
            mtxtTo(intI).TabIndex = intI * 2 + 1
            Me.Controls.AddRange(New Control() {mlbl(intI), mtxtFrom(intI), mlblKara(intI), mtxtTo(intI)})
            mlbl(intI).Visible = False
            mtxtFrom(intI).Visible = False
            mlblKara(intI).Visible = False
            mtxtTo(intI).Visible = False
        Next

        For intI = 1 To 3
            If intI <= 2 Then
                mchk(intI) = New CheckBox() {Nothing, New CheckBox, New CheckBox, New CheckBox, New CheckBox, New CheckBox, New CheckBox}
                ' Group tab indices 51–53 for radio groups and 61–62 for check groups lie above
                ' the text boxes' 2–47, so focus reaches the groups after every field.
                mgbxChk(intI) = pfcGroup作成(mchk(intI), 60 + intI)
            End If
            mrbn(intI) = New RadioButton() {Nothing, New RadioButton, New RadioButton, New RadioButton, New RadioButton, New RadioButton, New RadioButton}
            mgbxRbn(intI) = pfcGroup作成(mrbn(intI), 50 + intI)
        Next
        ' These aliases point at the same button objects, so the caller reads live state through
        ' them.
        chk1_1 = mchk(1)(1) : chk1_2 = mchk(1)(2)
        rbn1_1 = mrbn(1)(1) : rbn1_2 = mrbn(1)(2)
        rbn2_1 = mrbn(2)(1) : rbn2_2 = mrbn(2)(2) : rbn2_3 = mrbn(2)(3)
        rbn2_4 = mrbn(2)(4) : rbn2_5 = mrbn(2)(5) : rbn2_6 = mrbn(2)(6)
        rbn3_1 = mrbn(3)(1) : rbn3_2 = mrbn(3)(2) : rbn3_3 = mrbn(3)(3) : rbn3_4 = mrbn(3)(4)
    End Sub

    ''' <summary>
    ''' Takes ButtonBase() so CheckBox and RadioButton arrays both pass by array covariance; index 0
    ''' is skipped because it is Nothing.
    ''' </summary>
    Private Function pfcGroup作成(ByVal btnBox() As ButtonBase, ByVal intTab As Integer) As GroupBox
        Dim intJ As Integer

        pfcGroup作成 = New GroupBox
        pfcGroup作成.Visible = False
        pfcGroup作成.TabIndex = intTab
        For intJ = 1 To 6
            btnBox(intJ).AutoSize = True
            pfcGroup作成.Controls.Add(btnBox(intJ))
        Next
        Me.Controls.Add(pfcGroup作成)
    End Function

    ''' <summary>
    ''' ShowDialog 直前に渡された画面定義で入力欄・グループを配置し、初期値を入れる。
    ''' </summary>
    Private Sub Frmプリント範囲_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim intI As Integer
        Dim intW As Integer

        Me.glngIni担当者 = ModMT2313_Main.glngIni担当者

        For intI = 1 To 23
            With gudt項目Data(intI)
                ' Width grows with the byte limit, with a floor of 2: limit 6 gives 14 + 60 = 74
                ' pixels, limit 0 or 1 gives 34.
                intW = 14 + 10 * Math.Max(.mintNnsMaxByte, 2)
                mlbl(intI).Text = Trim(.mstrName)
                ' Positions are relative to the item's X and Y: label at X, From at X+130, the
                ' tilde 6 pixels past From's right edge and To 36 pixels past it.
                mlbl(intI).Location = New Point(.mintPosX, .mintPosY + 3)
                mtxtFrom(intI).SetBounds(.mintPosX + 130, .mintPosY, intW, 24)
                mlblKara(intI).Location = New Point(.mintPosX + 136 + intW, .mintPosY + 3)
                mtxtTo(intI).SetBounds(.mintPosX + 166 + intW, .mintPosY, intW, 24)
                ' Initial From and To come from the definition as numbers; the date pair,
                ' command-line arguments and a fixed store overwrite them below.
                mtxtFrom(intI).Text = CStr(.mlngInitFrom)
                mtxtTo(intI).Text = CStr(.mlngInitTo)
                mtxtFrom(intI).mintMaxByte = .mintNnsMaxByte
                mtxtTo(intI).mintMaxByte = .mintNnsMaxByte
                ' mintFlag 1 shows the item; the tilde and To also need mintToTxtFlag 1, otherwise
                ' only From is shown and checked.
                mlbl(intI).Visible = (.mintFlag = 1)
                mtxtFrom(intI).Visible = (.mintFlag = 1)
                mlblKara(intI).Visible = (.mintFlag = 1 And .mintToTxtFlag = 1)
                mtxtTo(intI).Visible = (.mintFlag = 1 And .mintToTxtFlag = 1)
            End With
        Next

        '基準日付はシステム日付から
        txt日付From.Text = Format(gobjCommDB.mintSYSDATE, "0000/00/00")
        ' To starts equal to From, so the default range is one day; mintSYSDATE must be read
        ' before Load, and the format puts slashes after the fourth and sixth digits of the
        ' yyyyMMdd value.
        txt日付To.Text = txt日付From.Text

        'コマンドライン引数（店舗・年月・日付・大分類・分類）
        For intI = 1 To 5
            ' Comparing a String with Nothing by <> treats Nothing as an empty string, so missing
            ' and empty arguments both keep the earlier value; arguments fill From only.
            If gudtCommandData(intI).mstrConnand <> Nothing Then
                mtxtFrom(intI).Text = gudtCommandData(intI).mstrConnand
            End If
        Next

        '処理店舗固定
        If gintIni処理店舗 <> 99999 Then
            ' Any value other than 99999 fixes the store: From shows it and both boxes are locked,
            ' while To keeps its initial value and the check still compares them.
            txt店舗From.Text = CStr(gintIni処理店舗)
            txt店舗From.Enabled = False
            txt店舗To.Enabled = False
        End If

        For intI = 1 To 3
            If intI <= 2 Then Call subGroup配置(mgbxChk(intI), mchk(intI), gudtチェックボックス項目Data(intI))
            Call subGroup配置(mgbxRbn(intI), mrbn(intI), gudtラジオボックス項目Data(intI))
        Next

        For intI = 1 To 23
            ' Focus goes to the first shown and enabled From box; if none qualifies ActiveControl
            ' is left as it was.
            If gudt項目Data(intI).mintFlag = 1 And mtxtFrom(intI).Enabled Then
                Me.ActiveControl = mtxtFrom(intI)
                Exit For
            End If
        Next
    End Sub

    Private Sub subGroup配置(ByVal gbxGroup As GroupBox, ByVal btnBox() As ButtonBase, ByVal udtBox As udtボックス項目Data)
        Dim intJ As Integer

        gbxGroup.Visible = (udtBox.mintFlag = 1)
        gbxGroup.Text = Trim(udtBox.mstrGbxNm)
        gbxGroup.SetBounds(udtBox.mintLocationX, udtBox.mintLocationY, udtBox.mintSizeWidth, udtBox.mintSizeHeight)
        For intJ = 1 To 6
            ' Fields are read by building their names, so the structure's mblnchkNmNFlag,
            ' mstrchkNmN, mintchkNmN_X, mintchkNmN_Y and mblnchkNmN_Chk fields must keep these
            ' exact names.
            btnBox(intJ).Visible = CallByName(udtBox, "mblnchkNm" & intJ & "Flag", CallType.Get)
            btnBox(intJ).Text = Trim(CallByName(udtBox, "mstrchkNm" & intJ, CallType.Get))
            btnBox(intJ).Location = New Point(CallByName(udtBox, "mintchkNm" & intJ & "_X", CallType.Get), CallByName(udtBox, "mintchkNm" & intJ & "_Y", CallType.Get))
            ' Checked is set late-bound because ButtonBase has none; checking one radio button
            ' clears the others in its group box, so if several are marked the highest-numbered
            ' one stays checked.
            CallByName(btnBox(intJ), "Checked", CallType.Let, CallByName(udtBox, "mblnchkNm" & intJ & "_Chk", CallType.Get))
        Next
    End Sub

    Private Sub Frmプリント範囲_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        RaiseEvent Frmプリント範囲_ShownGo()
    End Sub
#End Region

#Region "キー処理"
    ''' <summary>
    ''' Fkey の設定をキー処理に反映する。
    ''' </summary>
    Public Sub subFkey_Function()
        ' Clone makes a separate array, so later edits to Fkey need another call to take effect.
        mblnFkey = CType(Fkey.Clone, Boolean())
    End Sub

    ''' <summary>
    ''' F1～F12 はキー 1～12、Shift+F1～F12 は 13～24。Enter は次の入力欄へ。
    ''' </summary>
    Private Sub Frmプリント範囲_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        Dim intNo As Integer

        If e.KeyCode >= Keys.F1 And e.KeyCode <= Keys.F12 Then
            ' F1–F12 map to 1–12 and Shift adds 12, e.g. Shift+F5 is 5 + 12 = 17.
            intNo = e.KeyCode - Keys.F1 + 1 + If(e.Shift, 12, 0)
            e.SuppressKeyPress = True
            ' Disabled keys raise nothing; KeyPreview, set in New, lets this form see keys before
            ' the focused text box.
            If mblnFkey(intNo) Then Call subKey_Out(intNo)
        ElseIf e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
            ' Enter moves by TabIndex, wrapping after the last control, and is suppressed so the
            ' text box never receives it.
            Me.SelectNextControl(Me.ActiveControl, True, True, True, True)
        End If
    End Sub

    ''' <summary>
    ''' Panel clicks take the same path as keys but without the mblnFkey check.
    ''' </summary>
    Private Sub CntFP_FP_Click(ByVal intNo As Integer) Handles CntFP.FP_Click
        Call subKey_Out(intNo)
    End Sub

    ''' <summary>
    ''' 入力チェックの結果を mblnERR_On に置いてからキー番号を通知する（終了キーも通知する）。
    ''' </summary>
    Private Sub subKey_Out(ByVal intNo As Integer)
        ' Cleared first so a previous error does not reach handlers when the check is skipped.
        mblnERR_On = False
        If mblnChk_Cancel = False Then
            Call pfc入力チェック()
        End If
        RaiseEvent Frmプリント範囲_Out(intNo)
        '子画面（設定・プレビュー）を閉じた後もキー入力をこの画面で受ける
        If Me.Visible And Me.ActiveControl IsNot Nothing Then Me.ActiveControl.Focus()
    End Sub

    ''' <summary>
    ''' 表示中の From/To が空・数値でない・日付でない（項目 3,20～23）・From が To より大きいときは
    ''' mblnERR_On を立ててその欄にフォーカスを置く。
    ''' </summary>
    Private Function pfc入力チェック() As Boolean
        Dim intI As Integer
        Dim intJ As Integer
        Dim blnDate As Boolean
        Dim txtBox As NnsTextBox.NnsTextBox

        For intI = 1 To 23
            With gudt項目Data(intI)
                If .mintFlag = 1 Then
                    ' Items 3 and 20–23 are checked as dates, every other shown item as a number.
                    blnDate = (intI = 3 Or intI >= 20)
                    For intJ = 0 To If(.mintToTxtFlag = 1, 1, 0)
                        txtBox = If(intJ = 0, mtxtFrom(intI), mtxtTo(intI))
                        ' The first failing box takes focus and ends the scan, so only the
                        ' lowest-numbered error is reported.
                        If Trim(txtBox.Text) = "" Or Not If(blnDate, IsDate(txtBox.Text), IsNumeric(txtBox.Text)) Then
                            Return pfc入力エラー(txtBox)
                        End If
                    Next
                    If .mintToTxtFlag = 1 Then
                        ' Compares by value, not as text: From 200 and To 100 fails and puts focus
                        ' on From, while From 9 and To 10 passes.
                        If If(blnDate, CDate(mtxtFrom(intI).Text) > CDate(mtxtTo(intI).Text), CDec(mtxtFrom(intI).Text) > CDec(mtxtTo(intI).Text)) Then
                            Return pfc入力エラー(mtxtFrom(intI))
                        End If
                    End If
                End If
            End With
        Next
        ' Reached only when every shown field passes; subKey_Out ignores the return value and
        ' reads mblnERR_On.
        mblnERR_On = False
        Return True
    End Function

    Private Function pfc入力エラー(ByVal txtBox As NnsTextBox.NnsTextBox) As Boolean
        mblnERR_On = True
        txtBox.Focus()
        txtBox.SelectAll()
        Return False
    End Function
#End Region

End Class
