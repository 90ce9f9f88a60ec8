' The jobs run as a user runs them: the host stand-in loads the add-in, the tests click its menu
' buttons and answer each dialog that opens, in turn, while the CRM service stand-in serves data.xml.
Imports Microsoft.Office.Core
Imports Crm_Ixlavel.DataAccess

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class Tests
    Implements IDisposable

    Private ReadOnly mApp As New Excel.Application
    Private mAddIn As Extensibility.IDTExtensibility2
    Private ReadOnly mSteps As New Queue(Of Action(Of Form))
    Private ReadOnly mSeen As New List(Of Form)
    Private ReadOnly mMessages As New List(Of String)
    ''' <summary>
    ''' A WinForms timer keeps ticking inside the message loop of a modal dialog. That is why queued
    ''' steps can still run while the test thread is blocked in the add-in's ShowDialog.
    ''' </summary>
    Private WithEvents mTimer As New Timer With {.Interval = 100}

    Public Sub New()
        CrmServer.Start(8731)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mTimer.Dispose()
        CrmServer.Stop()
    End Sub

    ''' <summary>Each dialog that opens from here on gets the next step, in turn.</summary>
    Private Sub Answer(ByVal ParamArray steps() As Action(Of Form))
        For Each s In steps
            mSteps.Enqueue(s)
        Next
        ' Each newly seen modal form takes the next step, in order. Once the queue is empty the
        ' timer keeps ticking but does nothing.
        mTimer.Start()
    End Sub

    Private Sub mTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles mTimer.Tick
        For Each f As Form In Application.OpenForms
            ' mSeen stops a form that stays open, such as FrmLogin after a refused login, from
            ' taking a second step. Only visible modal forms count, so the Excel window never
            ' takes a step.
            If f.Visible AndAlso f.Modal AndAlso Not mSeen.Contains(f) AndAlso mSteps.Count > 0 Then
                mSeen.Add(f)
                Dim s = mSteps.Dequeue()
                ' BeginInvoke runs the step on the dialog's own loop after this tick returns. The
                ' Return hands out at most one dialog per tick, so a dialog that a step opens is
                ' picked up on a later tick.
                f.BeginInvoke(s, f)
                Return
            End If
        Next
    End Sub

    ''' <summary>
    ''' Records the caption so the tests can compare it with the title the add-in passes to MsgBox,
    ''' and then dismisses the box.
    ''' </summary>
    Private Sub MessageBox(ByVal f As Form)
        mMessages.Add(f.Text)
        f.Close()
    End Sub

    Private Function Find(Of T As Control)(ByVal f As Control, ByVal name As String) As T
        ' Searches every nested control, so controls of the wizard step that mainExport puts in
        ' pnlStep are found through the dialog. Single fails the test when the name is missing or
        ' appears twice.
        Return CType(f.Controls.Find(name, True).Single(), T)
    End Function

    Private Sub Click(ByVal f As Control, ByVal name As String)
        Find(Of Button)(f, name).PerformClick()
    End Sub

    Private Sub Login(ByVal f As Form, ByVal password As String)
        Find(Of TextBox)(f, "txtUser").Text = "admin"
        Find(Of TextBox)(f, "txtPassword").Text = password
        Click(f, "btnOK")
    End Sub

    Private Function Menu() As CommandBarPopup
        Dim bar = mApp.CommandBars("Worksheet Menu Bar").Controls
        ' SingleOrDefault gives Nothing once the add-in has removed its popup, which the
        ' disconnection test checks.
        Return Enumerable.Range(1, bar.Count).Select(Function(i) bar(i)).OfType(Of CommandBarPopup).SingleOrDefault(Function(c) c.Caption = "远程数据管理")
    End Function

    Private Sub Press(ByVal caption As String)
        Dim items = Menu().Controls
        CType(Enumerable.Range(1, items.Count).Select(Function(i) items(i)).Single(Function(c) c.Caption = caption), CommandBarButton).Execute()
    End Sub

    Private Function Cell(ByVal address As String) As Excel.Range
        Return mApp.ActiveWorkbook.ActiveSheet.Range(address)
    End Function

    ''' <summary>Loads the add-in and logs in as admin.</summary>
    Private Sub LoggedIn()
        mAddIn = Host.Start(mApp)
        ' The login step must be queued before pressing, because FrmLogin opens modally inside
        ' Press.
        Answer(Sub(f) Login(f, "admin123"))
        Press("远程登陆")
    End Sub

    ''' <summary>The query wizard: the object at objectIndex, then fieldIndices of step 2 added and next.</summary>
    Private Function Query(ByVal objectIndex As Integer, ByVal ParamArray fieldIndices() As Integer) As Action(Of Form)
        ' Both wizard steps run in one queued action. btnGo on the object step swaps the field
        ' step into the same dialog, so f still finds its lists. The final btnGo reaches step 3,
        ' which queries and closes the dialog.
        Return Sub(f)
                   Find(Of ListBox)(f, "objls").SelectedIndex = objectIndex
                   Click(f, "btnGo")
                   Dim source = Find(Of ListBox)(f, "sourcels")
                   For Each i In fieldIndices
                       source.SetSelected(i, True)
                   Next
                   Click(f, "btnAdd")
                   Click(f, "btnGo")
               End Sub
    End Function

    <Fact>
    Public Sub LoadingBuildsTheMenuUntilDisconnection()
        mAddIn = Host.Start(mApp)
        Dim items = Menu().Controls
        ' Before a login only the login entry is enabled.
        Assert.Equal({"远程登陆", "远程数据查询", "远程数据更新"}, Enumerable.Range(1, 3).Select(Function(i) items(i).Caption))
        Assert.Equal({True, False, False}, Enumerable.Range(1, 3).Select(Function(i) items(i).Enabled))
        mAddIn.OnDisconnection(Extensibility.ext_DisconnectMode.ext_dm_HostShutdown, Nothing)
        Assert.Null(Menu())
    End Sub

    <Fact>
    Public Sub ServerDownShowsTheErrorAtLoadingAndLogin()
        CrmServer.Stop()
        Answer(AddressOf MessageBox, AddressOf MessageBox)
        mAddIn = Host.Start(mApp)
        Press("远程登陆")
        Assert.Equal(2, mMessages.Count)
        Assert.All(mMessages, Sub(m) Assert.Equal("错误信息", m))
        CrmServer.Start(8731)
    End Sub

    <Fact>
    Public Sub LoginEnablesQueryAndUpdate()
        LoggedIn()
        Assert.True(Menu().Controls(2).Enabled AndAlso Menu().Controls(3).Enabled)
    End Sub

    <Fact>
    Public Sub WrongPasswordKeepsTheFormOpenAndTheButtonsDisabled()
        mAddIn = Host.Start(mApp)
        ' Trace: Login clicks btnOK, and the refused login shows a box from inside btnOK_Click.
        ' The timer hands that box the second step, which closes it. btnOK_Click then returns with
        ' FrmLogin still open, and the first step closes the form itself.
        Answer(Sub(f)
                   Login(f, "wrong")
                   f.Close()
               End Sub, AddressOf MessageBox)
        Press("远程登陆")
        Assert.Equal({"登陆失败"}, mMessages)
        Assert.False(Menu().Controls(2).Enabled)
    End Sub

    <Fact>
    Public Sub QueryWritesLabelsAndRecordsInTheChosenOrder()
        LoggedIn()
        ' Query(0, 0, 2) writes the labels in row 1 and the records from row 2 on, so A3 holds the
        ' second record, whose id is 2. Row 5 comes after the last record: it is empty but bold
        ' and grey, while row 4 is a record row and not bold.
        Answer(Query(0, 0, 2))
        Press("远程数据查询")
        Assert.Equal({"id", "城市", "客户名称"}, {"A1", "B1", "C1"}.Select(Function(a) CStr(Cell(a).Value)))
        Assert.Equal({"2", "上海", "东方电子"}, {"A3", "B3", "C3"}.Select(Function(a) CStr(Cell(a).Value)))
        Assert.Null(Cell("A5").Value)
        Assert.True(Cell("A1").Font.Bold AndAlso Cell("A5").Font.Bold AndAlso Not Cell("A4").Font.Bold)
        ' RGB puts red in the low byte, the same layout that Interior.Color returns.
        Assert.Equal(RGB(200, 200, 200), Cell("D5").Interior.Color)
    End Sub

    <Fact>
    Public Sub CancelledQueryLeavesOnlyTheLabels()
        LoggedIn()
        ' The first press runs a full query. The second press opens the wizard again and cancels
        ' it on the first step; afterwards row 1 still holds the labels but A2, the first record
        ' row, is empty.
        Answer(Query(0, 0), Sub(f) Click(f, "btnCancel"))
        Press("远程数据查询")
        Press("远程数据查询")
        Assert.Equal("客户名称", Cell("B1").Value)
        Assert.Null(Cell("A2").Value)
    End Sub

    <Fact>
    Public Sub FieldStepOrdersTheSelectedBlockAndNeedsAField()
        LoggedIn()
        Dim order As New List(Of String)
        Answer(Sub(f)
                   Click(f, "btnGo")
                   Dim dest = Find(Of ListBox)(f, "destls")
                   Dim move = Sub(button As String, selected As Integer())
                                  dest.ClearSelected()
                                  For Each i In selected
                                      dest.SetSelected(i, True)
                                  Next
                                  Click(f, button)
                                  order.Add(String.Join(",", dest.Items.Cast(Of String)))
                              End Sub
                   Find(Of ListBox)(f, "sourcels").SelectedIndex = -1
                   For Each i In {0, 1, 2}
                       Find(Of ListBox)(f, "sourcels").SetSelected(i, True)
                   Next
                   ' Each move saves destls after its click. With nothing selected, Up and Down
                   ' change nothing. Top with {1,2} turns 城市,电话,客户名称 into 电话,客户名称,城市. Down on the
                   ' last item leaves the order as it was.
                   move("btnAdd", {})
                   move("btnUp", {})
                   move("btnDown", {})
                   move("btnTop", {1, 2})
                   move("btnBottom", {0})
                   move("btnUp", {1})
                   move("btnDown", {0})
                   move("btnDown", {2})
                   move("btnDel", {0, 1, 2})
                   ' With the field list empty, btnGo must show the 警告 box, which the second
                   ' queued step answers, and must leave the wizard open so that btnCancel can
                   ' close it.
                   Click(f, "btnGo")
                   Click(f, "btnCancel")
               End Sub, AddressOf MessageBox)
        Press("远程数据查询")
        Assert.Equal({"城市,电话,客户名称", "城市,电话,客户名称", "城市,电话,客户名称", "电话,客户名称,城市", "客户名称,城市,电话", "城市,客户名称,电话", "客户名称,城市,电话", "客户名称,城市,电话", ""}, order)
        Assert.Equal({"警告"}, mMessages)
    End Sub

    <Fact>
    Public Sub UpdateSendsEditedCellsAndNewRows()
        LoggedIn()
        Answer(Query(0, 0, 1))
        Press("远程数据查询")
        Cell("B3").Value = "021-11112222"
        Cell("C3").Value = "东方电子集团"
        ' An id that is not a record's, here New, makes row 6 a new record; row 5, after the three
        ' records, stays empty.
        Cell("A6").Value = "New"
        Cell("B6").Value = "0571-8765"
        Cell("C6").Value = "西湖茶业"
        Dim records As String() = Nothing
        Answer(Sub(f)
                   records = Find(Of ListBox)(f, "lsRecords").Items.Cast(Of String).ToArray()
                   Click(f, "btnOK")
                   Click(f, "btnCancel")
               End Sub)
        Press("远程数据更新")
        ' The new row is sent with ID -1. The server numbers it one past the highest id, which is
        ' 4 here, and the requery after btnOK redraws it in row 5, right after record 3.
        Assert.Equal({"新建 -1: phone=0571-8765, name=西湖茶业", "更新 2: phone=021-11112222, name=东方电子集团"}, records)
        Assert.Equal({"2", "021-11112222", "东方电子集团"}, {"A3", "B3", "C3"}.Select(Function(a) CStr(Cell(a).Value)))
        Assert.Equal({"4", "0571-8765", "西湖茶业"}, {"A5", "B5", "C5"}.Select(Function(a) CStr(Cell(a).Value)))
    End Sub

    <Fact>
    Public Sub UpdateSkipsCaseOnlyEditsAndUnknownKeys()
        LoggedIn()
        Answer(Query(1, 2))
        Press("远程数据查询")
        Cell("B2").Value = " WangWei@Example.com"
        ' The test expects neither the B2 edit, which only changes case and adds a leading space,
        ' nor row 6 with the unknown id 99 to be gathered. FrmInput then shows only its notice and
        ' disables btnOK.
        Cell("A6").Value = "99"
        Cell("B6").Value = "x@example.com"
        Dim records As String() = Nothing
        Answer(Sub(f)
                   records = Find(Of ListBox)(f, "lsRecords").Items.Cast(Of String).ToArray()
                   Click(f, "btnCancel")
               End Sub)
        Press("远程数据更新")
        Assert.Equal({"没有需要更新的数据"}, records)
    End Sub
End Class
