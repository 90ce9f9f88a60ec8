<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmExport1
    Inherits System.Windows.Forms.UserControl

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents objls As System.Windows.Forms.ListBox
    Friend WithEvents btnGo As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.objls = New System.Windows.Forms.ListBox
        Me.btnGo = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(40, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Text = "可查询对象："
        '
        'objls
        '
        Me.objls.ItemHeight = 12
        Me.objls.Location = New System.Drawing.Point(24, 48)
        Me.objls.Name = "objls"
        Me.objls.Size = New System.Drawing.Size(440, 256)
        Me.objls.TabIndex = 0
        '
        'btnGo
        '
        Me.btnGo.Location = New System.Drawing.Point(320, 328)
        Me.btnGo.Name = "btnGo"
        Me.btnGo.TabIndex = 1
        Me.btnGo.Text = "下一步>>"
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(408, 328)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "取消"
        '
        'FrmExport1
        '
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnGo)
        Me.Controls.Add(Me.objls)
        Me.Controls.Add(Me.Label1)
        Me.Name = "FrmExport1"
        Me.Size = New System.Drawing.Size(536, 365)
        Me.ResumeLayout(False)

    End Sub

End Class
