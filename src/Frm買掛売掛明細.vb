Option Strict Off
Option Explicit On

''' <summary>
''' Query form of the receivable rows URTZT. Each time it is shown it runs the request whose
''' gPara取得 flag is set, one row per store into gudtOutTable_1, sets gblnCancel (True when the
''' query fails) and closes itself.
''' 11 前残: the latest carry (DKUBN 100) dated before the From date.
''' 12 伝票前日まで: slips (DKUBN 1 売上, 2 返品, 3 入金) after that carry and before the From date.
''' 13 伝票当日: slips dated From to To.
''' </summary>
Public Class Frm買掛売掛明細

    ''' <summary>
    ''' Connection the query runs on; it must be set before the form is shown.
    ''' </summary>
    Public gcnnMate As NpgsqlConnection

    ''' <summary>
    ''' Index 1 is the date range, 2 the store and 4 the customer; blnWhereFlag adds that range to
    ''' the query.
    ''' </summary>
    Public Structure udtPara基本
        Public blnWhereFlag As Boolean
        Public lngFrom As Long
        Public lngTo As Long
        Public intGroup As Integer
    End Structure
    Public Structure udtPara取得
        Public blnGetFlag As Boolean
    End Structure
    Public Structure udtParaヒント
        Public strHinto As String
    End Structure

    Public gPara基本() As udtPara基本
    Public gPara取得() As udtPara取得
    Public gPara明細() As udtPara取得
    Public gParaヒント() As udtParaヒント

    Public gintDataTableNo As Integer
    Public gintBaraType As Integer
    Public gblnFrmDisp As Boolean
    Public gblnCancel As Boolean
    ''' <summary>
    ''' A new table replaces this one on every run, so a reference taken earlier keeps the old rows.
    ''' </summary>
    Public gudtOutTable_1 As New DataTable

    ''' <summary>
    ''' The parameter arrays run 0 to 20 once subPara_new is called, and the query reads indexes 1
    ''' to 12 of them.
    ''' </summary>
    Private Const C_PARA_MAX As Integer = 20

    Public Sub subPara_new()
        ReDim gPara基本(C_PARA_MAX)
        ReDim gPara取得(C_PARA_MAX)
        ReDim gPara明細(C_PARA_MAX)
        ReDim gParaヒント(C_PARA_MAX)
    End Sub

    ''' <summary>
    ''' The query runs each time the form becomes visible; Close is posted with BeginInvoke, so it
    ''' runs after the visibility change has finished.
    ''' </summary>
    Private Sub Frm買掛売掛明細_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        If Me.Visible Then
            gblnCancel = Not fnc問合せ実行()
            Me.BeginInvoke(New MethodInvoker(AddressOf Me.Close))
        End If
    End Sub

    '******************************************************************************
    '*　問合せ実行
    '*
    '******************************************************************************
    Private Function fnc問合せ実行() As Boolean
        Dim strSQL As String
        Dim strWhere As String = ""
        '直前の繰越日付　(店舗、得意先ごと)
        Dim strKURI As String = "(SELECT MAX(M.DDATE) FROM URTZT M WHERE M.DKUBN = 100 AND M.TENPO = U.TENPO AND M.KYAKU = U.KYAKU" & _
                                If(gPara基本(1).blnWhereFlag, " AND M.DDATE < @DATE_S", "") & ")"
        ' {0} names the columns for each request, so ZZAN gives U_ZZAN_URI, U_ZZAN_HENPIN and
        ' U_ZZAN_NYUKIN.
        Dim strSUM As String = "SUM(CASE WHEN U.DKUBN = 1 THEN U.DATA1 ELSE 0 END) AS U_{0}_URI," & _
                               " SUM(CASE WHEN U.DKUBN = 2 THEN U.DATA1 ELSE 0 END) AS U_{0}_HENPIN," & _
                               " SUM(CASE WHEN U.DKUBN = 3 THEN U.DATA1 ELSE 0 END) AS U_{0}_NYUKIN"

        ' Store and customer ranges apply to all three requests and include both ends.
        If gPara基本(2).blnWhereFlag Then
            strWhere = strWhere & " AND U.TENPO BETWEEN @TENPO_S AND @TENPO_E"
        End If
        If gPara基本(4).blnWhereFlag Then
            strWhere = strWhere & " AND U.KYAKU BETWEEN @KYAKU_S AND @KYAKU_E"
        End If

        ' Only the first set flag among 11 and 12 counts; with neither set, the slips from From to
        ' To are read.
        If gPara取得(11).blnGetFlag Then          '前残
            ' Sums the carry rows dated on each customer's latest carry date, grouped by store.
            strSQL = "SUM(U.DATA1) AS U_KURI_KURI FROM URTZT U WHERE U.DKUBN = 100 AND U.DDATE = " & strKURI
        ElseIf gPara取得(12).blnGetFlag Then      '伝票前日まで
            ' COALESCE with 0 takes every earlier slip of a customer who has no carry.
            strSQL = String.Format(strSUM, "ZZAN") & " FROM URTZT U WHERE U.DKUBN IN (1, 2, 3)" & _
                     " AND U.DDATE > COALESCE(" & strKURI & ", 0)" & _
                     If(gPara基本(1).blnWhereFlag, " AND U.DDATE < @DATE_S", "")
        Else                                      '伝票当日
            strSQL = String.Format(strSUM, "MEISAI") & " FROM URTZT U WHERE U.DKUBN IN (1, 2, 3)" & _
                     If(gPara基本(1).blnWhereFlag, " AND U.DDATE BETWEEN @DATE_S AND @DATE_E", "")
        End If
        ' gParaヒント(5) is placed right after SELECT unchanged.
        strSQL = "SELECT " & gParaヒント(5).strHinto & " U.TENPO, " & strSQL & strWhere & " GROUP BY U.TENPO ORDER BY U.TENPO"

        Try
            gudtOutTable_1 = New DataTable
            Using adp As New NpgsqlDataAdapter(strSQL, gcnnMate)
                With adp.SelectCommand.Parameters
                    ' All six parameters are bound whether used or not; date and store values are
                    ' narrowed to Integer, so a value beyond its range throws and ends in the
                    ' Catch.
                    .AddWithValue("DATE_S", CInt(gPara基本(1).lngFrom))
                    .AddWithValue("DATE_E", CInt(gPara基本(1).lngTo))
                    .AddWithValue("TENPO_S", CInt(gPara基本(2).lngFrom))
                    .AddWithValue("TENPO_E", CInt(gPara基本(2).lngTo))
                    .AddWithValue("KYAKU_S", gPara基本(4).lngFrom)
                    .AddWithValue("KYAKU_E", gPara基本(4).lngTo)
                End With
                adp.Fill(gudtOutTable_1)
            End Using
            fnc問合せ実行 = True
        Catch ex As Exception
            ' Any exception returns False, which the show handler turns into gblnCancel = True.
            fnc問合せ実行 = False
        End Try
    End Function

End Class
