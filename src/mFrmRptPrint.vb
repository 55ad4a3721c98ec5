''' <summary>
''' 帳票 RptMT2313_Out を作って、gintPrintType に従い 1:プレビュー（Viewer1 に表示、利用者が閉じる）、
''' 2:gstrPrinterNm（空なら既定のプリンター）へ印刷して閉じる、3:gobjCommDB.mstrCSV_Write_File_Name へ
''' PDF を書いて閉じる。
''' 帳票は New の時点で gdtbMain の行数を取るため、集計より前に作られるこのフォームの New ではなく、
''' 表示された（Shown）ときに作る。
''' </summary>
Public Class mFrmRptPrint

#Region "クラス変数定義"
    Private mRpt As RptMT2313_Out
#End Region

#Region "イベント"
    Private Sub mFrmRptPrint_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Stays True unless preview is chosen. Print, PDF, errors and any other gintPrintType all
        ' close the form.
        Dim blnClose As Boolean = True

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        Try
            '帳票作成
            mRpt = New RptMT2313_Out
            ' Run builds every page before any output, so printing or exporting happens only after
            ' the whole report exists.
            mRpt.Run()

            Select Case gintPrintType
                Case 1  'プレビュー
                    Me.Viewer1.Document = mRpt.Document
                    blnClose = False
                Case 2  '即印字
                    ' If gstrPrinterNm is empty, the report goes to the default printer.
                    mRpt.Document.Print(gstrPrinterNm)
                Case 3  'ＰＤＦ
                    Dim objPdf As New DataDynamics.ActiveReports.Export.Pdf.PdfExport
                    objPdf.Export(mRpt.Document, gobjCommDB.mstrCSV_Write_File_Name)
            End Select
        Catch ex As Exception
            ' If the error happens before preview is set up, blnClose is still True and the form
            ' closes after the message.
            MsgBox(ex.Message, MsgBoxStyle.Critical, Me.Text)
        Finally
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End Try

        If blnClose Then
            Me.Close()
        End If
    End Sub
#End Region

End Class
