' Lets the user build an ordered list of export fields. Load fills sourcels with the labels of
' selectable fields from tab, and the add and delete buttons and double-clicks move labels between
' the two lists. The four ordering buttons move the selected block within destls. btnGo maps the
' destls labels back to Field objects in their shown order, storing them in mFields and their
' count in mRet. The navigation buttons hand control to the mainExport parent through mOpen or
' mClose. List rows are tied to fields only through their label text.
Public Class FrmExport2

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        maddItem()
    End Sub

    Private Sub btnDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDel.Click
        mdelItem()
    End Sub

    ''' <summary>
    ''' The parent must be a mainExport; Enter then triggers btnGo and Esc triggers btnCancel. mFields
    ''' is reset and mRet defaults to "cancel", so a result is stored only once btnGo finds fields.
    ''' </summary>
    Private Sub FrmExport2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        CType(Me.ParentForm, mainExport).AcceptButton = btnGo
        CType(Me.ParentForm, mainExport).CancelButton = btnCancel
        mFields = Nothing
        If IsNothing(tab) = False Then
            If IsNothing(tab.fields) = False Then
                sourcels.Items.Clear()
                ' Only fields with selectable set to True are listed, and destls is left as it
                ' was.
                For Each f As webref1.Field In tab.fields
                    If f.selectable = True Then
                        sourcels.Items.Add(f.label)
                    End If
                Next
            End If
        End If
        mRet = "cancel"
    End Sub

    ''' <summary>
    ''' The selected indices are sorted and removed from the highest down, so the lower indices stay
    ''' valid. The items are gathered in descending order, so inserting each at 0 keeps their order
    ''' at the top: A,B,C,D with B and D selected becomes B,D,A,C.
    ''' </summary>
    Private Sub btnTop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTop.Click
        Dim item As Integer
        Dim selitems As New ArrayList
        Dim selitems2 As New ArrayList
        Dim i As Object
        For Each item In destls.SelectedIndices
            selitems.Add(item)
        Next
        selitems.Sort()
        For i = selitems.Count - 1 To 0 Step -1
            selitems2.Add(destls.Items.Item(selitems(i)).Clone)
            destls.Items.RemoveAt(selitems.Item(i))
        Next
        For i = 0 To selitems2.Count - 1
            destls.Items.Insert(0, selitems2(i))
            destls.SetSelected(0, True)
        Next
        selitems.Clear()
        selitems2.Clear()
    End Sub

    ''' <summary>
    ''' Removal works as in btnTop, but the descending-order items are appended, so A,B,C,D with B
    ''' and D selected ends as A,C,D,B.
    ''' </summary>
    Private Sub btnBottom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBottom.Click
        Dim item As Integer
        Dim selitems As New ArrayList
        Dim selitems2 As New ArrayList
        Dim i As Object
        For Each item In destls.SelectedIndices
            selitems.Add(item)
        Next
        selitems.Sort()
        For i = selitems.Count - 1 To 0 Step -1
            selitems2.Add(destls.Items.Item(selitems(i)).Clone)
            destls.Items.RemoveAt(selitems.Item(i))
        Next
        For i = 0 To selitems2.Count - 1
            destls.Items.Add(selitems2(i))
            destls.SetSelected(destls.Items.Count - 1, True)
        Next
        selitems.Clear()
        selitems2.Clear()
    End Sub

    Private Sub btnUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUp.Click
        Dim item As Integer
        Dim selitems As New ArrayList
        Dim selitems2 As New ArrayList
        Dim maxindex As Integer
        Dim i As Object
        For Each item In destls.SelectedIndices
            selitems.Add(item)
        Next
        selitems.Sort()
        If selitems.Count = 0 Then Exit Sub

        ' The target is one row above the first selected row, clamped to 0. Reinserting the
        ' descending list at this fixed index keeps the block's order: A,B,C,D with C and D
        ' selected gives A,C,D,B.
        maxindex = selitems(0) - 1
        If maxindex < 0 Then maxindex = 0


        For i = selitems.Count - 1 To 0 Step -1
            selitems2.Add(destls.Items.Item(selitems(i)).Clone)
            destls.Items.RemoveAt(selitems.Item(i))
        Next
        For i = 0 To selitems2.Count - 1
            destls.Items.Insert(maxindex, selitems2(i))
            destls.SetSelected(maxindex, True)
        Next
        selitems.Clear()
        selitems2.Clear()
    End Sub

    Private Sub btnDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDown.Click
        Dim item As Integer
        Dim selitems As New ArrayList
        Dim selitems2 As New ArrayList
        Dim maxindex As Integer
        Dim i As Object
        Dim noitems As Boolean
        Dim seliteminfo As String
        For Each item In destls.SelectedIndices
            selitems.Add(item)
        Next
        selitems.Sort()
        If selitems.Count = 0 Then Exit Sub
        ' seliteminfo holds the label of the row just below the block, clamped to the last row, so
        ' that row's new position can be found after removal.
        maxindex = selitems(selitems.Count - 1) + 1
        If maxindex > destls.Items.Count - 1 Then
            maxindex = destls.Items.Count - 1
        End If
        seliteminfo = destls.Items(maxindex)
        For i = selitems.Count - 1 To 0 Step -1
            selitems2.Add(destls.Items.Item(selitems(i)).Clone)
            destls.Items.RemoveAt(selitems.Item(i))
        Next
        ' The block goes right after the first row whose text matches: A,B,C,D with A and B
        ' selected leaves C,D, and A and B are inserted at 1, giving C,A,B,D. In A,B,C with C
        ' selected, the remembered label was removed, so nothing matches. maxindex 2 then exceeds
        ' the last index 1, and the block is appended in its own order, leaving the order unchanged.
        For i = 0 To destls.Items.Count - 1
            If seliteminfo = destls.Items(i) Then
                maxindex = i + 1
                Exit For
            End If
        Next
        If maxindex > destls.Items.Count - 1 Then
            noitems = True
        End If
        For i = 0 To selitems2.Count - 1
            If noitems = True Then
                destls.Items.Add(selitems2(selitems2.Count - 1 - i))
                destls.SetSelected(destls.Items.Count - 1, True)
            Else
                destls.Items.Insert(maxindex, selitems2(i))
                destls.SetSelected(maxindex, True)
            End If
        Next
        selitems.Clear()
        selitems2.Clear()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        CType(Me.ParentForm, mainExport).mClose()
    End Sub

    Private Sub btnGo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGo.Click
        Dim i As Integer
        ' mFields follows destls order. For each row, the first field in tab.fields with the same
        ' label is appended, and ReDim Preserve grows the array by one. Rows with no matching
        ' label add nothing.
        For i = 0 To destls.Items.Count - 1
            For Each f As webref1.Field In tab.fields
                If f.label = destls.Items(i) Then
                    If mFields Is Nothing Then
                        ReDim mFields(0)
                    Else
                        ReDim Preserve mFields(mFields.Length)
                    End If
                    mFields(mFields.Length - 1) = f
                    Exit For
                End If
            Next
        Next
        ' mRet carries the field count as text, for example "4", replacing the "cancel" default.
        If mFields Is Nothing OrElse mFields.Length < 1 Then
            MsgBox("字段不能为空!!", MsgBoxStyle.Critical, "警告")
        Else
            mRet = mFields.Length.ToString
            CType(Me.ParentForm, mainExport).mOpen("3")
        End If
    End Sub

    ''' <summary>
    ''' Returns to step "1" without changing mFields or mRet.
    ''' </summary>
    Private Sub btnBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBack.Click
        CType(Me.ParentForm, mainExport).mOpen("1")
    End Sub
    ''' <summary>
    ''' Selected destls rows are appended to sourcels highest index first, so selecting B and D
    ''' appends D then B.
    ''' </summary>
    Private Sub mdelItem()
        Dim item As Integer
        Dim selitems As New ArrayList
        Dim i As Object
        For Each item In destls.SelectedIndices
            selitems.Add(item)
        Next
        selitems.Sort()
        For i = selitems.Count - 1 To 0 Step -1
            sourcels.Items.Add(destls.Items.Item(selitems(i)).Clone)
            destls.Items.RemoveAt(selitems.Item(i))
        Next
        selitems.Clear()
    End Sub

    ''' <summary>
    ''' This mirrors mdelItem: selected sourcels rows are appended to destls highest index first, so
    ''' picking B and D adds D before B.
    ''' </summary>
    Private Sub maddItem()
        Dim item As Integer
        Dim selitems As New ArrayList
        Dim i As Object
        For Each item In sourcels.SelectedIndices
            selitems.Add(item)
        Next
        selitems.Sort()
        For i = selitems.Count - 1 To 0 Step -1
            destls.Items.Add(sourcels.Items.Item(selitems(i)).Clone)
            sourcels.Items.RemoveAt(selitems.Item(i))
        Next
        selitems.Clear()
    End Sub
    Private Sub sourcels_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles sourcels.DoubleClick
        maddItem()
    End Sub

    Private Sub destls_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles destls.DoubleClick
        mdelItem()
    End Sub
End Class
