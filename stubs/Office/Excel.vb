' Stand-in for Excel (Microsoft.Office.Interop.Excel): an Application with workbooks of one sheet,
' each shown in a window (a Form) with the worksheet menu bar as menus and the sheet as an editable
' grid. Only the members the add-in calls, and File > New; no formulas, no saving.
Imports Microsoft.Office.Core

Namespace Microsoft.Office.Interop.Excel
    Public Class Application
        Private ReadOnly mMenuBar As New CommandBar
        Public Event WindowActivate(ByVal Wb As Workbook, ByVal Wn As Window)
        Public ReadOnly Property ActiveWorkbook As Workbook

        Public ReadOnly Property CommandBars(ByVal Index As String) As CommandBar
            Get
                ' Only the worksheet menu bar exists here; any other name throws, unlike Excel.
                If Index <> "Worksheet Menu Bar" Then Throw New ArgumentException(Index)
                Return mMenuBar
            End Get
        End Property

        ''' <summary>A new workbook and its window; the first one is the active workbook.</summary>
        Public Function AddWorkbook() As Workbook
            Dim wb As New Workbook(Me)
            If _ActiveWorkbook Is Nothing Then _ActiveWorkbook = wb
            Return wb
        End Function

        ''' <summary>A window became active: another workbook's window raises WindowActivate.</summary>
        Friend Sub mActivated(ByVal wb As Workbook)
            If wb Is _ActiveWorkbook Then Return
            _ActiveWorkbook = wb
            RaiseEvent WindowActivate(wb, wb.Window)
        End Sub
    End Class

    Public Class Workbook
        Public ReadOnly Property ActiveSheet As New Worksheet
        Public ReadOnly Property Window As Window

        Friend Sub New(ByVal app As Application)
            Window = New Window(app, Me)
        End Sub
    End Class

    Public Class Window
        Inherits Form
        Private ReadOnly mApp As Application, mBook As Workbook
        Private ReadOnly mMenu As New MenuStrip, mFile As New ToolStripMenuItem("文件")
        Private WithEvents mTimer As New Timer With {.Interval = 200, .Enabled = True}
        Private mShown As String

        Friend Sub New(ByVal app As Application, ByVal book As Workbook)
            mApp = app
            mBook = book
            Text = "工作簿 - Excel"
            Size = New Drawing.Size(900, 600)
            mFile.DropDownItems.Add("新建", Nothing, Sub() app.AddWorkbook().Window.Show())
            Controls.Add(book.ActiveSheet.Grid)
            Controls.Add(mMenu)
            MainMenuStrip = mMenu
            mTimer_Tick(Nothing, Nothing)
        End Sub

        Protected Overrides Sub OnActivated(ByVal e As EventArgs)
            MyBase.OnActivated(e)
            mApp.mActivated(mBook)
        End Sub

        Protected Overrides Sub OnFormClosed(ByVal e As FormClosedEventArgs)
            mTimer.Dispose()
            MyBase.OnFormClosed(e)
        End Sub

        ''' <summary>Redraws the menus when the command bar has changed.</summary>
        Private Sub mTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles mTimer.Tick
            Dim controls = mApp.CommandBars("Worksheet Menu Bar").Controls
            If mSign(controls) = mShown Then Return
            mShown = mSign(controls)
            mMenu.Items.Clear()
            mMenu.Items.Add(mFile)
            mAdd(mMenu.Items, controls)
        End Sub

        Private Function mSign(ByVal controls As CommandBarControls) As String
            mSign = ""
            For Each c In controls.mItems
                mSign &= c.Caption & c.Enabled & c.Visible & "("
                If TypeOf c Is CommandBarPopup Then mSign &= mSign(CType(c, CommandBarPopup).Controls)
                mSign &= ")"
            Next
        End Function

        Private Sub mAdd(ByVal items As ToolStripItemCollection, ByVal controls As CommandBarControls)
            For Each c In controls.mItems
                Dim item As New ToolStripMenuItem(c.Caption) With {.Enabled = c.Enabled, .Visible = c.Visible}
                If TypeOf c Is CommandBarPopup Then
                    mAdd(item.DropDownItems, CType(c, CommandBarPopup).Controls)
                Else
                    AddHandler item.Click, AddressOf CType(c, CommandBarButton).Execute
                End If
                items.Add(item)
            Next
        End Sub
    End Class

    Public Class Worksheet
        ''' <summary>
        ''' The sheet is fixed at 30 columns and 300 rows, far fewer than an Excel sheet has.
        ''' </summary>
        Public ReadOnly Grid As New DataGridView With {.ColumnCount = 30, .RowCount = 300, .Dock = DockStyle.Fill, .AllowUserToAddRows = False}

        Public Sub New()
            For i = 0 To Grid.ColumnCount - 1
                Grid.Columns(i).HeaderText = ChrW(65 + i Mod 26)
                If i >= 26 Then Grid.Columns(i).HeaderText = "A" & Grid.Columns(i).HeaderText
                Grid.Columns(i).SortMode = DataGridViewColumnSortMode.NotSortable
            Next
            For i = 0 To Grid.RowCount - 1
                Grid.Rows(i).HeaderCell.Value = (i + 1).ToString
            Next
        End Sub

        ''' <summary>One cell by its address, such as "AB3".</summary>
        Public ReadOnly Property Range(ByVal Cell1 As String) As Range
            Get
                ' Takes a single cell address only, while Excel also accepts areas such as A1:B2.
                Dim m = Text.RegularExpressions.Regex.Match(Cell1.ToUpper, "^([A-Z]+)([0-9]+)$")
                Dim col = 0
                For Each c In m.Groups(1).Value
                    col = col * 26 + AscW(c) - 64
                Next
                Return New Range(Me, CInt(m.Groups(2).Value) - 1, col - 1)
            End Get
        End Property

        Public ReadOnly Property Cells As Range
            Get
                Return New Range(Me, -1, -1)
            End Get
        End Property
    End Class

    ''' <summary>A cell, a whole row (column -1) or the whole sheet (row and column -1).</summary>
    Public Class Range
        Private ReadOnly mSheet As Worksheet, mRow, mCol As Integer

        Friend Sub New(ByVal sheet As Worksheet, ByVal row As Integer, ByVal col As Integer)
            mSheet = sheet
            mRow = row
            mCol = col
        End Sub

        ''' <summary>Cells beyond the grid read as empty.</summary>
        Public Property Value As Object
            Get
                If mRow >= mSheet.Grid.RowCount OrElse mCol >= mSheet.Grid.ColumnCount Then Return Nothing
                Return mSheet.Grid(mCol, mRow).Value
            End Get
            Set(ByVal value As Object)
                ' Writing outside the grid throws, while Excel accepts any cell on the sheet.
                mSheet.Grid(mCol, mRow).Value = value
            End Set
        End Property

        Public ReadOnly Property EntireRow As Range
            Get
                Return New Range(mSheet, mRow, -1)
            End Get
        End Property

        Public ReadOnly Property Font As Font
            Get
                ' Font and Interior act on the style of the whole row, not on the one cell as they
                ' do in Excel.
                Return New Font(mSheet.Grid.Rows(mRow).DefaultCellStyle)
            End Get
        End Property

        Public ReadOnly Property Interior As Interior
            Get
                Return New Interior(mSheet.Grid.Rows(mRow).DefaultCellStyle)
            End Get
        End Property

        Public Sub [Select]()
            mSheet.Grid.ClearSelection()
            ' Selects the whole grid row, where Excel selects only the range itself.
            mSheet.Grid.Rows(mRow).Selected = True
        End Sub

        ''' <summary>Empties the values and resets the formats.</summary>
        Public Sub Clear()
            ' Clears the whole sheet whatever the range is, unlike Excel's Range.Clear, which
            ' clears only that range.
            For Each row As DataGridViewRow In mSheet.Grid.Rows
                row.DefaultCellStyle = New DataGridViewCellStyle
                For Each cell As DataGridViewCell In row.Cells
                    cell.Value = Nothing
                Next
            Next
        End Sub
    End Class

    Public Class Font
        Private ReadOnly mStyle As DataGridViewCellStyle

        Friend Sub New(ByVal style As DataGridViewCellStyle)
            mStyle = style
        End Sub

        Public Property Bold As Boolean
            Get
                Return mStyle.Font IsNot Nothing AndAlso mStyle.Font.Bold
            End Get
            Set(ByVal value As Boolean)
                ' Setting Bold replaces the font with the default one, which drops its size and
                ' other styles; Excel keeps them.
                mStyle.Font = New Drawing.Font(Control.DefaultFont, If(value, Drawing.FontStyle.Bold, Drawing.FontStyle.Regular))
            End Set
        End Property
    End Class

    Public Class Interior
        Private ReadOnly mStyle As DataGridViewCellStyle

        Friend Sub New(ByVal style As DataGridViewCellStyle)
            mStyle = style
        End Sub

        ''' <summary>An RGB value as Excel gives it (red in the low byte).</summary>
        Public Property Color As Object
            Get
                Return Drawing.ColorTranslator.ToOle(mStyle.BackColor)
            End Get
            Set(ByVal value As Object)
                mStyle.BackColor = Drawing.ColorTranslator.FromOle(CInt(value))
            End Set
        End Property
    End Class
End Namespace
