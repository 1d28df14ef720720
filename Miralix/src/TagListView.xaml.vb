' Wraps a list view whose items are Grid elements, each carrying its name in its Tag property.
' Add, Remove and Clear edit the items directly, and Contains matches names.
Imports System.Windows.Controls

Partial Public Class TagListControl

    Public Sub New()

        ' This call is required by the designer.
        Me.InitializeComponent()

    End Sub
    Public ReadOnly Property Count() As Integer
        Get
            Return TagListView.Items.Count
        End Get
    End Property
    ''' <summary>
    ''' Every item is cast to Grid, so a non-Grid item throws. A String Tag compares
    ''' case-sensitively, so "Red" does not match "red". The function declares no return type, so it
    ''' returns Object.
    ''' </summary>
    Public Function Contains(ByVal newTagName As String)
        For Each eachTag As Grid In TagListView.Items
            If eachTag.Tag.Equals(newTagName) Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Adds without checking for duplicates.
    ''' </summary>
    Public Sub Add(ByVal newTag As Grid)
        TagListView.Items.Add(newTag)
    End Sub
    Public Sub Remove(ByVal removeTag As Grid)
        TagListView.Items.Remove(removeTag)
    End Sub
    Public Sub Clear()
        TagListView.Items.Clear()
    End Sub
End Class
