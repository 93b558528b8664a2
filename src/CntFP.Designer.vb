<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CntFP
    Inherits System.Windows.Forms.UserControl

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
        Me.lblMsg = New System.Windows.Forms.Label
        Me.pbrFP = New System.Windows.Forms.ProgressBar
        Me.SuspendLayout()
        '
        'lblMsg
        '
        Me.lblMsg.Location = New System.Drawing.Point(4, 98)
        Me.lblMsg.Name = "lblMsg"
        Me.lblMsg.Size = New System.Drawing.Size(580, 22)
        Me.lblMsg.ForeColor = System.Drawing.Color.Blue
        Me.lblMsg.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pbrFP
        '
        Me.pbrFP.Location = New System.Drawing.Point(590, 100)
        Me.pbrFP.Name = "pbrFP"
        Me.pbrFP.Size = New System.Drawing.Size(200, 18)
        '
        'CntFP
        '
        Me.Controls.Add(Me.lblMsg)
        Me.Controls.Add(Me.pbrFP)
        Me.Name = "CntFP"
        Me.Size = New System.Drawing.Size(800, 124)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblMsg As System.Windows.Forms.Label
    Friend WithEvents pbrFP As System.Windows.Forms.ProgressBar

End Class
