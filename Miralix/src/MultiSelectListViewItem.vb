' Container for each row of MultiSelectListView that reworks mouse selection. A plain click leaves
' only this item selected, Ctrl toggles it on release, and Shift clears the selection and records
' nCurIndex so the parent's release handler can select the range. The parent's preview handlers
' run before these item handlers. Selected and Unselected restyle Grid content and keep the
' parent's anchor nOldIndex current. Every mouse override returns early when m_bStreamConnect and
' frmMDI.GetUserType are both true.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Public Class MultiSelectListViewItem
    Inherits ListViewItem

    Private bUnSelected As Boolean = False
    Private ReadOnly m_parent As MultiSelectListView
    Public Sub New(ByVal parent As MultiSelectListView)
        m_parent = parent
        IsSelected = False
    End Sub
    Protected Overrides Sub OnMouseRightButtonDown(e As MouseButtonEventArgs)
        ConsoleWriteLine("MultiSelectListViewItem OnMouseRightButtonDown")
        ' Returning before MyBase skips the base right-button handling in that state.
        If m_bStreamConnect AndAlso m_parent.frmMDI.GetUserType Then Exit Sub
        MyBase.OnMouseRightButtonDown(e)
    End Sub

    Protected Overrides Sub OnMouseLeftButtonDown(e As MouseButtonEventArgs)
        ConsoleWriteLine("MultiSelectListViewItem OnMouseLeftButtonDown")
        If m_bStreamConnect AndAlso m_parent.frmMDI.GetUserType Then Exit Sub
        ' Ctrl does nothing on press; the toggle happens in OnMouseLeftButtonUp.
        If My.Computer.Keyboard.CtrlKeyDown Then
        ElseIf My.Computer.Keyboard.ShiftKeyDown Then
            ' Shift drops the current selection and stores the clicked index as nCurIndex, so the
            ' parent's preview release can add nOldIndex through nCurIndex.
            If m_parent.SelectionMode <> System.Windows.Controls.SelectionMode.Single Then
                m_parent.SelectedItems.Clear()
                m_parent.nCurIndex = m_parent.Items.IndexOf(Content)
            End If
        Else
            ' A press on an unselected item, or when at most one item is selected, makes this the
            ' only selected item and the new anchor. A press on an item within a larger selection
            ' keeps that selection and only focuses the list.
            If m_parent.SelectedItems.Count <= 1 Or IsSelected = False Then
                If m_parent.SelectionMode = System.Windows.Controls.SelectionMode.Single Then
                    m_parent.SelectedItem = Nothing
                Else
                    m_parent.SelectedItems.Clear()
                End If
                Me.IsSelected = True
                m_parent.nOldIndex = m_parent.Items.IndexOf(Content)
                Me.Focus()
            Else
                m_parent.Focus()
            End If
        End If
    End Sub
    Protected Overrides Sub OnPreviewMouseRightButtonUp(e As MouseButtonEventArgs)
        ConsoleWriteLine("MultiSelectListViewItem OnPreviewMouseRightButtonUp")
        If m_bStreamConnect AndAlso m_parent.frmMDI.GetUserType Then Exit Sub
        MyBase.OnPreviewMouseRightButtonUp(e)
    End Sub
    Protected Overrides Sub OnPreviewMouseLeftButtonUp(e As MouseButtonEventArgs)
        ConsoleWriteLine("MultiSelectListViewItem OnPreviewMouseLeftButtonUp")
        If m_bStreamConnect AndAlso m_parent.frmMDI.GetUserType Then Exit Sub
        ' On a plain release the selection is cleared here, and OnMouseLeftButtonUp, which runs
        ' after this preview, reselects only this item.
        If My.Computer.Keyboard.CtrlKeyDown Then
        ElseIf My.Computer.Keyboard.ShiftKeyDown Then
        Else
            If m_parent.SelectionMode = System.Windows.Controls.SelectionMode.Single Then
                m_parent.SelectedItem = Nothing
            Else
                m_parent.SelectedItems.Clear()
            End If
        End If
        MyBase.OnPreviewMouseLeftButtonUp(e)
    End Sub
    Protected Overrides Sub OnMouseRightButtonUp(e As MouseButtonEventArgs)
        ConsoleWriteLine("MultiSelectListViewItem OnMouseRightButtonUp")
        If m_bStreamConnect AndAlso m_parent.frmMDI.GetUserType Then Exit Sub
        MyBase.OnMouseRightButtonUp(e)
    End Sub
    Protected Overrides Sub OnMouseLeftButtonUp(e As MouseButtonEventArgs)
        ConsoleWriteLine("MultiSelectListViewItem OnMouseLeftButtonUp")
        If m_bStreamConnect AndAlso m_parent.frmMDI.GetUserType Then Exit Sub
        ' Ctrl toggles this item, but it is deselected only in a multi-select mode with other
        ' items still selected, so a Ctrl-click never deselects the last selected item.
        If My.Computer.Keyboard.CtrlKeyDown Then
            If m_bStreamConnect Then Exit Sub
            If Me.IsSelected Then
                If m_parent.SelectionMode <> System.Windows.Controls.SelectionMode.Single Then
                    If m_parent.SelectedItems.Count > 1 Then
                        Me.IsSelected = False
                    End If
                End If
            Else
                Me.IsSelected = True
            End If
        ElseIf My.Computer.Keyboard.ShiftKeyDown Then
        Else
            Me.IsSelected = True
            m_parent.Focus()
        End If
    End Sub
    Private Sub MultiSelectListViewItem_Selected(sender As Object, e As System.Windows.RoutedEventArgs) Handles Me.Selected
        ConsoleWriteLine("MultiSelectListViewItem MultiSelectListViewItem_Selected")
        Dim myItem As MultiSelectListViewItem = DirectCast(sender, MultiSelectListViewItem)
        ' Styling applies only when bImporting is off and the content's type name is Grid. Its
        ' first child must be a Grid whose first child is a TextBlock, or the casts throw.
        If bImporting = False AndAlso myItem.Content.GetType.Name.ToLower.Equals("grid") Then
            Dim myTextBlock As TextBlock = DirectCast(DirectCast(myItem.Content.Children(0), Grid).Children(0), TextBlock)
            ' Selected rows get opaque dark bold text. The loop looks only at the first child and
            ' gives it a LightSteelBlue background if it is a Grid.
            myTextBlock.Foreground = New SolidColorBrush(Color.FromArgb(CByte(255), CByte(28), CByte(28), CByte(28)))
            myTextBlock.FontWeight = FontWeights.Bold
            For Each item As Object In myItem.Content.Children
                If TypeOf item Is Grid Then
                    DirectCast(item, Grid).Background = Brushes.LightSteelBlue
                End If
                Exit For
            Next
            ' While bShift is set, items added by the parent's range selection leave the anchor
            ' nOldIndex unchanged.
            If m_parent.bShift = False Then
                m_parent.nOldIndex = m_parent.Items.IndexOf(Content)
            End If
        End If
    End Sub
    Private Sub MultiSelectListViewItem_Unselected(sender As Object, e As System.Windows.RoutedEventArgs) Handles Me.Unselected
        ConsoleWriteLine("MultiSelectListViewItem_Unselected")
        Dim myItem As MultiSelectListViewItem = DirectCast(sender, MultiSelectListViewItem)
        If bImporting = False AndAlso myItem.Content.GetType.Name.ToLower.Equals("grid") Then
            Dim myTextBlock As TextBlock = DirectCast(DirectCast(myItem.Content.Children(0), Grid).Children(0), TextBlock)
            ' Unlike the Selected handler, this searches for the first Grid child to clear its
            ' background, then restores grey normal-weight text.
            For Each item As Object In myItem.Content.Children
                If TypeOf item Is Grid Then
                    DirectCast(item, Grid).Background = Brushes.Transparent
                    Exit For
                End If
            Next
            myTextBlock.Foreground = New SolidColorBrush(Color.FromArgb(CByte(255), CByte(128), CByte(128), CByte(128)))
            myTextBlock.FontWeight = FontWeights.Normal
        End If
    End Sub
End Class
