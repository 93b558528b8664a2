Option Strict Off
Option Explicit On

''' <summary>
''' Review form of the extraction: the customers' balances in dgv1; F1 returns to the range form,
''' F12 asks the caller to run the carry through Frm売掛繰越_Out.
''' </summary>
Public Class Frm売掛繰越

    Public Event Frm売掛繰越_Out(ByVal e As Integer)

    Private Const C_F終了 As Integer = 1
    Private Const C_F実行 As Integer = 12

    Private Sub Frm売掛繰越_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode >= Keys.F1 And e.KeyCode <= Keys.F12 And Not e.Shift Then
            subFkey_Exec(e.KeyCode - Keys.F1 + 1)
            e.Handled = True
        End If
    End Sub

    Private Sub CntFP_CntFP_Click(ByVal intFunc As Integer) Handles CntFP.CntFP_Click
        subFkey_Exec(intFunc)
    End Sub

    Private Sub subFkey_Exec(ByVal intFunc As Integer)
        If CntFP.mcntFPintF_FUNC(intFunc) = False Then
            Exit Sub
        End If
        Select Case intFunc
            Case C_F終了        '戻る
                Me.Close()
            Case C_F実行        '実行
                RaiseEvent Frm売掛繰越_Out(C_F実行)
        End Select
    End Sub

End Class
