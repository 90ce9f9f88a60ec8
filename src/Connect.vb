' Adds a temporary popup menu to Excel's worksheet menu bar with three buttons: remote login,
' remote data query and remote data update. The menu is rebuilt when startup completes and on
' every window activation, and misPass keeps the query and update buttons disabled until a login
' succeeds. Query shows the mainExport dialog and then writes the "result" table of ds into the
' active sheet with labels for headers. Update scans the sheet, using column A as the record key,
' and gathers rows marked "new" into mnewobject and edited rows into mupdateobject before showing
' FrmInput and redrawing the sheet. Each button first checks the connection with mCheckOnline and
' shows an error box if that fails.
Option Strict Off
Imports Extensibility
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop
Imports Office = Microsoft.Office.Core
Imports Crm_Ixlavel.DataAccess
Imports System.Windows.Forms
Imports System.Data

<GuidAttribute("C403631E-EE48-4D7D-9023-A994DE80DCB1"), ProgIdAttribute("ZALRAFEN.Connect")> _
Public Class Connect : Implements IDTExtensibility2

    ''' <summary>
    ''' Because these buttons are declared WithEvents, assigning a new button in mCreateMenu
    ''' moves the Click handler to it.
    ''' </summary>
    Private WithEvents LoginButton As Office.CommandBarButton
    Friend WithEvents ThisWorkbook As Microsoft.Office.Interop.Excel.Workbook
    Private WithEvents UpdateButton As Office.CommandBarButton
    Private WithEvents QueryButton As Office.CommandBarButton
    Friend WithEvents ThisApplication As Microsoft.Office.Interop.Excel.Application
    Dim applicationObject As Object
    Dim addInInstance As Object
    Dim MainMenuBar As Office.CommandBar
    Dim MenuBarItem As Office.CommandBarControl
    Dim rng As Excel.Range

    ''' <summary>
    ''' Set only by a successful login and never cleared, so later menu rebuilds keep the query
    ''' and update buttons enabled.
    ''' </summary>
    Dim misPass As Boolean
    Private Sub RemoveMenus(ByVal Caption As String)


        ' Delete every menu bar item with the given caption
        Dim i As Integer
        Dim ToolBar As Office.CommandBar
        Dim ControlFound As Boolean

        Try
            ToolBar = ThisApplication.CommandBars("Worksheet Menu Bar")

            ' Deleting a control shifts the indices of the ones after it, so the scan restarts
            ' from 1 after each deletion and stops only when a full pass finds no match, which
            ' removes duplicates too.
            Do
                ControlFound = False
                For i = 1 To ToolBar.Controls.Count
                    If ToolBar.Controls(i).Caption = Caption Then
                        ToolBar.Controls(i).Delete()
                        ControlFound = True
                        Exit For
                    End If
                Next i
            Loop While ControlFound
        Catch ex As Exception

        End Try

    End Sub

    Private Sub InitMenuBarItems(ByVal Caption As String)
        Try
            ' Removing the old popup first keeps repeated calls from WindowActivate from
            ' stacking duplicate menus.
            RemoveMenus(Caption)
            MainMenuBar = ThisApplication.CommandBars("Worksheet Menu Bar")
            ' The last argument marks the control as temporary, so Excel does not keep it in
            ' its saved toolbar layout.
            MenuBarItem = MainMenuBar.Controls.Add(Office.MsoControlType.msoControlPopup, , , , True)
            With MenuBarItem
                .Caption = Caption
                .Visible = True
            End With
        Catch e As Exception
            MessageBox.Show(e.Message, e.Source, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' If Add fails, the error is shown and NewItem stays Nothing, which is what gets returned.
    ''' </summary>
    Private Function CreateButton(ByVal Parent As Office.CommandBarPopup, ByVal Caption As String) As Microsoft.Office.Core.CommandBarButton
        Dim NewItem As Office.CommandBarControl
        Try
            NewItem = Parent.Controls.Add(Office.MsoControlType.msoControlButton, , , , True)
            With NewItem
                .Caption = Caption
                .Visible = True
            End With
        Catch ex As Exception
            MessageBox.Show(ex.Message, ex.Source, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return NewItem

    End Function

    Public Sub OnBeginShutdown(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnBeginShutdown

    End Sub

    Public Sub OnAddInsUpdate(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnAddInsUpdate

    End Sub

    'Use our code to create our menu button when an event requires us to (manually called)
    Private Sub mCreateMenu()

        ' Initialize menu bar items
        InitMenuBarItems("远程数据管理")

        LoginButton = CreateButton(MenuBarItem, "远程登陆")
        QueryButton = CreateButton(MenuBarItem, "远程数据查询")
        UpdateButton = CreateButton(MenuBarItem, "远程数据更新")
        ' Buttons are always recreated enabled, so before login the query and update entries
        ' are disabled again on each rebuild.
        If misPass = False Then
            UpdateButton.Enabled = False
            QueryButton.Enabled = False
        End If
        ' The workbook is captured at build time, and the update and fill code later read its
        ' ActiveSheet.
        ThisWorkbook = ThisApplication.ActiveWorkbook

        If Not mCheckOnline() Then

            MessageBox.Show("不能连接上服务器,请检查您的网络是否连接上Internet", "错误信息", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End If
    End Sub

    Public Sub OnStartupComplete(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnStartupComplete

        'The startup complete event. Use the event to build the CRM Menu.

        mCreateMenu()

    End Sub

    ''' <summary>
    ''' Popups under either caption are removed, so a menu left by a differently captioned build
    ''' does not remain.
    ''' </summary>
    Public Sub OnDisconnection(ByVal RemoveMode As Extensibility.ext_DisconnectMode, ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnDisconnection
        'The disconnection event, this gets called when the add-in is disconnected, or the Excel application is closed.
        RemoveMenus("800CRM远程数据管理")
        RemoveMenus("远程数据管理")
    End Sub

    ''' <summary>
    ''' Option Strict Off lets the untyped application object be assigned to the typed
    ''' WithEvents field, which hooks WindowActivate.
    ''' </summary>
    Public Sub OnConnection(ByVal application As Object, ByVal connectMode As Extensibility.ext_ConnectMode, ByVal addInInst As Object, ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnConnection

        ' Hook up applicationObject.
        applicationObject = application
        addInInstance = addInInst
        ThisApplication = application
    End Sub


    Private Sub LoginButton_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles LoginButton.Click

        If Not mCheckOnline() Then

            MessageBox.Show("不能连接上服务器,请检查您的网络是否连接上Internet", "错误信息", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Else
            Dim frm As New FrmLogin
            frm.ShowDialog()
            ' Any value of mRet other than "-1" after the dialog closes counts as a successful
            ' login.
            If mRet <> "-1" Then
                misPass = True
                UpdateButton.Enabled = True
                QueryButton.Enabled = True
            End If
        End If
    End Sub


    Private Sub UpdateButton_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles UpdateButton.Click
        If Not mCheckOnline() Then

            MessageBox.Show("不能连接上服务器,请检查您的网络是否连接上Internet", "错误信息", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            Try
                Dim frm As New FrmInput
                Dim mSheet As Excel.Worksheet
                mSheet = ThisWorkbook.ActiveSheet
                mnewobject = Nothing
                mupdateobject = Nothing
                ' Sheet rows are compared against the same "result" table of ds that mFillData
                ' wrote, so data must have been queried before updating.
                Dim tbl As DataTable = ds.Tables("result")
                Dim mrow As Integer, mCol As Integer, mi As Integer
                Dim mloc As String
                Dim mId As String
                Dim mUpdateIndex() As String
                Dim r As DataRow

                ' Data starts at row 2 under the header. The scan goes 250 rows past the
                ' loaded count so that rows typed below the data are also read. Column A
                ' (index 0) holds the key, compared in lower case.
                For mrow = 2 To tbl.Rows.Count + 250
                    mloc = mGetLoc(mrow, 0)
                    mId = (mTrim(mSheet.Range(mloc).Value)).ToLower
                    If mId <> "" Then

                        ' A key of "new" (any case) makes a record with ID "-1" for mCurTab,
                        ' copying columns 1 onward by their column names with values from the
                        ' sheet.
                        If mId = "new" Then
                            If mnewobject Is Nothing Then
                                ReDim mnewobject(0)

                            Else
                                ' Each ReDim Preserve grows the array by one, so the new
                                ' element is always at Length - 1.
                                ReDim Preserve mnewobject(mnewobject.Length)
                            End If
                            mnewobject(mnewobject.Length - 1) = New webref1.sObject
                            mnewobject(mnewobject.Length - 1).ID = "-1"
                            mnewobject(mnewobject.Length - 1).ObjectName = mCurTab

                            For mCol = 1 To tbl.Columns.Count - 1
                                mloc = mGetLoc(mrow, mCol)


                                If mnewobject(mnewobject.Length - 1).fields Is Nothing Then
                                    mi = 1
                                    ReDim mnewobject(mnewobject.Length - 1).fields(0)
                                Else
                                    mi = mnewobject(mnewobject.Length - 1).fields.Length + 1
                                    ReDim Preserve mnewobject(mnewobject.Length - 1).fields(mi - 1)
                                End If
                                mnewobject(mnewobject.Length - 1).fields(mi - 1) = New webref1.sobjectField
                                mnewobject(mnewobject.Length - 1).fields(mi - 1).fieldname = tbl.Columns(mCol).ColumnName
                                mnewobject(mnewobject.Length - 1).fields(mi - 1).fieldvalue = mTrim(mSheet.Range(mloc).Value)


                            Next

                        Else
                            If mUpdateIndex Is Nothing Then
                                ReDim mUpdateIndex(0)
                            Else
                                ReDim Preserve mUpdateIndex(mUpdateIndex.Length)
                            End If

                            ' Every non-new key is recorded, whether or not the row later
                            ' turns out to be changed.
                            mUpdateIndex(mUpdateIndex.Length - 1) = mId

                            For Each r In tbl.Rows
                                ' The matching table row is found by its "id" column, trimmed
                                ' and compared case-insensitively. A key with no match in the
                                ' table produces no update record.
                                If (mTrim(r("id"))).ToLower = mId Then
                                    Dim newvalue As Boolean = False
                                    For mCol = 1 To tbl.Columns.Count - 1
                                        mloc = mGetLoc(mrow, mCol)
                                        ' Values are compared trimmed and in lower case. For
                                        ' example, "Foo" in the table and " foo" in the sheet
                                        ' count as unchanged, so case-only edits are never
                                        ' sent.
                                        If mTrim(r(mCol)).ToLower <> (mTrim(mSheet.Range(mloc).Value)).ToLower Then
                                            newvalue = True
                                            Exit For
                                        End If

                                    Next


                                    If newvalue Then
                                        If mupdateobject Is Nothing Then
                                            ReDim mupdateobject(0)
                                        Else
                                            ReDim Preserve mupdateobject(mupdateobject.Length)
                                        End If
                                        mupdateobject(mupdateobject.Length - 1) = New webref1.sObject
                                        mupdateobject(mupdateobject.Length - 1).ID = mId
                                        mupdateobject(mupdateobject.Length - 1).ObjectName = mCurTab

                                        ' Only the columns that differ are added as fields. If
                                        ' just column 3 changed, the update object carries one
                                        ' field named after that column.
                                        For mCol = 1 To tbl.Columns.Count - 1
                                            mloc = mGetLoc(mrow, mCol)
                                            If mTrim(r(mCol)).ToLower <> (mTrim(mSheet.Range(mloc).Value)).ToLower Then
                                                If mupdateobject(mupdateobject.Length - 1).fields Is Nothing Then
                                                    mi = 1
                                                    ReDim mupdateobject(mupdateobject.Length - 1).fields(0)
                                                Else
                                                    mi = mupdateobject(mupdateobject.Length - 1).fields.Length + 1
                                                    ReDim Preserve mupdateobject(mupdateobject.Length - 1).fields(mi - 1)
                                                End If
                                                mupdateobject(mupdateobject.Length - 1).fields(mi - 1) = New webref1.sobjectField
                                                mupdateobject(mupdateobject.Length - 1).fields(mi - 1).fieldname = tbl.Columns(mCol).ColumnName
                                                mupdateobject(mupdateobject.Length - 1).fields(mi - 1).fieldvalue = mTrim(mSheet.Range(mloc).Value)
                                            End If
                                        Next

                                    End If
                                    ' Only the first row with a matching id is used.
                                    Exit For

                                End If
                            Next

                        End If
                    End If
                Next
                ' Both arrays are filled before the dialog opens. After it closes, the sheet
                ' is redrawn from the table. Any exception in this block is shown.
                frm.ShowDialog()
                mFillData()
            Catch ex As Exception
                MessageBox.Show(ex.Message, ex.Source, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Index 0–25 maps to A–Z, 26–51 maps to AA–AZ, and 52 upward gets a "B" prefix. For
    ''' example, mGetLoc(3, 27) gives "A" &amp; Chr(66) &amp; "3" = "AB3", and column 52 gives
    ''' "BA".
    ''' </summary>
    Private Function mGetLoc(ByVal mrow As Integer, ByVal mcol As Integer) As String
        Dim myloc As String
        If mcol < 26 Then
            myloc = Chr(65 + mcol)

        ElseIf mcol < 52 Then
            myloc = "A" & Chr(65 + (mcol - 26))
        Else
            myloc = "B" & Chr(65 + (mcol - 52))
        End If
        myloc += mrow.ToString
        Return myloc

    End Function
    ''' <summary>
    ''' Returns the label of the first field in tab whose nameField equals colname, or colname
    ''' itself when no field matches.
    ''' </summary>
    Private Function mGetLabel(ByVal colname As String) As String
        Dim f As webref1.Field
        mGetLabel = colname
        For Each f In tab.fields
            If f.nameField = colname Then
                Return f.label
            End If
        Next


    End Function
    Private Sub mFillData()

        Dim tbl As DataTable = ds.Tables("result")
        Dim myloc As String
        Dim row As DataRow
        Dim mSheet As Excel.Worksheet = ThisWorkbook.ActiveSheet
        Dim mrow As Integer = 1
        Dim mcol As Integer
        ' Contents and formats are cleared, so an earlier query's grey bar does not remain.
        mSheet.Cells.Clear()

        rng = mSheet.Range("A1")


        ' Row 1 becomes the bold grey header. Its cells receive readable labels, while update
        ' compares values by the underlying column names.
        rng.EntireRow.Font.Bold = True
        rng.EntireRow.Interior.Color = RGB(200, 200, 200)

        For mcol = 0 To tbl.Columns.Count - 1
            myloc = mGetLoc(mrow, mcol)
            rng = mSheet.Range(myloc)
            rng.Value = mGetLabel(tbl.Columns(mcol).ColumnName)

        Next

        For Each row In tbl.Rows
            mrow += 1
            For mcol = 0 To row.ItemArray.Length - 1
                myloc = mGetLoc(mrow, mcol)
                ' Each DataRow fills one sheet row, beginning at row 2 and following column
                ' order.
                mSheet.Range(myloc).Value = row(mcol)
            Next

        Next
        ' After the loop, mcol is one past the last column. Since EntireRow is used, only the
        ' row matters: a grey bold bar marks the line below the last record.
        myloc = mGetLoc(mrow + 1, mcol)
        rng = mSheet.Range(myloc)
        rng.EntireRow.Font.Bold = True
        rng.EntireRow.Interior.Color = RGB(200, 200, 200)

        ' Selecting row 2 puts the cursor on the first record.
        rng = mSheet.Range("A2")
        rng.EntireRow.Select()

    End Sub

    Private Sub QueryButton_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles QueryButton.Click
        If Not mCheckOnline() Then

            MessageBox.Show("不能连接上服务器,请检查您的网络是否连接上Internet", "错误信息", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Else

            ' Clearing the rows before the dialog means a dialog that loads nothing leaves an
            ' empty table instead of the previous result.
            If Not IsNothing(ds) Then
                ds.Clear()
            End If
            Dim frm As New mainExport

            frm.ShowDialog()
            ' The sheet is refilled only when ds exists.
            If Not IsNothing(ds) Then
                mFillData()
            End If

        End If

    End Sub

    Private Sub ThisWorkbook_BeforeClose(ByRef Cancel As Boolean)
        Cancel = False
    End Sub

    ''' <summary>
    ''' Fires on every window activation, which rebuilds the menu and repeats the connection
    ''' check each time.
    ''' </summary>
    Private Sub ThisApplication_WindowActivate(ByVal Wb As Microsoft.Office.Interop.Excel.Workbook, ByVal Wn As Microsoft.Office.Interop.Excel.Window) Handles ThisApplication.WindowActivate

        mCreateMenu()
    End Sub
End Class
