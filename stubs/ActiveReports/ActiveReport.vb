' このファイルは DataDynamics ActiveReports 帳票エンジンの素朴な代替（スタンドイン）です。
' 本物のエンジンはどのパッケージレジストリからも入手できないため、MT2313 の呼び出し側
' （RptMT2313_Out.vb と mFrmRptPrint）が使うメンバーだけを持っています。
' ここは帳票本体：埋め込みレイアウト（独自の簡易 XML）の読込み、フィールド、
' DataInitialize → FetchData → 各セクションの Format の順の実行と、頁への割り付けです。

#Region "フィールド"
''' <summary>名前付きの値 1 つ。</summary>
Public Class Field
    Public Property Name As String = ""
    Public Property Value As Object

    Public Sub New(ByVal strName As String)
        Name = strName
    End Sub
End Class

''' <summary>フィールドの一覧。名前は大文字小文字を区別しない。</summary>
Public Class FieldCollection
    Private ReadOnly mdicFields As New Dictionary(Of String, Field)(StringComparer.OrdinalIgnoreCase)

    ''' <summary>フィールドを作る（既にあれば何もしない）。</summary>
    Public Function Add(ByVal strName As String) As Field
        If Not mdicFields.ContainsKey(strName) Then mdicFields.Add(strName, New Field(strName))
        Return mdicFields(strName)
    End Function

    Default Public ReadOnly Property Item(ByVal strName As String) As Field
        Get
            If Not mdicFields.ContainsKey(strName) Then Throw New ArgumentException("フィールドがありません: " & strName)
            Return mdicFields(strName)
        End Get
    End Property

    Public Function Contains(ByVal strName As String) As Boolean
        Return mdicFields.ContainsKey(strName)
    End Function

    ''' <summary>今の値の控え。</summary>
    Friend Function Snapshot() As Dictionary(Of String, Object)
        Dim dic As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        For Each f As Field In mdicFields.Values
            dic(f.Name) = f.Value
        Next
        Return dic
    End Function

    ''' <summary>控えの値に戻す。</summary>
    Friend Sub Restore(ByVal dic As Dictionary(Of String, Object))
        For Each kv As KeyValuePair(Of String, Object) In dic
            Add(kv.Key).Value = kv.Value
        Next
    End Sub
End Class
#End Region

''' <summary>
''' 帳票の基底。派生クラスは New で LoadLayout を呼び、Sections と Controls から部品を取る。
''' Run() で次の順に動く：DataInitialize 1 回 → ReportHeader → FetchData を EOF まで繰り返し
''' （グループの切替を見てフッター／ヘッダー、そして Detail）→ 残りのグループフッター → ReportFooter。
''' 出来上がりは Document（頁ごとの文字の行としおり）。
''' </summary>
Public Class ActiveReport

#Region "イベント引数"
    ''' <summary>FetchData の引数。EOF を True にすると行の読込みが終わる。</summary>
    Public Class FetchEventArgs
        Inherits EventArgs
        Public Property EOF As Boolean = True
    End Class
#End Region

#Region "イベント"
    Public Event DataInitialize As EventHandler
    Public Event FetchData(ByVal sender As Object, ByVal eArgs As FetchEventArgs)
#End Region

#Region "クラス変数定義"
    Private ReadOnly mSections As New SectionCollection
    Private ReadOnly mFields As New FieldCollection
    Private mDocument As New Document
    ''' <summary>1 インチあたりの文字数（レイアウトの CharsPerInch）。</summary>
    Private mintCharsPerInch As Integer = 16
    ''' <summary>1 頁の行数（レイアウトの LinesPerPage）。</summary>
    Private mintLinesPerPage As Integer = 50

    ' 実行中の状態
    Private mlstGroups As List(Of GroupHeader)
    Private mintOpenGroups As Integer
    Private mlstSums As List(Of TextBox)
    Private mPage As DocumentPage
    Private mintPageHeadLines As Integer
#End Region

#Region "プロパティ"
    Public ReadOnly Property Sections As SectionCollection
        Get
            Return mSections
        End Get
    End Property

    Public ReadOnly Property Fields As FieldCollection
        Get
            Return mFields
        End Get
    End Property

    ''' <summary>Run() の出来上がり。</summary>
    Public ReadOnly Property Document As Document
        Get
            Return mDocument
        End Get
    End Property
#End Region

#Region "レイアウト読込"
    ''' <summary>
    ''' type のアセンブリに埋め込まれた resourceName のレイアウトを読む。
    ''' 形式：&lt;Report CharsPerInch LinesPerPage&gt; の下に &lt;Section Type Name ...&gt; を帳票の順に、
    ''' その下に &lt;Label/TextBox/Line ...&gt; を部品の順に書く（位置はインチ）。
    ''' </summary>
    Public Sub LoadLayout(ByVal type As Type, ByVal resourceName As String)
        Dim xml As New System.Xml.XmlDocument
        Using st As Stream = type.Assembly.GetManifestResourceStream(resourceName)
            If st Is Nothing Then Throw New ArgumentException("レイアウトのリソースがありません: " & resourceName)
            xml.Load(st)
        End Using

        Dim root As System.Xml.XmlElement = xml.DocumentElement
        mintCharsPerInch = CInt(fncAttrSingle(root, "CharsPerInch", mintCharsPerInch))
        mintLinesPerPage = CInt(fncAttrSingle(root, "LinesPerPage", mintLinesPerPage))
        mSections.Clear()

        For Each nodeSec As System.Xml.XmlNode In root.SelectNodes("Section")
            Dim elSec As System.Xml.XmlElement = CType(nodeSec, System.Xml.XmlElement)
            Dim sec As Section
            Select Case elSec.GetAttribute("Type")
                Case "ReportHeader" : sec = New ReportHeader
                Case "PageHeader" : sec = New PageHeader
                Case "GroupHeader"
                    Dim gh As New GroupHeader
                    gh.DataField = elSec.GetAttribute("DataField")
                    If elSec.GetAttribute("NewPage") = "Before" Then gh.NewPage = NewPage.Before
                    gh.RepeatOnPage = (elSec.GetAttribute("RepeatOnPage") = "True")
                    sec = gh
                Case "Detail" : sec = New Detail
                Case "GroupFooter"
                    Dim gf As New GroupFooter
                    gf.HeaderName = elSec.GetAttribute("Header")
                    sec = gf
                Case "PageFooter" : sec = New PageFooter
                Case "ReportFooter" : sec = New ReportFooter
                Case Else
                    Throw New InvalidDataException("セクションの種類が不明です: " & elSec.GetAttribute("Type"))
            End Select
            sec.Name = elSec.GetAttribute("Name")
            sec.Visible = (elSec.GetAttribute("Visible") <> "False")

            For Each nodeCtl As System.Xml.XmlNode In elSec.ChildNodes
                If nodeCtl.NodeType <> System.Xml.XmlNodeType.Element Then Continue For
                sec.Controls.Add(fncNewControl(CType(nodeCtl, System.Xml.XmlElement)))
            Next
            mSections.Add(sec)
        Next

        ' グループヘッダーとフッターの対応
        For Each s As Section In mSections
            If TypeOf s Is GroupFooter Then
                Dim gf As GroupFooter = CType(s, GroupFooter)
                For Each h As Section In mSections
                    If TypeOf h Is GroupHeader AndAlso String.Equals(h.Name, gf.HeaderName, StringComparison.OrdinalIgnoreCase) Then
                        CType(h, GroupHeader).mFooter = gf
                    End If
                Next
            End If
        Next
    End Sub

    Private Function fncNewControl(ByVal el As System.Xml.XmlElement) As ReportControl
        Dim c As ReportControl
        Select Case el.Name
            Case "Label" : c = New Label
            Case "TextBox"
                Dim t As New TextBox
                If el.HasAttribute("SummaryType") Then t.SummaryType = CType([Enum].Parse(GetType(SummaryType), el.GetAttribute("SummaryType")), SummaryType)
                If el.HasAttribute("SummaryRunning") Then t.SummaryRunning = CType([Enum].Parse(GetType(SummaryRunning), el.GetAttribute("SummaryRunning")), SummaryRunning)
                t.SummaryGroup = el.GetAttribute("SummaryGroup")
                t.OutputFormat = el.GetAttribute("OutputFormat")
                c = t
            Case "Line" : c = New Line
            Case Else
                Throw New InvalidDataException("部品の種類が不明です: " & el.Name)
        End Select
        c.Name = el.GetAttribute("Name")
        c.Text = el.GetAttribute("Text")
        c.DataField = el.GetAttribute("DataField")
        c.Visible = (el.GetAttribute("Visible") <> "False")
        c.Left = fncAttrSingle(el, "Left", 0)
        c.Top = fncAttrSingle(el, "Top", 0)
        c.Width = fncAttrSingle(el, "Width", 0)
        If el.HasAttribute("Alignment") Then c.Alignment = el.GetAttribute("Alignment")
        Return c
    End Function

    Private Shared Function fncAttrSingle(ByVal el As System.Xml.XmlElement, ByVal strName As String, ByVal sngDefault As Single) As Single
        If Not el.HasAttribute(strName) Then Return sngDefault
        Return Single.Parse(el.GetAttribute(strName), CultureInfo.InvariantCulture)
    End Function
#End Region

#Region "実行"
    ''' <summary>帳票を作る。出来上がりは Document。</summary>
    Public Sub Run()
        mDocument = New Document
        mlstGroups = New List(Of GroupHeader)
        For Each s As Section In mSections
            If TypeOf s Is GroupHeader Then mlstGroups.Add(CType(s, GroupHeader))
        Next
        mintOpenGroups = 0
        mlstSums = fncSummaryBoxes()

        RaiseEvent DataInitialize(Me, EventArgs.Empty)

        subStartPage()
        subPrint(fncSection(Of ReportHeader)())

        Dim dicPrev As Dictionary(Of String, Object) = Nothing
        Dim strPrevKeys() As String = Nothing
        Do
            Dim e As New FetchEventArgs
            RaiseEvent FetchData(Me, e)
            If e.EOF Then Exit Do

            Dim dicNow As Dictionary(Of String, Object) = mFields.Snapshot()
            Dim strKeys() As String = fncGroupKeys()
            Dim intOpenFrom As Integer = 0
            If dicPrev IsNot Nothing Then
                ' 最初に値の変わったグループから内側を全部閉じる
                intOpenFrom = mlstGroups.Count
                For intG As Integer = 0 To mlstGroups.Count - 1
                    If strKeys(intG) <> strPrevKeys(intG) Then
                        intOpenFrom = intG
                        Exit For
                    End If
                Next
                If intOpenFrom < mlstGroups.Count Then
                    ' フッターは閉じるグループの最後の行の値で出す
                    mFields.Restore(dicPrev)
                    subCloseGroups(intOpenFrom)
                    mFields.Restore(dicNow)
                End If
            End If
            For intG As Integer = intOpenFrom To mlstGroups.Count - 1
                subOpenGroup(intG)
            Next

            subPrint(fncSection(Of Detail)())
            subAddSums()

            dicPrev = dicNow
            strPrevKeys = strKeys
        Loop

        If dicPrev IsNot Nothing Then
            mFields.Restore(dicPrev)
            subCloseGroups(0)
        End If
        subPrint(fncSection(Of ReportFooter)())
        subEndPage()
    End Sub

    Private Function fncSection(Of T As Section)() As T
        For Each s As Section In mSections
            If TypeOf s Is T Then Return CType(s, T)
        Next
        Return Nothing
    End Function

    ''' <summary>各グループの DataField の今の値（文字列）。</summary>
    Private Function fncGroupKeys() As String()
        Dim strKeys(mlstGroups.Count - 1) As String
        For intG As Integer = 0 To mlstGroups.Count - 1
            Dim strField As String = mlstGroups(intG).DataField
            If strField <> "" AndAlso mFields.Contains(strField) Then
                strKeys(intG) = fncToText(mFields(strField).Value)
            Else
                strKeys(intG) = ""
            End If
        Next
        Return strKeys
    End Function

    Private Sub subOpenGroup(ByVal intG As Integer)
        Dim gh As GroupHeader = mlstGroups(intG)
        If gh.NewPage = NewPage.Before AndAlso fncPageHasBody() Then subBreakPage()
        gh.mintStartPage = mDocument.Pages.Count
        ' このグループで区切る集計を 0 に戻す
        For Each t As TextBox In mlstSums
            If t.SummaryType = SummaryType.Sum AndAlso t.SummaryRunning <> SummaryRunning.All AndAlso
               String.Equals(t.SummaryGroup, gh.Name, StringComparison.OrdinalIgnoreCase) Then
                t.mdecSum = 0
            End If
        Next
        subPrint(gh)
        mintOpenGroups = intG + 1
    End Sub

    ''' <summary>内側から intFrom 番目のグループまでを閉じてフッターを出す。</summary>
    Private Sub subCloseGroups(ByVal intFrom As Integer)
        For intG As Integer = mlstGroups.Count - 1 To intFrom Step -1
            subPrint(mlstGroups(intG).mFooter)
            mintOpenGroups = intG
        Next
    End Sub

    Private Function fncSummaryBoxes() As List(Of TextBox)
        Dim lst As New List(Of TextBox)
        For Each s As Section In mSections
            For Each c As ReportControl In s.Controls
                If TypeOf c Is TextBox AndAlso CType(c, TextBox).SummaryType <> SummaryType.None Then lst.Add(CType(c, TextBox))
            Next
        Next
        Return lst
    End Function

    ''' <summary>Detail を 1 行出したあと、Sum の集計に今の行の値を足す。</summary>
    Private Sub subAddSums()
        For Each t As TextBox In mlstSums
            If t.SummaryType = SummaryType.Sum AndAlso t.DataField <> "" AndAlso mFields.Contains(t.DataField) Then
                t.mdecSum += fncToDecimal(mFields(t.DataField).Value)
            End If
        Next
    End Sub
#End Region

#Region "セクションの出力"
    ''' <summary>値を入れ、Format を起こし、見えていれば文字の行にして頁に置く。</summary>
    Private Sub subPrint(ByVal sec As Section, Optional ByVal blnNoBreak As Boolean = False)
        If sec Is Nothing Then Exit Sub
        subBind(sec)
        sec.RaiseFormat()
        If Not sec.Visible Then
            sec.TakeBookmarks()
            Exit Sub
        End If
        ' This stub renders each section as text lines through Render at mintCharsPerInch
        ' characters per inch. ActiveReports instead draws each control graphically at its inch
        ' position.
        Dim lstLines As List(Of String) = sec.Render(mintCharsPerInch)
        Dim clrBack As Color = sec.BackColor

        ' 収まらなければ改頁（頁より大きいセクションは行の途中で改頁する）
        If Not blnNoBreak AndAlso fncPageHasBody() AndAlso mPage.Lines.Count + lstLines.Count > fncCapacity() Then
            subBreakPage()
        End If
        Dim intPage As Integer = mDocument.Pages.Count
        For Each strLine As String In sec.TakeBookmarks()
            mDocument.Bookmarks.Add(New Bookmark(strLine, intPage))
        Next
        For Each strLine As String In lstLines
            If Not blnNoBreak AndAlso fncPageHasBody() AndAlso mPage.Lines.Count >= fncCapacity() Then subBreakPage()
            mPage.Lines.Add(New DocumentLine(strLine, clrBack))
        Next
    End Sub

    ''' <summary>DataField のある部品に値を入れる。集計の箱には合計か頁番号を入れる。</summary>
    Private Sub subBind(ByVal sec As Section)
        For Each c As ReportControl In sec.Controls
            Dim t As TextBox = TryCast(c, TextBox)
            If t IsNot Nothing AndAlso t.SummaryType = SummaryType.PageCount Then
                t.Text = fncPageNumber(t).ToString()
            ElseIf t IsNot Nothing AndAlso t.SummaryType = SummaryType.Sum Then
                If t.OutputFormat <> "" Then
                    t.Text = Strings.Format(t.mdecSum, t.OutputFormat)
                Else
                    t.Text = t.mdecSum.ToString()
                End If
            ElseIf c.DataField <> "" AndAlso mFields.Contains(c.DataField) Then
                c.Text = fncToText(mFields(c.DataField).Value)
            End If
        Next
    End Sub

    ''' <summary>All は帳票の通し頁、Group は SummaryGroup のグループの中での頁。</summary>
    Private Function fncPageNumber(ByVal t As TextBox) As Integer
        Dim intPage As Integer = mDocument.Pages.Count
        If t.SummaryRunning <> SummaryRunning.All AndAlso t.SummaryGroup <> "" Then
            For Each gh As GroupHeader In mlstGroups
                If String.Equals(gh.Name, t.SummaryGroup, StringComparison.OrdinalIgnoreCase) Then
                    Return intPage - gh.mintStartPage + 1
                End If
            Next
        End If
        Return intPage
    End Function

    Private Shared Function fncToText(ByVal objValue As Object) As String
        If objValue Is Nothing OrElse TypeOf objValue Is DBNull Then Return ""
        Return CStr(objValue)
    End Function

    ''' <summary>"1,234" のような桁区切り付きの文字も数にする。数でなければ 0。</summary>
    Private Shared Function fncToDecimal(ByVal objValue As Object) As Decimal
        If objValue Is Nothing OrElse TypeOf objValue Is DBNull Then Return 0
        If TypeOf objValue Is String Then
            Dim decValue As Decimal
            If Decimal.TryParse(CStr(objValue), NumberStyles.Number, CultureInfo.CurrentCulture, decValue) Then Return decValue
            If Decimal.TryParse(CStr(objValue), NumberStyles.Number, CultureInfo.InvariantCulture, decValue) Then Return decValue
            Return 0
        End If
        Try
            Return Convert.ToDecimal(objValue, CultureInfo.InvariantCulture)
        Catch ex As Exception
            Return 0
        End Try
    End Function
#End Region

#Region "頁"
    Private Sub subStartPage()
        mPage = New DocumentPage
        mDocument.Pages.Add(mPage)
        subPrint(fncSection(Of PageHeader)(), True)
        mintPageHeadLines = mPage.Lines.Count
    End Sub

    Private Sub subEndPage()
        subPrint(fncSection(Of PageFooter)(), True)
    End Sub

    ''' <summary>頁を閉じて次の頁を始め、繰り返し指定の開いているグループヘッダーを出し直す。</summary>
    Private Sub subBreakPage()
        subEndPage()
        subStartPage()
        For intG As Integer = 0 To mintOpenGroups - 1
            If mlstGroups(intG).RepeatOnPage Then subPrint(mlstGroups(intG), True)
        Next
    End Sub

    Private Function fncPageHasBody() As Boolean
        Return mPage.Lines.Count > mintPageHeadLines
    End Function

    ''' <summary>頁フッターの分を除いた、本文に使える行数。</summary>
    Private Function fncCapacity() As Integer
        Dim pf As PageFooter = fncSection(Of PageFooter)()
        Dim intFoot As Integer = 0
        If pf IsNot Nothing AndAlso pf.Visible Then intFoot = pf.RowCount()
        ' Page capacity comes from LinesPerPage minus the page footer's rows. ActiveReports takes
        ' it from the paper height and margins.
        Return Math.Max(1, mintLinesPerPage - intFoot)
    End Function
#End Region

End Class
