' このファイルは DataDynamics ActiveReports 帳票エンジンの素朴な代替（スタンドイン）です。
' 本物のエンジンはどのパッケージレジストリからも入手できないため、MT2313 の呼び出し側
' （RptMT2313_Out.vb と mFrmRptPrint）が使うメンバーだけを持っています。
' ここはセクション上に置く部品（ラベル、テキストボックス、線）とその一覧です。

#Region "列挙型"
''' <summary>集計を区切る範囲。None / Group はグループごとに初期化し、All は帳票全体で続ける。</summary>
Public Enum SummaryRunning
    None = 0
    Group = 1
    All = 2
End Enum

''' <summary>集計の種類。Sum は DataField の合計、PageCount は頁番号。</summary>
Public Enum SummaryType
    None = 0
    Sum = 1
    PageCount = 2
End Enum
#End Region

#Region "部品の基底"
''' <summary>
''' セクション上の部品の共通部分。位置と幅はインチ単位で、文字に直すときは
''' Left × 1インチあたりの文字数 で桁位置を決める。
''' </summary>
Public MustInherit Class ReportControl
    Public Property Name As String = ""
    Public Property Text As String = ""
    Public Property Visible As Boolean = True
    Public Property Left As Single
    Public Property Top As Single
    Public Property Width As Single
    ''' <summary>値を受け取るフィールド名。空なら値を受け取らない。</summary>
    Public Property DataField As String = ""
    ''' <summary>Left / Right / Center。幅の中での文字の寄せ方。</summary>
    Public Property Alignment As String = "Left"
End Class
#End Region

#Region "部品"
Public Class Label
    Inherits ReportControl
End Class

Public Class TextBox
    Inherits ReportControl

    Public Property SummaryType As SummaryType = SummaryType.None
    Public Property SummaryRunning As SummaryRunning = SummaryRunning.None
    ''' <summary>集計を区切るグループヘッダーの名前。</summary>
    Public Property SummaryGroup As String = ""
    ''' <summary>集計結果の書式（例 "#,##0"）。空なら既定の文字列化。</summary>
    Public Property OutputFormat As String = ""

    ''' <summary>Sum の途中経過（エンジンだけが使う）。</summary>
    Friend mdecSum As Decimal
End Class

''' <summary>線。文字としては描かない。</summary>
Public Class Line
    Inherits ReportControl
End Class
#End Region
