Option Strict Off
Option Explicit On

''' <summary>
''' Month range by closing day: for the months mintStart年月度 to mintEnd年月度 (yyyyMM) and the
''' closing day mint締日 (1 to 28, or 99 for month end), Fnc年月範囲取得 gives the first and last
''' dates as yyyyMMdd.
''' </summary>
Public Class cls日付管理

    Public mint期首 As Integer
    Public mint締日 As Integer
    Public mintStart年月度 As Integer
    Public mintEnd年月度 As Integer
    Public mintStart月日付 As Integer
    Public mintEnd月日付 As Integer

    Public Function Fnc年月範囲取得() As Boolean
        Dim dtmStart As Date
        Dim dtmEnd As Date

        dtmStart = New Date(mintStart年月度 \ 100, mintStart年月度 Mod 100, 1)
        dtmEnd = New Date(mintEnd年月度 \ 100, mintEnd年月度 Mod 100, 1)
        If mint締日 = 99 Then
            dtmEnd = dtmEnd.AddMonths(1).AddDays(-1)
        Else
            '前月締日の翌日から
            dtmStart = dtmStart.AddMonths(-1).AddDays(mint締日)
            dtmEnd = dtmEnd.AddDays(mint締日 - 1)
        End If
        mintStart月日付 = CInt(Format(dtmStart, "yyyyMMdd"))
        mintEnd月日付 = CInt(Format(dtmEnd, "yyyyMMdd"))
        Fnc年月範囲取得 = True
    End Function

End Class
