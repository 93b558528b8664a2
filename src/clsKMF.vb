Option Strict Off
Option Explicit On

''' <summary>
''' Customer master KMF(KAISYA, CD, NAME, SIME): a customer's name, the customers of a code and
''' closing-day range, and whether a customer closes on a given day.
''' </summary>
Public Class clsKMF
    Inherits clsCommDB

    ''' <summary>
    ''' The customer code that fncKmf_Check looks up, together with mintKaisya.
    ''' </summary>
    Public mlngCd As Long
    ''' <summary>
    ''' Set to the empty string when the customer does not exist, so an earlier name never survives
    ''' a miss.
    ''' </summary>
    Public mstrKmf_Name As String

    Public Structure udtKMF
        Public mintKAISYA As Integer
        Public mlngCD As Long
    End Structure
    ''' <summary>
    ''' Only element 0 is used. The caller sets its company and code before calling Fnc締日のチェック.
    ''' </summary>
    Public mudtKMF(0) As udtKMF

    '******************************************************************************
    '*　顧客の有無と名称
    '*
    '******************************************************************************
    Public Function fncKmf_Check() As Boolean
        Dim objName As Object

        Using cmd As New NpgsqlCommand("SELECT NAME FROM KMF WHERE KAISYA = @KAISYA AND CD = @CD", mcnnMate)
            cmd.Parameters.AddWithValue("KAISYA", mintKaisya)
            cmd.Parameters.AddWithValue("CD", mlngCd)
            objName = cmd.ExecuteScalar()
        End Using
        ' ExecuteScalar returns Nothing only when no row matches.
        If objName Is Nothing Then
            mstrKmf_Name = ""
            fncKmf_Check = False
        Else
            mstrKmf_Name = objName
            fncKmf_Check = True
        End If
    End Function

    '******************************************************************************
    '*　顧客の範囲 --> DataTable (TOKUI)
    '*
    '******************************************************************************
    Public Function Fnc顧客売掛範囲取得_CCD(ByVal dtbTable As DataTable, _
                                    ByVal lngCD_S As Long, ByVal lngCD_E As Long, _
                                    ByVal intSIME_S As Integer, ByVal intSIME_E As Integer) As Boolean
        Try
            ' Cleared first so rows from an earlier range do not pile up. The codes come back in a
            ' column named TOKUI.
            dtbTable.Clear()
            ' Both ranges are inclusive. A reversed range such as CD_S 10 to CD_E 5 gives an empty
            ' table but still returns True.
            Using adp As New NpgsqlDataAdapter("SELECT CD AS TOKUI FROM KMF WHERE KAISYA = @KAISYA" & _
                                               " AND CD BETWEEN @CD_S AND @CD_E AND SIME BETWEEN @SIME_S AND @SIME_E ORDER BY CD", mcnnMate)
                adp.SelectCommand.Parameters.AddWithValue("KAISYA", mintKaisya)
                adp.SelectCommand.Parameters.AddWithValue("CD_S", lngCD_S)
                adp.SelectCommand.Parameters.AddWithValue("CD_E", lngCD_E)
                adp.SelectCommand.Parameters.AddWithValue("SIME_S", intSIME_S)
                adp.SelectCommand.Parameters.AddWithValue("SIME_E", intSIME_E)
                adp.Fill(dtbTable)
            End Using
            Fnc顧客売掛範囲取得_CCD = True
        Catch ex As Exception
            Fnc顧客売掛範囲取得_CCD = False
        End Try
    End Function

    '******************************************************************************
    '*　締日のチェック　1 = 締日が一致
    '*
    '******************************************************************************
    Public Sub sub顧客_Clear_All()
        ' ReDim without Preserve leaves one zeroed element, which clears the key Fnc締日のチェック uses.
        ReDim mudtKMF(0)
    End Sub

    ''' <summary>
    ''' Returns 1 when the customer's closing day equals intSime and 0 otherwise, including for an
    ''' unknown customer. Database errors are not caught.
    ''' </summary>
    Public Function Fnc締日のチェック(ByVal intSime As Integer) As Integer
        Using cmd As New NpgsqlCommand("SELECT COUNT(*) FROM KMF WHERE KAISYA = @KAISYA AND CD = @CD AND SIME = @SIME", mcnnMate)
            cmd.Parameters.AddWithValue("KAISYA", mudtKMF(0).mintKAISYA)
            cmd.Parameters.AddWithValue("CD", mudtKMF(0).mlngCD)
            cmd.Parameters.AddWithValue("SIME", intSime)
            ' COUNT(*) comes back as a 64-bit value, hence CLng before the comparison.
            Fnc締日のチェック = If(CLng(cmd.ExecuteScalar()) > 0, 1, 0)
        End Using
    End Function

End Class
