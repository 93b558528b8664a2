<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmMT0907_設定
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
        Me.lblプリンター = New System.Windows.Forms.Label
        Me.cboプリンター = New System.Windows.Forms.ComboBox
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblプリンター
        '
        Me.lblプリンター.Location = New System.Drawing.Point(12, 18)
        Me.lblプリンター.Name = "lblプリンター"
        Me.lblプリンター.Size = New System.Drawing.Size(80, 20)
        Me.lblプリンター.Text = "プリンター:"
        '
        'cboプリンター
        '
        Me.cboプリンター.Location = New System.Drawing.Point(96, 15)
        Me.cboプリンター.Name = "cboプリンター"
        Me.cboプリンター.Size = New System.Drawing.Size(260, 24)
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(190, 56)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(80, 28)
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(276, 56)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(80, 28)
        Me.btnCancel.Text = "キャンセル"
        '
        'FrmMT0907_設定
        '
        Me.AcceptButton = Me.btnOK
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(370, 96)
        Me.Controls.Add(Me.lblプリンター)
        Me.Controls.Add(Me.cboプリンター)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmMT0907_設定"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "MT0907 設定"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblプリンター As System.Windows.Forms.Label
    Friend WithEvents cboプリンター As System.Windows.Forms.ComboBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button

End Class
