''' <summary>
''' 設定画面（Shift+F5）。この帳票のプリンター名を画面定義ファイルの Xmlプリンター に登録する。
''' </summary>
Public Class FrmMT2313_設定
    Inherits System.Windows.Forms.Form

#Region "変数定義域"
    ''' <summary>
    ''' Editable drop-down, so a printer name that is not installed can still be typed and saved.
    ''' </summary>
    Friend WithEvents cboプリンター As New ComboBox
    Friend WithEvents btn登録 As New Button
    Friend WithEvents btn戻る As New Button
    Private mlblプリンター As New Label
#End Region

    Public Sub New()
        Me.Text = gstrPGMID & " 設定"
        Me.Font = New Font(Me.Font.FontFamily, 11)
        Me.ClientSize = New Size(520, 140)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = FormStartPosition.CenterScreen
        mlblプリンター.Text = "プリンター"
        mlblプリンター.SetBounds(16, 28, 100, 24)
        cboプリンター.SetBounds(120, 24, 380, 24)
        cboプリンター.DropDownStyle = ComboBoxStyle.DropDown
        btn登録.Text = "登録"
        btn登録.SetBounds(300, 84, 96, 36)
        btn戻る.Text = "戻る"
        btn戻る.SetBounds(404, 84, 96, 36)
        ' Esc presses the back button, which closes without writing the file.
        Me.CancelButton = btn戻る
        Me.Controls.AddRange(New Control() {mlblプリンター, cboプリンター, btn登録, btn戻る})
    End Sub

    Private Sub FrmMT2313_設定_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim strNm As String

        'プリンターが無い環境（CUPS なし）では一覧は空のまま
        Try
            For Each strNm In System.Drawing.Printing.PrinterSettings.InstalledPrinters
                cboプリンター.Items.Add(strNm)
            Next
        Catch ex As Exception
        End Try
        ' Shows the current printer name even when it is not in the list.
        cboプリンター.Text = gstrPrinterNm
    End Sub

    ''' <summary>
    ''' 画面定義ファイルを読み、Xmlプリンター だけを書き換えて保存し、ヘッダーに反映する。
    ''' </summary>
    Private Sub btn登録_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn登録.Click
        ' The path is the application path joined directly with the definition file name held by
        ' the print-range form, so that form's mstr画面定義_File must be set before this runs.
        Dim strFile As String = gstrAPL_PATH & gFrmプリント範囲.mstr画面定義_File
        Dim objSJIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
        Dim objSerializer As New Xml.Serialization.XmlSerializer(GetType(mFrmMT2313.XmlData))
        Dim udtXml As mFrmMT2313.XmlData

        ' The whole definition is read and written back with the same Shift_JIS encoding, changing
        ' only the printer field, so every other setting survives the round trip.
        Using srdXml As New IO.StreamReader(strFile, objSJIS)
            udtXml = CType(objSerializer.Deserialize(srdXml), mFrmMT2313.XmlData)
        End Using
        udtXml.Xmlプリンター = Trim(cboプリンター.Text)
        Using wrtXml As New IO.StreamWriter(strFile, False, objSJIS)
            objSerializer.Serialize(wrtXml, udtXml)
        End Using

        ' Updates the in-memory printer name and header slot 11, then calls mcntHP_Disp, so the
        ' change shows without reloading the definition.
        gstrPrinterNm = udtXml.Xmlプリンター
        gFrmプリント範囲.CntHP.mcntHP_NAME(11) = gstrPrinterNm
        gFrmプリント範囲.CntHP.mcntHP_Disp()
        Me.Close()
    End Sub

    Private Sub btn戻る_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn戻る.Click
        Me.Close()
    End Sub

End Class
