' このファイルは DataDynamics ActiveReports 帳票エンジンの素朴な代替（スタンドイン）です。
' 本物のエンジンはどのパッケージレジストリからも入手できないため、MT2313 の呼び出し側
' （RptMT2313_Out.vb と mFrmRptPrint）が使うメンバーだけを持っています。
' ここは Run() が作る出来上がりの帳票（頁ごとの文字の行としおり）と、その印刷です。
' 印刷は装置の代わりに、プリンター名を付けたテキストのスプールファイルへ書き出します。

#Region "帳票の中身"
''' <summary>1 行。BackColor はセクションの背景色（PDF では網掛けにする）。</summary>
Public Class DocumentLine
    Public Property Text As String = ""
    Public Property BackColor As Color = Color.Empty

    Public Sub New(ByVal strText As String, ByVal clrBack As Color)
        Text = strText
        BackColor = clrBack
    End Sub

    Public Overrides Function ToString() As String
        Return Text
    End Function
End Class

''' <summary>1 頁分の行。</summary>
Public Class DocumentPage
    Public ReadOnly Property Lines As New List(Of DocumentLine)
End Class

''' <summary>しおり。Label は "\" で階層を区切った文字列、PageNumber は 1 から。</summary>
Public Class Bookmark
    Public Property Label As String = ""
    Public Property PageNumber As Integer

    Public Sub New(ByVal strLabel As String, ByVal intPage As Integer)
        Label = strLabel
        PageNumber = intPage
    End Sub
End Class
#End Region

''' <summary>出来上がった帳票。</summary>
Public Class Document

#Region "定数"
    ''' <summary>プリンター名が空のときに使う名前。</summary>
    Public Const DefaultPrinterName As String = "DefaultPrinter"
    ''' <summary>スプールファイルを置くフォルダ（一時フォルダの下）。</summary>
    Public Const SpoolFolderName As String = "MT2313_SPOOL"
#End Region

#Region "プロパティ"
    ''' <summary>
    ''' Pages here hold only text lines with a background colour, while an ActiveReports Document's
    ''' pages hold drawn page content.
    ''' </summary>
    Public ReadOnly Property Pages As New List(Of DocumentPage)
    Public ReadOnly Property Bookmarks As New List(Of Bookmark)
#End Region

#Region "文字列化"
    ''' <summary>全頁の文字。頁の間は改頁文字（Chr(12)）だけの行で区切る。</summary>
    Public Function GetText() As String
        Dim sb As New StringBuilder
        For intP As Integer = 0 To Pages.Count - 1
            If intP > 0 Then sb.Append(ChrW(12)).Append(vbCrLf)
            For Each ln As DocumentLine In Pages(intP).Lines
                sb.Append(ln.Text).Append(vbCrLf)
            Next
        Next
        Return sb.ToString()
    End Function

    ''' <summary>等幅で並べたときの桁数。半角（ASCII と半角カナ）は 1、それ以外は 2。</summary>
    Public Shared Function DisplayWidth(ByVal strText As String) As Integer
        Dim intW As Integer = 0
        For Each ch As Char In If(strText, "")
            Dim intCode As Integer = AscW(ch)
            If intCode < &H80 OrElse (intCode >= &HFF61 AndAlso intCode <= &HFF9F) Then
                intW += 1
            Else
                intW += 2
            End If
        Next
        Return intW
    End Function
#End Region

#Region "印刷"
    ''' <summary>
    ''' 印刷の代わりに、全頁を %TEMP%\MT2313_SPOOL\（プリンター名）.txt へ UTF-8 で書く（上書き）。
    ''' プリンター名が空なら DefaultPrinterName。書いたパスを返す。
    ''' </summary>
    Public Function Print(ByVal strPrinterName As String) As String
        ' Unlike ActiveReports, whose Document.Print sends the pages to a printer, nothing is
        ' printed here. The printer name only names a text file, and any character not allowed in
        ' file names becomes an underscore.
        Dim strName As String = If(strPrinterName, "").Trim()
        If strName = "" Then strName = DefaultPrinterName
        For Each ch As Char In Path.GetInvalidFileNameChars()
            strName = strName.Replace(ch, "_"c)
        Next
        Dim strFolder As String = Path.Combine(Path.GetTempPath(), SpoolFolderName)
        Directory.CreateDirectory(strFolder)
        Dim strFile As String = Path.Combine(strFolder, strName & ".txt")
        File.WriteAllText(strFile, GetText(), New UTF8Encoding(False))
        Return strFile
    End Function
#End Region

End Class
