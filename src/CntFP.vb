Option Strict Off
Option Explicit On

''' <summary>
''' Function-key panel: keys F1 to F12 (1 to 12) and Shift+F1 to F12 (13 to 24) as buttons, a
''' message line and a progress bar. A click on a key raises CntFP_Click with its number.
''' </summary>
Public Class CntFP

    ''' <summary>
    ''' Enable flag of each key, read for keys 1 to 24 only; a False flag leaves that key's button
    ''' shown but disabled.
    ''' </summary>
    Public mcntFPintF_FUNC(24) As Boolean
    ''' <summary>
    ''' Upper caption line of each key; an empty or Nothing caption hides the key, and the lower
    ''' caption in mcntFPstrB_NAME is shown under it.
    ''' </summary>
    Public mcntFPstrL_NAME(24) As String
    Public mcntFPstrB_NAME(24) As String
    Public mcntFPcolBColor(24) As Color
    Public mcntFPcolFColor(24) As Color
    Public mcntFPstrMsg As String
    ''' <summary>
    ''' Element 0 is the maximum and element 1 the current value; both are clamped when the bar is
    ''' shown.
    ''' </summary>
    Public mcntFPintPbar(1) As Integer

    Public Event CntFP_Click(ByVal intFunc As Integer)

    ''' <summary>
    ''' Buttons are made on the first mode-1 display and reused on every later one.
    ''' </summary>
    Private mbtnFunc(24) As Button

    ''' <summary>
    ''' ReDim gives fresh arrays, so until captions and flags are set again every key is hidden and
    ''' disabled.
    ''' </summary>
    Public Sub mcntFP_Init()
        ReDim mcntFPintF_FUNC(24)
        ReDim mcntFPstrL_NAME(24)
        ReDim mcntFPstrB_NAME(24)
        ReDim mcntFPcolBColor(24)
        ReDim mcntFPcolFColor(24)
        mcntFPstrMsg = ""
    End Sub

    '******************************************************************************
    '*　表示　1 = キー、5 = メッセージ、6 = プログレスバー
    '*
    '******************************************************************************
    Public Sub cntsubFP_Disp(ByVal intMode As Integer)
        Dim IntI As Integer

        Select Case intMode
            Case 1
                For IntI = 1 To 24
                    If mbtnFunc(IntI) Is Nothing Then
                        mbtnFunc(IntI) = New Button
                        mbtnFunc(IntI).Name = "btnF" & IntI
                        mbtnFunc(IntI).Tag = IntI
                        mbtnFunc(IntI).Size = New Size(64, 44)
                        ' Two rows of twelve keys at a 66 by 46 pitch: key 12 lands at (730, 4)
                        ' and key 13 (Shift+F1) at (4, 50).
                        mbtnFunc(IntI).Location = New Point(4 + ((IntI - 1) Mod 12) * 66, 4 + ((IntI - 1) \ 12) * 46)
                        ' The handler is attached only inside the creation branch, so repeated
                        ' mode-1 calls don't raise a click twice.
                        AddHandler mbtnFunc(IntI).Click, AddressOf btnFunc_Click
                        Me.Controls.Add(mbtnFunc(IntI))
                    End If
                    mbtnFunc(IntI).Visible = Len(mcntFPstrL_NAME(IntI)) > 0
                    mbtnFunc(IntI).Text = mcntFPstrL_NAME(IntI) & vbNewLine & mcntFPstrB_NAME(IntI)
                    mbtnFunc(IntI).BackColor = mcntFPcolBColor(IntI)
                    mbtnFunc(IntI).ForeColor = mcntFPcolFColor(IntI)
                    mbtnFunc(IntI).Enabled = mcntFPintF_FUNC(IntI)
                Next
            Case 5
                lblMsg.Text = mcntFPstrMsg
            Case 6
                ' A negative maximum becomes 0 and the value is held in 0 to maximum, so a maximum
                ' of 100 with a value of 150 shows 100; ProgressBar throws on values out of range.
                pbrFP.Maximum = Math.Max(mcntFPintPbar(0), 0)
                pbrFP.Value = Math.Min(Math.Max(mcntFPintPbar(1), 0), pbrFP.Maximum)
        End Select
    End Sub

    Private Sub btnFunc_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Tag was set to the key number when the button was made, so this reports 1 to 24.
        RaiseEvent CntFP_Click(CInt(CType(sender, Button).Tag))
    End Sub

End Class
