Imports System.IO
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Markup
Imports System.ComponentModel
Imports System.Windows.Media.Animation
Imports BizCom

''' <summary>
''' A user control that binds its XAML to its own title properties and, on double-click, opens the
''' book holding the selected result and moves the thumbnail list to its worksheet.
''' </summary>
Public Class SearchResultPanel : Inherits System.Windows.Controls.UserControl
    Implements INotifyPropertyChanged

    Private frmMDI As MDIParent1forWPF
    Private sSearchTitle, sSearchTitleImgPath As String
    Public m_SearchTreeViewItem As DirectoryTreeViewItem
    ''' <summary>
    ''' Raised at the end of every double-click that has a selected item with a non-null Tag, even
    ''' when no file was found.
    ''' </summary>
    Public Event SearchitemDoubleClick As Action

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' Both setters raise PropertyChanged so the bound title text and icon refresh when
    ''' SetOwnerHandle changes them.
    ''' </summary>
    Public Property SearchTitleImgResource As String
        Get
            Return sSearchTitleImgPath
        End Get
        Set(value As String)
            sSearchTitleImgPath = value
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("SearchTitleImgResource"))
        End Set
    End Property

    Public Property SearchTitle As String
        Get
            Return sSearchTitle
        End Get
        Set(value As String)
            sSearchTitle = value
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("SearchTitle"))
        End Set
    End Property


    Sub New()
        InitializeComponent()
        ' Binding the control to itself lets the XAML bind directly to SearchTitle and
        ' SearchTitleImgResource.
        Me.DataContext = Me
    End Sub

    ''' <summary>
    ''' Must be called before any double-click, since the handler reaches the main window through
    ''' frmMDI; nTagTitle 1, 2 or 3 picks a title string and icon, and any other value leaves both
    ''' unchanged.
    ''' </summary>
    Sub SetOwnerHandle(hWnd As MDIParent1forWPF, nTagTitle As Integer)
        frmMDI = hWnd

        Select Case nTagTitle
            Case 1
                SearchTitle = CBizCom.PSMGetString(1228)
                SearchTitleImgResource = "/Miralix;component/Resources/s_collection.png"
            Case 2
                SearchTitle = CBizCom.PSMGetString(1137)
                SearchTitleImgResource = "/Miralix;component/Resources/s_pages.png"
            Case 3
                SearchTitle = CBizCom.PSMGetString(1125)
                SearchTitleImgResource = "/Miralix;component/Resources/s_tags.png"
        End Select

    End Sub

    ''' <summary>
    ''' Resolves a file for the selected row: first through the file table row for the row's
    ''' worksheet ID, else by searching the top level of DEFAULT_PATH for the Tag name with a .lol2
    ''' extension.
    ''' </summary>
    Private Sub SearchResultListView_MouseDoubleClick(sender As System.Object, e As System.Windows.Input.MouseButtonEventArgs) Handles SearchResultListView.MouseDoubleClick
        If SearchResultListView.SelectedItem Is Nothing Then
            Return
        End If

        If SearchResultListView.SelectedItem.Tag Is Nothing Then
            Return
        End If

        Dim fileTable As DataTable
        Dim FilePath As String = String.Empty
        Dim WorkSheetID As String = FindWorkSheetID()
        fileTable = SqliteHelper.SelectFileTableToWorkSheetID(WorkSheetID)
        Dim sX As Integer
        If fileTable.Rows.Count > 0 Then
            ' Only the first returned row is used; its FilePath column is taken as relative to
            ' DEFAULT_PATH.
            FilePath = String.Format("{0}{1}", CBizCom.DEFAULT_PATH, fileTable.Rows(0).Item("FilePath"))
        Else
            Dim sSearchFiles As String() = Directory.GetFiles(CBizCom.DEFAULT_PATH, SearchResultListView.SelectedItem.Tag.ToString() & ".lol2", SearchOption.TopDirectoryOnly)
            Dim sSearchFile As String
            Dim iSearchFile As Integer = 0
            ' The loop exits after the first match, so it only takes sSearchFiles(0); with no
            ' match FilePath stays empty and nothing is opened.
            While iSearchFile < sSearchFiles.Length
                sSearchFile = sSearchFiles(iSearchFile)
                FilePath = sSearchFile
                Exit While
            End While

        End If

        If Not String.IsNullOrEmpty(FilePath) Then
            ' The book is reloaded only when it is not already the open file, and the folder under
            ' DEFAULT_PATH decides which loader runs.
            If Not FilePath.Equals(frmMDI.frmGr.m_szOPenFileName) Then
                If FilePath.Contains(CBizCom.DEFAULT_PATH & "\BroadCasts") Then
                    frmMDI.SelectBroadcastBook(FilePath)
                ElseIf FilePath.Contains(CBizCom.DEFAULT_PATH & "\Imports") Then
                    frmMDI.SelectDIBook(FilePath)
                Else
                    frmMDI.SelectBook(FilePath)
                End If
            End If

            sX = frmMDI.GetWorkSheetOffset(WorkSheetID)
            ' GetWorkSheetOffset returns -1 when the worksheet is not found, in which case the
            ' thumbnail selection is left as it is.
            If sX <> -1 Then
                frmMDI.ViewPanelControl1.ThumnailsListControl1.SelectItem(sX)
            End If
        End If
        RaiseEvent SearchitemDoubleClick()

    End Sub

    ''' <summary>
    ''' Returns an empty string when the selected row has no WorkSheetID text block, and that empty
    ''' ID is still passed to the file table lookup.
    ''' </summary>
    Private Function FindWorkSheetID() As String
        Dim RetVal As String = String.Empty
        Dim WorkSheetPage As System.Windows.Controls.TextBlock = FindWorkSheet()
        If WorkSheetPage Is Nothing Then
            Return String.Empty
        End If

        Return WorkSheetPage.Text
    End Function


    Private Function FindWorkSheet() As System.Windows.Controls.TextBlock
        ' Assumes the selected item is a Grid; any other type makes CType throw, and each child's
        ' Name is read late-bound.
        For Each sTextBlock As Object In CType(SearchResultListView.SelectedItem, System.Windows.Controls.Grid).Children
            If sTextBlock.Name.Equals("WorkSheetID") Then
                Return CType(sTextBlock, System.Windows.Controls.TextBlock)
            End If
        Next
        Return Nothing
    End Function
End Class
