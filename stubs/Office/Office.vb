' Stand-in for Office's command bars (Microsoft.Office.Core): the controls are held in memory and
' the Excel stand-in's windows draw them as menus. Only the members the add-in calls.
Namespace Microsoft.Office.Core
    Public Enum MsoControlType
        msoControlButton = 1
        msoControlPopup = 10
    End Enum

    Public Class CommandBar
        Public ReadOnly Property Controls As New CommandBarControls
    End Class

    Public Class CommandBarControls
        Friend ReadOnly mItems As New List(Of CommandBarControl)

        Public ReadOnly Property Count As Integer
            Get
                Return mItems.Count
            End Get
        End Property

        ''' <summary>Items count from 1, as in Office.</summary>
        Default Public ReadOnly Property Item(ByVal Index As Integer) As CommandBarControl
            Get
                Return mItems(Index - 1)
            End Get
        End Property

        Public Function Add(Optional ByVal Type As MsoControlType = MsoControlType.msoControlButton, Optional ByVal Id As Object = Nothing, Optional ByVal Parameter As Object = Nothing, Optional ByVal Before As Object = Nothing, Optional ByVal Temporary As Object = Nothing) As CommandBarControl
            Dim c As CommandBarControl
            If Type = MsoControlType.msoControlPopup Then c = New CommandBarPopup Else c = New CommandBarButton
            c.mOwner = Me
            mItems.Add(c)
            Return c
        End Function
    End Class

    Public Class CommandBarControl
        Friend mOwner As CommandBarControls
        Public Property Caption As String
        Public Property Visible As Boolean = True
        Public Property Enabled As Boolean = True

        Public Sub Delete()
            mOwner.mItems.Remove(Me)
        End Sub
    End Class

    Public Class CommandBarPopup
        Inherits CommandBarControl
        Public ReadOnly Property Controls As New CommandBarControls
    End Class

    Public Class CommandBarButton
        Inherits CommandBarControl
        Public Event Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean)

        ''' <summary>What a click on the button's menu item does.</summary>
        Public Sub Execute()
            RaiseEvent Click(Me, False)
        End Sub
    End Class
End Namespace
