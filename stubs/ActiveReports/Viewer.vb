' このファイルは DataDynamics ActiveReports 帳票エンジンの素朴な代替（スタンドイン）です。
' 本物のエンジンはどのパッケージレジストリからも入手できないため、MT2313 の呼び出し側
' （RptMT2313_Out.vb と mFrmRptPrint）が使うメンバーだけを持っています。
' ここはプレビュー：帳票の行を等幅フォントの読取り専用テキストボックスに頁ごとに並べます。

Namespace Viewer

    Public Class Viewer
        Inherits System.Windows.Forms.UserControl

#Region "クラス変数定義"
        Private ReadOnly mtxtView As System.Windows.Forms.TextBox
        Private mDocument As DataDynamics.ActiveReports.Document
#End Region

#Region "初期化"
        Public Sub New()
            mtxtView = New System.Windows.Forms.TextBox
            With mtxtView
                .Name = "txtView"
                .Multiline = True
                .ReadOnly = True
                .WordWrap = False
                .ScrollBars = System.Windows.Forms.ScrollBars.Both
                .Font = fncViewFont()
                .BackColor = Color.White
                .Dock = System.Windows.Forms.DockStyle.Fill
            End With
            Me.Controls.Add(mtxtView)
        End Sub

        ''' <summary>全角が半角 2 つ分になる等幅フォント。無ければ既定の等幅フォント。</summary>
        Private Shared Function fncViewFont() As Font
            Const C_FontName As String = "Noto Sans Mono CJK JP"
            Dim fnt As New Font(C_FontName, 9.0F)
            If fnt.Name = C_FontName Then Return fnt
            fnt.Dispose()
            Return New Font(FontFamily.GenericMonospace, 9.0F)
        End Function
#End Region

#Region "プロパティ"
        ''' <summary>表示する帳票。入れると中身を表示し直す。</summary>
        Public Property Document As DataDynamics.ActiveReports.Document
            Get
                Return mDocument
            End Get
            Set(ByVal value As DataDynamics.ActiveReports.Document)
                mDocument = value
                subShow()
            End Set
        End Property
#End Region

#Region "表示"
        ''' <summary>
        ''' The ActiveReports viewer shows rendered page images, but this one only lists each page's
        ''' text lines in a TextBox. Each page is headed by a "---- n / total ----" line and
        ''' followed by a blank line.
        ''' </summary>
        Private Sub subShow()
            If mDocument Is Nothing Then
                mtxtView.Text = ""
                Exit Sub
            End If
            Dim sb As New StringBuilder
            Dim intCount As Integer = mDocument.Pages.Count
            For intP As Integer = 0 To intCount - 1
                sb.Append("---- " & CStr(intP + 1) & " / " & CStr(intCount) & " ----").Append(vbCrLf)
                For Each ln As DocumentLine In mDocument.Pages(intP).Lines
                    sb.Append(ln.Text).Append(vbCrLf)
                Next
                sb.Append(vbCrLf)
            Next
            mtxtView.Text = sb.ToString()
            mtxtView.SelectionStart = 0
            mtxtView.SelectionLength = 0
        End Sub
#End Region

    End Class

End Namespace
