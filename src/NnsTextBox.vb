Option Strict Off
Option Explicit On

Namespace Global.NnsTextBox

    ''' <summary>
    ''' The range form's text box: typed input stops at MaxByte bytes in Shift_JIS.
    ''' </summary>
    Public Class NnsTextBox
        Inherits System.Windows.Forms.TextBox

        Public MaxByte As Integer
        Private Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")

        Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
            If MaxByte > 0 AndAlso Not Char.IsControl(e.KeyChar) AndAlso _
               Shift_JIS.GetByteCount(Me.Text.Remove(Me.SelectionStart, Me.SelectionLength) & e.KeyChar) > MaxByte Then
                e.Handled = True
            End If
            MyBase.OnKeyPress(e)
        End Sub

    End Class

End Namespace
