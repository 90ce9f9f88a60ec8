<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmExport2
    Inherits System.Windows.Forms.UserControl

    'UserControl 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents sourcels As System.Windows.Forms.ListBox
    Friend WithEvents destls As System.Windows.Forms.ListBox
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents btnDel As System.Windows.Forms.Button
    Friend WithEvents btnTop As System.Windows.Forms.Button
    Friend WithEvents btnBottom As System.Windows.Forms.Button
    Friend WithEvents btnUp As System.Windows.Forms.Button
    Friend WithEvents btnDown As System.Windows.Forms.Button
    Friend WithEvents btnGo As System.Windows.Forms.Button
    Friend WithEvents btnBack As System.Windows.Forms.Button

    'Windows 窗体设计器所需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.sourcels = New System.Windows.Forms.ListBox
        Me.destls = New System.Windows.Forms.ListBox
        Me.btnAdd = New System.Windows.Forms.Button
        Me.btnDel = New System.Windows.Forms.Button
        Me.btnTop = New System.Windows.Forms.Button
        Me.btnUp = New System.Windows.Forms.Button
        Me.btnBottom = New System.Windows.Forms.Button
        Me.btnDown = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnGo = New System.Windows.Forms.Button
        Me.btnBack = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'sourcels
        '
        Me.sourcels.ItemHeight = 12
        Me.sourcels.Location = New System.Drawing.Point(24, 48)
        Me.sourcels.Name = "sourcels"
        Me.sourcels.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.sourcels.Size = New System.Drawing.Size(184, 256)
        Me.sourcels.TabIndex = 0
        '
        'destls
        '
        Me.destls.ItemHeight = 12
        Me.destls.Location = New System.Drawing.Point(280, 48)
        Me.destls.Name = "destls"
        Me.destls.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.destls.Size = New System.Drawing.Size(184, 256)
        Me.destls.TabIndex = 1
        '
        'btnAdd
        '
        Me.btnAdd.Location = New System.Drawing.Point(216, 96)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(56, 23)
        Me.btnAdd.TabIndex = 2
        Me.btnAdd.Text = "添加>>"
        '
        'btnDel
        '
        Me.btnDel.Location = New System.Drawing.Point(216, 176)
        Me.btnDel.Name = "btnDel"
        Me.btnDel.Size = New System.Drawing.Size(56, 23)
        Me.btnDel.TabIndex = 3
        Me.btnDel.Text = "<<删除"
        '
        'btnTop
        '
        Me.btnTop.Location = New System.Drawing.Point(472, 80)
        Me.btnTop.Name = "btnTop"
        Me.btnTop.Size = New System.Drawing.Size(56, 24)
        Me.btnTop.TabIndex = 4
        Me.btnTop.Text = "顶部"
        '
        'btnUp
        '
        Me.btnUp.Location = New System.Drawing.Point(472, 128)
        Me.btnUp.Name = "btnUp"
        Me.btnUp.Size = New System.Drawing.Size(56, 24)
        Me.btnUp.TabIndex = 5
        Me.btnUp.Text = "向上"
        '
        'btnBottom
        '
        Me.btnBottom.Location = New System.Drawing.Point(472, 224)
        Me.btnBottom.Name = "btnBottom"
        Me.btnBottom.Size = New System.Drawing.Size(56, 24)
        Me.btnBottom.TabIndex = 6
        Me.btnBottom.Text = "底部"
        '
        'btnDown
        '
        Me.btnDown.Location = New System.Drawing.Point(472, 176)
        Me.btnDown.Name = "btnDown"
        Me.btnDown.Size = New System.Drawing.Size(56, 24)
        Me.btnDown.TabIndex = 7
        Me.btnDown.Text = "向下"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(40, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "可选择字段："
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(280, 24)
        Me.Label2.Name = "Label2"
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "已有字段："
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(408, 328)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabIndex = 11
        Me.btnCancel.Text = "取消"
        '
        'btnGo
        '
        Me.btnGo.Location = New System.Drawing.Point(320, 328)
        Me.btnGo.Name = "btnGo"
        Me.btnGo.TabIndex = 10
        Me.btnGo.Text = "下一步>>"
        '
        'btnBack
        '
        Me.btnBack.Location = New System.Drawing.Point(232, 328)
        Me.btnBack.Name = "btnBack"
        Me.btnBack.TabIndex = 12
        Me.btnBack.Text = "<<上一步"
        '
        'FrmExport2
        '
        Me.Controls.Add(Me.btnBack)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnGo)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnDown)
        Me.Controls.Add(Me.btnBottom)
        Me.Controls.Add(Me.btnUp)
        Me.Controls.Add(Me.btnTop)
        Me.Controls.Add(Me.btnDel)
        Me.Controls.Add(Me.btnAdd)
        Me.Controls.Add(Me.destls)
        Me.Controls.Add(Me.sourcels)
        Me.Name = "FrmExport2"
        Me.Size = New System.Drawing.Size(536, 365)
        Me.ResumeLayout(False)

    End Sub

End Class
