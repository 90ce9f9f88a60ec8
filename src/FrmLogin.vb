' Logs in to the CRM service through the shared client, whose cookies keep the session for the
' later calls. mRet holds the service's answer, or "-1" while no login has succeeded.
Public Class FrmLogin

    Private Sub FrmLogin_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        mRet = "-1"
    End Sub

    ''' <summary>A refused login shows the service's message and leaves the form open.</summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Try
            mRet = mService.login(txtUser.Text, txtPassword.Text)
            Me.Close()
        Catch ex As Exception
            mRet = "-1"
            MsgBox(ex.Message, MsgBoxStyle.Critical, "登陆失败")
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        mRet = "-1"
        Me.Close()
    End Sub
End Class
