Option Strict Off
Option Explicit On

''' <summary>
''' System row SYSTM(KAISYA, HAJIME, SIME): the company's period start month and closing day.
''' </summary>
Public Class clsSystm
    Inherits clsCommDB

    Public Structure udtSYSTM
        Public mintKAISYA As Integer
        Public mintHAJIME As Integer
        Public mintSIME As Integer
    End Structure
    ''' <summary>
    ''' Only element 0 is used. Its mintKAISYA must be set before fncシステム_get runs.
    ''' </summary>
    Public mudtSYSTM(0) As udtSYSTM

    Public Sub subシステム_Clear_All()
        ReDim mudtSYSTM(0)
    End Sub

    ''' <summary>
    ''' Returns False when the company has no SYSTM row, leaving HAJIME and SIME as they were.
    ''' GetInt32 needs both columns to be non-null integers.
    ''' </summary>
    Public Function fncシステム_get() As Boolean
        Using cmd As New NpgsqlCommand("SELECT HAJIME, SIME FROM SYSTM WHERE KAISYA = @KAISYA", mcnnMate)
            cmd.Parameters.AddWithValue("KAISYA", mudtSYSTM(0).mintKAISYA)
            Using rdr As NpgsqlDataReader = cmd.ExecuteReader()
                fncシステム_get = rdr.Read()
                If fncシステム_get Then
                    mudtSYSTM(0).mintHAJIME = rdr.GetInt32(0)
                    mudtSYSTM(0).mintSIME = rdr.GetInt32(1)
                End If
            End Using
        End Using
    End Function

End Class
