''' <summary>
''' ファンクションパネル。F1～F12 のボタン、メッセージ、プログレスバーを表示する。
''' 有効なボタンのクリックは FP_Click でキー番号を通知する。
''' </summary>
Public Class ctlCntFP
    Inherits System.Windows.Forms.UserControl

#Region "変数定義域"
    Public Event FP_Click(ByVal intNo As Integer)

    ''' <summary>
    ''' The arrays hold 25 entries (0 to 24). Only entries 1 to 12 are shown on buttons.
    ''' </summary>
    Public mcntFPintF_FUNC(24) As Boolean
    Public mcntFPstrL_NAME(24) As String
    Public mcntFPstrB_NAME(24) As String
    Public mcntFPcolBColor(24) As Color
    Public mcntFPcolFColor(24) As Color
    Public mcntFPstrMsg As String = ""
    '0 最大値 1 現在値
    Public mcntFPintPbar(1) As Integer

    ''' <summary>
    ''' Slot 0 is never created. Buttons occupy 1 to 12, so a button's index equals its key number.
    ''' </summary>
    Private mbtnF(12) As Button
    Private mlblMsg As New Label
    Private mprbBar As New ProgressBar
#End Region

    Public Sub New()
        Dim intI As Integer

        Me.Height = 100
        Me.Dock = DockStyle.Bottom
        mlblMsg.AutoSize = True
        mlblMsg.Location = New Point(10, 8)
        mlblMsg.ForeColor = Color.Red
        mprbBar.SetBounds(630, 8, 360, 20)
        Me.Controls.Add(mlblMsg)
        Me.Controls.Add(mprbBar)
        For intI = 1 To 12
            mbtnF(intI) = New Button
            ' Each key steps 80 pixels, and an extra 12 pixels separates each group of four. For
            ' F5: 10 + 4*80 + 1*12 = 342.
            mbtnF(intI).SetBounds(10 + (intI - 1) * 80 + ((intI - 1) \ 4) * 12, 36, 76, 56)
            ' subBtn_Click reads the key number back from Tag and raises it in FP_Click.
            mbtnF(intI).Tag = intI
            mbtnF(intI).TabStop = False
            AddHandler mbtnF(intI).Click, AddressOf subBtn_Click
            Me.Controls.Add(mbtnF(intI))
        Next
        ' At startup every key is disabled until the owner sets mcntFPintF_FUNC and calls
        ' cntsubFP_Disp(1).
        Call mcntFP_Init()
        Call cntsubFP_Disp(1)
    End Sub

    ''' <summary>
    ''' 全キーを無効・既定色・名称なしに戻し、メッセージとバーを消す。
    ''' </summary>
    Public Sub mcntFP_Init()
        Dim intI As Integer

        For intI = 0 To 24
            mcntFPintF_FUNC(intI) = False
            ' The label cycles through F1 to F12. Index 0 gives (11 Mod 12) + 1 = 12, i.e. "F12",
            ' and index 13 gives (24 Mod 12) + 1 = 1, i.e. "F1".
            mcntFPstrL_NAME(intI) = "F" & ((intI + 11) Mod 12 + 1)
            mcntFPstrB_NAME(intI) = ""
            mcntFPcolBColor(intI) = SystemColors.Control
            mcntFPcolFColor(intI) = Color.Black
        Next
        mcntFPstrMsg = ""
        mcntFPintPbar(0) = 0
        mcntFPintPbar(1) = 0
    End Sub

    ''' <summary>
    ''' 1 ボタン表示、5 メッセージ表示、6 プログレスバー表示。
    ''' </summary>
    Public Sub cntsubFP_Disp(ByVal intMode As Integer)
        Dim intI As Integer

        Select Case intMode
            Case 1
                For intI = 1 To 12
                    ' The key label goes on the first line and the function name on the second.
                    mbtnF(intI).Text = mcntFPstrL_NAME(intI) & vbCrLf & mcntFPstrB_NAME(intI)
                    mbtnF(intI).BackColor = mcntFPcolBColor(intI)
                    mbtnF(intI).ForeColor = mcntFPcolFColor(intI)
                    ' A disabled button raises no Click, so FP_Click fires only for enabled keys.
                    mbtnF(intI).Enabled = mcntFPintF_FUNC(intI)
                Next
            Case 5
                mlblMsg.Text = mcntFPstrMsg
                ' Refresh repaints at once, so the message appears even while the caller keeps the
                ' UI thread busy.
                mlblMsg.Refresh()
            Case 6
                ' Both values are clamped because ProgressBar throws when Value lies outside its
                ' range. For example, a maximum of 100 and a current value of 150 shows 100, and a
                ' negative maximum becomes 0.
                mprbBar.Maximum = Math.Max(mcntFPintPbar(0), 0)
                mprbBar.Value = Math.Min(Math.Max(mcntFPintPbar(1), 0), mprbBar.Maximum)
                mprbBar.Refresh()
        End Select
    End Sub

    Private Sub subBtn_Click(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent FP_Click(CInt(CType(sender, Button).Tag))
    End Sub

End Class
