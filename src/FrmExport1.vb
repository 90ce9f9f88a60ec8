' The query wizard's first step: lists the objects that the service offers by label. btnGo sets
' mCurTab to the chosen object and tab to its description, and opens the field step; btnCancel
' closes the wizard.
Public Class FrmExport1
    Private mObjects() As webref1.DescribeSObject

    Private Sub FrmExport1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        CType(Me.ParentForm, mainExport).AcceptButton = btnGo
        CType(Me.ParentForm, mainExport).CancelButton = btnCancel
        mObjects = mService.getObjects()
        For Each o As webref1.DescribeSObject In mObjects
            objls.Items.Add(o.label)
        Next
        If objls.Items.Count > 0 Then objls.SelectedIndex = 0
    End Sub

    Private Sub btnGo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGo.Click
        If objls.SelectedIndex < 0 Then Return
        mCurTab = mObjects(objls.SelectedIndex).name
        tab = mService.describeObject(mCurTab)
        CType(Me.ParentForm, mainExport).mOpen("2")
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        CType(Me.ParentForm, mainExport).mClose()
    End Sub
End Class
