' Extends ListView with extended selection, using MultiSelectListViewItem containers that hold a
' reference back to this list. Those items record the anchor index in nOldIndex and the
' Shift-clicked index in nCurIndex. On button release this list selects every item between the
' two. bShift is raised on a Shift press and lowered on release, so item Selected handlers leave
' the anchor in place while the range is being added.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Public Class MultiSelectListView
    Inherits ListView
    Private m_bKeydown As Boolean = False
    Private m_StartPt, m_EndPt As Point
    Public bShift As Boolean = False
    Public nCurIndex As Integer = -1
    Public nOldIndex As Integer = -1
    Public frmMDI As MDIParent1forWPF
    Protected Overrides Function GetContainerForItemOverride() As DependencyObject
        Return New MultiSelectListViewItem(Me)
    End Function
    Protected Overrides Sub OnPreviewKeyDown(ByVal e As KeyEventArgs)
        ' Escape clears the selection only while the left button is held, since m_bKeydown is true
        ' only between press and release.
        If e.Key = Key.Escape AndAlso m_bKeydown Then
            SelectedItems.Clear()
            Focus()
        End If
    End Sub
    Protected Overrides Sub OnPreviewMouseLeftButtonDown(e As MouseButtonEventArgs)
        ConsoleWriteLine("MultiSelectListView OnPreviewMouseLeftButtonDown")
        Me.m_StartPt = e.GetPosition(Me)
        Me.m_bKeydown = True
        If My.Computer.Keyboard.ShiftKeyDown Then
            If m_bStreamConnect Then Exit Sub
            bShift = True
        End If
    End Sub
    Protected Overrides Sub OnPreviewMouseLeftButtonUp(e As MouseButtonEventArgs)
        ConsoleWriteLine("MultiSelectListView OnPreviewMouseLeftButtonUp")
        Me.m_bKeydown = False
        If My.Computer.Keyboard.CtrlKeyDown Then
        ElseIf My.Computer.Keyboard.ShiftKeyDown Then
            If m_bStreamConnect Then Exit Sub
            Dim nMaxIndex As Integer
            Dim nMinIndex As Integer
            ' Orders the two indices and clamps them to the item range. For example, nOldIndex 5
            ' and nCurIndex 2 with 4 items selects items 2 to 3, while both at -1 give an empty
            ' loop from 0 to -1.
            If nOldIndex < nCurIndex Then
                nMinIndex = nOldIndex
                nMaxIndex = nCurIndex
            Else
                nMinIndex = nCurIndex
                nMaxIndex = nOldIndex
            End If
            If nMaxIndex >= Items.Count Then nMaxIndex = Items.Count - 1
            If nMinIndex < 0 Then nMinIndex = 0
            For i As Integer = nMinIndex To nMaxIndex
                If i < 0 Then i = 0
                Me.SelectedItems.Add(Me.Items.Item(i))
            Next
            bShift = False
        End If
        bShift = False
    End Sub
    Public Sub New()
        Me.SelectionMode = System.Windows.Controls.SelectionMode.Extended
        Me.IsTextSearchEnabled = False
        Me.AllowDrop = False
        Me.SelectedItems.Clear()
    End Sub
End Class
