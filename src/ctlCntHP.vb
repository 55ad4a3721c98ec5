''' <summary>
''' ヘッダーパネル。タイトル・プログラム名・バージョン・店舗・端末・担当者・プリンターを表示する。
''' </summary>
Public Class ctlCntHP
    Inherits System.Windows.Forms.UserControl

#Region "変数定義域"
    '0 タイトル 1 プログラム名 2 バージョン 3-8 店舗・端末・担当者の見出しと値 9-10 予備 11 プリンター
    Public mcntHP_NAME(11) As String

    Private mlbl(11) As Label
    ''' <summary>
    ''' Label positions indexed like mcntHP_NAME. A negative Y marks slots 9 and 10, which stay
    ''' hidden.
    ''' </summary>
    Private ReadOnly mintX() As Integer = {300, 10, 10, 780, 880, 780, 880, 780, 880, 0, 0, 300}
    Private ReadOnly mintY() As Integer = {14, 10, 34, 10, 10, 34, 34, 58, 58, -1, -1, 66}
#End Region

    Public Sub New()
        Dim intI As Integer

        Me.Height = 100
        Me.Dock = DockStyle.Top
        Me.BackColor = Color.SteelBlue
        Me.ForeColor = Color.White
        For intI = 0 To 11
            mlbl(intI) = New Label
            mlbl(intI).AutoSize = True
            mlbl(intI).Location = New Point(mintX(intI), mintY(intI))
            ' Only slots with a negative Y are hidden. The printer label is shown here but hidden
            ' again in mcntHP_Disp until a name is set.
            mlbl(intI).Visible = (mintY(intI) >= 0)
            Me.Controls.Add(mlbl(intI))
        Next
        mlbl(0).Font = New Font(Me.Font.FontFamily, 20, FontStyle.Bold)
        Call mcntHP_Init()
    End Sub

    ''' <summary>
    ''' 表示名称を空にする。
    ''' </summary>
    Public Sub mcntHP_Init()
        Dim intI As Integer

        For intI = 0 To 11
            mcntHP_NAME(intI) = ""
        Next
    End Sub

    ''' <summary>
    ''' mcntHP_NAME の内容をラベルに表示する。プリンターは設定があるときだけ表示する。
    ''' </summary>
    Public Sub mcntHP_Disp()
        Dim intI As Integer

        For intI = 0 To 10
            mlbl(intI).Text = mcntHP_NAME(intI)
        Next
        ' The prefix means the text is never empty, so visibility is decided by the name alone on
        ' the next line.
        mlbl(11).Text = "プリンター: " & mcntHP_NAME(11)
        mlbl(11).Visible = Len(Trim(mcntHP_NAME(11))) > 0
        ' The title is centred after its text is set, since AutoSize changes its width. The
        ' centring uses the control's width at the time of the call.
        mlbl(0).Left = (Me.Width - mlbl(0).Width) \ 2
        Me.Refresh()
    End Sub

End Class
