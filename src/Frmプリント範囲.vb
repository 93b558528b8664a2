Option Strict Off
Option Explicit On

Namespace Global.Frmプリント範囲

    '****************************************************************************************
    '*　画面定義の構造体
    '****************************************************************************************
    ''' <summary>
    ''' One item line of the screen definition: label, place, tab order, initial values, width in
    ''' bytes and the help text shown on entry.
    ''' </summary>
    Public Structure udt項目Data
        Public mstrName As String
        ''' <summary>
        ''' Only 1 shows the item's label and From box; any other value hides them.
        ''' </summary>
        Public mintFlag As Integer
        Public mintKey As Integer
        Public mintPosX As Integer
        Public mintPosY As Integer
        Public mintIndex As Integer
        Public mintTabStop As Integer
        Public mintHome As Integer
        Public mintOrder As Integer
        Public mintNoteFlag As Integer
        Public mstrNoteContents As String
        ''' <summary>
        ''' 1 also shows the To box, and only when the item itself is shown.
        ''' </summary>
        Public mintToTxtFlag As Integer
        ''' <summary>
        ''' sub初期値_Set puts these into the From and To boxes as text, both at Load and on F3.
        ''' </summary>
        Public mlngInitFrom As Long
        Public mlngInitTo As Long
        ''' <summary>
        ''' The byte limit also sets the box width, 9 pixels a byte plus 12.
        ''' </summary>
        Public mintNnsMaxByte As Integer
        Public mintCopyFlag As Integer
        ''' <summary>
        ''' Shown on the function panel's message line when a box of this item is entered or fails
        ''' its check.
        ''' </summary>
        Public mstrMemo1 As String
        Public mstrMemo2 As String
    End Structure

    Public Structure udtCommandData
        Public mstrConnand As String
    End Structure

    ''' <summary>
    ''' A check box or radio button group: the group box and six choices, each with its flag,
    ''' place, caption and whether it starts checked.
    ''' </summary>
    Public Structure udtボックス項目Data
        ''' <summary>
        ''' Only 1 builds the group; with any other value its buttons stay Nothing.
        ''' </summary>
        Public mintFlag As Integer
        Public mstrGbxNm As String
        Public mintLocationX As Integer
        Public mintLocationY As Integer
        Public mintSizeWidth As Integer
        Public mintSizeHeight As Integer
        ''' <summary>
        ''' Choice fields are read by building their names for CallByName, so each choice must keep
        ''' the pattern mblnchkNm&lt;n&gt;Flag, mstrchkNm&lt;n&gt;, mintchkNm&lt;n&gt;_X,
        ''' mintchkNm&lt;n&gt;_Y and mblnchkNm&lt;n&gt;_Chk.
        ''' </summary>
        Public mblnchkNm1Flag As Boolean
        Public mintchkNm1_X As Integer
        Public mintchkNm1_Y As Integer
        Public mstrchkNm1 As String
        Public mblnchkNm1_Chk As Boolean
        Public mblnchkNm2Flag As Boolean
        Public mintchkNm2_X As Integer
        Public mintchkNm2_Y As Integer
        Public mstrchkNm2 As String
        Public mblnchkNm2_Chk As Boolean
        Public mblnchkNm3Flag As Boolean
        Public mintchkNm3_X As Integer
        Public mintchkNm3_Y As Integer
        Public mstrchkNm3 As String
        Public mblnchkNm3_Chk As Boolean
        Public mblnchkNm4Flag As Boolean
        Public mintchkNm4_X As Integer
        Public mintchkNm4_Y As Integer
        Public mstrchkNm4 As String
        Public mblnchkNm4_Chk As Boolean
        Public mblnchkNm5Flag As Boolean
        Public mintchkNm5_X As Integer
        Public mintchkNm5_Y As Integer
        Public mstrchkNm5 As String
        Public mblnchkNm5_Chk As Boolean
        Public mblnchkNm6Flag As Boolean
        Public mintchkNm6_X As Integer
        Public mintchkNm6_Y As Integer
        Public mstrchkNm6 As String
        Public mblnchkNm6_Chk As Boolean
    End Structure

    Public Structure udt帳票ヘッダー項目Data
        Public mstrHeaderNm1, mstrHeaderNm2, mstrHeaderNm3, mstrHeaderNm4, mstrHeaderNm5 As String
        Public mstrHeaderNm6, mstrHeaderNm7, mstrHeaderNm8, mstrHeaderNm9, mstrHeaderNm10 As String
        Public mstrHeaderNm11, mstrHeaderNm12, mstrHeaderNm13, mstrHeaderNm14, mstrHeaderNm15 As String
        Public mstrHeaderNm16, mstrHeaderNm17, mstrHeaderNm18, mstrHeaderNm19, mstrHeaderNm20 As String
        Public mstrHeaderNm21, mstrHeaderNm22, mstrHeaderNm23, mstrHeaderNm24, mstrHeaderNm25 As String
        Public mstrHeaderNm26, mstrHeaderNm27, mstrHeaderNm28, mstrHeaderNm29, mstrHeaderNm30 As String
    End Structure

    ''' <summary>
    ''' The range form. Laid out from the definitions the caller hands over; boxes, check boxes,
    ''' radio buttons and function keys are reported to the caller through the events below.
    ''' </summary>
    Public Class Frmプリント範囲

        Public mcnnMate As NpgsqlConnection
        Public gobjCommDB As MT0907.clsCommDB
        ''' <summary>
        ''' The name is joined to gstrAPL_PATH; the settings dialog reads and rewrites that file.
        ''' </summary>
        Public mstr画面定義_File As String

        ''' <summary>
        ''' Must be assigned before Load; only items 1, 3, 10 and 14, the ones with a wired From
        ''' box, are read.
        ''' </summary>
        Public gudt項目Data() As udt項目Data
        Public gudtCommandData() As udtCommandData
        ''' <summary>
        ''' Read at indexes 1 and 2; the radio array is read at 1 to 3 and becomes groups 3 to 5.
        ''' </summary>
        Public gudtチェックボックス項目Data() As udtボックス項目Data
        Public gudtラジオボックス項目Data() As udtボックス項目Data

        ''' <summary>
        ''' Index is the key number, 13 to 24 with Shift; subFkey_Exec ignores a key whose flag is
        ''' False, and subFkey_Function copies these flags to the panel.
        ''' </summary>
        Public Fkey(24) As Boolean
        ''' <summary>
        ''' Set once a key hands control to the caller; while it is True every key and panel click
        ''' is ignored.
        ''' </summary>
        Public mblnChk_Cancel As Boolean
        ''' <summary>
        ''' True after a box fails its number check; sub初期値_Set clears it.
        ''' </summary>
        Public mblnERR_On As Boolean
        ''' <summary>
        ''' Inside this class this field hides the module field of the same name; Shift+F1 changes
        ''' it.
        ''' </summary>
        Public glngIni担当者 As Long

        ''' <summary>
        ''' Raised with the key number when F12 passes every check, or at once for any other enabled
        ''' key except F3 and Shift+F1.
        ''' </summary>
        Public Event Frmプリント範囲_Out(ByVal e As Integer)
        Public Event Frmプリント範囲_TxtIn(ByVal e As Integer)
        ''' <summary>
        ''' Raised with the box number when a box's text changed and passed its check, and for every
        ''' visible box when initial values are set.
        ''' </summary>
        Public Event Frmプリント範囲_Txtchg(ByVal e As Integer)
        ''' <summary>
        ''' Radio events carry the choice number 1 to 6 and fire only for the button that becomes
        ''' checked.
        ''' </summary>
        Public Event Frmプリント範囲_Rbn1Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Rbn2Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Rbn3Chg(ByVal e As Integer)
        ''' <summary>
        ''' Check events carry the choice number and fire both when checked and when unchecked.
        ''' </summary>
        Public Event Frmプリント範囲_Chk1Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Chk2chg(ByVal e As Integer)

        ''' <summary>
        ''' Key numbers: 3 is F3, 12 is F12 and 13 is Shift+F1.
        ''' </summary>
        Private Const C_F中止 As Integer = 3
        Private Const C_F実行 As Integer = 12
        Private Const C_F担当 As Integer = 13

        'テキスト　(テキスト番号: 項目 i の From が 2i-1、To が 2i)
        Private mtxtBox(28) As NnsTextBox.NnsTextBox
        'グループ 1-2 チェック、3-5 ラジオ　(グループ, 選択肢)
        Private mbtnBox(5, 6) As ButtonBase
        '入力開始時のテキスト　(テキスト番号)
        Private mstrTxtIn(28) As String

        Public ReadOnly Property chk1_1() As CheckBox
            Get
                ' Group 1 only ever holds CheckBox instances, so the narrowing from ButtonBase
                ' succeeds; the result is Nothing when that choice wasn't built.
                Return mbtnBox(1, 1)
            End Get
        End Property

        '******************************************************************************
        '*　フォームロード処理
        '*
        '******************************************************************************
        Private Sub Frmプリント範囲_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
            Dim IntI As Integer
            ' Labels are indexed by item number, and only items with a wired From box are read, so
            ' the Nothing entries are never touched.
            Dim lblName() As Label = {Nothing, lbl店舗, Nothing, lbl日付, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, lbl得意先, _
                                      Nothing, Nothing, Nothing, lblレポート}

            ' Box n belongs to item (n+1)\2: boxes 1-2 are item 1, 5 is item 3, 19-20 are item 10
            ' and 27 is item 14; items 3 and 14 have no To box.
            mtxtBox(1) = txt店舗From : mtxtBox(2) = txt店舗To
            mtxtBox(5) = txt日付From
            mtxtBox(19) = txt得意先From : mtxtBox(20) = txt得意先To
            mtxtBox(27) = txtレポートFrom

            ' gobjCommDB must be assigned before the form loads.
            glngIni担当者 = gobjCommDB.Xml初期設定.Xml担当者

            For IntI = 1 To 14
                If mtxtBox(IntI * 2 - 1) IsNot Nothing Then
                    With gudt項目Data(IntI)
                        lblName(IntI).Text = .mstrName
                        ' The label's right edge sits 4 pixels left of the From box, and 3 pixels
                        ' lower to line up with its text.
                        lblName(IntI).Location = New Point(.mintPosX - lblName(IntI).Width - 4, .mintPosY + 3)
                        lblName(IntI).Visible = (.mintFlag = 1)
                        sub項目Txt_Set(mtxtBox(IntI * 2 - 1), IntI * 2 - 1, .mintPosX, .mintFlag = 1)
                        If mtxtBox(IntI * 2) IsNot Nothing Then
                            ' This relies on the From box already being sized and placed by the
                            ' call above: 8 bytes give a width of 84, so a From box at X 100 puts
                            ' the To box at 208.
                            sub項目Txt_Set(mtxtBox(IntI * 2), IntI * 2, mtxtBox(IntI * 2 - 1).Right + 24, .mintFlag = 1 And .mintToTxtFlag = 1)
                        End If
                    End With
                End If
            Next

            ' Check definitions 1-2 become groups 1-2 and radio definitions 1-3 become groups 3-5,
            ' which is the numbering btnBox_CheckedChanged decodes from Tag.
            For IntI = 1 To 2
                subボックス_Set(gudtチェックボックス項目Data(IntI), IntI)
            Next
            For IntI = 1 To 3
                subボックス_Set(gudtラジオボックス項目Data(IntI), IntI + 2)
            Next

            ' Runs after every box and button exists, because it fills all of them and raises
            ' change events for them.
            Call sub初期値_Set()
        End Sub

        ''' <summary>
        ''' Closing this form ends the program: the caller closes itself after it. Under Mono the quit
        ''' message of the caller's form, closed while this dialog runs, ends this dialog's loop instead
        ''' and the program's own loop waits on; so once no form is left open the program ends here.
        ''' </summary>
        Private Sub Frmプリント範囲_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
            ' The check waits for idle, so it runs only after the close has been processed by the
            ' message loop.
            AddHandler Application.Idle, AddressOf subApplication_Idle
        End Sub

        Private Sub subApplication_Idle(ByVal sender As Object, ByVal e As System.EventArgs)
            ' End stops the whole process at once.
            If Application.OpenForms.Count = 0 Then
                End
            End If
        End Sub

        Private Sub sub項目Txt_Set(ByVal txtBox As NnsTextBox.NnsTextBox, ByVal intNo As Integer, ByVal intPosX As Integer, ByVal blnVisible As Boolean)
            ' Box n reads item (n+1)\2, so boxes 5 and 6 both read item 3.
            With gudt項目Data((intNo + 1) \ 2)
                txtBox.Tag = intNo
                txtBox.MaxByte = .mintNnsMaxByte
                ' For example, a 5-byte box is 57 pixels wide.
                txtBox.Size = New Size(.mintNnsMaxByte * 9 + 12, 24)
                txtBox.Location = New Point(intPosX, .mintPosY)
                ' Odd (From) boxes get mintIndex*2 and even (To) boxes mintIndex*2+1, so tabbing
                ' goes From then To and items follow mintIndex; mintIndex 3 gives 6 and 7.
                txtBox.TabIndex = .mintIndex * 2 + (intNo + 1) Mod 2
                txtBox.Visible = blnVisible
            End With
            ' Load calls this once per box, so each handler is attached only once.
            AddHandler txtBox.Enter, AddressOf txt_Enter
            AddHandler txtBox.Leave, AddressOf txt_Leave
        End Sub

        ''' <summary>
        ''' Builds check group 1-2 or radio group 1-3 (intGroup 3-5) from its definition.
        ''' </summary>
        Private Sub subボックス_Set(ByVal udtBox As udtボックス項目Data, ByVal intGroup As Integer)
            Dim gbxBox As GroupBox
            Dim intN As Integer

            ' A skipped group leaves its mbtnBox slots Nothing, and every later loop skips them.
            If udtBox.mintFlag <> 1 Then
                Exit Sub
            End If
            gbxBox = New GroupBox
            gbxBox.Text = udtBox.mstrGbxNm
            gbxBox.Location = New Point(udtBox.mintLocationX, udtBox.mintLocationY)
            gbxBox.Size = New Size(udtBox.mintSizeWidth, udtBox.mintSizeHeight)
            Me.Controls.Add(gbxBox)

            For intN = 1 To 6
                ' A choice whose flag is False gets no control, which leaves a gap that later
                ' loops skip.
                If CallByName(udtBox, "mblnchkNm" & intN & "Flag", CallType.Get) Then
                    If intGroup <= 2 Then
                        ' Groups 1-2 get check boxes and groups 3-5 radio buttons; radios inside
                        ' one GroupBox exclude each other.
                        Dim chkBox As New CheckBox
                        AddHandler chkBox.CheckedChanged, AddressOf btnBox_CheckedChanged
                        mbtnBox(intGroup, intN) = chkBox
                    Else
                        Dim rbnBox As New RadioButton
                        AddHandler rbnBox.CheckedChanged, AddressOf btnBox_CheckedChanged
                        mbtnBox(intGroup, intN) = rbnBox
                    End If
                    With mbtnBox(intGroup, intN)
                        .Text = CallByName(udtBox, "mstrchkNm" & intN, CallType.Get)
                        .Location = New Point(CallByName(udtBox, "mintchkNm" & intN & "_X", CallType.Get), _
                                              CallByName(udtBox, "mintchkNm" & intN & "_Y", CallType.Get))
                        .AutoSize = True
                        ' Tag packs group and choice as group*10+choice, so radio group 2 (group
                        ' 4), choice 3 gives 43.
                        .Tag = intGroup * 10 + intN
                    End With
                    gbxBox.Controls.Add(mbtnBox(intGroup, intN))
                End If
            Next
        End Sub

        '******************************************************************************
        '*　初期値の設定　(Load、F3中止)
        '*
        '******************************************************************************
        Private Sub sub初期値_Set()
            Dim IntI As Integer
            Dim intN As Integer

            For IntI = 1 To 28
                If mtxtBox(IntI) IsNot Nothing Then
                    With gudt項目Data((IntI + 1) \ 2)
                        ' Odd boxes take mlngInitFrom and even boxes mlngInitTo, converted to
                        ' text.
                        mtxtBox(IntI).Text = If(IntI Mod 2 = 1, .mlngInitFrom, .mlngInitTo)
                    End With
                    ' This snapshot is what a later Leave compares against, so only a real change
                    ' gets reported.
                    mstrTxtIn(IntI) = mtxtBox(IntI).Text
                End If
            Next
            For IntI = 1 To 5
                For intN = 1 To 6
                    If mbtnBox(IntI, intN) IsNot Nothing Then
                        ' Checked is late-bound through Object because ButtonBase has no Checked;
                        ' groups above 2 read radio definition group-2. Setting a new value raises
                        ' CheckedChanged, so the caller gets check and radio events here as well.
                        CType(mbtnBox(IntI, intN), Object).Checked = CallByName( _
                            If(IntI <= 2, gudtチェックボックス項目Data(IntI), gudtラジオボックス項目Data(IntI - 2)), _
                            "mblnchkNm" & intN & "_Chk", CallType.Get)
                    End If
                Next
            Next
            ' Cleared first, so an earlier failed check doesn't carry over.
            mblnERR_On = False
            ' Every visible box is reported once, whether or not its value changed.
            For IntI = 1 To 28
                If mtxtBox(IntI) IsNot Nothing AndAlso mtxtBox(IntI).Visible Then
                    RaiseEvent Frmプリント範囲_Txtchg(IntI)
                End If
            Next
        End Sub

        '******************************************************************************
        '*　テキスト入力、変更チェック
        '*
        '******************************************************************************
        Private Sub txt_Enter(ByVal sender As Object, ByVal e As System.EventArgs)
            ' The text on entry is what txt_Leave compares against.
            mstrTxtIn(sender.Tag) = sender.Text
            ' Box n shows the help text of item (n+1)\2.
            CntFP.mcntFPstrMsg = gudt項目Data((CInt(sender.Tag) + 1) \ 2).mstrMemo1
            CntFP.cntsubFP_Disp(5)
            RaiseEvent Frmプリント範囲_TxtIn(CInt(sender.Tag))
        End Sub

        Private Sub txt_Leave(ByVal sender As Object, ByVal e As System.EventArgs)
            ' AndAlso runs the check only when the text changed; on failure the snapshot is kept,
            ' so the next Leave checks the box again.
            If sender.Text <> mstrTxtIn(sender.Tag) AndAlso fncTxt_Check(sender) Then
                mstrTxtIn(sender.Tag) = sender.Text
                RaiseEvent Frmプリント範囲_Txtchg(CInt(sender.Tag))
            End If
        End Sub

        ''' <summary>
        ''' A box must hold a number (the date box may hold slashes); otherwise its help text is
        ''' shown, mblnERR_On is set and the focus goes back to it.
        ''' </summary>
        Private Function fncTxt_Check(ByVal txtBox As NnsTextBox.NnsTextBox) As Boolean
            Dim strText As String = txtBox.Text

            ' Slashes are dropped for the date box only, so a slash-separated date passes there
            ' but a slash in any other box fails.
            If txtBox Is txt日付From Then
                strText = Replace(strText, "/", "")
            End If
            ' IsNumeric is also False for an empty box, so clearing a box counts as an error.
            mblnERR_On = Not IsNumeric(strText)
            If mblnERR_On Then
                CntFP.mcntFPstrMsg = gudt項目Data((CInt(txtBox.Tag) + 1) \ 2).mstrMemo1
                CntFP.cntsubFP_Disp(5)
                '離れる途中のフォーカス移動が済んでから戻す
                Me.BeginInvoke(New MethodInvoker(Sub() txtBox.Focus()))
            End If
            Return Not mblnERR_On
        End Function

        Private Sub btnBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
            ' The choice is the last digit of the packed Tag: 43 gives group 4 (radio group 2) and
            ' choice 3.
            Dim intN As Integer = CInt(sender.Tag) Mod 10

            ' Check groups report both states; radio groups report only the newly checked button,
            ' because the button being unchecked also raises CheckedChanged.
            Select Case CInt(sender.Tag) \ 10
                Case 1
                    RaiseEvent Frmプリント範囲_Chk1Chg(intN)
                Case 2
                    RaiseEvent Frmプリント範囲_Chk2chg(intN)
                Case 3
                    If sender.Checked Then RaiseEvent Frmプリント範囲_Rbn1Chg(intN)
                Case 4
                    If sender.Checked Then RaiseEvent Frmプリント範囲_Rbn2Chg(intN)
                Case 5
                    If sender.Checked Then RaiseEvent Frmプリント範囲_Rbn3Chg(intN)
            End Select
        End Sub

        '******************************************************************************
        '*　ファンクションキー処理
        '*
        '******************************************************************************
        Private Sub Frmプリント範囲_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
            If e.KeyCode >= Keys.F1 And e.KeyCode <= Keys.F12 Then
                ' Shift adds 12: Shift+F3 is key 15.
                subFkey_Exec(e.KeyCode - Keys.F1 + 1 + If(e.Shift, 12, 0))
                ' Handled keeps the key from reaching the focused control.
                e.Handled = True
            End If
        End Sub

        Private Sub CntFP_CntFP_Click(ByVal intFunc As Integer) Handles CntFP.CntFP_Click
            ' Panel clicks take the same path as keys, including the enable and cancel checks.
            subFkey_Exec(intFunc)
        End Sub

        Private Sub subFkey_Exec(ByVal intFunc As Integer)
            Dim IntI As Integer
            Dim strTANTO As String

            ' Or evaluates both sides; a disabled key, or any key after one has already been
            ' handed to the caller, does nothing.
            If Fkey(intFunc) = False Or mblnChk_Cancel = True Then
                Exit Sub
            End If

            Select Case intFunc
                Case C_F中止
                    ' F3 puts back every initial value and check state and clears the error flag.
                    Call sub初期値_Set()

                Case C_F担当
                    ' The current number is offered with five digits; Cancel returns an empty
                    ' string, which IsNumeric rejects, so the number is kept.
                    strTANTO = InputBox("担当者番号を入力してください。", "担当者", Format(glngIni担当者, "00000"))
                    ' Only 0 to 99999 is taken: 123 is stored and shown as 00123 in header slot 8.
                    If IsNumeric(strTANTO) AndAlso CLng(strTANTO) >= 0 AndAlso CLng(strTANTO) <= 99999 Then
                        glngIni担当者 = CLng(strTANTO)
                        CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "00000")
                        CntHP.mcntHP_Disp()
                    End If

                Case Else
                    If intFunc = C_F実行 Then
                        '入力中のテキストを確定してから、全項目をチェック
                        If TypeOf Me.ActiveControl Is NnsTextBox.NnsTextBox Then
                            txt_Leave(Me.ActiveControl, EventArgs.Empty)
                        End If
                        ' Stops at the first visible box that fails; that box gets the focus and
                        ' help text, and Out isn't raised. Hidden boxes aren't checked.
                        For IntI = 1 To 28
                            If mtxtBox(IntI) IsNot Nothing AndAlso mtxtBox(IntI).Visible AndAlso fncTxt_Check(mtxtBox(IntI)) = False Then
                                Exit Sub
                            End If
                        Next
                    End If
                    ' Set before the event, so keys pressed while the caller handles it are
                    ' ignored.
                    mblnChk_Cancel = True
                    RaiseEvent Frmプリント範囲_Out(intFunc)
            End Select
        End Sub

        ''' <summary>
        ''' Call after changing Fkey, so the panel's flags match and the keys are redrawn.
        ''' </summary>
        Public Sub subFkey_Function()
            Dim IntI As Integer

            For IntI = 1 To 24
                CntFP.mcntFPintF_FUNC(IntI) = Fkey(IntI)
            Next
            CntFP.cntsubFP_Disp(1)
        End Sub

    End Class

End Namespace
