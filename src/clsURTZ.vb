Option Strict Off
Option Explicit On

''' <summary>
''' Receivable rows URTZT. Every statement runs in mtrnOracle, the transaction the main form begins
''' and ends; a statement that fails returns False.
''' </summary>
Public Class clsURTZ
    Inherits clsCommDB

    ''' <summary>
    ''' Must already be begun on mcnnMate before either write method runs. Both commands take it, so
    ''' their changes stand or fall together when the caller commits or rolls back.
    ''' </summary>
    Public mtrnOracle As NpgsqlTransaction

    Public Structure udtKey
        Public intS_DATE As Integer
        Public intTENPO As Integer
        Public intKUBN As Integer
        Public lngKYAKU As Long
        Public lngCCD As Long
        Public intDDATE As Integer
        Public intDENP As Integer
    End Structure
    ''' <summary>
    ''' The key fields Fnc売掛繰越 writes into every row it inserts. The caller sets them before each
    ''' insert.
    ''' </summary>
    Public mudtKey As udtKey

    Public Structure udtT
        Public intDKUBN As Integer
        Public DecDATA1 As Decimal
    End Structure
    ''' <summary>
    ''' Grows on demand through subURTZT_Work_clear. Each element supplies DKUBN and DATA1 for one
    ''' inserted row.
    ''' </summary>
    Public mudtT() As udtT

    ''' <summary>
    ''' TANTO, TNMTNO and PGMID are the same on every row this object inserts.
    ''' </summary>
    Public mlngTANTO As Long
    Public mintTNMTNO As Integer
    Public mstrPGMID As String

    Public Sub subURTZT_Work_clear(ByVal intNo As Integer)
        ' Grows the array with Preserve only when it is too short: bounds 0 to 1 with intNo 3
        ' become 0 to 3, earlier rows are kept and the new ones start zeroed.
        If mudtT Is Nothing OrElse mudtT.GetUpperBound(0) < intNo Then
            ReDim Preserve mudtT(intNo)
        End If
        ' Resets element intNo even when it already existed, so stale values from an earlier
        ' customer never reach the insert.
        mudtT(intNo) = New udtT
    End Sub

    '******************************************************************************
    '*　売掛更新以後データ削除　繰越行(DKUBN 100)の締日以後
    '*
    '******************************************************************************
    Public Function Fnc売掛更新以後データ削除(ByVal intTENPO_S As Integer, ByVal intTENPO_E As Integer, _
                                         ByVal lngKYAKU As Long, ByVal intDATE As Integer) As Boolean
        ' Removes only carry rows (DKUBN 100) of one customer in the store range from intDATE
        ' onward. Earlier rows, other kinds and other customers stay, which lets a repeated carry
        ' replace its own rows.
        Dim cmd As New NpgsqlCommand("DELETE FROM URTZT WHERE KAISYA = @KAISYA AND TENPO BETWEEN @TENPO_S AND @TENPO_E" & _
                                     " AND KYAKU = @KYAKU AND DKUBN = 100 AND DDATE >= @DDATE", mcnnMate, mtrnOracle)
        cmd.Parameters.AddWithValue("KAISYA", mintKaisya)
        cmd.Parameters.AddWithValue("TENPO_S", intTENPO_S)
        cmd.Parameters.AddWithValue("TENPO_E", intTENPO_E)
        cmd.Parameters.AddWithValue("KYAKU", lngKYAKU)
        cmd.Parameters.AddWithValue("DDATE", intDATE)
        ' False on failure. PostgreSQL then refuses every further statement in the transaction
        ' until the caller rolls back.
        Fnc売掛更新以後データ削除 = fncSQL_EXEC(cmd)
    End Function

    '******************************************************************************
    '*　売掛繰越　ワーク intNo の行を追加
    '*
    '******************************************************************************
    Public Function Fnc売掛繰越(ByVal intNo As Integer) As Boolean
        ' Inserts one row per call. DKUBN and DATA1 come from mudtT(intNo) and everything else
        ' from mudtKey and the class fields.
        Dim cmd As New NpgsqlCommand("INSERT INTO URTZT (KAISYA, TENPO, KUBN, KYAKU, CCD, S_DATE, DDATE, DENP, DKUBN, DATA1, TANTO, TNMTNO, PGMID)" & _
                                     " VALUES (@KAISYA, @TENPO, @KUBN, @KYAKU, @CCD, @S_DATE, @DDATE, @DENP, @DKUBN, @DATA1, @TANTO, @TNMTNO, @PGMID)", mcnnMate, mtrnOracle)
        With mudtKey
            cmd.Parameters.AddWithValue("KAISYA", mintKaisya)
            cmd.Parameters.AddWithValue("TENPO", .intTENPO)
            cmd.Parameters.AddWithValue("KUBN", .intKUBN)
            cmd.Parameters.AddWithValue("KYAKU", .lngKYAKU)
            cmd.Parameters.AddWithValue("CCD", .lngCCD)
            cmd.Parameters.AddWithValue("S_DATE", .intS_DATE)
            cmd.Parameters.AddWithValue("DDATE", .intDDATE)
            cmd.Parameters.AddWithValue("DENP", .intDENP)
        End With
        ' An intNo beyond the array raises here, outside fncSQL_EXEC, so that error is not turned
        ' into False.
        cmd.Parameters.AddWithValue("DKUBN", mudtT(intNo).intDKUBN)
        cmd.Parameters.AddWithValue("DATA1", mudtT(intNo).DecDATA1)
        cmd.Parameters.AddWithValue("TANTO", mlngTANTO)
        cmd.Parameters.AddWithValue("TNMTNO", mintTNMTNO)
        cmd.Parameters.AddWithValue("PGMID", mstrPGMID)
        Fnc売掛繰越 = fncSQL_EXEC(cmd)
    End Function

    ''' <summary>
    ''' Disposes the command in every case and turns any execution error into False.
    ''' </summary>
    Private Function fncSQL_EXEC(ByVal cmd As NpgsqlCommand) As Boolean
        Try
            cmd.ExecuteNonQuery()
            fncSQL_EXEC = True
        Catch ex As Exception
            fncSQL_EXEC = False
        Finally
            cmd.Dispose()
        End Try
    End Function

End Class
