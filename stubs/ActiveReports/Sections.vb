' このファイルは DataDynamics ActiveReports 帳票エンジンの素朴な代替（スタンドイン）です。
' 本物のエンジンはどのパッケージレジストリからも入手できないため、MT2313 の呼び出し側
' （RptMT2313_Out.vb と mFrmRptPrint）が使うメンバーだけを持っています。
' ここはセクション（帳票の帯）と、その一覧です。

#Region "列挙型"
''' <summary>グループヘッダーの改頁指定。Before はグループの始まりで新しい頁にする。</summary>
Public Enum NewPage
    ''' <summary>
    ''' Only None and Before exist here, while the ActiveReports NewPage enum also has After and
    ''' BeforeAfter.
    ''' </summary>
    None = 0
    Before = 1
End Enum
#End Region

#Region "セクションの基底"
''' <summary>
''' セクションの共通部分。Format イベントのあと、見えている部品（線を除く）を Top ごとに
''' 1 行にまとめ、行の中は Left の順に並べて文字の行にする。
''' </summary>
Public MustInherit Class Section
    Public Property Name As String = ""
    Public Property Visible As Boolean = True
    Public Property BackColor As Color = Color.Empty

    Private ReadOnly mControls As New List(Of ReportControl)
    Private ReadOnly mlstBookmarks As New List(Of String)

    ''' <summary>値を入れたあと、文字にする前に起きる。</summary>
    Public Event Format As EventHandler

    Public ReadOnly Property Controls As List(Of ReportControl)
        Get
            Return mControls
        End Get
    End Property

    ''' <summary>この回の出力にしおりを付ける（"\" で階層を区切る）。</summary>
    Public Sub AddBookmark(ByVal strText As String)
        mlstBookmarks.Add(strText)
    End Sub

    Friend Sub RaiseFormat()
        RaiseEvent Format(Me, EventArgs.Empty)
    End Sub

    ''' <summary>付けられたしおりを取り出して空にする。</summary>
    Friend Function TakeBookmarks() As List(Of String)
        Dim lst As New List(Of String)(mlstBookmarks)
        mlstBookmarks.Clear()
        Return lst
    End Function

    ''' <summary>見えている部品（線を除く）の Top の種類の数＝このセクションの行数。</summary>
    Friend Function RowCount() As Integer
        Dim lstTop As New List(Of Integer)
        For Each c As ReportControl In mControls
            If TypeOf c Is Line OrElse Not c.Visible Then Continue For
            Dim intTop As Integer = CInt(Math.Round(c.Top * 100))
            If Not lstTop.Contains(intTop) Then lstTop.Add(intTop)
        Next
        Return lstTop.Count
    End Function

    ''' <summary>今の状態を文字の行にする。intCpi は 1 インチあたりの文字数。</summary>
    Friend Function Render(ByVal intCpi As Integer) As List(Of String)
        ' ActiveReports draws each control, lines included, at its own position. Here lines are
        ' dropped and the other visible controls become plain text, one row per distinct Top
        ' rounded to 0.01 inch. Text that would overlap earlier text is pushed one column past it.
        Dim dicRows As New SortedDictionary(Of Integer, List(Of ReportControl))
        For Each c As ReportControl In mControls
            If TypeOf c Is Line OrElse Not c.Visible Then Continue For
            Dim intTop As Integer = CInt(Math.Round(c.Top * 100))
            If Not dicRows.ContainsKey(intTop) Then dicRows.Add(intTop, New List(Of ReportControl))
            dicRows(intTop).Add(c)
        Next

        Dim lstLines As New List(Of String)
        For Each lstRow As List(Of ReportControl) In dicRows.Values
            ' 同じ Left なら レイアウトの順
            Dim lstSorted As New List(Of ReportControl)(lstRow)
            lstSorted.Sort(Function(a, b)
                               Dim intCmp As Integer = a.Left.CompareTo(b.Left)
                               If intCmp <> 0 Then Return intCmp
                               Return lstRow.IndexOf(a).CompareTo(lstRow.IndexOf(b))
                           End Function)
            Dim sb As New StringBuilder
            Dim intWidth As Integer = 0
            For Each c As ReportControl In lstSorted
                Dim strText As String = If(c.Text, "").Replace(vbCr, " ").Replace(vbLf, " ")
                If strText = "" Then Continue For
                Dim intTextW As Integer = Document.DisplayWidth(strText)
                Dim intCol As Integer = CInt(Math.Floor(c.Left * intCpi + 0.5))
                Dim intBoxW As Integer = CInt(Math.Floor(c.Width * intCpi))
                Select Case c.Alignment.ToLowerInvariant()
                    Case "right"
                        intCol += Math.Max(0, intBoxW - intTextW)
                    Case "center"
                        intCol += Math.Max(0, (intBoxW - intTextW) \ 2)
                End Select
                ' 前の文字と重なるときは 1 文字空けて後ろへずらす
                If intCol < intWidth Then intCol = intWidth + 1
                sb.Append(" "c, intCol - intWidth)
                sb.Append(strText)
                intWidth = intCol + intTextW
            Next
            lstLines.Add(sb.ToString().TrimEnd())
        Next
        Return lstLines
    End Function
End Class
#End Region

#Region "セクション"
Public Class ReportHeader
    Inherits Section
End Class

Public Class PageHeader
    Inherits Section
End Class

''' <summary>DataField の値が変わるとグループが切り替わる。外側のグループの切替は内側も切り替える。</summary>
Public Class GroupHeader
    Inherits Section
    Public Property DataField As String = ""
    Public Property NewPage As NewPage = NewPage.None
    ''' <summary>True ならグループの途中で頁が変わったとき新しい頁の先頭にもう一度出す。</summary>
    Public Property RepeatOnPage As Boolean

    ''' <summary>このグループが始まった頁の番号（1 から）。頁番号の集計に使う。</summary>
    Friend mintStartPage As Integer = 1
    ''' <summary>このグループの対になるフッター（無いこともある）。</summary>
    Friend mFooter As GroupFooter
End Class

Public Class Detail
    Inherits Section
End Class

''' <summary>HeaderName のグループが閉じるときに出る。値は閉じるグループの最後の行のもの。</summary>
Public Class GroupFooter
    Inherits Section
    Public Property HeaderName As String = ""
End Class

Public Class PageFooter
    Inherits Section
End Class

Public Class ReportFooter
    Inherits Section
End Class
#End Region

#Region "セクションの一覧"
''' <summary>レイアウトに書かれた順にセクションを持つ一覧。名前で引く。</summary>
Public Class SectionCollection
    Inherits List(Of Section)

    Default Public Overloads ReadOnly Property Item(ByVal strName As String) As Section
        Get
            For Each s As Section In Me
                If String.Equals(s.Name, strName, StringComparison.OrdinalIgnoreCase) Then Return s
            Next
            Throw New ArgumentException("セクションがありません: " & strName)
        End Get
    End Property
End Class
#End Region
