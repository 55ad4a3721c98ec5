Imports Npgsql

''' <summary>
''' マスタオブジェクトの基本：共通の接続と共通オブジェクト。
''' </summary>
Public Class clsMaster
    ''' <summary>
    ''' The shared connection that every query in this file and its subclasses runs on. Nothing here
    ''' opens it, so callers must open it before calling any lookup.
    ''' </summary>
    Public mcnnMate As NpgsqlConnection
    ''' <summary>
    ''' Supplies the company setting that fnc会社 reads. It must be set before any name lookup runs.
    ''' </summary>
    Public mobjcommDB As clsCommDB

    ''' <summary>
    ''' 設定の会社コード。
    ''' </summary>
    Protected Function fnc会社() As Integer
        ' Val takes the leading numeric part of the setting text (for "0012" it gives 12) and CInt
        ' turns that Double into the company code. Text that does not start with a number gives 0
        ' rather than an error.
        Return CInt(Val(mobjcommDB.Xml初期設定.Xml会社))
    End Function

    ''' <summary>
    ''' SQL の最初の列（名称）。行が無いときは空文字。
    ''' </summary>
    Protected Function fnc名称検索(ByVal strSQL As String, ByVal intKaisya As Integer, ByVal intCode As Integer) As String
        ' strSQL must declare both @kaisya and @code. AddWithValue binds them by name, and
        ' ExecuteScalar returns the first column of the first row.
        Using cmd As New NpgsqlCommand(strSQL, mcnnMate)
            cmd.Parameters.AddWithValue("kaisya", intKaisya)
            cmd.Parameters.AddWithValue("code", intCode)
            Dim objNm As Object = cmd.ExecuteScalar()
            ' Nothing means no row matched, and DBNull means the row exists but its name column is
            ' null. Both map to an empty name, so callers cannot tell the two apart.
            If objNm Is Nothing OrElse IsDBNull(objNm) Then
                Return ""
            End If
            ' CStr expects the first column to be text or convertible to text.
            Return CStr(objNm)
        End Using
    End Function
End Class

''' <summary>
''' 店舗マスタ (tenpo)。
''' </summary>
Public Class clsTenpo
    Inherits clsMaster

    Public Function fnc名称取得(ByVal intTenpo As Integer) As String
        ' The company comes from the settings through fnc会社, not from any field on this object.
        Return fnc名称検索("SELECT tenpo_nm FROM tenpo WHERE kaisya = @kaisya AND tenpo = @code", fnc会社(), intTenpo)
    End Function
End Class

''' <summary>
''' 仕入先マスタ (siire)。
''' </summary>
Public Class clsSiire
    Inherits clsMaster

    ''' <summary>
    ''' Only subコード一覧 uses this company code. fnc名称取得 takes its company from the settings instead,
    ''' so range listing and name lookup can query different companies if the two disagree.
    ''' </summary>
    Public mintKAISYA As Integer

    Public Function fnc名称取得(ByVal intSiire As Integer) As String
        Return fnc名称検索("SELECT siire_nm FROM siire WHERE kaisya = @kaisya AND siire = @code", fnc会社(), intSiire)
    End Function

    ''' <summary>
    ''' 範囲内の店舗（blnItemTenpo）と全店 99999（blnAllTenpo）について、範囲内の全仕入先の
    ''' ０の行を dtb に加える。既にある店舗・仕入先の組はそのまま。
    ''' </summary>
    Public Function FncSIIRE_DataTable_Get_A(ByVal dtb As DataTable, ByVal blnItemTenpo As Boolean, ByVal blnAllTenpo As Boolean,
                                             ByVal lngTenpoFrom As Long, ByVal lngTenpoTo As Long,
                                             ByVal lngSiireFrom As Long, ByVal lngSiireTo As Long) As Boolean
        Dim lstTenpo As New List(Of Integer)
        Dim lstSiire As New List(Of Integer)

        ' When blnItemTenpo is False, only the 99999 entry below can be in the store list. If
        ' blnAllTenpo is also False, the loops add nothing.
        If blnItemTenpo Then
            Call subコード一覧("SELECT tenpo FROM tenpo WHERE kaisya = @kaisya AND tenpo BETWEEN @from AND @to ORDER BY tenpo", lngTenpoFrom, lngTenpoTo, lstTenpo)
        End If
        If blnAllTenpo Then
            lstTenpo.Add(99999)
        End If
        ' Suppliers are always listed. If none fall in the range, no rows are added for any store.
        Call subコード一覧("SELECT siire FROM siire WHERE kaisya = @kaisya AND siire BETWEEN @from AND @to ORDER BY siire", lngSiireFrom, lngSiireTo, lstSiire)

        For Each intTenpo As Integer In lstTenpo
            For Each intSiire As Integer In lstSiire
                ' Find needs dtb's PrimaryKey to be set to the store column and the supplier
                ' column in that order, or it throws. Existing pairs are skipped, so calling twice
                ' adds no duplicates.
                If dtb.Rows.Find(New Object() {intTenpo, intSiire}) Is Nothing Then
                    ' Columns other than TENPO and SIIRE take their defaults from dtb's column
                    ' definitions.
                    Dim drNew As DataRow = dtb.NewRow
                    drNew.Item("TENPO") = intTenpo
                    drNew.Item("SIIRE") = intSiire
                    dtb.Rows.Add(drNew)
                End If
            Next
        Next
        ' Always returns True. Query failures surface as exceptions rather than as False.
        Return True
    End Function

    Private Sub subコード一覧(ByVal strSQL As String, ByVal lngFrom As Long, ByVal lngTo As Long, ByVal lstCode As List(Of Integer))
        Using cmd As New NpgsqlCommand(strSQL, mcnnMate)
            cmd.Parameters.AddWithValue("kaisya", mintKAISYA)
            ' CInt throws OverflowException when a bound is outside the Integer range.
            cmd.Parameters.AddWithValue("from", CInt(lngFrom))
            cmd.Parameters.AddWithValue("to", CInt(lngTo))
            Using rdr As NpgsqlDataReader = cmd.ExecuteReader()
                While rdr.Read()
                    ' The code column must be an integer column, or GetInt32 fails.
                    lstCode.Add(rdr.GetInt32(0))
                End While
            End Using
        End Using
    End Sub
End Class

''' <summary>
''' システムマスタ (systm)：期首月と締日。
''' </summary>
Public Class clsSystm
    Inherits clsMaster

    Public Structure udtSYSTM
        Public mintKAISYA As Integer
        Public mintHAJIME As Integer
        Public mintSIME As Integer
    End Structure

    ''' <summary>
    ''' A one-element array. Callers set mudtSYSTM(0).mintKAISYA and then call fncシステム_get, which
    ''' fills the other two fields.
    ''' </summary>
    Public mudtSYSTM(0) As udtSYSTM

    Public Sub subシステム_Clear_All()
        ' ReDim without Preserve creates a fresh element, which also zeroes mintKAISYA. The
        ' company must therefore be set again after clearing.
        ReDim mudtSYSTM(0)
    End Sub

    ''' <summary>
    ''' mudtSYSTM(0).mintKAISYA の期首月・締日を読む。行が無いときは False。
    ''' </summary>
    Public Function fncシステム_get() As Boolean
        Using cmd As New NpgsqlCommand("SELECT hajime, sime FROM systm WHERE kaisya = @kaisya", mcnnMate)
            cmd.Parameters.AddWithValue("kaisya", mudtSYSTM(0).mintKAISYA)
            Using rdr As NpgsqlDataReader = cmd.ExecuteReader()
                ' When no row is found, mintHAJIME and mintSIME keep whatever they held before.
                If Not rdr.Read() Then
                    Return False
                End If
                ' Only the first row is read. Both columns must be non-null integers, or GetInt32
                ' throws.
                mudtSYSTM(0).mintHAJIME = rdr.GetInt32(0)
                mudtSYSTM(0).mintSIME = rdr.GetInt32(1)
            End Using
        End Using
        Return True
    End Function
End Class
