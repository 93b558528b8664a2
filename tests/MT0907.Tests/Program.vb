Option Strict Off
Option Explicit On

Imports MT0907.ModMT0907_Main

''' <summary>
''' Runs MT0907 as a user does, one test a process: the program's own Sub Main against the database
''' mt0907_test, driven by a timer that fills the boxes, clicks the function keys and answers the
''' message boxes. Without MT0907_TEST it runs every test in the order below (the later ones use the
''' screen definition the earlier ones leave) and prints "N passed, N failed".
''' </summary>
Module Program

    ''' <summary>
    ''' The database every helper in this module and the seeded settings use, kept apart from the
    ''' program's own database.
    ''' </summary>
    Private Const C_DB As String = "Host=localhost;Port=5432;Database=mt0907_test;Username=mt0907;Password=mt0907"
    ''' <summary>
    ''' Order matters: 設定_次回起動 expects the printer saved by 設定, and コマンド引数 edits the definition file
    ''' earlier runs left. In "コマンド引数 3", the word before the space names the test and the part
    ''' after it is passed as the command argument.
    ''' </summary>
    Private ReadOnly mstrTests() As String = {"起動と終了", "設定ファイルなし", "データベース接続不可", "画面定義破損", _
        "対象締日と入力チェック", "得意先指定", "中止", "担当者", "抽出と戻る", "抽出できない条件", "抽出中のエラー", "売掛繰越", _
        "問合せの日付規則", "削除規則", "失敗時のロールバック", "設定", "設定_次回起動", "コマンド引数 3"}
    Private Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
    Private mstrINI As String = Path.Combine(Application.StartupPath, "INI")
    Private mstr画面定義 As String = Path.Combine(mstrINI, "MT0907_売掛繰越.xml")
    Private mstr初期設定 As String = Path.Combine(mstrINI, "初期設定.xml")
    ''' <summary>
    ''' This month as yyyyMM followed by 00, so mintYM00 + 15 is the 15th of this month as yyyyMMdd.
    ''' </summary>
    Private mintYM00 As Integer = CInt(Format(Now, "yyyyMM")) * 100
    Private mfncSteps() As Func(Of Boolean)
    Private mintStep As Integer
    ''' <summary>
    ''' Counts every tick of a run, including ticks spent waiting, for the timeout.
    ''' </summary>
    Private mintTick As Integer
    Private mblnPass As Boolean = True
    ''' <summary>
    ''' Guards subFinish, which can be reached both from Main and from ProcessExit.
    ''' </summary>
    Private mblnFinished As Boolean
    Private msubAfter As Action
    ''' <summary>
    ''' At 100 ms per tick, the 900-tick limit in tmrStep_Tick allows about 90 seconds per test.
    ''' </summary>
    Private WithEvents tmrStep As New Timer With {.Interval = 100}

    Function Main() As Integer
        Dim strTest As String = Environment.GetEnvironmentVariable("MT0907_TEST")

        ' Without the variable this process is the runner and starts one child process per test.
        If String.IsNullOrEmpty(strTest) Then
            Return fncRunAll()
        End If
        ' Each child rebuilds the settings from the base file, pointed at the test database. The
        ' operator text 00001 becomes 1 so that 起動と終了 can see the program write it back padded.
        File.WriteAllText(mstr初期設定, File.ReadAllText(Path.Combine(mstrINI, "初期設定.base.xml"), Shift_JIS) _
                          .Replace("Database=mt0907;", "Database=mt0907_test;").Replace(">00001<", ">1<"), Shift_JIS)
        ' Empties the tables and restarts the slip sequence at 101, then seeds company 1 with
        ' three stores and customers 1001 and 1002 closing on the 15th and 2001 on the 20th.
        subSQL("TRUNCATE URTZT, KMF, TENPO, SYSTM; ALTER SEQUENCE URIITZ_SEQ_999 RESTART WITH 101;" & _
               "INSERT INTO SYSTM VALUES (1, 4, 99); INSERT INTO TENPO VALUES (1, 1, '本店'), (1, 2, '二号店'), (1, 3, '三号店');" & _
               "INSERT INTO KMF VALUES (1, 1001, '一号商店', 15), (1, 1002, '二号商店', 15), (1, 2001, '三号商店', 20)")
        ' Finds the test among the module's private shared methods by name. An unknown name yields
        ' Nothing, and the Invoke then throws.
        GetType(Program).GetMethod(strTest.Replace(" ", "_"), Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).Invoke(Nothing, Nothing)
        ' Covers tests that never call subRun, such as 削除規則, and tests whose subRun returns. The
        ' guard keeps ProcessExit from printing a second result.
        subFinish()
        Return If(mblnPass, 0, 1)
    End Function

    Private Function fncRunAll() As Integer
        Dim intPassed As Integer
        Dim strTest As String

        For Each strTest In mstrTests
            ' Runs this same assembly under mono. FirstOrDefault gives Nothing for names without a
            ' space, which concatenates as an empty argument.
            Dim psi As New ProcessStartInfo("mono", """" & Reflection.Assembly.GetEntryAssembly().Location & """ " & strTest.Split(" "c).Skip(1).FirstOrDefault())
            psi.UseShellExecute = False
            psi.RedirectStandardOutput = True
            psi.RedirectStandardError = True
            psi.EnvironmentVariables("MT0907_TEST") = strTest.Split(" "c)(0)
            Using prc As Process = Process.Start(psi)
                ' Standard error is read asynchronously while standard output is read to the end,
                ' so neither pipe can fill and stall the child.
                Dim tskErr As Threading.Tasks.Task(Of String) = prc.StandardError.ReadToEndAsync()
                Dim strOut As String = prc.StandardOutput.ReadToEnd()
                prc.WaitForExit()
                ' A child passes only if it printed PASS and no FAIL line anywhere. A timed-out
                ' child prints FAIL and never PASS.
                Dim blnPass As Boolean = strOut.Contains("PASS") And Not strOut.Contains("FAIL")
                'Mono が終了時に破棄するフォームの例外 (標準エラー) は、失敗したときだけ見せる
                Console.WriteLine(If(blnPass, "ok   ", "FAIL ") & strTest & If(blnPass, "", vbNewLine & strOut & tskErr.Result))
                intPassed += If(blnPass, 1, 0)
            End Using
        Next
        Console.WriteLine(intPassed & " passed, " & (mstrTests.Length - intPassed) & " failed")
        Return If(intPassed = mstrTests.Length, 0, 1)
    End Function

    '******************************************************************************
    '*　操作の手順: 各手順は条件が整うまで False を返す
    '*
    '******************************************************************************
    ''' <summary>
    ''' Runs the program through the steps. The program ends with End once its last form is closed,
    ''' so the checks after it (subAfter) run from ProcessExit.
    ''' </summary>
    Private Sub subRun(ByVal subAfter As Action, ByVal ParamArray fncSteps() As Func(Of Boolean))
        ' Steps and checks are stored for the timer and subFinish before the program takes over
        ' the thread.
        mfncSteps = fncSteps
        msubAfter = subAfter
        ' The program ends through End when its last form closes, so the after-checks can only run
        ' from ProcessExit.
        AddHandler AppDomain.CurrentDomain.ProcessExit, Sub() subFinish()
        tmrStep.Start()
        ' Blocks in the program's message loop, and the timer ticks drive the steps from inside
        ' it.
        MT0907.mFrmMT0907.Main()
    End Sub

    Private Sub subFinish()
        If mblnFinished Then Exit Sub
        mblnFinished = True
        If mfncSteps IsNot Nothing Then
            ' Every step must have completed. Otherwise the failure names the step the run was
            ' stuck on.
            fncCheck(mintStep = mfncSteps.Length, "stopped before step " & mintStep)
            If msubAfter IsNot Nothing Then msubAfter()
        End If
        Console.WriteLine(If(mblnPass, "PASS", "FAIL"))
    End Sub

    Private Sub tmrStep_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrStep.Tick
        Dim intStep As Integer = mintStep

        mintTick += 1
        ' The limit is checked before the step runs, so a step that never completes still ends the
        ' process with exit code 1 and no PASS line.
        If mintTick > 900 Then
            Console.WriteLine("FAIL: timed out at step " & mintStep)
            Environment.Exit(1)
        End If
        ' After the last step the timer keeps ticking until the program exits, and those ticks
        ' still count toward the limit.
        If intStep >= mfncSteps.Length Then Exit Sub
        '先に進めておく: 手順がダイアログを開くと、その間も次の手順が動く
        mintStep = intStep + 1
        ' A step that returns False is retried on the next tick from the same index.
        If Not mfncSteps(intStep)() Then mintStep = intStep
    End Sub

    Private Function fncCheck(ByVal blnOK As Boolean, ByVal strWhat As String) As Boolean
        If Not blnOK Then
            Console.WriteLine("FAIL: " & strWhat)
            mblnPass = False
        End If
        ' Always True, so a failed check still counts as a completed step; the failure is recorded
        ' only in mblnPass.
        Return True
    End Function

    Private Function frm() As Frmプリント範囲.Frmプリント範囲
        Return gFrmプリント範囲
    End Function

    Private Function fncReady() As Boolean
        ' Ready only when the range form is visible and exactly two forms are open, which means no
        ' dialog is still up from an earlier step.
        Return gFrmプリント範囲 IsNot Nothing AndAlso gFrmプリント範囲.Visible AndAlso Application.OpenForms.Count = 2
    End Function

    ''' <summary>
    ''' Mono runs no timer tick while the last one runs, so what may open a dialog is posted, and
    ''' the steps go on while the dialog is open.
    ''' </summary>
    Private Function fncPost(ByVal ctl As Control, ByVal subAction As Action) As Boolean
        ' BeginInvoke queues the action on the UI thread and returns at once, so the step
        ' completes even if the action opens a modal dialog.
        ctl.BeginInvoke(subAction)
        Return True
    End Function

    Private Function fncKey(ByVal cntFP As MT0907.CntFP, ByVal intKey As Integer) As Boolean
        ' The button is found by name, so key 12 clicks btnF12 in the given function-key panel.
        Return fncPost(cntFP, Sub() CType(cntFP.Controls("btnF" & intKey), Button).PerformClick())
    End Function

    ''' <summary>
    ''' Types into a box as a user does: enter it, change the text, leave it for the next box.
    ''' </summary>
    Private Function fncTxt(ByVal txtBox As TextBox, ByVal strText As String) As Boolean
        Return fncPost(txtBox, Sub()
                                   txtBox.Focus()
                                   txtBox.Text = strText
                                   ' Moving focus away fires the typed box's leave and validation
                                   ' handling. The store From box hands focus to store To, and
                                   ' every other box hands it to store From.
                                   If txtBox Is frm.txt店舗From Then frm.txt店舗To.Focus() Else frm.txt店舗From.Focus()
                               End Sub)
    End Function

    Private Function fncForm(ByVal strType As String) As Form
        For Each frmOpen As Form In Application.OpenForms
            ' Matches on the runtime type name and only among visible forms, so a hidden form of
            ' that type is ignored.
            If frmOpen.GetType().Name = strType AndAlso frmOpen.Visible Then Return frmOpen
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Waits for a message box, checks its text and closes it.
    ''' </summary>
    Private Function fncMsgBox(ByVal strExpect As String) As Boolean
        Dim frmMsg As Form = fncForm("MessageBoxForm")

        ' Returning False until the box appears makes the step wait for it.
        If frmMsg Is Nothing Then Return False
        ' Reads the text from a private field of Mono's message box form by reflection.
        Dim strText As String = frmMsg.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(frmMsg)
        fncCheck(strText.Contains(strExpect), "message '" & strText & "', expected '" & strExpect & "'")
        frmMsg.Close()
        Return True
    End Function

    ''' <summary>
    ''' Depth-first search that returns the first match in Controls order.
    ''' </summary>
    Private Function fncFind(ByVal ctlParent As Control, ByVal fncMatch As Func(Of Control, Boolean)) As Control
        For Each ctl As Control In ctlParent.Controls
            If fncMatch(ctl) Then Return ctl
            Dim ctlFound As Control = fncFind(ctl, fncMatch)
            If ctlFound IsNot Nothing Then Return ctlFound
        Next
        Return Nothing
    End Function

    Private Function fncClick(ByVal frmDialog As Form, ByVal strButton As String) As Boolean
        ' If no button has that caption, the cast gives Nothing and PerformClick raises.
        CType(fncFind(frmDialog, Function(c) TypeOf c Is Button AndAlso c.Text = strButton), Button).PerformClick()
        Return True
    End Function

    Private Function fncDate(ByVal intDay As Integer) As String
        ' Day 15 becomes mintYM00 + 15, shown as yyyy/MM/15 through the 0000/00/00 pattern.
        Return Format(mintYM00 + intDay, "0000/00/00")
    End Function

    '******************************************************************************
    '*　データベース
    '*
    '******************************************************************************
    Private Function fncSQL(ByVal strSQL As String, ByVal ParamArray objValues() As Object) As Object
        ' Each call opens its own connection, so it sees only data the program has committed.
        Using cnn As New NpgsqlConnection(C_DB)
            cnn.Open()
            Using cmd As New NpgsqlCommand(strSQL, cnn)
                For intI As Integer = 0 To objValues.Length - 1
                    ' Values bind to @P0, @P1 and so on, in the order they are passed.
                    cmd.Parameters.AddWithValue("P" & intI, objValues(intI))
                Next
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    Private Sub subSQL(ByVal strSQL As String, ByVal ParamArray objValues() As Object)
        fncSQL(strSQL, objValues)
    End Sub

    Private Sub subURTZT(ByVal intTenpo As Integer, ByVal lngKyaku As Long, ByVal intDDATE As Integer, ByVal intDKUBN As Integer, ByVal decDATA1 As Decimal)
        ' Inserts by column position: company 1, KUBN 0, the customer as both KYAKU and CCD, the
        ' date as both S_DATE and DDATE, DENP 1, TANTO 1, TNMTNO 1 and PGMID TEST.
        subSQL("INSERT INTO URTZT VALUES (1, @P0, 0, @P1, @P1, @P2, @P2, 1, @P3, @P4, 1, 1, 'TEST')", intTenpo, lngKyaku, intDDATE, intDKUBN, decDATA1)
    End Sub

    ''' <summary>
    ''' 1001: a carry of 5000 last month, slips this month in stores 1 and 2 (balance 7700 on the
    ''' 15th, a sale on the 20th after it); 1002: a sale of 800; 2001 closes on the 20th.
    ''' </summary>
    Private Sub sub売掛Data()
        ' A carry row (DKUBN 100) dated the 15th of last month, which becomes the opening balance
        ' for this month.
        subURTZT(1, 1001, CInt(Format(DateAdd(DateInterval.Month, -1, Now), "yyyyMM")) * 100 + 15, 100, 5000)
        subURTZT(1, 1001, mintYM00 + 5, 1, 3000)
        subURTZT(1, 1001, mintYM00 + 10, 2, -500)
        subURTZT(1, 1001, mintYM00 + 12, 3, 2000)
        subURTZT(1, 1001, mintYM00 + 15, 1, 1000)
        ' Dated after the closing day 15, so a carry on the 15th must leave it out.
        subURTZT(1, 1001, mintYM00 + 20, 1, 700)
        subURTZT(2, 1001, mintYM00 + 8, 1, 1200)
        subURTZT(1, 1002, mintYM00 + 3, 1, 800)
        subURTZT(1, 2001, mintYM00 + 18, 1, 4000)
    End Sub

    Private Function fnc初期設定() As String
        Return File.ReadAllText(mstr初期設定, Shift_JIS)
    End Function

    '******************************************************************************
    '*　起動、終了
    '*
    '******************************************************************************
    Private Sub 起動と終了()
        ' Deleting the definition file makes this start write a fresh one, which the fifth step
        ' checks.
        File.Delete(mstr画面定義)
        subRun(Sub() fncCheck(fnc初期設定().Contains("<Xml担当者>00001</Xml担当者>"), "operator written back"), _
               AddressOf fncReady, _
               Function() fncCheck(frm.Text = "MT0907売掛繰越(締日処理)" And frm.CntHP.mcntHP_NAME(0) = "売 掛 繰 越 (締日処理)", "title " & frm.Text), _
               Function() fncCheck(frm.CntHP.mcntHP_NAME(1) = "本店" And frm.CntHP.mcntHP_NAME(8) = "00001", "header store name and operator"), _
               Function() fncCheck(File.Exists(mstr画面定義), "definition written on the first start"), _
               Function() fncCheck(frm.CntFP.Controls("btnF12").Enabled And Not frm.CntFP.Controls("btnF5").Enabled, "F12 on, F5 off"), _
               Function() fncKey(frm.CntFP, 1))
    End Sub

    Private Sub 設定ファイルなし()
        File.Delete(mstr初期設定)
        subRun(Nothing, Function() fncMsgBox("プログラム開始できませんでした"))
    End Sub

    Private Sub データベース接続不可()
        ' Nothing listens on port 1, so the connection attempt fails at once.
        File.WriteAllText(mstr初期設定, fnc初期設定().Replace("Port=5432", "Port=1"), Shift_JIS)
        subRun(Nothing, Function() fncMsgBox("データベースに接続できませんでした"))
    End Sub

    Private Sub 画面定義破損()
        ' An unclosed root element, so the definition cannot be parsed. The after-action removes
        ' the file again.
        File.WriteAllText(mstr画面定義, "<XmlData>", Shift_JIS)
        subRun(Sub() File.Delete(mstr画面定義), Function() fncMsgBox("画面定義ファイルが読めません"))
    End Sub

    '******************************************************************************
    '*　範囲画面の入力
    '*
    '******************************************************************************
    Private Sub 対象締日と入力チェック()
        ' Day 15 must show the 15th, and 99 must show the month's last day. An emptied store box
        ' must be refused with focus returned, F12 must then extract nothing, and day 30 must be
        ' rejected with a message.
        subRun(Nothing, AddressOf fncReady, _
               Function() fncTxt(frm.txtレポートFrom, "15"), _
               Function() fncCheck(frm.txt日付From.Text = fncDate(15), "closing date of day 15: " & frm.txt日付From.Text), _
               Function() fncTxt(frm.txtレポートFrom, "99"), _
               Function() fncCheck(frm.txt日付From.Text = fncDate(Date.DaysInMonth(Now.Year, Now.Month)), "month end: " & frm.txt日付From.Text), _
               Function() fncTxt(frm.txt店舗From, ""), _
               Function() fncCheck(frm.mblnERR_On And frm.ActiveControl Is frm.txt店舗From, "empty box refused, focus back"), _
               Function() fncCheck(frm.CntFP.mcntFPstrMsg.StartsWith("店舗を設定してください"), "help text " & frm.CntFP.mcntFPstrMsg), _
               Function() fncKey(frm.CntFP, 12), _
               Function() fncCheck(Not frm.mblnChk_Cancel And gdtbMain.Rows.Count = 0, "F12 raised nothing"), _
               Function() fncTxt(frm.txtレポートFrom, "30"), _
               Function() fncMsgBox("締日は、１－２８＆９９(月末)で指定してください。"), _
               Function() fncKey(frm.CntFP, 1))
    End Sub

    Private Sub 得意先指定()
        ' The customer range starts disabled. Checking the box enables it, and unchecking it must
        ' restore 0 to 9999999999999 and disable it again.
        subRun(Nothing, AddressOf fncReady, _
               Function() fncCheck(Not frm.txt得意先From.Enabled And Not frm.txt得意先To.Enabled, "customer range disabled"), _
               Function() fncForChk(True), _
               Function() fncCheck(frm.txt得意先From.Enabled And frm.txt得意先To.Enabled, "customer range enabled"), _
               Function() fncTxt(frm.txt得意先From, "5") AndAlso fncTxt(frm.txt得意先To, "6"), _
               Function() fncForChk(False), _
               Function() fncCheck(frm.txt得意先From.Text = "0" And frm.txt得意先To.Text = "9999999999999" And Not frm.txt得意先To.Enabled, "customer range reset"), _
               Function() fncKey(frm.CntFP, 1))
    End Sub

    Private Function fncForChk(ByVal blnChecked As Boolean) As Boolean
        ' Set directly rather than posted; CheckedChanged fires at once, inside this tick.
        frm.chk1_1.Checked = blnChecked
        Return True
    End Function

    Private Sub 中止()
        ' Today's day, or 99 after the 28th, since closing days above 28 are refused. The typed
        ' day avoids today's value, so F3 must visibly restore the default.
        Dim intDay As Integer = If(Now.Day > 28, 99, Now.Day)
        subRun(Nothing, AddressOf fncReady, _
               Function() fncTxt(frm.txt店舗From, "1") AndAlso fncTxt(frm.txtレポートFrom, If(intDay = 20, "21", "20")) AndAlso fncForChk(True), _
               Function() fncKey(frm.CntFP, 3), _
               Function() fncCheck(frm.txt店舗From.Text = "0" And frm.txtレポートFrom.Text = CStr(intDay), "boxes back"), _
               Function() fncCheck(frm.txt日付From.Text = fncDate(If(intDay = 99, Date.DaysInMonth(Now.Year, Now.Month), intDay)), "closing date back"), _
               Function() fncCheck(Not frm.chk1_1.Checked And Not frm.txt得意先From.Enabled, "check box back"), _
               Function() fncKey(frm.CntFP, 1))
    End Sub

    Private Sub 担当者()
        ' F13 opens the operator input. 123 must show as 00123 in the header, a non-numeric entry
        ' must leave it unchanged, and the saved settings must hold 00123.
        subRun(Sub() fncCheck(fnc初期設定().Contains("<Xml担当者>00123</Xml担当者>"), "operator saved"), _
               AddressOf fncReady, _
               Function() fncKey(frm.CntFP, 13), _
               Function() fncInput("123"), _
               Function() fncCheck(frm.CntHP.mcntHP_NAME(8) = "00123", "header operator " & frm.CntHP.mcntHP_NAME(8)), _
               Function() fncKey(frm.CntFP, 13), _
               Function() fncInput("abc"), _
               Function() fncCheck(frm.CntHP.mcntHP_NAME(8) = "00123", "operator kept on a bad entry"), _
               Function() fncKey(frm.CntFP, 1))
    End Sub

    Private Function fncInput(ByVal strText As String) As Boolean
        Dim frmInput As Form = Nothing

        For Each frmOpen As Form In Application.OpenForms
            ' Keeps the last visible form whose caption matches.
            If frmOpen.Visible AndAlso frmOpen.Text = "担当者" Then frmInput = frmOpen
        Next
        If frmInput Is Nothing Then Return False
        fncFind(frmInput, Function(c) TypeOf c Is TextBox).Text = strText
        Return fncClick(frmInput, "OK")
    End Function

    '******************************************************************************
    '*　抽出、繰越
    '*
    '******************************************************************************
    Private Sub 抽出と戻る()
        ' Customer 1001 must show a carry of 5000, kind 1 of 5200 (3000 + 1000 + 1200, with the
        ' 20th's 700 left out), -500 and 2000, and a balance of 7700, which is 5000 + 5200 - 500 -
        ' 2000.
        sub売掛Data()
        subRun(Nothing, AddressOf fncReady, _
               Function() fncTxt(frm.txtレポートFrom, "15"), _
               Function() fncKey(frm.CntFP, 12), _
               Function() gFrm売掛繰越.Visible AndAlso gFrm売掛繰越.dgv1.Rows.Count = 2, _
               Function() fncCheck(fncRow(0) = "1001 一号商店 5000 5200 -500 2000 7700", "row " & fncRow(0)), _
               Function() fncCheck(fncRow(1) = "1002 二号商店 0 800 0 0 800", "row " & fncRow(1)), _
               Function() fncKey(gFrm売掛繰越.CntFP, 1), _
               Function() Not gFrm売掛繰越.Visible AndAlso fncCheck(fncSQL("SELECT COUNT(*) FROM URTZT") = 9, "nothing written"), _
               Function() fncKey(frm.CntFP, 1))
    End Sub

    Private Function fncRow(ByVal intRow As Integer) As String
        ' Text columns are shown as they are and numbers without decimals.
        Return String.Join(" ", gdtbMain.Rows(intRow).ItemArray.Select(Function(o) If(TypeOf o Is String, o, Format(o, "0"))))
    End Function

    Private Sub 抽出できない条件()
        sub売掛Data()
        subRun(Nothing, AddressOf fncReady, _
               Function() fncTxt(frm.txtレポートFrom, "25"), _
               Function() fncKey(frm.CntFP, 12), _
               Function() fncCheck(frm.CntFP.mcntFPstrMsg = "該当データがありません" And Not gFrm売掛繰越.Visible, "message 15: " & frm.CntFP.mcntFPstrMsg), _
               Function() fncTxt(frm.txtレポートFrom, "15") AndAlso fncTxt(frm.txt店舗From, "2"), _
               Function() fncKey(frm.CntFP, 12), _
               Function() fncMsgBox("繰越実行店舗は、繰越店舗範囲の中に含まれてなければいけません。"), _
               Function() fncCheck(gdtbMain.Rows.Count = 0, "no extraction"), _
               Function() fncKey(frm.CntFP, 1))
    End Sub

    ''' <summary>
    ''' The second query pass of the first customer fails as on a lost connection; the later passes
    ''' succeed, but the extraction stops and the grid stays closed.
    ''' </summary>
    Private Sub 抽出中のエラー()
        Dim intPass As Integer
        Dim cnnMate As NpgsqlConnection = Nothing
        sub売掛Data()
        ' On the detail form's first showing, its connection is swapped for one that cannot
        ' connect, so that query fails. Every later showing gets the original connection back.
        AddHandler gFrm買掛売掛明細.VisibleChanged, Sub()
                                                  If Not gFrm買掛売掛明細.Visible Then Exit Sub
                                                  intPass += 1
                                                  If intPass = 1 Then cnnMate = gFrm買掛売掛明細.gcnnMate
                                                  gFrm買掛売掛明細.gcnnMate = If(intPass = 1, New NpgsqlConnection(C_DB.Replace("Port=5432", "Port=1")), cnnMate)
                                              End Sub
        subRun(Nothing, AddressOf fncReady, _
               Function() fncTxt(frm.txtレポートFrom, "15"), _
               Function() fncKey(frm.CntFP, 12), _
               Function() fncMsgBox("エラーが発生しましたので、処理を中止してください。"), _
               Function() gFrm売掛繰越.Visible OrElse fncMsgBox("該当データがありません"), _
               Function() fncCheck(Not gFrm売掛繰越.Visible, "grid shown after a failed query") AndAlso fncKey(frm.CntFP, 1))
    End Sub

    Private Sub 売掛繰越()
        sub売掛Data()
        ' An existing carry of 999 for 1001 in store 2 on the 20th, which the carry must delete.
        subURTZT(2, 1001, mintYM00 + 20, 100, 999)
        ' Removed so the log check sees only this run's lines.
        File.Delete(Path.Combine(Application.StartupPath, "LOG", "MT0907.log"))
        ' The carry runs twice over the same range; the second run must replace the first run's
        ' rows, not add to them.
        subRun(Nothing, AddressOf fncReady, _
               Function() fncTxt(frm.txtレポートFrom, "15"), _
               Function() fncKey(frm.CntFP, 12), _
               Function() gFrm売掛繰越.Visible AndAlso fncKey(gFrm売掛繰越.CntFP, 12), _
               Function() fncMsgBox("売掛繰越は正常終了しました。"), _
               Function() Not gFrm売掛繰越.Visible AndAlso fncKey(frm.CntFP, 12), _
               Function() gFrm売掛繰越.Visible AndAlso fncKey(gFrm売掛繰越.CntFP, 12), _
               Function() fncMsgBox("売掛繰越は正常終了しました。"), _
               Function() Not gFrm売掛繰越.Visible AndAlso fnc繰越Check(), _
               Function() fncKey(frm.CntFP, 1))
    End Sub

    Private Function fnc繰越Check() As Boolean
        ' One carry row per store for each customer closing on the 15th: 1001 carries 7700 in
        ' store 1 and 1002 carries 800, other stores carry 0, and customer 2001 is absent.
        fncCheck(fncSQL("SELECT STRING_AGG(TENPO || ':' || KYAKU || ':' || DATA1::integer || ':' || TANTO || ':' || PGMID, ' ' ORDER BY KYAKU, TENPO)" & _
                        " FROM URTZT WHERE DKUBN = 100 AND DDATE >= @P0", mintYM00 + 15) = _
                 "1:1001:7700:1:MT0907 2:1001:0:1:MT0907 3:1001:0:1:MT0907 1:1002:800:1:MT0907 2:1002:0:1:MT0907 3:1002:0:1:MT0907", _
                 "carry rows, once, the later carry deleted")
        ' One slip number per store, shared by all customers in that store, so three distinct
        ' numbers across the three stores.
        fncCheck(fncSQL("SELECT COUNT(DISTINCT DENP) FROM URTZT WHERE DKUBN = 100 AND DDATE >= @P0 AND TENPO = 1", mintYM00 + 15) = 1 And _
                 fncSQL("SELECT COUNT(DISTINCT DENP) FROM URTZT WHERE DKUBN = 100 AND DDATE >= @P0", mintYM00 + 15) = 3, "slip numbers")
        ' The log line must record the store range, closing day, closing date, customer range and
        ' operator.
        fncCheck(File.ReadAllText(Path.Combine(Application.StartupPath, "LOG", "MT0907.log"), Shift_JIS).Contains( _
                 "売掛繰越実行 ,店舗範囲 : 0 ～ 99999 ,対象締日 : 15 ,締日 : " & fncDate(15) & " ,得意先範囲 : 0 ～ 9999999999999 ,担当者 : 1"), "log line")
        Return True
    End Function

    '******************************************************************************
    '*　問合せの日付規則、削除規則、ロールバック
    '*
    '******************************************************************************
    Private Sub 問合せの日付規則()
        subURTZT(1, 1001, mintYM00 - 300, 1, 9)          '古い繰越より前: 数えない
        subURTZT(1, 1001, mintYM00 - 290, 100, 111)      '古い繰越
        subURTZT(1, 1001, mintYM00 + 1, 100, 1000)       '直前の繰越
        subURTZT(1, 1001, mintYM00 + 1, 1, 50)           '繰越当日: 繰越に含まれる
        subURTZT(1, 1001, mintYM00 + 5, 1, 300)
        subURTZT(1, 1001, mintYM00 + 6, 2, -20)
        subURTZT(1, 1001, mintYM00 + 7, 3, 100)
        subURTZT(1, 1001, mintYM00 + 10, 1, 40)          '締日当日
        subURTZT(1, 1001, mintYM00 + 10, 3, 30)
        subURTZT(1, 1001, mintYM00 + 11, 1, 7)           '締日の後: 数えない
        subURTZT(1, 1001, mintYM00 + 12, 100, 5)
        subURTZT(2, 1001, mintYM00 + 4, 1, 60)           '他店: 繰越なし
        subURTZT(1, 1002, mintYM00 + 5, 1, 8)            '他の得意先
        Using cnn As New NpgsqlConnection(C_DB)
            cnn.Open()
            gFrm買掛売掛明細.gcnnMate = cnn
            ' With closing date the 10th, request 11 must give store 1's last carry up to that
            ' date, 1000, and ignore the older carry and the one on the 12th.
            fncCheck(fnc問合せ(11) = "1:1000", "request 11: " & fnc問合せ(11))
            ' Request 12 sums kinds 1 to 3 after the carry day up to the closing date: store 1
            ' gives 300, -20 and 100, leaving out the 50 on the carry day. Store 2, with no carry,
            ' gives 60.
            fncCheck(fnc問合せ(12) = "1:300:-20:100 2:60:0:0", "request 12: " & fnc問合せ(12))
            ' Request 13 counts only the closing day itself: 40 in kind 1 and 30 in kind 3.
            fncCheck(fnc問合せ(13) = "1:40:0:30", "request 13: " & fnc問合せ(13))
        End Using
    End Sub

    Private Function fnc問合せ(ByVal intRequest As Integer) As String
        With gFrm買掛売掛明細
            .subPara_new()
            ' Condition 1 is set to the closing date and condition 4 to customer 1001, and only
            ' the requested output is flagged.
            .gPara基本(1).blnWhereFlag = True
            .gPara基本(1).lngFrom = mintYM00 + 10
            .gPara基本(1).lngTo = mintYM00 + 10
            .gPara基本(4).blnWhereFlag = True
            .gPara基本(4).lngFrom = 1001
            .gPara基本(4).lngTo = 1001
            .gPara取得(intRequest).blnGetFlag = True
            ' The checks rely on ShowDialog returning with the results already in gudtOutTable_1.
            .ShowDialog()
            fncCheck(Not .gblnCancel, "request " & intRequest & " failed")
            Return String.Join(" ", .gudtOutTable_1.Rows.Cast(Of DataRow).Select(Function(r) String.Join(":", r.ItemArray.Select(Function(o) Format(o, "0")))))
        End With
    End Function

    Private Sub 削除規則()
        subURTZT(1, 1001, mintYM00 + 14, 100, 1)         '締日より前: 残す
        subURTZT(1, 1001, mintYM00 + 15, 100, 2)         '締日: 削除
        subURTZT(2, 1001, mintYM00 + 16, 100, 3)         '締日より後: 削除
        subURTZT(3, 1001, mintYM00 + 16, 100, 4)         '店舗範囲外: 残す
        subURTZT(1, 1001, mintYM00 + 16, 1, 5)           '伝票: 残す
        subURTZT(1, 1002, mintYM00 + 16, 100, 6)         '他の得意先: 残す
        Using cnn As New NpgsqlConnection(C_DB)
            cnn.Open()
            gobjURTZ.mcnnMate = cnn
            gobjURTZ.mintKaisya = 1
            ' Runs on the test's own connection and transaction, outside the program.
            gobjURTZ.mtrnOracle = cnn.BeginTransaction()
            fncCheck(gobjURTZ.Fnc売掛更新以後データ削除(1, 2, 1001, mintYM00 + 15), "delete failed")
            gobjURTZ.mtrnOracle.Commit()
        End Using
        ' Only the carry before the 15th, the store-3 carry, the slip and the other customer's
        ' carry may remain.
        fncCheck(fncSQL("SELECT STRING_AGG(DATA1::integer::text, ',' ORDER BY DATA1) FROM URTZT") = "1,4,5,6", "rows left")
    End Sub

    ''' <summary>
    ''' The zero row of 1002 in store 2 is refused: the carry fails, 1001's rows are not kept, and the
    ''' next carry on the same connection succeeds.
    ''' </summary>
    Private Sub 失敗時のロールバック()
        sub売掛Data()
        ' A check constraint that rejects any row for 1002 in store 2, so the carry fails after
        ' 1001's rows have been inserted.
        subSQL("ALTER TABLE URTZT ADD CONSTRAINT URTZT_TEST CHECK (KYAKU <> 1002 OR TENPO <> 2)")
        subRun(Nothing, AddressOf fncReady, _
               Function() fncTxt(frm.txtレポートFrom, "15"), _
               Function() fncKey(frm.CntFP, 12), _
               Function() gFrm売掛繰越.Visible AndAlso fncKey(gFrm売掛繰越.CntFP, 12), _
               Function() fncMsgBox("売掛繰越は失敗しました。"), _
               Function() fncCheck(fncSQL("SELECT COUNT(*) FROM URTZT") = 9, "nothing committed: " & fncSQL("SELECT STRING_AGG(TENPO || ':' || KYAKU, ' ') FROM URTZT WHERE DKUBN = 100")), _
               Function() fncSQL("ALTER TABLE URTZT DROP CONSTRAINT URTZT_TEST") Is Nothing AndAlso fncKey(frm.CntFP, 12), _
               Function() gFrm売掛繰越.Visible AndAlso fncKey(gFrm売掛繰越.CntFP, 12), _
               Function() fncMsgBox("売掛繰越は正常終了しました。"), _
               Function() Not gFrm売掛繰越.Visible AndAlso fncKey(frm.CntFP, 1))
    End Sub

    '******************************************************************************
    '*　設定、コマンド引数
    '*
    '******************************************************************************
    Private Sub 設定()
        ' F17 opens the settings form. PRN1 with OK must be saved to the definition, and PRN2 with
        ' キャンセル must not be.
        subRun(Nothing, AddressOf fncReady, _
               Function() fncKey(frm.CntFP, 17), _
               Function() fncSetting("", "PRN1", "OK"), _
               Function() fncForm("FrmMT0907_設定") Is Nothing AndAlso fncCheck(File.ReadAllText(mstr画面定義, Shift_JIS).Contains(">PRN1<"), "printer saved"), _
               Function() fncKey(frm.CntFP, 17), _
               Function() fncSetting("PRN1", "PRN2", "キャンセル"), _
               Function() fncForm("FrmMT0907_設定") Is Nothing AndAlso fncCheck(Not File.ReadAllText(mstr画面定義, Shift_JIS).Contains(">PRN2<"), "cancel saved nothing"), _
               Function() fncKey(frm.CntFP, 1))
    End Sub

    Private Function fncSetting(ByVal strNow As String, ByVal strNew As String, ByVal strButton As String) As Boolean
        Dim frmSetting As Form = fncForm("FrmMT0907_設定")

        If frmSetting Is Nothing Then Return False
        Dim cboPrinter As Control = fncFind(frmSetting, Function(c) TypeOf c Is ComboBox)
        ' The combo box must first show the printer that was saved before.
        fncCheck(cboPrinter.Text = strNow, "printer shown " & cboPrinter.Text)
        cboPrinter.Text = strNew
        Return fncClick(frmSetting, strButton)
    End Function

    Private Sub 設定_次回起動()
        subRun(Nothing, AddressOf fncReady, _
               Function() fncCheck(frm.CntHP.mcntHP_NAME(11) = "PRN1", "header printer " & frm.CntHP.mcntHP_NAME(11)), _
               Function() fncKey(frm.CntFP, 1))
    End Sub

    Private Sub コマンド引数()
        ' Changes the number between 使用禁止 and 対象カレンダー in the definition text. With the argument 3
        ' from the test list, the start must then check the メーカー button.
        File.WriteAllText(mstr画面定義, File.ReadAllText(mstr画面定義, Shift_JIS).Replace("使用禁止,0,対象カレンダー", "使用禁止,1,対象カレンダー"), Shift_JIS)
        subRun(Nothing, AddressOf fncReady, _
               Function() fncCheck(CType(fncFind(frm, Function(c) TypeOf c Is RadioButton AndAlso c.Text.Trim() = "メーカー"), RadioButton).Checked, "choice 3 of radio group 2"), _
               Function() fncKey(frm.CntFP, 1))
    End Sub

End Module
