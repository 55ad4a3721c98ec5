Imports System.IO
Imports System.Xml.Serialization
Imports Npgsql

''' <summary>
''' 共通オブジェクト：共通設定（INI\共通初期設定.xml）、データベース接続、メッセージ、
''' 保存ファイルの選択、ＣＳＶ１行書出し。
''' </summary>
Public Class clsCommDB

#Region "共通設定XMLの定義"
    ''' <summary>
    ''' Each setting is a string converted by its reader; field names are the XML element names, so
    ''' renaming one stops it from loading.
    ''' </summary>
    Public Structure XmlData
        Public Xml会社 As String
        Public Xml店舗 As String
        Public Xml名称 As String
        Public Xml端末 As String
        Public Xml端末名称 As String
        Public Xml担当者 As String
        Public Xml複数起動 As String
        Public Xmlオラクル As String
        Public XmlCSV_READ_PATH As String
        Public XmlCSV_READ_PATHLast As String
        Public XmlCSV_READ_Last As String
        Public XmlCSV_WRITE_PATH As String
        Public XmlCSV_WRITE_PATHLast As String
        Public XmlCSV_WRITE_Last As String
        Public XmlEXCEL_PATH As String
        Public XmlPDF_PATH As String
        Public XmlLOG_PATH As String
        Public XmlLOG As String
        Public Xml端末Level As String
        Public Xml担当Level As String
        Public XmlメンテMode As String
        Public Xml実行チェック As String
        Public XmlSuperPassWord As String
        Public XmlPrintNo As String
        Public Xml検索 As String
        Public Xml処理店舗 As String
        Public Xmlプリンター As String
        Public Xml週開始曜日 As String
        Public XmlTotalPage As String
    End Structure
#End Region

#Region "変数定義域"
    Public Const C_共通設定_File As String = "\INI\共通初期設定.xml"

    Public Xml初期設定 As XmlData
    ''' <summary>
    ''' Base folder; the full settings path is this plus C_共通設定_File.
    ''' </summary>
    Public mstrPATH As String = ""
    Public mcnnMate As NpgsqlConnection

    ''' <summary>
    ''' yyyyMMdd and HHmmss as integers, set by pfcGetSysdate.
    ''' </summary>
    Public mintSYSDATE As Integer
    Public mintSYSDATE_Time As Integer
    Public mstrMsg_1 As String = ""

    Public mstrCSV_Write_Title As String = ""
    Public mstrCSV_Write_Path As String = ""
    Public mstrCSV_Write_Name As String = ""
    Public mstrCSV_Write_Filter As String = ""
    Public mstrCSV_Write_Filter_Chk As String = ""
    Public mstrCSV_Write_File_Name As String = ""
    Public mintCSV_Write_Status As Integer

    ''' <summary>
    ''' Shift_JIS on both read and write keeps the settings file's encoding unchanged.
    ''' </summary>
    Private Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
    Private serializer As New XmlSerializer(GetType(XmlData))
#End Region

    ''' <summary>
    ''' 帳票の印字番号。共通設定の XmlPrintNo そのもの（Load が gintIniPrintNo に写す値）。
    ''' </summary>
    Public ReadOnly Property mintPrintSEQ_999 As Integer
        Get
            ' Val reads leading digits and gives 0 for empty or non-numeric text, e.g. 12abc gives
            ' 12.
            Return CInt(Val(Xml初期設定.XmlPrintNo))
        End Get
    End Property

#Region "開始・終了"
    ''' <summary>
    ''' 共通設定を読む。読めないときは False。
    ''' </summary>
    Public Function pfc共通開始(ByVal objDummy As Object) As Boolean
        ' If reading or parsing fails, Xml初期設定 keeps its previous value.
        Try
            Using srdXml As New StreamReader(mstrPATH & C_共通設定_File, Shift_JIS)
                Xml初期設定 = CType(serializer.Deserialize(srdXml), XmlData)
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Xml初期設定を共通設定へ書き戻す。
    ''' </summary>
    Public Sub psb共通終了()
        ' Overwrites the whole file; write errors are not caught.
        Using wrt As New StreamWriter(mstrPATH & C_共通設定_File, False, Shift_JIS)
            serializer.Serialize(wrt, Xml初期設定)
        End Using
    End Sub
#End Region

#Region "データベース"
    ''' <summary>
    ''' 接続設定 Xmlオラクル の PostgreSQL へ接続する。できないときは False。
    ''' </summary>
    Public Function pfcDBOpen() As Boolean
        Try
            ' Each call replaces mcnnMate; if Open fails the field still holds the unopened
            ' connection.
            mcnnMate = New NpgsqlConnection(Xml初期設定.Xmlオラクル)
            mcnnMate.Open()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' データベースの日付(yyyyMMdd)と時刻(HHmmss)。
    ''' </summary>
    Public Sub pfcGetSysdate()
        ' Date and time come from the server's local time in one query, so they belong to the same
        ' instant.
        Using cmd As New NpgsqlCommand("SELECT CAST(TO_CHAR(LOCALTIMESTAMP, 'YYYYMMDD') AS INTEGER), CAST(TO_CHAR(LOCALTIMESTAMP, 'HH24MISS') AS INTEGER)", mcnnMate)
            Using rdr As NpgsqlDataReader = cmd.ExecuteReader()
                rdr.Read()
                mintSYSDATE = rdr.GetInt32(0)
                mintSYSDATE_Time = rdr.GetInt32(1)
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' メッセージ番号 intFrom～intTo の最初のメッセージを mstrMsg_1 へ。無いときは False。
    ''' </summary>
    Public Function FncGET_MSG(ByVal intFrom As Integer, ByVal intTo As Integer) As Boolean
        mstrMsg_1 = ""
        ' ExecuteScalar takes the first column of the first row, so ORDER BY makes it the
        ' lowest-numbered message in the range.
        Using cmd As New NpgsqlCommand("SELECT msg FROM msgmf WHERE msg_no BETWEEN @from AND @to ORDER BY msg_no", mcnnMate)
            cmd.Parameters.AddWithValue("from", intFrom)
            cmd.Parameters.AddWithValue("to", intTo)
            Dim objMsg As Object = cmd.ExecuteScalar()
            ' No row gives Nothing and a NULL msg gives DBNull; both return False with mstrMsg_1
            ' empty.
            If objMsg Is Nothing OrElse IsDBNull(objMsg) Then
                Return False
            End If
            mstrMsg_1 = CStr(objMsg)
        End Using
        Return True
    End Function
#End Region

#Region "書出しファイル"
    ''' <summary>
    ''' 保存ダイアログで書出し先を選ぶ。mintCSV_Write_Status 0:選択 1:キャンセル
    ''' 2:拡張子が mstrCSV_Write_Filter_Chk でない 9:エラー。
    ''' </summary>
    Public Sub pfcCSV_Write_Main()
        mstrCSV_Write_File_Name = ""
        Try
            Using dlg As New SaveFileDialog
                dlg.Title = mstrCSV_Write_Title
                dlg.Filter = mstrCSV_Write_Filter
                dlg.FileName = mstrCSV_Write_Name
                If Directory.Exists(mstrCSV_Write_Path) Then
                    dlg.InitialDirectory = mstrCSV_Write_Path
                End If
                ' The typed name is kept as is; the extension is checked afterwards rather than
                ' added.
                dlg.AddExtension = False
                ' No overwrite prompt; pfcCSV_Write_Item with blnAppend False replaces an existing
                ' file.
                dlg.OverwritePrompt = False
                If dlg.ShowDialog() <> DialogResult.OK Then
                    mintCSV_Write_Status = 1
                    Exit Sub
                End If
                mstrCSV_Write_File_Name = dlg.FileName
            End Using
            ' Case-insensitive suffix test, e.g. REPORT.CSV passes a .csv check.
            If Not mstrCSV_Write_File_Name.EndsWith(mstrCSV_Write_Filter_Chk, StringComparison.OrdinalIgnoreCase) Then
                mintCSV_Write_Status = 2
                Exit Sub
            End If
            ' Remembers the folder so the next dialog opens there.
            mstrCSV_Write_Path = Path.GetDirectoryName(mstrCSV_Write_File_Name)
            mintCSV_Write_Status = 0
        Catch ex As Exception
            mintCSV_Write_Status = 9
        End Try
    End Sub

    ''' <summary>
    ''' 選択したファイルへ１行を Shift_JIS で書く。blnAppend が False なら新規作成。
    ''' </summary>
    Public Function pfcCSV_Write_Item(ByVal strPGMID As String, ByVal blnAppend As Boolean, ByVal strData As String) As Boolean
        Try
            ' Each call opens and closes the file and writes strData plus a line break; blnAppend
            ' True creates the file if absent.
            Using wrt As New StreamWriter(mstrCSV_Write_File_Name, blnAppend, Shift_JIS)
                wrt.WriteLine(strData)
            End Using
            Return True
        Catch ex As IOException
            Return False
        Catch ex As UnauthorizedAccessException
            Return False
        End Try
    End Function
#End Region

End Class
