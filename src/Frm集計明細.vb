Imports Npgsql

''' <summary>
''' 集計明細：urtzm（日別実績）を条件と集計キーで集計し、gudtOutTable_1 に返す。
''' ShowDialog ごとに１回集計して閉じる。
''' </summary>
Public Class Frm集計明細
    Inherits System.Windows.Forms.Form

#Region "パラメータ定義"
    ''' <summary>
    ''' intGroup of 0 or more makes the column a GROUP BY key ordered by that value; -1 means not
    ''' grouped.
    ''' </summary>
    Public Structure udtPara基本
        Public blnWhereFlag As Boolean
        Public lngFrom As Long
        Public lngTo As Long
        Public intGroup As Integer
    End Structure

    Public Structure udtPara取得
        Public blnGetFlag As Boolean
    End Structure

    Public Structure udtParaヒント
        Public strHinto As String
    End Structure
#End Region

#Region "変数定義域"
    Public gcnnMate As NpgsqlConnection
    Public gintDataTableNo As Integer
    Public gintBaraType As Integer
    Public gblnFrmDisp As Boolean
    Public gintTanaDate As Integer

    ''' <summary>
    ''' Indices match mstr基本列; indices whose column name is empty are ignored by sub集計処理.
    ''' </summary>
    Public gPara基本(20) As udtPara基本
    ''' <summary>
    ''' Only indices 28 and 53 have columns in mdic取得列; other flags have no effect on the query.
    ''' </summary>
    Public gPara取得(53) As udtPara取得
    Public gPara明細(3) As udtPara取得
    ''' <summary>
    ''' Only index 4 is used, inserted right after SELECT.
    ''' </summary>
    Public gParaヒント(4) As udtParaヒント

    ''' <summary>
    ''' Replaced by a new table on each run, so read it after every ShowDialog.
    ''' </summary>
    Public gudtOutTable_1 As New DataTable

    '基本項目の列（添字 = gPara基本 の番号）
    Private ReadOnly mstr基本列() As String = {"", "hiduke", "", "tenpo", "dbnri", "bunri", "bumon", "siire", "maker", "class",
                                              "syohn", "tanto", "tokui", "", "", "report", "", "", "", "itaku", "regi"}
    '取得項目の列の接頭辞と明細の接尾辞
    Private ReadOnly mdic取得列 As New Dictionary(Of Integer, String) From {{28, "yos_s"}, {53, "sirall"}}
    ''' <summary>
    ''' Detail suffixes 1–3, joined to each fetch prefix by an underscore.
    ''' </summary>
    Private ReadOnly mstr明細列() As String = {"", "kosu", "dkei", "ukei"}
#End Region

    Public Sub New()
        MyBase.New()
        Me.Text = "集計明細"
        Me.ShowInTaskbar = False
        Call subPara_new()
    End Sub

    ''' <summary>
    ''' パラメータをすべて初期化する（条件なし、集計キーなし、取得なし）。
    ''' </summary>
    Public Sub subPara_new()
        Dim intI As Integer
        For intI = 0 To gPara基本.GetUpperBound(0)
            gPara基本(intI).blnWhereFlag = False
            gPara基本(intI).lngFrom = 0
            gPara基本(intI).lngTo = 0
            gPara基本(intI).intGroup = -1
        Next
        For intI = 0 To gPara取得.GetUpperBound(0)
            gPara取得(intI).blnGetFlag = False
        Next
        For intI = 0 To gPara明細.GetUpperBound(0)
            gPara明細(intI).blnGetFlag = False
        Next
        For intI = 0 To gParaヒント.GetUpperBound(0)
            gParaヒント(intI).strHinto = ""
        Next
    End Sub

    ''' <summary>
    ''' 最小化で表示している間に１回集計し、閉じる（期間ごとに何度も呼ばれる）。
    ''' </summary>
    Public Shadows Function ShowDialog() As DialogResult
        ' Runs the query while the form is shown, then hides instead of closing, so the same
        ' instance serves each period.
        Me.Show()
        Call sub集計処理()
        Me.Hide()
        ' Always OK; query errors are not caught and reach the caller.
        Return DialogResult.OK
    End Function

    ''' <summary>
    ''' パラメータから SELECT … GROUP BY を組み立てて実行する。
    ''' </summary>
    Public Sub sub集計処理()
        Dim lstSelect As New List(Of String)
        Dim lstWhere As New List(Of String)
        Dim lstGroup As New SortedList(Of Integer, String)
        Dim intI As Integer

        Using cmd As New NpgsqlCommand()
            cmd.Connection = gcnnMate
            For intI = 1 To gPara基本.GetUpperBound(0)
                ' Skips indices 2, 13, 14 and 16–18 even when flagged.
                If mstr基本列(intI) = "" Then Continue For
                With gPara基本(intI)
                    If .blnWhereFlag Then
                        ' Parameter names are f and t plus the index, e.g. index 3 gives tenpo
                        ' BETWEEN @f3 AND @t3.
                        lstWhere.Add(mstr基本列(intI) & " BETWEEN @f" & intI & " AND @t" & intI)
                        cmd.Parameters.AddWithValue("f" & intI, .lngFrom)
                        cmd.Parameters.AddWithValue("t" & intI, .lngTo)
                    End If
                    If .intGroup >= 0 Then
                        ' SortedList orders keys by intGroup; two columns with the same intGroup
                        ' throw ArgumentException.
                        lstGroup.Add(.intGroup, mstr基本列(intI))
                    End If
                End With
            Next
            For Each strCol As String In lstGroup.Values
                ' Each key is aliased G plus its upper-case name, e.g. tenpo becomes GTENPO.
                lstSelect.Add(strCol & " AS """ & "G" & strCol.ToUpper & """")
            Next
            For Each kv As KeyValuePair(Of Integer, String) In mdic取得列
                If Not gPara取得(kv.Key).blnGetFlag Then Continue For
                For intI = 1 To mstr明細列.GetUpperBound(0)
                    If gPara明細(intI).blnGetFlag Then
                        Dim strCol As String = kv.Value & "_" & mstr明細列(intI)
                        ' With fetch 28 and detail 2 on, this adds SUM(yos_s_dkei) AS
                        ' "YOS_S_DKEI".
                        lstSelect.Add("SUM(" & strCol & ") AS """ & strCol.ToUpper & """")
                    End If
                Next
            Next

            ' The hint text goes directly between SELECT and the column list.
            cmd.CommandText = "SELECT" & gParaヒント(4).strHinto & " " & String.Join(", ", lstSelect) & " FROM urtzm"
            If lstWhere.Count > 0 Then
                cmd.CommandText &= " WHERE " & String.Join(" AND ", lstWhere)
            End If
            If lstGroup.Count > 0 Then
                ' Rows are sorted by the same keys in intGroup order.
                cmd.CommandText &= " GROUP BY " & String.Join(", ", lstGroup.Values) & " ORDER BY " & String.Join(", ", lstGroup.Values)
            End If

            gudtOutTable_1 = New DataTable
            Using adp As New NpgsqlDataAdapter(cmd)
                adp.Fill(gudtOutTable_1)
            End Using
        End Using
    End Sub

End Class
