' Shows the records that 远程数据更新 gathered, new and changed, with their fields. btnOK sends
' mnewobject through the service's create and mupdateobject through its update, lists the outcome
' of each, and queries mCurTab again, so that the sheet is redrawn from what the server holds.
Public Class FrmInput

    Private Sub FrmInput_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        mList("新建", mnewobject)
        mList("更新", mupdateobject)
        If lsRecords.Items.Count = 0 Then
            lsRecords.Items.Add("没有需要更新的数据")
            btnOK.Enabled = False
        End If
    End Sub

    Private Sub mList(ByVal kind As String, ByVal objects() As webref1.sObject)
        If objects Is Nothing Then Return
        For Each o As webref1.sObject In objects
            lsRecords.Items.Add(kind & " " & o.ID & ": " & String.Join(", ", o.fields.Select(Function(f) f.fieldname & "=" & f.fieldvalue)))
        Next
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        btnOK.Enabled = False
        btnCancel.Text = "关闭"
        lsRecords.Items.Clear()
        Try
            If mnewobject IsNot Nothing Then
                For Each id As String In mService.create(mnewobject)
                    lsRecords.Items.Add("新建成功, ID: " & id)
                Next
            End If
            If mupdateobject IsNot Nothing Then
                For Each id As String In mService.update(mupdateobject)
                    lsRecords.Items.Add("更新成功, ID: " & id)
                Next
            End If
            mQuery()
        Catch ex As Exception
            lsRecords.Items.Add("失败: " & ex.Message)
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
End Class
