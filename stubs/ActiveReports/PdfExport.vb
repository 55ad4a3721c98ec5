' このファイルは DataDynamics ActiveReports 帳票エンジンの素朴な代替（スタンドイン）です。
' 本物のエンジンはどのパッケージレジストリからも入手できないため、MT2313 の呼び出し側
' （RptMT2313_Out.vb と mFrmRptPrint）が使うメンバーだけを持っています。
' ここは PDF 出力：帳票の 1 頁を PDF の 1 頁（A4 横）にし、各行を等幅の並びのまま書きます。
' 文字は埋め込まない CID フォント（Adobe-Japan1、UniJIS-UCS2-HW-H、UCS-2 の 16 進文字列）で、
' 表示側の日本語フォントで描かれます。ASCII は半角の字形になり、半角の CID は幅 500、
' それ以外は 1000 なので、帳票の桁（半角 1・全角 2）がそのまま揃います。

Namespace Export.Pdf

    Public Class PdfExport

#Region "定数"
        ''' <summary>
        ''' The page is always A4 landscape with fixed margins and font size, whereas ActiveReports
        ''' takes the paper size from the report's page settings.
        ''' </summary>
        Private Const C_PageWidth As Integer = 842      'A4 横（pt）
        Private Const C_PageHeight As Integer = 595
        Private Const C_Margin As Integer = 24
        Private Const C_FontSize As Single = 9.0F
        Private Const C_Leading As Single = 10.5F
#End Region

#Region "出力"
        ''' <summary>document を fileName へ PDF で書く。</summary>
        Public Sub Export(ByVal document As Document, ByVal fileName As String)
            ' Unlike the ActiveReports PdfExport, which renders each page's drawn layout, this
            ' writes only the text lines and the row shading of each page. The text sits on a
            ' fixed character grid, line controls are absent, and the font is not embedded.
            Dim lstObjects As New List(Of Byte())     'オブジェクト番号 1 から順の本体
            Dim intPages As Integer = Math.Max(1, document.Pages.Count)

            ' 1:カタログ 2:頁の一覧 3:Type0 フォント 4:CID フォント 5:フォント記述 6～:頁と内容
            Dim sbKids As New StringBuilder
            For intP As Integer = 0 To intPages - 1
                sbKids.Append(CStr(6 + intP * 2)).Append(" 0 R ")
            Next
            lstObjects.Add(fncAscii("<< /Type /Catalog /Pages 2 0 R >>"))
            lstObjects.Add(fncAscii("<< /Type /Pages /Kids [" & sbKids.ToString().TrimEnd() & "] /Count " & intPages & " >>"))
            lstObjects.Add(fncAscii("<< /Type /Font /Subtype /Type0 /BaseFont /Gothic /Encoding /UniJIS-UCS2-HW-H /DescendantFonts [4 0 R] >>"))
            lstObjects.Add(fncAscii("<< /Type /Font /Subtype /CIDFontType0 /BaseFont /Gothic" &
                                    " /CIDSystemInfo << /Registry (Adobe) /Ordering (Japan1) /Supplement 2 >>" &
                                    " /FontDescriptor 5 0 R /DW 1000 /W [1 632 500 8719 8719 500] >>"))
            lstObjects.Add(fncAscii("<< /Type /FontDescriptor /FontName /Gothic /Flags 5 /FontBBox [0 -141 1000 859]" &
                                    " /ItalicAngle 0 /Ascent 859 /Descent -141 /CapHeight 709 /StemV 80 >>"))

            For intP As Integer = 0 To intPages - 1
                Dim lstLines As List(Of DocumentLine)
                If intP < document.Pages.Count Then
                    lstLines = document.Pages(intP).Lines
                Else
                    lstLines = New List(Of DocumentLine)
                End If
                Dim bytContent() As Byte = fncAscii(fncPageContent(lstLines))
                lstObjects.Add(fncAscii("<< /Type /Page /Parent 2 0 R /MediaBox [0 0 " & C_PageWidth & " " & C_PageHeight & "]" &
                                        " /Resources << /Font << /F1 3 0 R >> >> /Contents " & CStr(7 + intP * 2) & " 0 R >>"))
                Dim ms As New MemoryStream
                Dim bytHead() As Byte = fncAscii("<< /Length " & bytContent.Length & " >>" & vbLf & "stream" & vbLf)
                ms.Write(bytHead, 0, bytHead.Length)
                ms.Write(bytContent, 0, bytContent.Length)
                Dim bytTail() As Byte = fncAscii(vbLf & "endstream")
                ms.Write(bytTail, 0, bytTail.Length)
                lstObjects.Add(ms.ToArray())
            Next

            ' 本体と相互参照表（xref の位置はバイト数で数える）
            Using fs As New FileStream(fileName, FileMode.Create, FileAccess.Write)
                Dim lstOffsets As New List(Of Long)
                subWrite(fs, fncAscii("%PDF-1.4" & vbLf))
                subWrite(fs, New Byte() {&H25, &HE2, &HE3, &HCF, &HD3, &HA})
                For intI As Integer = 0 To lstObjects.Count - 1
                    lstOffsets.Add(fs.Position)
                    subWrite(fs, fncAscii(CStr(intI + 1) & " 0 obj" & vbLf))
                    subWrite(fs, lstObjects(intI))
                    subWrite(fs, fncAscii(vbLf & "endobj" & vbLf))
                Next
                Dim lngXref As Long = fs.Position
                Dim sb As New StringBuilder
                sb.Append("xref" & vbLf & "0 " & CStr(lstObjects.Count + 1) & vbLf)
                sb.Append("0000000000 65535 f " & vbLf)
                For Each lngOff As Long In lstOffsets
                    sb.Append(lngOff.ToString("0000000000") & " 00000 n " & vbLf)
                Next
                sb.Append("trailer" & vbLf & "<< /Size " & CStr(lstObjects.Count + 1) & " /Root 1 0 R >>" & vbLf)
                sb.Append("startxref" & vbLf & lngXref.ToString() & vbLf & "%%EOF" & vbLf)
                subWrite(fs, fncAscii(sb.ToString()))
            End Using
        End Sub
#End Region

#Region "内部処理"
        ''' <summary>1 頁の内容：背景色のある行は網掛け、その上に各行の文字。</summary>
        Private Function fncPageContent(ByVal lstLines As List(Of DocumentLine)) As String
            Dim sb As New StringBuilder
            Dim sngTop As Single = C_PageHeight - C_Margin - C_FontSize
            For intI As Integer = 0 To lstLines.Count - 1
                Dim clr As Color = lstLines(intI).BackColor
                If clr.IsEmpty OrElse clr.A = 0 OrElse clr.ToArgb() = Color.White.ToArgb() Then Continue For
                Dim sngY As Single = sngTop - intI * C_Leading - 2.5F
                sb.Append(fncNum(clr.R / 255.0F) & " " & fncNum(clr.G / 255.0F) & " " & fncNum(clr.B / 255.0F) & " rg ")
                sb.Append(fncNum(C_Margin) & " " & fncNum(sngY) & " " & fncNum(C_PageWidth - C_Margin * 2) & " " & fncNum(C_Leading) & " re f" & vbLf)
            Next
            sb.Append("0 0 0 rg" & vbLf)
            sb.Append("BT /F1 " & fncNum(C_FontSize) & " Tf " & fncNum(C_Leading) & " TL " & fncNum(C_Margin) & " " & fncNum(sngTop) & " Td" & vbLf)
            For Each ln As DocumentLine In lstLines
                If ln.Text <> "" Then sb.Append("<" & fncHex(ln.Text) & "> Tj ")
                sb.Append("T*" & vbLf)
            Next
            sb.Append("ET")
            Return sb.ToString()
        End Function

        ''' <summary>UCS-2（ビッグエンディアン）の 16 進。</summary>
        Private Shared Function fncHex(ByVal strText As String) As String
            Dim sb As New StringBuilder
            For Each ch As Char In strText
                sb.Append(AscW(ch).ToString("X4"))
            Next
            Return sb.ToString()
        End Function

        Private Shared Function fncNum(ByVal sngValue As Single) As String
            Return sngValue.ToString("0.###", CultureInfo.InvariantCulture)
        End Function

        Private Shared Function fncAscii(ByVal strText As String) As Byte()
            Return Encoding.ASCII.GetBytes(strText)
        End Function

        Private Shared Sub subWrite(ByVal fs As Stream, ByVal bytData() As Byte)
            fs.Write(bytData, 0, bytData.Length)
        End Sub
#End Region

    End Class

End Namespace
