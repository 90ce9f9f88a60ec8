' The query wizard: one step at a time in pnlStep, beginning at step "1" (FrmExport1, the object),
' then "2" (FrmExport2, the fields); "3" queries them into ds and closes the dialog.
Public Class mainExport

    Public Sub New()
        InitializeComponent()
        mOpen("1")
    End Sub

    Public Sub mOpen(ByVal mStep As String)
        Select Case mStep
            Case "1", "2"
                ' The removed step is disposed, since Mono leaves the keyboard focus on it otherwise.
                If pnlStep.Controls.Count > 0 Then BeginInvoke(New MethodInvoker(AddressOf pnlStep.Controls(0).Dispose))
                pnlStep.Controls.Clear()
                If mStep = "1" Then pnlStep.Controls.Add(New FrmExport1) Else pnlStep.Controls.Add(New FrmExport2)
            Case "3"
                Try
                    mQuery()
                    Me.Close()
                Catch ex As Exception
                    MsgBox(ex.Message, MsgBoxStyle.Critical, "错误信息")
                End Try
        End Select
    End Sub

    Public Sub mClose()
        Me.Close()
    End Sub
End Class
