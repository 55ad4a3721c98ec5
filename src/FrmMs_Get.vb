''' <summary>
''' マスタ検索フォーム。この帳票では共通の接続を受け取るだけ。
''' </summary>
Public Class FrmMs_Get
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Only a connection field; nothing in this class opens or uses it.
    ''' </summary>
    Public mcnnMate As Npgsql.NpgsqlConnection
End Class
