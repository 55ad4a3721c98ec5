Namespace NnsTextBox

    ''' <summary>
    ''' Shift_JIS のバイト数で入力を制限するテキストボックス。mintMaxByte が 0 のときは制限しない。
    ''' キー入力は KeyPress で、貼り付けなどそれ以外の変更は TextChanged で元に戻して拒否する。
    ''' </summary>
    Public Class NnsTextBox
        Inherits System.Windows.Forms.TextBox

#Region "変数定義域"
        ''' <summary>
        ''' Byte limit; 0 or less turns the check off.
        ''' </summary>
        Public Property mintMaxByte As Integer

        Private Shared mobjSJIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
        Private mstrOld As String = ""
#End Region

        Private Function pfcOver(ByVal strText As String) As Boolean
            Return mintMaxByte > 0 AndAlso mobjSJIS.GetByteCount(strText) > mintMaxByte
        End Function

        Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
            If Not Char.IsControl(e.KeyChar) Then
                ' Tests the text as it would be after the key replaces the selection; control keys
                ' such as Backspace always pass.
                If pfcOver(Me.Text.Remove(Me.SelectionStart, Me.SelectionLength).Insert(Me.SelectionStart, e.KeyChar)) Then
                    e.Handled = True
                End If
            End If
            MyBase.OnKeyPress(e)
        End Sub

        Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
            ' Only a change from within the limit to over it is undone; if the old text was
            ' already over, e.g. set before the limit, the new text stays.
            If pfcOver(Me.Text) AndAlso Not pfcOver(mstrOld) Then
                ' Setting Text re-enters this method, which then accepts the restored text and
                ' raises TextChanged.
                Me.Text = mstrOld
                Me.SelectionStart = Me.TextLength
                Exit Sub
            End If
            mstrOld = Me.Text
            MyBase.OnTextChanged(e)
        End Sub

    End Class

End Namespace
