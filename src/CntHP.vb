Option Strict Off
Option Explicit On

''' <summary>
''' Header panel: slot 0 is the title, slots 1 to 11 the store name, version, store, terminal,
''' operator and printer, shown on one line below it.
''' </summary>
Public Class CntHP

    Public mcntHP_NAME(11) As String

    Public Sub mcntHP_Init()
        ReDim mcntHP_NAME(11)
    End Sub

    Public Sub mcntHP_Disp()
        Dim IntI As Integer

        lblTitle.Text = mcntHP_NAME(0)
        lblInfo.Text = ""
        For IntI = 1 To 11
            lblInfo.Text = lblInfo.Text & mcntHP_NAME(IntI) & If(IntI Mod 2 = 0, "   ", " ")
        Next
    End Sub

End Class
