Option Strict Off
Option Explicit On

''' <summary>
''' Stores TENPO(KAISYA, CD, NAME). The main form reads the stores of a range with
''' pfcSQL_DataTable_EXEC; Fnc店舗をDataTableへ fills a table with them.
''' </summary>
Public Class clsTenpo
    Inherits clsCommDB

    Public Function Fnc店舗をDataTableへ(ByVal dtbTable As DataTable, ByVal intTENPO_S As Integer, ByVal intTENPO_E As Integer) As Boolean
        Try
            Using adp As New NpgsqlDataAdapter("SELECT CD AS TENPOCD, NAME AS TENPONM FROM TENPO WHERE KAISYA = @KAISYA" & _
                                               " AND CD BETWEEN @CD_S AND @CD_E ORDER BY CD", mcnnMate)
                adp.SelectCommand.Parameters.AddWithValue("KAISYA", mintKaisya)
                adp.SelectCommand.Parameters.AddWithValue("CD_S", intTENPO_S)
                adp.SelectCommand.Parameters.AddWithValue("CD_E", intTENPO_E)
                adp.Fill(dtbTable)
            End Using
            Fnc店舗をDataTableへ = True
        Catch ex As Exception
            Fnc店舗をDataTableへ = False
        End Try
    End Function

End Class
