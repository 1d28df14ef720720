' Builds and keeps up to date the list of page thumbnails shown beside the board. Each list item
' is a Grid holding the page number, title, last-update text and a preview image, which is
' rendered from the worksheet held by frmGr and cached in ThumbnailImgList by worksheet id. List
' item index must always equal worksheet index in frmGr, so every insert, delete or move is made
' in both places at the same index, and later items are then renumbered. Copy, cut, paste, delete
' and merge are reached from the context menu, the keyboard or the MDI parent, and all pass
' through the Note* methods and the shared copyItem and cutItem buffers. Drag reordering is split
' across two handlers: PreviewDrop records the dragged indexes, and Drop consumes them,
' coordinating through bDropComplete.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media.Imaging
Imports System.Windows.Media.Effects
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Threading
Imports BizCom

''' <summary>
''' Nearly every member dereferences frmGr or frmMDI, so SetOwnerHandle must run before any refresh,
''' edit or selection call. The Loaded handler is the exception, because LoadToolTip(True) touches
''' neither.
''' </summary>
Public Class ThumnailsListControl
    Private frmMDI As MDIParent1forWPF
    Private frmGr As frmGround
    ''' <summary>
    ''' Clipboard buffer filled by NoteCopyItem. Each entry is a fresh CWorkSheet filled by CopyTo,
    ''' with nPageIndex set to its source index, and the list is kept in descending page order by
    ''' ReverseFromSortList. Copying and cutting both clear both buffers, so at most one of the two
    ''' holds sheets at a time.
    ''' </summary>
    Dim copyItem As New List(Of CWorkSheet)
    ''' <summary>
    ''' Buffer filled by NoteCutItem in the same form as copyItem. NoteDelete deletes the listed
    ''' pages by their nPageIndex, and NotePaste_Assist uses its Count when numbering pasted sheets.
    ''' </summary>
    Dim cutItem As New List(Of CWorkSheet)
    Public LastSelectionIndex As Integer = -1
    ''' <summary>
    ''' Chooses which buffer NotePaste reads: True means cutItem and False means copyItem.
    ''' PasteNoteEnabled also writes it, which is why NoteCopyItem resets it to False straight after
    ''' enabling paste.
    ''' </summary>
    Public bCutItem As Boolean = False
    Public m_bDragItem As Boolean = False
    ''' <summary>
    ''' Set by Ctrl+A in the KeyUp handler; no other shown member reads it.
    ''' </summary>
    Dim bMergeEnabled As Boolean = False
    Dim DeferQ As New ArrayList
    ''' <summary>
    ''' True once PreviewDrop has run for the current drag. The next PreviewDrop sees it and clears
    ''' the old indexes before collecting new ones, and Drop resets it to False when it finishes or
    ''' bails out.
    ''' </summary>
    Private bDropComplete As Boolean = False
    ''' <summary>
    ''' Ascending list of the item indexes captured at PreviewDrop; Drop passes it to
    ''' frmGr.ChangeWorksheetIndex.
    ''' </summary>
    Private dragWorkSheetIndexes As New List(Of Integer)

    Private Sub ThumnailsListControl_DragEnter(sender As Object, e As System.Windows.DragEventArgs) Handles Me.DragEnter
        ConsoleWriteLine("ThumnailsListControl_DragEnter")
    End Sub

    Private Sub ThumnailsListControl_DragLeave(sender As Object, e As System.Windows.DragEventArgs) Handles Me.DragLeave
        ConsoleWriteLine("ThumnailsListControl_DragLeave")
        ' Reports no drop effect once the pointer has left the control.
        e.Effects = DragDropEffects.None
    End Sub

    Private Sub ThumnailsListControl_DragOver(sender As Object, e As System.Windows.DragEventArgs) Handles Me.DragOver
        ConsoleWriteLine("ThumnailsListControl_DragOver")
    End Sub

    Private Sub ThumnailsListControl_Loaded(sender As Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        LoadToolTip(True)
    End Sub

    ''' <summary>
    ''' Applies the localized font and header text to every context menu entry. When bInit is False,
    ''' it also rewrites the number, title and date text of every existing item, so that text picks
    ''' up the current strings and culture.
    ''' </summary>
    Public Sub LoadToolTip(ByVal bInit As Boolean)
        ContextNewNote.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(1))
        ContextNewNote.Header = CBizCom.PSMGetString(1283)
        ContextCopyNote.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(1))
        ContextCopyNote.Header = CBizCom.PSMGetString(1032)
        ContextCutNote.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(1))
        ContextCutNote.Header = CBizCom.PSMGetString(1031)
        ContextPasteNote.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(1))
        ContextPasteNote.Header = CBizCom.PSMGetString(1033)
        ContextDeleteNote.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(1))
        ContextDeleteNote.Header = CBizCom.PSMGetString(1034)
        ContextMergeNote.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(1))
        ContextMergeNote.Header = CBizCom.PSMGetString(1246)

        ' On the initial call from Loaded, bInit is True and the items are not renumbered.
        If Not ThumbnailsListView Is Nothing Then
            If bInit = False Then
                For i As Integer = 0 To ThumbnailsListView.Items.Count - 1
                    NumberOnThumbnail(i)
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets one of three modes. Streaming or networking hides the menu, disallows drops and allows
    ''' only single selection. The broadcast panel shows the menu and allows multi-select but no
    ''' drops. Every other mode enables all of these. Each branch also hands frmMDI to the list
    ''' view.
    ''' </summary>
    Public Sub SetAllowDragDrop()
        If m_bStreamConnect Or m_bStartNetworking Then
            ViewContextMenu.Visibility = System.Windows.Visibility.Collapsed
            ThumbnailsListView.AllowDrop = False
            ThumbnailsListView.SelectionMode = SelectionMode.Single
            ThumbnailsListView.frmMDI = Me.frmMDI
        ElseIf nCurrentNotePanel = Select_Collection.BroadCast Then
            ViewContextMenu.Visibility = System.Windows.Visibility.Visible
            ThumbnailsListView.AllowDrop = False
            ThumbnailsListView.SelectionMode = SelectionMode.Extended
            ThumbnailsListView.frmMDI = Me.frmMDI
        Else
            ViewContextMenu.Visibility = System.Windows.Visibility.Visible
            ThumbnailsListView.AllowDrop = True
            ThumbnailsListView.SelectionMode = SelectionMode.Extended
            ThumbnailsListView.frmMDI = Me.frmMDI
        End If

    End Sub

    ''' <summary>
    ''' The parameters are object references despite their hWnd names, and both fields are set from
    ''' them.
    ''' </summary>
    Public Sub SetOwnerHandle(ByVal hWnd As MDIParent1forWPF, ByVal hWnd2 As frmGround)
        Me.frmGr = hWnd2
        Me.frmMDI = hWnd
    End Sub

    ''' <summary>
    ''' The first row gets weight 2 and each later row weight 1. With three rows inside a 109-pixel
    ''' area, that gives 54.5, 27.25 and 27.25 pixels, which is what the item layout uses for the
    ''' page, title and date rows.
    ''' </summary>
    Private Sub AddRowDefinitions(ByRef _targetGrid As Grid, ByVal nCount As Integer)
        For i As Integer = 0 To nCount - 1
            If i = 0 Then
                _targetGrid.RowDefinitions.Add(New System.Windows.Controls.RowDefinition() With {.Height = New System.Windows.GridLength(2, GridUnitType.Star)})
            Else
                _targetGrid.RowDefinitions.Add(New System.Windows.Controls.RowDefinition() With {.Height = New System.Windows.GridLength(1, GridUnitType.Star)})
            End If

        Next
    End Sub

    ''' <summary>
    ''' Adds nCount columns of equal star width.
    ''' </summary>
    Private Sub AddColDefinitions(ByRef _targetGrid As Grid, ByVal nCount As Integer)
        For i As Integer = 0 To nCount - 1
            _targetGrid.ColumnDefinitions.Add(New System.Windows.Controls.ColumnDefinition())
        Next
    End Sub

    ''' <summary>
    ''' Returns a new Image control whose source comes from the cache keyed by nSheetId. On a miss,
    ''' the preview is rendered once through MakeSourceImage(nIdex) and stored. A sheet is rendered
    ''' again only after its key is removed, which happens in ThumbnailsImageChangeDI,
    ''' DeleteThumbnailImg and ThumbnailsListClear; ThumbnailsImageChange swaps the displayed source
    ''' without touching this cache.
    ''' </summary>
    Private Function GetThumbnailImgInit(ByVal nSize As Integer, ByVal nSheetId As Long, ByVal nIdex As Integer) As Image
        Dim sImgSource As New Image
        If ThumbnailImgList.ContainsKey(nSheetId) Then
            sImgSource.Source = ThumbnailImgList.Item(nSheetId)
        Else
            Dim bitmapImg As BitmapImage = MakeSourceImage(nIdex)
            sImgSource.Source = bitmapImg
            ThumbnailImgList.Add(nSheetId, bitmapImg)
        End If
        ' The image fits inside an nSize square, and Uniform stretch keeps the preview's aspect
        ' ratio. ThumbnailImageMake overrides the alignment and margin set here.
        sImgSource.Width = nSize
        sImgSource.Height = nSize
        sImgSource.Stretch = System.Windows.Media.Stretch.Uniform
        sImgSource.Effect = MakeShadowEffect()
        sImgSource.Margin = New System.Windows.Thickness(0, 6, 6, 6)
        sImgSource.HorizontalAlignment = HorizontalAlignment.Right
        ' Forces a full blocking collection and waits for finalizers every time an Image is built,
        ' so building many thumbnails pays this cost once per item.
        GC.Collect(GC.MaxGeneration, GCCollectionMode.Forced)
        GC.WaitForPendingFinalizers()
        Return sImgSource
    End Function

    ''' <summary>
    ''' Shared styling for the three item text blocks, and callers override colour, size or font
    ''' afterwards. MaxWidth is taken from the list's width at the moment of creation, less the
    ''' 20-pixel left margin, and is not updated when the list is resized later.
    ''' </summary>
    Private Function GetTextBlock(ByVal curWorkSheet As CWorkSheet, ByVal sheetText As textBlockText, ByVal hAlignment As HorizontalAlignment, ByVal vAlignMent As VerticalAlignment) As TextBlock
        Dim txtBlock As New TextBlock
        txtBlock.Text = GetTextBlockText(curWorkSheet, sheetText)
        txtBlock.MaxWidth = ThumbnailsListView.ActualWidth - 20
        txtBlock.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(1))
        txtBlock.Margin = New System.Windows.Thickness(20, 0, 0, 0)
        txtBlock.FontSize = 11 'default setup
        txtBlock.VerticalAlignment = vAlignMent
        txtBlock.HorizontalAlignment = hAlignment
        System.Windows.Media.TextOptions.SetTextFormattingMode(txtBlock, System.Windows.Media.TextFormattingMode.Display)
        System.Windows.Media.TextOptions.SetTextRenderingMode(txtBlock, System.Windows.Media.TextRenderingMode.ClearType)
        txtBlock.Foreground = New SolidColorBrush(System.Windows.Media.Color.FromArgb(255, CType(38, Byte), CType(38, Byte), CType(38, Byte)))
        Return txtBlock
    End Function

    ''' <summary>
    ''' Produces the initial text of one block. For SheetNumber, the worksheet's position is looked
    ''' up by id and shown one-based, so index 0 shows as "1". For SheetTitle, an empty title or one
    ''' that IsNoTitleText accepts shows as blank. SheetDate works like the date part of
    ''' NumberOnThumbnail.
    ''' </summary>
    Private Function GetTextBlockText(ByVal curWorkSheet As CWorkSheet, ByVal sheetText As textBlockText) As String
        Dim str As String = ""
        Select Case sheetText
            Case textBlockText.SheetNumber

                str = frmGr.GetWorkSheetWithID(curWorkSheet.workSheetId) + 1
            Case textBlockText.SheetTitle

                If String.IsNullOrEmpty(curWorkSheet.title) Or IsNoTitleText(curWorkSheet.title) Then
                    str = String.Empty
                Else
                    str = curWorkSheet.title
                End If
            Case textBlockText.SheetDate
                ' A sheet with no update stamp shows the current time, and it also gets stamped
                ' with the current moment in yyyy/MM/dd HH:mm:ss form. This writes into the
                ' worksheet.
                If String.IsNullOrEmpty(curWorkSheet.szLastUpdateDate) Then
                    str = GetToday(String.Empty)
                    curWorkSheet.szLastUpdateDate = DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss").Replace("-", "/")
                Else
                    Dim szDate As String = String.Empty
                    Dim k As Integer = curWorkSheet.szLastUpdateDate.IndexOf("/")
                    ' Drops any prefix so that the text starts four characters before its first
                    ' slash. For example, if the first "/" is at index 6, Substring(2) removes the
                    ' first two characters.
                    If k > 4 Then
                        curWorkSheet.szLastUpdateDate = curWorkSheet.szLastUpdateDate.ToString.Substring(k - 4)
                    End If
                    szDate = curWorkSheet.szLastUpdateDate
                    Try
                        Dim tmpDate As DateTime = DateTime.Parse(szDate)
                        ' Stamps from an earlier day show as month and day. Stamps from today or
                        ' later show as a time of day, and unparsable text falls back to the
                        ' current time.
                        If tmpDate.Date < DateTime.Now.Date Then
                            str = GetDisplayDay(CDate(szDate))
                        Else
                            str = GetToday(szDate)
                        End If
                    Catch et As Exception
                        str = GetToday(String.Empty)

                    End Try
                End If
        End Select
        Return str
    End Function

    ''' <summary>
    ''' An empty or whitespace argument means now; otherwise the string is converted to DateTime
    ''' with VB conversion rules. Formatting uses the culture named by GetCulture(False).
    ''' </summary>
    Private Function GetToday(ByVal sLastUpdateDate As String) As String
        Dim dtToday As DateTime = DateTime.Now
        If Not String.IsNullOrWhiteSpace(sLastUpdateDate) Then
            dtToday = CType(sLastUpdateDate, DateTime)
        End If
        Dim fmtCulture = New System.Globalization.CultureInfo(GetCulture(False))
        ' Minutes are zero-padded, so 21:05 shows as "9:05 PM". A culture with no AM designator
        ' switches to the 24-hour form "21:05".
        Dim dateString As String = dtToday.ToString("h:mm tt", fmtCulture)
        Dim aMDesignator As String = fmtCulture.DateTimeFormat.AMDesignator
        If String.IsNullOrEmpty(aMDesignator) Then
            dateString = dtToday.ToString("H:mm", fmtCulture)
        End If
        Return dateString
    End Function

    ''' <summary>
    ''' The "M" standard format gives the culture's month-day pattern, so neither the year nor the
    ''' time appears.
    ''' </summary>
    Private Function GetDisplayDay(ByVal sLastUpdateDate As DateTime) As String
        Dim dtToday As DateTime = DateTime.Now
        If Not String.IsNullOrWhiteSpace(sLastUpdateDate) Then
            dtToday = sLastUpdateDate
        End If

        Dim fmtCulture = New System.Globalization.CultureInfo(GetCulture(False))
        Dim dateString As String = dtToday.ToString("M", fmtCulture)
        Return dateString
    End Function

    ''' <summary>
    ''' Renders worksheet nIndex 200 pixels wide, with the height taken from the calibrationRect
    ''' aspect ratio; a 1600 by 1200 rect gives 150. The screenshot is drawn with a Graphics from
    ''' picMain that is released by Using. The result is resized into a memory stream, which is
    ''' rewound before decoding and disposed as soon as MakeBitmapImage returns. Returns Nothing
    ''' when MakeScreenShot yields no bitmap.
    ''' </summary>
    Private Function MakeSourceImage(ByVal nIndex As Integer)
        Dim orgSheet As CWorkSheet = frmGr.GetWorkSheet(nIndex)
        Dim nWidth As Single = 200
        Dim nHeight As Single = nWidth * orgSheet.calibrationRect.Height / orgSheet.calibrationRect.Width
        Dim screenShot As System.Drawing.Bitmap
        Using picGraphics As System.Drawing.Graphics = frmGr.picMain.CreateGraphics
            screenShot = frmGr.BoardSave.MakeScreenShot(nIndex, CType(nWidth, Integer), CType(nHeight, Integer), picGraphics)
        End Using

        If screenShot Is Nothing Then Return Nothing
        Dim memStream As New System.IO.MemoryStream
        frmGr.ResizeImage(screenShot, memStream)
        screenShot.Dispose()
        memStream.Seek(0, System.IO.SeekOrigin.Begin)
        Dim bitmapImg = MakeBitmapImage(memStream, orgSheet.calibrationRect)
        memStream.Dispose()
        memStream.Close()
        Return bitmapImg
    End Function

    ''' <summary>
    ''' Builds one list item into HeaderGrid. HeaderGrid has a star row for content and a 1-pixel
    ''' row for the separator. Child 0 is thumbGrid, whose text blocks are children 0, 1 and 2
    ''' (number, title, date), and child 1 is the separator grid. NumberOnThumbnail, Drop and
    ''' ThumbnailsImageChangeDI find elements by these child positions, so reordering the
    ''' Children.Add calls breaks them.
    ''' </summary>
    Private Sub ThumbnailImageMake(ByRef HeaderGrid As Grid, ByVal nIndex As Integer)
        HeaderGrid = New Grid
        HeaderGrid.Margin = New Thickness(0)
        HeaderGrid.Height = 110

        Dim curWorkSheet As CWorkSheet = frmGr.GetWorkSheet(nIndex)
        Dim lineGrid As Grid
        Dim pageTxt As TextBlock
        Dim titleTxt As TextBlock
        Dim dateTxt As TextBlock

        AddColDefinitions(HeaderGrid, 1)
        HeaderGrid.RowDefinitions.Add(New System.Windows.Controls.RowDefinition() With {.Height = New System.Windows.GridLength(1, GridUnitType.Star)})
        HeaderGrid.RowDefinitions.Add(New System.Windows.Controls.RowDefinition() With {.Height = New System.Windows.GridLength(1, GridUnitType.Pixel)})
        HeaderGrid.Background = Brushes.Transparent


        Dim thumbGrid = New Grid
        AddRowDefinitions(thumbGrid, 3)
        ' The 2:1 column weights give the text two thirds of the width and the preview one third.
        thumbGrid.ColumnDefinitions.Add(New System.Windows.Controls.ColumnDefinition() With {.Width = New System.Windows.GridLength(2, GridUnitType.Star)})
        thumbGrid.ColumnDefinitions.Add(New System.Windows.Controls.ColumnDefinition() With {.Width = New System.Windows.GridLength(1, GridUnitType.Star)})
        HeaderGrid.Children.Add(thumbGrid)
        Grid.SetRow(thumbGrid, 0)
        Grid.SetColumn(thumbGrid, 0)
        Grid.SetColumnSpan(thumbGrid, 2)

        'page (no touch row)
        pageTxt = GetTextBlock(curWorkSheet, textBlockText.SheetNumber, HorizontalAlignment.Left, VerticalAlignment.Bottom)
        ' The page number is drawn larger and in a lighter grey than the default text colour set
        ' by GetTextBlock.
        pageTxt.Foreground = New SolidColorBrush(System.Windows.Media.Color.FromArgb(255, CType(128, Byte), CType(128, Byte), CType(128, Byte)))
        pageTxt.FontSize = 18
        pageTxt.Margin = New System.Windows.Thickness(20, 0, 0, 8)
        thumbGrid.Children.Add(pageTxt)
        Grid.SetRow(pageTxt, 0)
        Grid.SetColumn(pageTxt, 0)
        'title
        titleTxt = GetTextBlock(curWorkSheet, textBlockText.SheetTitle, HorizontalAlignment.Left, VerticalAlignment.Center)
        titleTxt.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(3))
        titleTxt.Foreground = New SolidColorBrush(System.Windows.Media.Color.FromArgb(255, CType(109, Byte), CType(109, Byte), CType(109, Byte)))
        titleTxt.FontWeight = FontWeights.Bold
        thumbGrid.Children.Add(titleTxt)
        Grid.SetRow(titleTxt, 1)
        Grid.SetColumn(titleTxt, 0)

        'date
        dateTxt = GetTextBlock(curWorkSheet, textBlockText.SheetDate, HorizontalAlignment.Left, VerticalAlignment.Top)
        thumbGrid.Children.Add(dateTxt)
        Grid.SetRow(dateTxt, 2)
        Grid.SetColumn(dateTxt, 0)

        'line
        lineGrid = New Grid
        lineGrid.Background = New SolidColorBrush(System.Windows.Media.Color.FromArgb(255, CType(201, Byte), CType(201, Byte), CType(201, Byte)))
        HeaderGrid.Children.Add(lineGrid)
        Grid.SetRow(lineGrid, 1)
        Grid.SetColumn(dateTxt, 0)
        Grid.SetColumnSpan(lineGrid, 2)

        'thumbnail
        Dim thumbImg As Image = GetThumbnailImgInit(92, curWorkSheet.workSheetId, nIndex)
        thumbImg.HorizontalAlignment = HorizontalAlignment.Center
        thumbImg.Margin = New Thickness(0, 0, 6, 0)
        thumbGrid.Children.Add(thumbImg)
        Grid.SetRow(thumbImg, 0)
        Grid.SetColumn(thumbImg, 1)
        Grid.SetRowSpan(thumbImg, 3)
        ' The microphone icon is added to HeaderGrid after the separator, so HeaderGrid's children
        ' 0 and 1 keep their positions.
        If curWorkSheet.sound Then
            'sound 
            Dim soundImg As New Image
            soundImg.Width = 10
            soundImg.Height = 20
            soundImg.Margin = New Thickness(8)
            soundImg.Source = New System.Windows.Media.Imaging.BitmapImage(New System.Uri("pack://application:,,,/Resources/ToolMenu/mic.png"))
            soundImg.HorizontalAlignment = HorizontalAlignment.Left
            soundImg.VerticalAlignment = VerticalAlignment.Bottom
            HeaderGrid.Children.Add(soundImg)
            Grid.SetRow(soundImg, 0)
            Grid.SetColumn(soundImg, 3)
        End If

    End Sub

    ''' <summary>
    ''' Appends items only for worksheets beyond the current item count, so repeated calls are
    ''' incremental. With 3 items and 5 sheets, only indexes 3 and 4 are built, and the existing
    ''' items are assumed to match the first sheets.
    ''' </summary>
    Public Sub ThumbnailsImageAdd()
        Dim workSheetCount As Integer = frmGr.GetWorkSheetCount

        Dim headTile As String = "Page "

        For i As Integer = ThumbnailsListView.Items.Count To workSheetCount - 1 Step 1

            Dim HeaderGrid As Grid = Nothing
            ThumbnailImageMake(HeaderGrid, i)
            ThumbnailsListView.Items.Add(HeaderGrid)

        Next

    End Sub

    ''' <summary>
    ''' Adds any missing items, then selects frmGr's current page, which also makes frmMDI show it,
    ''' all while the loading bar is displayed.
    ''' </summary>
    Public Sub NoteRefresh()
        frmMDI.LoadingProcessBarStart()
        ThumbnailsImageAdd()
        Dim nOffset As Integer
        nOffset = frmGr.GetOffSet
        SelectItem(nOffset)
        frmMDI.LoadingProcessBarEnd(False)
    End Sub

    ''' <summary>
    ''' Re-renders the previews of items nStart through nEnd - 1 (nEnd is exclusive). Passing
    ''' bMultiRefresh as True rewrites only each item's own text instead of renumbering to the end
    ''' every time. A forced collection runs after every item.
    ''' </summary>
    Public Sub ThumbnailsImageRefresh(ByVal nStart As Integer, ByVal nEnd As Integer)
        frmMDI.LoadingProcessBarStart()
        For i As Integer = nStart To nEnd - 1
            Dim Keep As Integer = GC.MaxGeneration
            ThumbnailsImageChange(i, False, True)
            GC.Collect(Keep, GCCollectionMode.Forced)
            GC.WaitForPendingFinalizers()
        Next
        Dim nOffset As Integer
        nOffset = frmGr.GetOffSet
        SelectItem(nOffset)
        frmMDI.LoadingProcessBarEnd(False)
    End Sub

    ''' <summary>
    ''' Worksheet nOffset must already exist in frmGr. The new item is inserted at that index, every
    ''' later item is renumbered because it has shifted, and the item is selected without calling
    ''' frmMDI.SetPage.
    ''' </summary>
    Public Sub AddThumbnail(ByVal nOffset As Integer)
        Dim HeaderGrid As Grid = Nothing
        ThumbnailImageMake(HeaderGrid, nOffset)
        ThumbnailsListView.Items.Insert(nOffset, HeaderGrid)
        SaveThumbnailsTitleChange(nOffset)
        SelectOnly(nOffset)
    End Sub

    ''' <summary>
    ''' If the list is empty, it builds all items and returns, ignoring the other arguments. For an
    ''' existing index, it re-renders the preview into the item's current Image. Any other index,
    ''' including -1, changes nothing. bMultiRefresh True rewrites only this item's text; otherwise
    ''' every item from nOffset to the end is renumbered. bSelect also shows the page through
    ''' SelectItem.
    ''' </summary>
    Public Sub ThumbnailsImageChange(ByVal nOffset As Integer, ByVal bSelect As Boolean, ByVal bMultiRefresh As Boolean)
        If ThumbnailsListView.Items.Count = 0 Then
            ThumbnailsImageAdd()
            Return
        End If

        If nOffset <> -1 And
            nOffset <= ThumbnailsListView.Items.Count - 1 Then
            Dim curWorkSheet As CWorkSheet = frmGr.GetWorkSheet(nOffset)
            If curWorkSheet Is Nothing Then Return
            If nOffset >= ThumbnailsListView.Items.Count Then
                Dim HeaderGrid As Grid = Nothing
                ThumbnailImageMake(HeaderGrid, nOffset)
                ThumbnailsListView.Items.Insert(nOffset, HeaderGrid)
            Else
                Dim sourceImg As Image = SearchContentChild(ThumbnailsListView.Items.Item(nOffset), GetType(Image))
                If sourceImg Is Nothing Then Return
                Dim bitmapImg As BitmapImage = MakeSourceImage(nOffset)
                ' The old source is detached before the new bitmap is assigned.
                If Not sourceImg.Source Is Nothing Then
                    sourceImg.Source = Nothing
                End If
                sourceImg.Source = bitmapImg
            End If

            If bMultiRefresh = True Then
                NumberOnThumbnail(nOffset)
            Else
                SaveThumbnailsTitleChange(nOffset)
            End If

            If bSelect Then
                SelectItem(nOffset)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Replaces item nOffset with a freshly built one and returns True. It returns False when the
    ''' list was empty (after building every item) or when the index is -1 or past the end. For a
    ''' placeholder from LoadingImageAdd, Children(1) is the grid holding the spinner, and it is
    ''' emptied before the item is dropped. The cached preview is removed first, so
    ''' ThumbnailImageMake renders a new one.
    ''' </summary>
    Public Function ThumbnailsImageChangeDI(ByVal nOffset As Integer, ByVal bSelect As Boolean) As Boolean
        ConsoleWriteLine("6221")
        If ThumbnailsListView.Items.Count = 0 Then
            ThumbnailsImageAdd()
            ConsoleWriteLine("DI ThumbnailListView Item count = 0")
            Return False
        End If

        If nOffset <> -1 Then
            If ThumbnailsListView.Items.Count > nOffset Then

                Dim tmpDirtyThumb As Grid = ThumbnailsListView.Items.Item(nOffset)
                Dim g As Object = tmpDirtyThumb.Children(1)
                If g.GetType.Equals(GetType(Grid)) Then
                    g.Children.Clear()
                End If
                ThumbnailsListView.Items.RemoveAt(nOffset)
                Dim HeaderGrid As Grid = Nothing
                ThumbnailImgList.Remove(frmGr.GetWorkSheetID(nOffset))
                ThumbnailImageMake(HeaderGrid, nOffset)
                ThumbnailsListView.Items.Insert(nOffset, HeaderGrid)
                Return True
            End If
        Else
            ConsoleWriteLine("DI Thumbnail nOffset = -1")
        End If

        Return False
    End Function

    ''' <summary>
    ''' Rewrites number, title and date for items nStart through the last worksheet.
    ''' NumberOnThumbnail ignores indexes past the end of the list, so it is safe to call while the
    ''' two counts differ.
    ''' </summary>
    Public Sub SaveThumbnailsTitleChange(ByVal nStart As Integer)
        If ThumbnailsListView.Items.Count = 0 Then Return
        Dim workSheetCount As Integer = frmGr.GetWorkSheetCount
        For i As Integer = nStart To workSheetCount - 1
            NumberOnThumbnail(i)
        Next
    End Sub

    ''' <summary>
    ''' Refreshes the three text blocks of an existing item by child position. This works for items
    ''' from both ThumbnailImageMake and LoadingImageAdd, since both put the number, title and date
    ''' blocks first in thumbGrid. The title is blanked only when it equals one specific localized
    ''' string. An empty date shows the current time but, unlike GetTextBlockText, is not stamped
    ''' back into the sheet.
    ''' </summary>
    Private Sub NumberOnThumbnail(ByVal nIndex As Integer)
        Dim curWorkSheet As CWorkSheet = frmGr.GetWorkSheet(nIndex)
        If nIndex > (ThumbnailsListView.Items.Count - 1) Then
            Return
        End If
        Dim _currentTxtBlock As TextBlock
        _currentTxtBlock = CType(CType(ThumbnailsListView.Items.Item(nIndex), Grid).Children(0), Grid).Children(0)
        _currentTxtBlock.Text = (nIndex + 1).ToString
        _currentTxtBlock = Nothing

        _currentTxtBlock = CType(CType(ThumbnailsListView.Items.Item(nIndex), Grid).Children(0), Grid).Children(1)
        _currentTxtBlock.Text = If(CBizCom.PSMGetString(1135).Equals(curWorkSheet.title), "", curWorkSheet.title)
        _currentTxtBlock = CType(CType(ThumbnailsListView.Items.Item(nIndex), Grid).Children(0), Grid).Children(2)
        If String.IsNullOrEmpty(curWorkSheet.szLastUpdateDate) Then
            _currentTxtBlock.Text = GetToday(String.Empty)
        Else
            Dim szDate As String = String.Empty
            Dim k As Integer = curWorkSheet.szLastUpdateDate.IndexOf("/")
            ' Same prefix trimming as in GetTextBlockText; it rewrites szLastUpdateDate on the
            ' worksheet itself.
            If k > 4 Then
                curWorkSheet.szLastUpdateDate = curWorkSheet.szLastUpdateDate.ToString.Substring(k - 4)
            End If
            szDate = curWorkSheet.szLastUpdateDate
            Try
                Dim tmpDate As DateTime = DateTime.Parse(szDate)
                If tmpDate.Date < DateTime.Now.Date Then
                    _currentTxtBlock.Text = GetDisplayDay(CDate(szDate))
                Else
                    _currentTxtBlock.Text = GetToday(szDate)
                End If
            Catch et As Exception
                _currentTxtBlock.Text = GetToday(String.Empty)

            End Try

        End If
    End Sub

    ''' <summary>
    ''' Tunnels before the control's Drop, which bubbles up afterwards, so the dragged indexes are
    ''' ready when Drop runs. In blocked modes it only marks completion. Otherwise a finished
    ''' previous drag clears the list, and then the index of each selected item is added once. The
    ''' list is sorted ascending before the selection is cleared.
    ''' </summary>
    Private Sub ThumbnailsListView_PreviewDrop(sender As Object, e As System.Windows.DragEventArgs) Handles ThumbnailsListView.PreviewDrop
        ConsoleWriteLine("ThumbnailsListView_PreviewDrop")
        If bImporting Or m_bStreamConnect Or m_bStartNetworking Or nCurrentNotePanel = Select_Collection.BroadCast Then
            bDropComplete = True
            Return
        End If

        If bDropComplete Then
            dragWorkSheetIndexes.Clear()
        End If

        For Each selectObj In ThumbnailsListView.SelectedItems
            Dim index As Integer = ThumbnailsListView.Items.IndexOf(selectObj)
            If Not dragWorkSheetIndexes.Contains(index) Then
                dragWorkSheetIndexes.Add(index)
            End If
        Next
        dragWorkSheetIndexes.Sort()
        ThumbnailsListView.UnselectAll()

        bDropComplete = True

    End Sub

    ''' <summary>
    ''' Each blocked mode leaves the event unhandled and resets the drag state. Dropped data must
    ''' use the custom format string below; it is either one item Grid or an indexable collection of
    ''' items. From it, the range of items whose numbers change is worked out, those numbers are
    ''' rewritten, and frmGr is asked to move the dragged sheets to dropIndex.
    ''' </summary>
    Private Sub ThumnailsListControl_Drop(sender As Object, e As System.Windows.DragEventArgs) Handles Me.Drop
        ConsoleWriteLine("ThumnailsListControl_Drop")

        If bImporting Then
            e.Handled = False
            dragWorkSheetIndexes.Clear()
            bDropComplete = False
            Return
        End If

        If m_bStreamConnect Or m_bStartNetworking Then
            e.Handled = False
            dragWorkSheetIndexes.Clear()
            bDropComplete = False
            Return
        End If

        If nCurrentNotePanel = Select_Collection.BroadCast Then
            e.Handled = False
            dragWorkSheetIndexes.Clear()
            bDropComplete = False
            Return
        End If
        ' With no captured indexes, returns without resetting bDropComplete.
        If dragWorkSheetIndexes.Count = 0 Then Return
        Dim dropIndex As Integer = -1
        Dim beginIndex As Integer = dragWorkSheetIndexes.Item(0)
        Dim endIndex As Integer = -1
        Dim dropData As Object = e.Data.GetData("Miralix.DragDropLib")
        If dropData Is Nothing Then
            dragWorkSheetIndexes.Clear()
            bDropComplete = False
            Return
        End If
        ' Single thumbnail: the target item is both the end of the range and the drop point.
        ' Suppose sheets 1 and 2 are dragged onto item 4 in a five-item list. The end becomes 5
        ' because the drop point lies inside the range, is clamped back to 4, and items 1 to 4 are
        ' renumbered "2" to "5".
        If (dropData.GetType Is GetType(Grid)) Then
            'a thumbnail control
            endIndex = ThumbnailsListView.Items.IndexOf(dropData)
            dropIndex = endIndex
        Else
            dropIndex = ThumbnailsListView.Items.IndexOf(dropData(0))

            ' A collection dropped at or after the first dragged index ends the range at its last
            ' element. Otherwise the range runs from the drop point to the last dragged index.
            If dropIndex >= beginIndex Then
                endIndex = ThumbnailsListView.Items.IndexOf(dropData(dropData.Count - 1))
            Else
                beginIndex = dropIndex
                endIndex = dragWorkSheetIndexes.Item(dragWorkSheetIndexes.Count - 1)
            End If
        End If

        ' After swapping a reversed range, the drop point becomes the new start. For example,
        ' sheet 5 dropped on item 2 gives start 2, end 5 and drop point 2.
        If beginIndex > endIndex Then
            Dim tmp As Integer = beginIndex
            beginIndex = endIndex
            endIndex = tmp
            dropIndex = beginIndex

        End If
        ' A drop point inside the range extends it by one, and the following check keeps the end
        ' on the last existing item.
        If dropIndex >= beginIndex And dropIndex <= endIndex Then
            endIndex = endIndex + 1
        End If

        If endIndex >= ThumbnailsListView.Items.Count Then
            endIndex = endIndex - 1
        End If

        ' Writes positional numbers (index + 1) into the items currently at these positions,
        ' before frmGr reorders the sheets.
        For item As Integer = beginIndex To endIndex
            Dim HeaderGrid As Grid = ThumbnailsListView.Items.Item(item)

            Dim _currentTxtBlock As TextBlock
            _currentTxtBlock = CType(HeaderGrid.Children(0), Grid).Children(0)
            _currentTxtBlock.Text = (item + 1).ToString

        Next
        ' Errors from reordering or selecting are only logged. The document is still marked
        ' modified and the drag state is reset.
        Try
            If dragWorkSheetIndexes.Count > 0 Then

                frmGr.ChangeWorksheetIndex(dropIndex, dragWorkSheetIndexes)
            End If
            SelectItem(dropIndex)

        Catch et As Exception
            ConsoleWriteLine(et.Message)
        End Try

        frmGr.m_bModified = True
        dragWorkSheetIndexes.Clear()
        bDropComplete = False
    End Sub

    ''' <summary>
    ''' Handles both mouse buttons. The early returns cover importing, a busy stream client and a
    ''' streaming user who is not the room creator; otherwise the handler only logs.
    ''' </summary>
    Private Sub ThumbnailsListView_SelectMouseLeftButtonDown(sender As Object, e As System.Windows.Input.MouseButtonEventArgs) Handles ThumbnailsListView.MouseRightButtonDown, ThumbnailsListView.MouseLeftButtonDown
        If bImporting Then
            Return
        End If
        If m_bStreamConnect Then
            If frmMDI.ClientState = IMG_CLIENT_BUSY Then
                Return
            End If
        End If

        If m_bStreamConnect Then
            If frmMDI.GetUserType <> EN_ROOMUSER_TYPE.enRoomCreator Then
                Return
            End If
        End If
        ConsoleWriteLine("ThumbnailsListView ThumbnailsListView_SelectMouseLeftButtonDown ")

    End Sub

    ''' <summary>
    ''' Same gating as the button-down handler for both buttons; past those checks nothing further
    ''' is done.
    ''' </summary>
    Private Sub ThumbnailsListView_SelectMouseLeftButtonUp(sender As Object, e As System.Windows.Input.MouseButtonEventArgs) Handles ThumbnailsListView.MouseRightButtonUp, ThumbnailsListView.MouseLeftButtonUp
        If bImporting Then
            Return
        End If

        If m_bStreamConnect Then
            If frmMDI.ClientState = IMG_CLIENT_BUSY Then
                Return
            End If
        End If

        If m_bStreamConnect Then
            If frmMDI.GetUserType <> EN_ROOMUSER_TYPE.enRoomCreator Then
                Return
            End If
        End If

        If ThumbnailsListView.SelectedIndex = -1 Then
            Return
        End If
    End Sub

    Private Sub ThumnailsListControl_KeyUp(sender As Object, e As System.Windows.Input.KeyEventArgs) Handles Me.KeyUp
        ConsoleWriteLine("ThumnailsListControl Key Press {0}", e.Key)
        ' Ctrl+A enables merging on the enclosing ViewPanelControl when not streaming and the list
        ' has at least two items. This requires the control to be hosted inside a
        ' ViewPanelControl.
        If My.Computer.Keyboard.CtrlKeyDown Then
            If (e.Key = Key.A) Then
                If m_bStreamConnect Then Return
                If ThumbnailsListView.Items.Count <= 1 Then Return
                CType(SearchContentParent(Me, GetType(ViewPanelControl)), ViewPanelControl).EnabledMerge = True
                bMergeEnabled = True

            End If

        ElseIf e.Key = Key.Delete Then
        End If
    End Sub

    ''' <summary>
    ''' Selection changes made while Shift or Ctrl is held are ignored, so building a
    ''' multi-selection does not switch pages. Only a single selected item drives SelectItem.
    ''' </summary>
    Private Sub ThumbnailsListView_SelectionChanged(sender As Object, e As System.Windows.Controls.SelectionChangedEventArgs) Handles ThumbnailsListView.SelectionChanged
        ConsoleWriteLine("ThumbnailsListView_SelectionChanged   ThumbnailsListView.SelectedItemIdex={0} ThumbnailsListView.SelectedCount={1}", ThumbnailsListView.SelectedIndex, ThumbnailsListView.SelectedItems.Count)

        If My.Computer.Keyboard.ShiftKeyDown Then
            Return
        ElseIf My.Computer.Keyboard.CtrlKeyDown Then
            Return
        End If

        If ThumbnailsListView.SelectedItems.Count = 0 Then Return
        If ThumbnailsListView.SelectedItems.Count = 1 Then
            SelectItem(ThumbnailsListView.SelectedIndex)
        End If

    End Sub

    ''' <summary>
    ''' Runs on the dispatcher: it closes the context menu and then blocks that thread for 100
    ''' milliseconds.
    ''' </summary>
    Private Sub EmptyDelegate()
        ViewContextMenu.IsOpen = False
        Thread.Sleep(100)
    End Sub

    Private Sub ContextMergeNote_Click(sender As Object, e As RoutedEventArgs) Handles ContextMergeNote.Click
        DoMergeNote()
    End Sub

    Private Sub ContextNewNote_Click(sender As Object, e As RoutedEventArgs) Handles ContextNewNote.Click
        frmMDI.AddNote()
    End Sub

    Private Sub ContextCopyNote_Click(sender As Object, e As RoutedEventArgs) Handles ContextCopyNote.Click
        DoCopyNote()
    End Sub

    Private Sub ContextCutNote_Click(sender As Object, e As RoutedEventArgs) Handles ContextCutNote.Click
        DoCutNote()
    End Sub

    Private Sub ContextPasteNote_Click(sender As Object, e As RoutedEventArgs) Handles ContextPasteNote.Click
        ' BeginInvoke only queues the close. DoPasteNote runs synchronously first, and the menu
        ' closes when the dispatcher next processes work at DataBind priority.
        ViewContextMenu.Dispatcher.BeginInvoke(System.Windows.Threading.DispatcherPriority.DataBind, New Action(AddressOf EmptyDelegate))
        DoPasteNote(False)
    End Sub

    Private Sub ContextDeleteNote_Click(sender As Object, e As RoutedEventArgs) Handles ContextDeleteNote.Click
        DoDeleteNote()
    End Sub

    Public Sub DoNewNote()
        frmMDI.AddNote()
    End Sub

    ''' <summary>
    ''' Gathers every figure of the selected sheets, in ascending page order, and moves BoardSave's
    ''' offset to the last sheet before PushBoardSave. The figures are added to the current drawings
    ''' of the worksheet that is then current. A thumbnail for BoardSave.OffSet is appended at the
    ''' end of the list, and the previews from the first to the last selected index, inclusive, are
    ''' re-rendered. The selected sheets themselves are not removed here.
    ''' </summary>
    Public Sub DoMergeNote()
        If Not ThumbnailsListView Is Nothing Then
            If ThumbnailsListView.SelectedItems.Count = 0 Then Return
        End If

        frmMDI.LoadingProcessBarStart()
        Dim sortSelectedList As New List(Of Integer)
        For Each selectionObj As Grid In ThumbnailsListView.SelectedItems
            sortSelectedList.Add(ThumbnailsListView.Items.IndexOf(selectionObj))
        Next
        sortSelectedList.Sort()
        Dim tmpFigBuf As New ArrayList
        For Each idx As Integer In sortSelectedList
            frmGr.GetWorkSheet(idx).GetAllFigure(tmpFigBuf)
        Next
        ' Cnt - 1 is the index of the last sheet.
        frmGr.BoardSave.SetOffSet(frmGr.BoardSave.Cnt - 1)
        frmGr.PushBoardSave()
        Dim tmpDrawing As CDrawings = frmGr.GetCurrentWorkSheet.GetCurrentDrawings
        For Each tmpFig As CFigure In tmpFigBuf
            tmpDrawing.FigBuf.Add(tmpFig)
        Next
        frmGr.DoTimeTravel(frmGr.BoardSave, True, True)

        Dim HeaderGrid As Grid = Nothing
        ThumbnailImageMake(HeaderGrid, frmGr.BoardSave.OffSet)
        ThumbnailsListView.Items.Add(HeaderGrid)
        ThumbnailsImageRefresh(sortSelectedList.Item(0), sortSelectedList.Item(sortSelectedList.Count - 1) + 1)
        frmMDI.SetStatus()

        SelectItem(frmGr.BoardSave.OffSet)

        If bOnenoteLogin Then
            frmGr.LoadOnenoteSendArrDB()
        End If
        frmMDI.LoadingProcessBarEnd(False)

        frmGr.m_bModified = True
        bMakeWorkLeftPageNum = False
        bMakeWorkRightPageNum = False
    End Sub

    ''' <summary>
    ''' In the broadcast panel, paste is always disabled. The state is mirrored to this menu entry,
    ''' to the MDI parent, and to bCutItem.
    ''' </summary>
    Private Sub PasteNoteEnabled(ByVal bEnable As Boolean)
        If bEnable And nCurrentNotePanel = Select_Collection.BroadCast Then
            bEnable = False
        End If
        ContextPasteNote.IsEnabled = bEnable
        frmMDI.PasteNoteEnabled(bEnable)
        bCutItem = bEnable
    End Sub

    ''' <summary>
    ''' bMove True buffers only frmGr's current sheet; otherwise each selected item's sheet is
    ''' buffered. RTB_LostFocus is called first whenever RTB exists, before any sheet is read. The
    ''' buffer ends up in descending page order.
    ''' </summary>
    Public Sub NoteCopyItem(ByVal bMove As Boolean)
        frmMDI.LoadingProcessBarStart()
        If Not frmGr.RTB Is Nothing Then
            frmGr.RTB_LostFocus(False)
        End If
        PasteNoteEnabled(True)
        ' PasteNoteEnabled(True) has just set bCutItem, so it is reset here to make the next paste
        ' read copyItem.
        bCutItem = False
        copyItem.Clear()
        cutItem.Clear()
        Dim tmpCopySheet As CWorkSheet
        If bMove Then
            tmpCopySheet = New CWorkSheet
            NoteCutItem_Assist(tmpCopySheet, copyItem, frmGr.GetOffSet)
        Else
            For Each selectionObj As Grid In ThumbnailsListView.SelectedItems
                tmpCopySheet = New CWorkSheet
                Dim selectionIndex As Integer = ThumbnailsListView.Items.IndexOf(selectionObj)

                NoteCutItem_Assist(tmpCopySheet, copyItem, selectionIndex)
            Next
        End If

        ' Descending order matters for pasting: NotePaste_Assist inserts every sheet at the same
        ' index. Copies of pages 2 and 5 sorted as 5 then 2 and pasted after index 7 end up as 2
        ' at index 8 and 5 at index 9.
        ReverseFromSortList(copyItem)
        frmMDI.LoadingProcessBarEnd(False)
    End Sub

    ''' <summary>
    ''' With nothing selected, it copies the current sheet, or does nothing when the preview cache
    ''' is empty. With a selection, it copies the selected sheets.
    ''' </summary>
    Private Sub NoteCopy()
        frmMDI.LoadingProcessBarStart()
        If ThumbnailsListView.SelectedIndex < 0 Then
            If ThumbnailImgList.Count = 0 Then
                frmMDI.LoadingProcessBarEnd(False)
                Return
            Else
                NoteCopyItem(True)
            End If
        Else
            NoteCopyItem(False)
        End If
        frmMDI.LoadingProcessBarEnd(False)
    End Sub

    ''' <summary>
    ''' Same choice as NoteCopy, but the chosen sheets are cut.
    ''' </summary>
    Private Sub NoteCut()
        frmMDI.LoadingProcessBarStart()
        If ThumbnailsListView.SelectedIndex < 0 Then
            If ThumbnailImgList.Count = 0 Then
                frmMDI.LoadingProcessBarEnd(False)
                Return
            Else
                NoteCutItem(True)
            End If
        Else
            NoteCutItem(False)
        End If
        frmMDI.LoadingProcessBarEnd(False)
    End Sub

    ''' <summary>
    ''' Buffers the sheets like NoteCopyItem and then deletes them through NoteDelete. An empty
    ''' selection with bMove False falls back to the current sheet. If no items remain afterwards,
    ''' items are rebuilt for whatever sheets frmGr still holds.
    ''' </summary>
    Public Sub NoteCutItem(ByVal bMove As Boolean)
        frmMDI.LoadingProcessBarStart()
        If Not frmGr.RTB Is Nothing Then
            frmGr.RTB_LostFocus(False)
        End If
        PasteNoteEnabled(True)
        cutItem.Clear()
        copyItem.Clear()

        Dim tmpCutSheet As CWorkSheet

        If bMove Then
            tmpCutSheet = New CWorkSheet
            NoteCutItem_Assist(tmpCutSheet, cutItem, frmGr.GetOffSet)
        Else

            If ThumbnailsListView.SelectedItems.Count > 0 Then
                For Each selectionObj As Grid In ThumbnailsListView.SelectedItems
                    'get index of selectionObj
                    Dim Index As Integer = ThumbnailsListView.Items.IndexOf(selectionObj)
                    tmpCutSheet = New CWorkSheet
                    NoteCutItem_Assist(tmpCutSheet, cutItem, Index)

                Next
            Else
                tmpCutSheet = New CWorkSheet
                NoteCutItem_Assist(tmpCutSheet, cutItem, frmGr.GetOffSet)
            End If

        End If

        ReverseFromSortList(cutItem)
        If NoteDelete() Then
            ' The buffer is descending, so its last entry holds the lowest deleted index, and
            ' renumbering starts there.
            SaveThumbnailsTitleChange(cutItem(cutItem.Count - 1).nPageIndex)
        End If

        If ThumbnailsListView.Items.Count = 0 Then
            ThumbnailsImageAdd()
        End If
        frmMDI.LoadingProcessBarEnd(False)
    End Sub

    ''' <summary>
    ''' Fills cutWorkSheet from sheet nIndex and records nIndex in nPageIndex, which
    ''' ReverseFromSortList and NoteDelete rely on.
    ''' </summary>
    Private Sub NoteCutItem_Assist(ByRef cutWorkSheet As CWorkSheet, ByRef tmpItem As List(Of CWorkSheet), ByVal nIndex As Integer)
        frmGr.GetWorkSheet(nIndex).CopyTo(cutWorkSheet)
        cutWorkSheet.nPageIndex = nIndex
        tmpItem.Add(cutWorkSheet)
    End Sub

    ''' <summary>
    ''' Pastes after the selected item, or after the last item when none is selected, so the new
    ''' sheets start at nOffset + 1 (0 for an empty list). A cut buffer disables paste afterwards,
    ''' so it can be pasted once; a copy buffer stays pasteable. bOffset True makes the last sheet
    ''' current before DoTimeTravel.
    ''' </summary>
    Private Function NotePaste(ByVal bOffset As Boolean) As Boolean
        frmMDI.LoadingProcessBarStart()
        Dim nOffset As Integer = ThumbnailsListView.SelectedIndex
        If nOffset < 0 Then
            If ThumbnailsListView.Items.Count = 0 Then
                nOffset = -1
            Else
                nOffset = ThumbnailsListView.Items.Count - 1
            End If
        End If

        If bCutItem Then
            PasteNoteEnabled(False)
            ' This early return leaves the loading bar started at the top of the method.
            If cutItem.Count <= 0 Then
                Return False
            Else
                NotePaste_Assist(cutItem, nOffset)
            End If
        Else
            PasteNoteEnabled(True)
            bCutItem = False
            If copyItem.Count <= 0 Then
                frmMDI.LoadingProcessBarEnd(False)
                Return False
            Else
                NotePaste_Assist(copyItem, nOffset)
            End If
        End If

        SaveThumbnailsTitleChange(nOffset + 1)
        ThumbnailsListView.SelectedIndex = nOffset + 1
        frmGr.m_bModified = True
        frmMDI.SetStatus()
        If bOffset Then
            frmGr.SetOffSet = frmGr.GetWorkSheetCount - 1
        End If
        frmGr.DoTimeTravel(frmGr.BoardSave, True, True)
        frmGr.m_bModified = True
        If bOnenoteLogin Then
            frmGr.LoadOnenoteSendArrDB()
        End If
        frmMDI.LoadingProcessBarEnd(False)
        Return True
    End Function

    ''' <summary>
    ''' Each buffered sheet is copied again into a new CWorkSheet, so the buffer can be pasted
    ''' repeatedly. The copy is inserted at nIndex + 1 in both frmGr and the list, keeping the two
    ''' aligned, and registered through InsertModifiedFile. When pasting a two-sheet cut after index
    ''' 3, the new sheets get nPageIndex 5 and then 4.
    ''' </summary>
    Private Sub NotePaste_Assist(ByVal tmpsheetList As List(Of CWorkSheet), ByVal nIndex As Integer)
        Dim nNewPageIdx As Integer = nIndex + cutItem.Count
        Dim HeaderGrid As Grid

        For Each sheetCutItem As CWorkSheet In tmpsheetList.ToArray
            Dim newSheet As New CWorkSheet
            sheetCutItem.CopyTo(newSheet)
            newSheet.nPageIndex = nNewPageIdx
            nNewPageIdx = nNewPageIdx - 1
            frmGr.Insert(nIndex + 1, newSheet)
            frmGr.InsertModifiedFile(newSheet, frmGr.m_szOPenFileName)
            HeaderGrid = Nothing

            ThumbnailImageMake(HeaderGrid, nIndex + 1)
            ThumbnailsListView.Items.Insert(nIndex + 1, HeaderGrid)
        Next

    End Sub

    ''' <summary>
    ''' Deletes the cut sheets by their recorded nPageIndex, in the buffer's descending order, so no
    ''' deletion shifts an index still to be used. Cutting 5 and 2 deletes 5 first, and 2 is still
    ''' correct. Ends by renumbering and selecting the lowest deleted index, which now holds the
    ''' following page. Returns False when nothing was cut.
    ''' </summary>
    Private Function NoteDelete() As Boolean
        If cutItem.Count = 0 Then Return False
        If Not frmGr.RTB Is Nothing Then
            frmGr.RTB_LostFocus(False)
        End If
        Dim nIndex As Integer = 0
        For Each cutedItem As CWorkSheet In cutItem.ToArray
            nIndex = cutedItem.nPageIndex
            Dim nSheetID As String = frmGr.DeleteDataTable(nIndex)
            DeleteThumbnailImg(nSheetID, nIndex)
        Next
        SaveThumbnailsTitleChange(nIndex)
        ThumbnailsListView.SelectedIndex = nIndex
        frmGr.DoTimeTravel(frmGr.BoardSave, True, True)
        frmGr.m_bModified = True
        frmMDI.SetStatus()
        Return True
    End Function

    ''' <summary>
    ''' Asks for confirmation with a singular or plural message, and Cancel returns False. Selected
    ''' indexes are deleted from highest to lowest, and renumbering starts at the lowest. The
    ''' selection is clamped to the last remaining item: deleting 2 and 3 from four items selects 1.
    ''' </summary>
    Private Function NoteDeleteOnly() As Boolean
        If ThumbnailsListView.SelectedItems.Count <= 0 Then Return False
        Dim szAlter As String
        If ThumbnailsListView.SelectedItems.Count = 1 Then
            szAlter = CBizCom.PSMGetString(1423)
        Else
            szAlter = CBizCom.PSMGetString(1422)
        End If

        If CBizCom.PNFMsgBox(szAlter, MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel Then Return False
        Dim sortedList As New List(Of Integer)
        For Each selectObj As Grid In ThumbnailsListView.SelectedItems
            Dim selectExamIndex = ThumbnailsListView.Items.IndexOf(selectObj)
            sortedList.Add(selectExamIndex)
        Next
        If Not frmGr.RTB Is Nothing Then
            frmGr.RTB_LostFocus(False)
        End If

        sortedList.Sort()
        sortedList.Reverse()
        Dim nIndex As Integer = 0
        For Each Index As Integer In sortedList.ToArray
            nIndex = Index
            Dim nSheetID As String = frmGr.DeleteDataTable(Index)
            DeleteThumbnailImg(nSheetID, Index)
        Next

        SaveThumbnailsTitleChange(nIndex)
        If ThumbnailsListView.Items.Count <= nIndex Then
            nIndex = ThumbnailsListView.Items.Count - 1
        End If
        ThumbnailsListView.SelectedIndex = nIndex
        frmGr.DoTimeTravel(frmGr.BoardSave, True, True)
        frmGr.m_bModified = True
        frmMDI.SetStatus()
        Return True

    End Function

    ''' <summary>
    ''' Deletes one page without confirmation after a range check. Unlike the other delete paths, it
    ''' does not call DoTimeTravel or set m_bModified.
    ''' </summary>
    Public Function NoteDeleteByIdx(ByVal idx As Integer) As Boolean
        If ThumbnailsListView.Items.Count <= idx Or idx < 0 Then Return False
        Dim nIndex As Integer = 0
        nIndex = idx
        Dim nSheetID As String = frmGr.DeleteDataTable(idx)
        DeleteThumbnailImg(nSheetID, idx)
        SaveThumbnailsTitleChange(nIndex)
        If ThumbnailsListView.Items.Count <= nIndex Then
            nIndex = ThumbnailsListView.Items.Count - 1
        End If
        ThumbnailsListView.SelectedIndex = nIndex

        frmMDI.SetStatus()

        Return True

    End Function

    Public Sub DoCopyNote()
        NoteCopy()
    End Sub

    Public Sub DoCutNote()
        NoteCut()
    End Sub

    Public Sub DoPasteNote(ByVal bOffset As Boolean)
        NotePaste(bOffset)
    End Sub

    Public Sub DoDeleteNote()
        ' In the imported-document panel, selecting as many items as there are sheets hands
        ' deletion of the whole document to the book panel instead of deleting pages.
        If ThumbnailsListView.SelectedItems.Count = frmGr.BoardSave.Cnt And nCurrentNotePanel = Select_Collection.DI Then
            ConsoleWriteLine("Import. Just one page remains. should delete whole book.")
            Select Case nCurrentNotePanel
                Case Select_Collection.DI
                    frmMDI.BookPanelControl.ImportFileList.ContentsDeleteExternCall()

                Case Select_Collection.BroadCast
                    frmMDI.BookPanelControl.BroadCastList.ContentsDeleteExternCall()
            End Select
            Return
        End If
        NoteDeleteOnly()

        ' When the last page has gone, items are rebuilt for whatever sheets frmGr still reports.
        If ThumbnailsListView.Items.Count = 0 Then
            ThumbnailsImageAdd()
        End If

        bMakeWorkRightPageNum = False
        bMakeWorkLeftPageNum = False
    End Sub

    ''' <summary>
    ''' The list and the preview cache are cleared together, so a reused sheet id cannot bring back
    ''' an old preview.
    ''' </summary>
    Public Sub ThumbnailsListClear()
        ThumbnailsListView.Items.Clear()
        ThumbnailImgList.Clear()
    End Sub

    ''' <summary>
    ''' Removes a page everywhere at once: its cached preview, its list item when it exists, and the
    ''' worksheet in frmGr at the same index. In the imported-document panel, it also removes that
    ''' sheet's SQLite rows. Callers obtain the id from frmGr.DeleteDataTable(nIndex) before calling
    ''' this.
    ''' </summary>
    Public Sub DeleteThumbnailImg(ByVal sWorksheetID As String, ByVal nIndex As Integer)
        If ThumbnailImgList.ContainsKey(sWorksheetID) Then
            ThumbnailImgList.Remove(sWorksheetID)
        End If
        If ThumbnailsListView.Items.Count > nIndex Then
            RemoveAt(nIndex)
        End If
        frmGr.Delete(nIndex)
        If nCurrentNotePanel = Select_Collection.DI Then
            SqliteHelper.DeleteDIImportFileTableWithWorkSheet(sWorksheetID)
        End If
    End Sub

    Public Sub RemoveAt(ByVal nIndex As Integer)
        If nIndex <= ThumbnailsListView.Items.Count - 1 Then
            ThumbnailsListView.Items.RemoveAt(nIndex)
        End If
    End Sub

    ''' <summary>
    ''' Copies sound.wav from the copyId folder to the newId folder under DEFAULT_PATH\Sound, and
    ''' records the new path in SoundList. The target folder is created first, which does nothing if
    ''' it already exists. Nothing is copied when the source file is missing, and File.Copy without
    ''' overwrite throws if the target file already exists.
    ''' </summary>
    Public Sub CopySoundFile(ByVal copyId As String, ByVal newId As String)

        Dim SoundPath As String = String.Format("{0}\Sound\{1}\sound.wav", CBizCom.DEFAULT_PATH, copyId)

        Dim copySoundPath As String = String.Format("{0}\Sound\{1}\sound.wav", CBizCom.DEFAULT_PATH, newId)
        If IO.Directory.Exists(copySoundPath) = False Then
            IO.Directory.CreateDirectory(System.IO.Path.GetDirectoryName(copySoundPath))
        End If

        If System.IO.File.Exists(SoundPath) Then

            System.IO.File.Copy(SoundPath, copySoundPath)
            SoundList.Add(copySoundPath)

        End If
    End Sub

    ''' <summary>
    ''' Sorts ascending by nPageIndex and then reverses, giving descending order; for example 2, 5,
    ''' 3 becomes 5, 3, 2.
    ''' </summary>
    Public Sub ReverseFromSortList(ByRef targetItem As List(Of CWorkSheet))
        targetItem.Sort(Function(w1 As CWorkSheet, w2 As CWorkSheet) w1.nPageIndex.CompareTo(w2.nPageIndex))
        targetItem.Reverse()
    End Sub

    ''' <summary>
    ''' Always asks frmMDI to show page Index. Setting SelectedIndex raises SelectionChanged, which
    ''' calls back here; the second call finds the indexes equal and stops after its SetPage.
    ''' </summary>
    Public Sub SelectItem(ByVal Index As Integer)
        frmMDI.SetPage(Index)
        If ThumbnailsListView.SelectedIndex <> Index Then
            ThumbnailsListView.SelectedIndex = Index
        End If

    End Sub

    ''' <summary>
    ''' Changes only the selection. SelectionChanged still calls SelectItem when a single item ends
    ''' up selected with no modifier key held.
    ''' </summary>
    Public Sub SelectOnly(ByVal nIndex As Integer)
        ThumbnailsListView.SelectedIndex = nIndex
    End Sub

    ''' <summary>
    ''' bAllEnabled turns on every menu entry. Otherwise nUsrType 0, 1 and 2 disable every entry,
    ''' while 3 and any other value leave only Copy enabled.
    ''' </summary>
    Public Sub UIEnabled(ByVal bAllEnabled As Boolean, ByVal nUsrType As Integer)
        If bAllEnabled Then
            ContextNewNote.IsEnabled = True
            ContextDeleteNote.IsEnabled = True
            ContextCopyNote.IsEnabled = True
            ContextCutNote.IsEnabled = True
            ContextPasteNote.IsEnabled = True
            ContextMergeNote.IsEnabled = True
        Else
            Select Case nUsrType
                Case 0
                    ContextNewNote.IsEnabled = False
                    ContextDeleteNote.IsEnabled = False
                    ContextCopyNote.IsEnabled = False
                    ContextCutNote.IsEnabled = False
                    ContextPasteNote.IsEnabled = False
                    ContextMergeNote.IsEnabled = False
                Case 3
                    ContextNewNote.IsEnabled = False
                    ContextDeleteNote.IsEnabled = False
                    ContextCopyNote.IsEnabled = True
                    ContextCutNote.IsEnabled = False
                    ContextPasteNote.IsEnabled = False
                    ContextMergeNote.IsEnabled = False
                Case 1
                    ContextNewNote.IsEnabled = False
                    ContextDeleteNote.IsEnabled = False
                    ContextCopyNote.IsEnabled = False
                    ContextCutNote.IsEnabled = False
                    ContextPasteNote.IsEnabled = False
                    ContextMergeNote.IsEnabled = False
                Case 2
                    ContextNewNote.IsEnabled = False
                    ContextDeleteNote.IsEnabled = False
                    ContextCopyNote.IsEnabled = False
                    ContextCutNote.IsEnabled = False
                    ContextPasteNote.IsEnabled = False
                    ContextMergeNote.IsEnabled = False
                Case Else
                    ContextNewNote.IsEnabled = False
                    ContextDeleteNote.IsEnabled = False
                    ContextCopyNote.IsEnabled = True
                    ContextCutNote.IsEnabled = False
                    ContextPasteNote.IsEnabled = False
                    ContextMergeNote.IsEnabled = False
            End Select

        End If

    End Sub

    ''' <summary>
    ''' Direction 0 puts the shadow to the right, 2 pixels deep, with blur radius 5 at 30 percent
    ''' opacity.
    ''' </summary>
    Public Function MakeShadowEffect() As DropShadowEffect
        Dim tmpShadowEffect As New DropShadowEffect
        tmpShadowEffect.Color = Color.FromScRgb(60, 0, 0, 0)
        tmpShadowEffect.Direction = 0
        tmpShadowEffect.ShadowDepth = 2
        tmpShadowEffect.BlurRadius = 5
        tmpShadowEffect.Opacity = 0.3
        Return tmpShadowEffect
    End Function

    ''' <summary>
    ''' Appends a placeholder item at the end of the list, so callers must add placeholders in sheet
    ''' order. Its children are thumbGrid (0), the white preview frame holding the spinning loading
    ''' image (1) and the separator (2); ThumbnailsImageChangeDI empties child 1 when it swaps in
    ''' the real item. The frame is 92 wide with a height taken from the WORKAREA_RECT_CURRENT
    ''' aspect ratio, so a 1920 by 1080 area gives 51.75. FindResource throws if the LoadingSpinner
    ''' style is missing.
    ''' </summary>
    Public Sub LoadingImageAdd(ByVal nIndex As Integer)
        Dim curWorkSheet As CWorkSheet = frmGr.GetWorkSheet(nIndex)
        ConsoleWriteLine("LLL00000")
        Dim HeaderGrid As New Grid
        HeaderGrid.Margin = New Thickness(0)
        HeaderGrid.Height = 110

        ' Unlike ThumbnailImageMake, this layout uses three equal columns: text spans the first
        ' two and the frame sits in the third.
        AddColDefinitions(HeaderGrid, 3)
        HeaderGrid.RowDefinitions.Add(New System.Windows.Controls.RowDefinition() With {.Height = New System.Windows.GridLength(1, GridUnitType.Star)})
        HeaderGrid.RowDefinitions.Add(New System.Windows.Controls.RowDefinition() With {.Height = New System.Windows.GridLength(1, GridUnitType.Pixel)})

        ConsoleWriteLine("LLL00001")
        Dim thumbGrid = New Grid
        AddRowDefinitions(thumbGrid, 3)
        HeaderGrid.Children.Add(thumbGrid)
        Grid.SetRow(thumbGrid, 0)
        Grid.SetColumn(thumbGrid, 0)
        Grid.SetColumnSpan(thumbGrid, 2)
        ConsoleWriteLine("LLL00002")
        Dim imgGrid As New Grid
        imgGrid.Width = 92
        imgGrid.Height = 92 * WORKAREA_RECT_CURRENT.Height / WORKAREA_RECT_CURRENT.Width
        imgGrid.Margin = New Thickness(8)
        imgGrid.HorizontalAlignment = HorizontalAlignment.Center
        imgGrid.VerticalAlignment = VerticalAlignment.Center
        imgGrid.Background = Brushes.White
        imgGrid.Effect = MakeShadowEffect()
        HeaderGrid.Children.Add(imgGrid)
        Grid.SetRow(imgGrid, 0)
        Grid.SetColumn(imgGrid, 2)

        ConsoleWriteLine("LLL00003")
        Dim anImage As New Image()
        anImage.Name = "LoadingImg"
        anImage.Source = New System.Windows.Media.Imaging.BitmapImage(New System.Uri("pack://application:,,,/Resources/ThumbnailView/loading.png"))
        anImage.Height = 32
        anImage.Width = 32
        anImage.Style = FindResource("LoadingSpinner")
        anImage.Stretch = System.Windows.Media.Stretch.UniformToFill
        anImage.RenderTransformOrigin = New System.Windows.Point(0.5, 0.5)

        System.Windows.Media.RenderOptions.SetBitmapScalingMode(anImage, System.Windows.Media.BitmapScalingMode.Unspecified)
        System.Windows.Media.RenderOptions.SetEdgeMode(anImage, System.Windows.Media.EdgeMode.Unspecified)
        anImage.HorizontalAlignment = HorizontalAlignment.Center
        imgGrid.Children.Add(anImage)

        Dim pageTxt As TextBlock = GetTextBlock(curWorkSheet, textBlockText.SheetNumber, HorizontalAlignment.Left, VerticalAlignment.Bottom)
        pageTxt.FontSize = 18
        thumbGrid.Children.Add(pageTxt)
        Grid.SetRow(pageTxt, 0)

        ConsoleWriteLine("LLL00004")
        Dim titleTxt As TextBlock = GetTextBlock(curWorkSheet, textBlockText.SheetTitle, HorizontalAlignment.Left, VerticalAlignment.Center)
        titleTxt.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(3))
        titleTxt.Foreground = New SolidColorBrush(System.Windows.Media.Color.FromArgb(255, CType(109, Byte), CType(109, Byte), CType(109, Byte)))
        titleTxt.FontWeight = FontWeights.Bold
        thumbGrid.Children.Add(titleTxt)
        Grid.SetRow(titleTxt, 1)

        ConsoleWriteLine("LLL00005")
        Dim dateTxt As TextBlock = GetTextBlock(curWorkSheet, textBlockText.SheetDate, HorizontalAlignment.Left, VerticalAlignment.Top)
        thumbGrid.Children.Add(dateTxt)
        Grid.SetRow(dateTxt, 2)

        ConsoleWriteLine("LLL00006")
        Dim lineGrid As New Grid
        lineGrid.Background = New SolidColorBrush(System.Windows.Media.Color.FromArgb(255, CType(221, Byte), CType(221, Byte), CType(221, Byte)))
        HeaderGrid.Children.Add(lineGrid)
        Grid.SetRow(lineGrid, 1)
        Grid.SetColumn(dateTxt, 0)
        Grid.SetColumnSpan(lineGrid, 3)

        ConsoleWriteLine("LLL00007")

        ThumbnailsListView.Items.Add(HeaderGrid)

    End Sub

    ''' <summary>
    ''' Chooses which text GetTextBlockText produces. Each value also equals the thumbGrid row, and
    ''' the child index, where that block is placed.
    ''' </summary>
    Public Enum textBlockText
        SheetNumber = 0
        SheetTitle = 1
        SheetDate = 2
    End Enum

End Class
