Namespace Global.Frmプリント範囲

    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
    Partial Class Frmプリント範囲
        Inherits System.Windows.Forms.Form

        <System.Diagnostics.DebuggerNonUserCode()> _
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
            MyBase.Dispose(disposing)
        End Sub

        Private components As System.ComponentModel.IContainer

        <System.Diagnostics.DebuggerStepThrough()> _
        Private Sub InitializeComponent()
            Me.CntHP = New MT0907.CntHP
            Me.CntFP = New MT0907.CntFP
            Me.lbl店舗 = New System.Windows.Forms.Label
            Me.lbl日付 = New System.Windows.Forms.Label
            Me.lbl得意先 = New System.Windows.Forms.Label
            Me.lblレポート = New System.Windows.Forms.Label
            Me.txt店舗From = New NnsTextBox.NnsTextBox
            Me.txt店舗To = New NnsTextBox.NnsTextBox
            Me.txt日付From = New NnsTextBox.NnsTextBox
            Me.txt得意先From = New NnsTextBox.NnsTextBox
            Me.txt得意先To = New NnsTextBox.NnsTextBox
            Me.txtレポートFrom = New NnsTextBox.NnsTextBox
            Me.SuspendLayout()
            '
            'CntHP, CntFP
            '
            Me.CntHP.Dock = System.Windows.Forms.DockStyle.Top
            Me.CntHP.Name = "CntHP"
            Me.CntFP.Dock = System.Windows.Forms.DockStyle.Bottom
            Me.CntFP.Name = "CntFP"
            '
            'ラベル
            '
            Me.lbl店舗.Name = "lbl店舗"
            Me.lbl日付.Name = "lbl日付"
            Me.lbl得意先.Name = "lbl得意先"
            Me.lblレポート.Name = "lblレポート"
            Me.lbl店舗.Size = New System.Drawing.Size(110, 20)
            Me.lbl日付.Size = New System.Drawing.Size(110, 20)
            Me.lbl得意先.Size = New System.Drawing.Size(110, 20)
            Me.lblレポート.Size = New System.Drawing.Size(110, 20)
            Me.lbl店舗.TextAlign = System.Drawing.ContentAlignment.MiddleRight
            Me.lbl日付.TextAlign = System.Drawing.ContentAlignment.MiddleRight
            Me.lbl得意先.TextAlign = System.Drawing.ContentAlignment.MiddleRight
            Me.lblレポート.TextAlign = System.Drawing.ContentAlignment.MiddleRight
            '
            'テキスト
            '
            Me.txt店舗From.Name = "txt店舗From"
            Me.txt店舗To.Name = "txt店舗To"
            Me.txt日付From.Name = "txt日付From"
            Me.txt得意先From.Name = "txt得意先From"
            Me.txt得意先To.Name = "txt得意先To"
            Me.txtレポートFrom.Name = "txtレポートFrom"
            '
            'Frmプリント範囲
            '
            Me.BackColor = System.Drawing.Color.FromArgb(224, 224, 224)
            Me.ClientSize = New System.Drawing.Size(800, 560)
            Me.Controls.Add(Me.lbl店舗)
            Me.Controls.Add(Me.lbl日付)
            Me.Controls.Add(Me.lbl得意先)
            Me.Controls.Add(Me.lblレポート)
            Me.Controls.Add(Me.txt店舗From)
            Me.Controls.Add(Me.txt店舗To)
            Me.Controls.Add(Me.txt日付From)
            Me.Controls.Add(Me.txt得意先From)
            Me.Controls.Add(Me.txt得意先To)
            Me.Controls.Add(Me.txtレポートFrom)
            Me.Controls.Add(Me.CntFP)
            Me.Controls.Add(Me.CntHP)
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
            Me.KeyPreview = True
            Me.MaximizeBox = False
            Me.Name = "Frmプリント範囲"
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
            Me.ResumeLayout(False)

        End Sub
        Friend WithEvents CntHP As MT0907.CntHP
        Friend WithEvents CntFP As MT0907.CntFP
        Friend WithEvents lbl店舗 As System.Windows.Forms.Label
        Friend WithEvents lbl日付 As System.Windows.Forms.Label
        Friend WithEvents lbl得意先 As System.Windows.Forms.Label
        Friend WithEvents lblレポート As System.Windows.Forms.Label
        Friend WithEvents txt店舗From As NnsTextBox.NnsTextBox
        Friend WithEvents txt店舗To As NnsTextBox.NnsTextBox
        Friend WithEvents txt日付From As NnsTextBox.NnsTextBox
        Friend WithEvents txt得意先From As NnsTextBox.NnsTextBox
        Friend WithEvents txt得意先To As NnsTextBox.NnsTextBox
        Friend WithEvents txtレポートFrom As NnsTextBox.NnsTextBox

    End Class

End Namespace
