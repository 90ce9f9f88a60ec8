<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class mainExport
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents pnlStep As System.Windows.Forms.Panel

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.pnlStep = New System.Windows.Forms.Panel
        Me.SuspendLayout()
        '
        'pnlStep
        '
        Me.pnlStep.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlStep.Name = "pnlStep"
        '
        'mainExport
        '
        Me.ClientSize = New System.Drawing.Size(536, 365)
        Me.Controls.Add(Me.pnlStep)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Name = "mainExport"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "远程数据查询"
        Me.ResumeLayout(False)

    End Sub

End Class
