' Brings pictures and office documents onto the drawing board, adds, duplicates and deletes pages,
' refreshes thumbnails and drives printing. The open dialogs pass a chosen file to an extension
' switch. Pictures go through the SetImage overloads, from file to Bitmap to a size that fits
' picMain to two corner points, and end as a paste-image figure built from m_Image. Office files
' go through SetOffice, which converts pages into a working folder and reads them back as images.
' Page operations all work on BoardSave.OffSet as the current page, and printing reads worksheet
' orientation through m_nPrintIndex.
Imports adv
Imports System.Runtime.InteropServices
Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports System.IO
Imports BizCom
Imports OfficeMan
Imports TalreLor
Imports Microsoft.Ink
Imports Microsoft.StylusInput.DataPreprocessors
Imports Microsoft.StylusInput.PluginData

Partial Public Class frmGround
    Inherits System.Windows.Forms.Form
    Implements Microsoft.StylusInput.IStylusAsyncPlugin

#Region "Office"

    ''' <summary>
    ''' Returns early when streaming and GetUserType is nonzero, or when neither image-printer
    ''' configuration folder exists, or when no program is linked to the extension (PDF gets its own
    ''' message). PPT and PPTX skip the orientation dialog and continue with orientation 0. For
    ''' every other type, cancelling the dialog or picking 0 ends the import.
    ''' </summary>
    Public Sub SetOffice(ByVal fileName As String, Optional ByVal ptCenter As Point = Nothing)
        If m_bStreamConnect AndAlso frmMDI.GetUserType Then
            Return
        End If
        Dim coip As New CImagePrinter(fileName)
        If Not IO.Directory.Exists(coip.GetZanConfigurationDir("Obvanor Image Printer (Color)")) AndAlso Not IO.Directory.Exists(coip.GetZanConfigurationDir("eBeam Image Printer (Color)")) Then
            CBizCom.PNFMsgBox(CBizCom.PSMGetString(1054))
            Return
        End If

        Dim fileExt As String = CUtil.GetFileExt(fileName)
        If Not CUtil.GetFileExeLink(fileExt) Then
            If fileExt.ToUpper() = "PDF" Then
                CBizCom.PNFMsgBox(CBizCom.PSMGetString(1049))
            Else
                CBizCom.PNFMsgBox(CBizCom.PSMGetString(1048))
            End If
            Return
        End If

        ' Taken before the import adds pages: with OffSet 2 this is 3, and the check further down
        ' moves to page 3 only when at least two pages exist from there (Cnt 5 gives 4 <= 4).
        Dim nIdx As Integer = BoardSave.OffSet + 1

        Dim nOrientation As Single
        Dim frmorientation As New frmOrientationPrint()
        If fileExt.ToUpper() = "PPT" Or fileExt.ToUpper() = "PPTX" Then
            nOrientation = 0
        Else
            If frmorientation.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                nOrientation = frmorientation.m_nOrientation
                'print by imageprinter virtual printer
                If nOrientation = 0 Then
                    Return
                End If
            Else
                Return
            End If
        End If

        ' The cursor and progress bar are restored in the Finally block, so a failed conversion
        ' still leaves the form usable.
        Dim prevCursor As System.Windows.Forms.Cursor = Me.Cursor
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        frmMDI.LoadingProcessBarStart()
        Try
        ' Only a user of type 0 inside a room connection clears the selection and locks the room
        ' before importing. The Finally block tests the same condition to send the matching
        ' unlock.
        If m_bStreamConnect = True AndAlso frmMDI.ClientState = eNetNoteStateCollections.STATE_ON_ROOM_CONNECTION AndAlso frmMDI.GetUserType = 0 Then
            SetFigUnSelect()
            EditOriginalFiguresRect = Nothing
            EditOriginalFiguresAngel = 0
            frmMDI.SendLockOrUnLock(True, CByte(0))
        End If

        ' COfficeMan converts the document using the chosen orientation, and its wDir is handed to
        ' SetImageEachPageFromWkDir to turn the pages into board content.
        Dim coc As New COfficeMan(fileName)
        coc.m_nOrientation = nOrientation
        frmMDI.LoadProcessUpdate(CBizCom.PSMGetString(1243))
        coc.OpenOffice()
        Me.SetImageEachPageFromWkDir(coc.wDir, nOrientation)

        Me.RefreshPreview(True, True)

        If nIdx + 1 <= BoardSave.Cnt() - 1 Then
            Call SetPage(nIdx)
        End If
        DoTimeTravel(BoardSave, True, True)
        Finally
        If m_bStreamConnect = True AndAlso frmMDI.ClientState = eNetNoteStateCollections.STATE_ON_ROOM_CONNECTION AndAlso frmMDI.GetUserType = 0 Then
            frmMDI.SendLockOrUnLock(False)
        End If
        frmMDI.LoadingProcessBarEnd(False)
        Me.Cursor = prevCursor
        End Try
    End Sub

    ''' <summary>
    ''' Only jpg, bmp, gif and png files count, compared in lower case, so other files in the folder
    ''' are skipped. Background mode uses SetBKImage mode 4. Otherwise each image is boxed from
    ''' (0,0) to half the width of picMain, and its height then follows its aspect ratio: with
    ''' picMain 800 wide, a 1000x500 picture becomes 400x200.
    ''' </summary>
    Public Sub SetImageSinglePageFromWkDir(ByVal wDir As String, ByVal backFlag As Boolean)
        Dim fileName As String

        Dim files As String() = Directory.GetFiles(wDir)
        For Each fileName In files
            Dim imgExt As String = CUtil.GetFileExt(fileName).ToLower()
            If (Not imgExt = "jpg") AndAlso (Not imgExt = "bmp") AndAlso (Not imgExt = "gif") AndAlso (Not imgExt = "png") Then
                Continue For
            End If
            If backFlag Then
                SetBKImage(fileName, False, 4)
            Else
                SetImage(fileName, New Point(0, 0), New Point(picMain.Width / 2, picMain.Height), True)
            End If
        Next
        ' Repainted once after the loop rather than once per file.
        picMain.Invalidate()
    End Sub

#End Region

    ''' <summary>
    ''' Walks every frame of a multi-frame image along its first frame dimension and copies each
    ''' frame into its own Bitmap. With bEachPage, each frame is placed (as background mode 3 or
    ''' centred at native size) and AddCurScreen follows, so the next frame lands on the page it
    ''' adds. Without it, all frames share the current page, cascading 10 pixels per frame.
    ''' </summary>
    Public Sub SetTiffImageProcess(ByVal fileName As String, ByVal ptCenter As Point, ByVal backFlag As Boolean, ByVal bEachPage As Boolean)
        Dim img As Image = Nothing
        Try
            img = Image.FromFile(fileName)
            img.Tag = IO.Path.GetFileName(fileName)
            Dim g As System.Drawing.Imaging.FrameDimension = New System.Drawing.Imaging.FrameDimension(img.FrameDimensionsList(0)) ' Set the FrameDimension for gif-tiff file
            Dim nCount As Integer = img.GetFrameCount(g)
            Dim i As Integer
            Dim bmp As Bitmap
            If bEachPage Then
                For i = 0 To nCount - 1
                    img.SelectActiveFrame(g, i) ' Selecting current Active page
                    bmp = New Bitmap(img)
                    If img.Tag IsNot Nothing Then
                        bmp.Tag = img.Tag
                    End If
                    If backFlag Then
                        SetBKImage(bmp, True, 3)
                    Else
                        SetImage(bmp, New Point(ptCenter.X - bmp.Width / 2, ptCenter.Y - bmp.Height / 2), New Point(ptCenter.X + bmp.Width / 2, ptCenter.Y + bmp.Height / 2), False)
                    End If
                    Call AddCurScreen()
                Next
                img.Dispose()
            Else
                Dim ptNew As Point, ptOld As Point
                For i = 0 To nCount - 1
                    img.SelectActiveFrame(g, i) ' Selecting current Active page
                    bmp = New Bitmap(img)

                    ' Frame i shifts by 10*i on both axes: centre (400,300), a 200x100 frame and i
                    ' = 2 give corners (320,270) and (520,370).
                    ptOld.X = (ptCenter.X - bmp.Width / 2) + (i * 10)
                    ptOld.Y = (ptCenter.Y - bmp.Height / 2) + (i * 10)
                    ptNew.X = (ptCenter.X + bmp.Width / 2) + (i * 10)
                    ptNew.Y = (ptCenter.Y + bmp.Height / 2) + (i * 10)
                    SetImage(bmp, ptOld, ptNew, False)
                Next
                img.Dispose()
            End If
        Catch ex As Exception
            ' Any load or frame error ends the whole import with the exception text, and the
            ' Finally block still releases the source image.
            MsgBox(ex.Message)
        Finally
            If img IsNot Nothing Then img.Dispose()
        End Try
    End Sub

    '2013-02-07 add
    Public Sub SetImage(ByVal fileName As String, ByVal drawFlag As Boolean, ByVal idx As Integer)
        ' Centres on picMain shifted by idx on both axes, so successive calls with growing idx fan
        ' the pictures out.
        SetImage(fileName, New Point(picMain.Width / 2 + idx, picMain.Height / 2 + idx), drawFlag)
    End Sub

    ''' <summary>
    ''' Unlike the corner-point file overload, this path passes the loaded bitmap through
    ''' LimitSizeImage before fitting it to picMain.
    ''' </summary>
    Public Sub SetImage(ByVal fileName As String, ByVal ptCenter As Point, ByVal drawFlag As Boolean)
        Module_Network.m_ImgUrl = fileName
        Dim img As Image = New Bitmap(fileName)
        img = CBizCom.LimitSizeImage(img)
        Call SetImage(img, ptCenter, drawFlag)
    End Sub

    '2013-02-07 add
    Public Sub SetImage(ByVal tImage As Image)
        ' Centred on picMain with drawFlag set.
        SetImage(tImage, New Point(picMain.Width / 2, picMain.Height / 2), True)
    End Sub

    ''' <summary>
    ''' The scaled size survives when either flag is set, that is for an image wider or taller
    ''' than picMain. With picMain 800x600, a 1000x1500 image becomes 400x600.
    ''' An image that fits inside picMain keeps its native size.
    ''' </summary>
    Public Sub SetImage(ByVal tImage As Image, ByVal ptCenter As Point, ByVal drawFlag As Boolean)
        Dim w As Integer = picMain.Width
        Dim h As Integer = picMain.Height
        Dim bProcWidth As Boolean = False
        Dim bProcHeight As Boolean = False
        If tImage.Width > picMain.Width Then
            bProcWidth = True
        End If
        If bProcWidth Then
            If tImage.Width < tImage.Height Then
                w = h * (tImage.Width / tImage.Height)
                bProcHeight = True
            Else
                h = w * (tImage.Height / tImage.Width)
            End If
        Else
            If tImage.Height > picMain.Height Then
                w = h * (tImage.Width / tImage.Height)
                bProcHeight = True
            End If
        End If
        If Not (bProcWidth Or bProcHeight) Then
            w = tImage.Width
            h = tImage.Height
        End If

        Dim ptNew As Point, ptOld As Point
        ' The halves are Double and are rounded back to Integer on assignment, so an odd width can
        ' shift a corner by one pixel.
        ptOld.X = ptCenter.X - w / 2
        ptOld.Y = ptCenter.Y - h / 2
        ptNew.X = ptCenter.X + w / 2
        ptNew.Y = ptCenter.Y + h / 2
        SetImage(tImage, ptOld, ptNew, drawFlag)
    End Sub

    Public Sub SetImage(ByVal fileName As String, ByVal ptOld As Point, ByVal ptNew As Point, ByVal drawFlag As Boolean)
        ' Loads the file at full size, without LimitSizeImage, and keeps the caller's corners.
        Dim img As Image = New Bitmap(fileName)
        SetImage(img, ptOld, ptNew, drawFlag)
    End Sub

    ''' <summary>
    ''' Takes ownership of tImage: it is copied into m_Image and then disposed, so callers must not
    ''' use it afterwards. Any previous m_Image is disposed first.
    ''' </summary>
    Public Sub SetImage(ByVal tImage As Image, ByVal ptOld As Point, ByVal ptNew As Point, ByVal drawFlag As Boolean)
        If m_Image IsNot Nothing Then
            m_Image.Dispose()
        End If

        m_Image = New Bitmap(tImage)
        tImage.Dispose()

        ' Only the width between the corners is kept, and the bottom edge is recomputed from the
        ' image's aspect ratio. Corners (0,0) and (400,600) with a 1000x500 image give a bottom of
        ' 200.
        ptNew.Y = (ptNew.X - ptOld.X) * (CDbl(m_Image.Height) / CDbl(m_Image.Width)) + ptOld.Y
        Dim bSaveImage As Boolean = False
        ' In a room connection the image is also written as a PNG with a fixed name under
        ' SAVEIMAGEPATH, and m_ImgUrl points at it while the paste command runs. A failed save is
        ' ignored but still marks the file for deletion.
        If m_bStreamConnect = True AndAlso frmMDI.ClientState = eNetNoteStateCollections.STATE_ON_ROOM_CONNECTION Then
            m_ImgUrl = String.Format("{0}\mint_capture_region.png", SAVEIMAGEPATH)
            Try
                m_Image.Save(m_ImgUrl, Imaging.ImageFormat.Png)
            Catch ex As Exception
            End Try
            bSaveImage = True
        End If

        ' When the paste command returns Nothing, m_Image is disposed here. Otherwise it stays
        ' alive.
        If Me.SetFigureList(eNoteCmd.CMD_PASTE_IMAGE, 0, ptOld, ptNew, drawFlag, True) Is Nothing Then
            m_Image.Dispose()
        End If

        If bSaveImage Then
            Try
                IO.File.Delete(m_ImgUrl)
            Catch ex As Exception
            End Try
        End If
        ' Cleared on every path so the next paste starts without a leftover path.
        m_ImgUrl = String.Empty
    End Sub

    Public Function OpenImage() As Boolean
        openFileDlg.FileName = ""
        Dim initDir As String = ""
        ' Starts in the folder of the last opened file, or in My Pictures (created if missing).
        ' OpenAllFile updates that folder after a successful pick.
        If String.IsNullOrEmpty(OldOpenImagePath) Then
            initDir = System.Environment.GetFolderPath(Environment.SpecialFolder.MyPictures)
            If Not IO.Directory.Exists(initDir) Then
                IO.Directory.CreateDirectory(initDir)
            End If
        Else
            initDir = OldOpenImagePath
        End If
        openFileDlg.InitialDirectory = initDir
        openFileDlg.DefaultExt = "jpg|gif|bmp|png|tif|tiff|"
        openFileDlg.Filter = "Image Format(*.jpg,*.gif,*.bmp,*.png,*.tif,*.tiff)|*.jpg;*.gif;*.bmp;*.png;*.tif;*.tiff|All Formats(*.jpg;*.gif;*.bmp;*.png;*.tif;*.tiff)|*.jpg;*.gif;*.bmp;*.png;*.tif;*.tiff"
        openFileDlg.AddExtension = True
        ' Returns False when the dialog is cancelled or the streaming lock blocks the open.
        If Not Me.OpenAllFile() Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Sets up the dialog for note files in CBizCom.DEFAULT_PATH, creating the folder first, and
    ''' then uses the same dispatch as OpenImage.
    ''' </summary>
    Public Function OpenAll() As Boolean
        Me.openFileDlg.FileName = ""
        Dim path As String = CBizCom.DEFAULT_PATH
        If Not Directory.Exists(path) Then
            Directory.CreateDirectory(path)
        End If
        Me.openFileDlg.InitialDirectory = path
        Me.openFileDlg.DefaultExt = "lol2"
        Me.openFileDlg.Filter = "Obvanor note Format (*.lol2, *.miralix)|*.lol2;*.miralix"

        Me.openFileDlg.AddExtension = True
        If Not Me.OpenAllFile() Then
            Return False
        End If
        Return True
    End Function

    Public Sub OpenFileDialogFunction()
        openFileDlg.Title = CBizCom.PSMGetString(1199)
        openFileDlg.FileName = ""
        openFileDlg.DefaultExt = "ppt|pptx|doc|docx|pdf|hwp|"
        openFileDlg.Filter = "JPEG Format(*.jpg)|*.jpg|PNG Format(*.png)|*.png|GIF Format(*.gif)|*.gif|BMP Format(*.bmp)|*.bmp|TIFF Format(*.tiff;*.tif)|*.tiff;*.tif|Power Point(*.ppt,*.pptx)|*.ppt;*.pptx|Word(*.doc,*.docx)|*.doc;*.docx|Pdf(*.pdf)|*.pdf|Hwp(*.hwp)|*.hwp|All Formats(*.jpg;*.png;*.gif;*.bmp;*.tiff;*.tif;*.ppt;*.pptx;*.doc;*.docx;*.pdf;*.hwp)|*.jpg;*.png;*.gif;*.bmp;*.tiff;*.tif;*.ppt;*.pptx;*.doc;*.docx;*.pdf"
        ' The filter index is 1-based, so 10 preselects the last entry, the combined list.
        openFileDlg.FilterIndex = 10
        openFileDlg.AddExtension = True

        If openFileDlg.ShowDialog() <> DialogResult.OK Then
            Exit Sub
        End If

        ' Tested after the dialog closes: in a TEACHER_STUDENT stream without m_bStreamUnLock, the
        ' picked file is dropped.
        If (m_bStreamConnect AndAlso frmMDI.GetUserType = PartnerType.TEACHER_STUDENT) AndAlso (Not m_bStreamUnLock) Then
            Exit Sub
        End If

        Dim fileName As String = openFileDlg.FileName


        ' Takes the text after the last dot in lower case. A name without a dot yields the whole
        ' name, which matches no branch.
        Dim ext As String = fileName.Substring(fileName.LastIndexOf(".") + 1).ToLower()
        ' Pictures switch to the edit tool, paste at the centre of picMain, redraw and take a
        ' snapshot. Office types, including hwp here, go through SetOffice. Any other extension
        ' does nothing.
        If ext = "jpg" OrElse _
           ext = "gif" OrElse _
           ext = "tif" OrElse _
           ext = "bmp" OrElse _
           ext = "png" OrElse _
           ext = "tiff" Then
            frmMDI.WorkPanelControl1.DrawToolBar.Select_Edit()
            Dim ptNew As Point = New Point(picMain.Width / 2, picMain.Height / 2)
            SetImage(fileName, ptNew, False)
            ReDrawBitmap(False, True)
            SnapShot(True)

        ElseIf ext = "xls" OrElse _
           ext = "xlsx" OrElse _
           ext = "ppt" OrElse _
           ext = "pptx" OrElse _
           ext = "doc" OrElse _
           ext = "docx" OrElse _
           ext = "pdf" OrElse _
           ext = "hwp" Then

            SetOffice(fileName)

            If bOnenoteLogin Then
                LoadOnenoteSendArrDB()
            End If
        End If

    End Sub


    ''' <summary>
    ''' Uses whatever title, filter and folder the caller set on openFileDlg. It returns True for
    ''' any accepted, unblocked pick, including the unsupported-type message path.
    ''' </summary>
    Public Function OpenAllFile() As Boolean
        If openFileDlg.ShowDialog() <> DialogResult.OK Then
            Return False
        End If

        If m_bStreamConnect AndAlso frmMDI.GetUserType = PartnerType.TEACHER_STUDENT AndAlso (Not m_bStreamUnLock) Then
            Return False
        End If

        Dim fileName As String = openFileDlg.FileName
        OldOpenImagePath = System.IO.Path.GetDirectoryName(openFileDlg.FileName)
        Dim ext As String = fileName.Substring(fileName.LastIndexOf(".") + 1).ToLower()

        '4.14 version
        If ext = "lol" OrElse _
           ext = "lol2" OrElse _
           ext = "miralix" Then
            ' The current notebook gets its save prompt and all pages are closed before a note
            ' file replaces them.
            CheckModifySave(True)
            Call CloseAllPage(False)
            ' Routing is a substring test on the full path, so files in subfolders of Imports or
            ' BroadCasts take those loaders too. Any other location goes to SetPNF.
            If fileName.Contains(String.Format("{0}\{1}", CBizCom.DEFAULT_PATH, "Imports")) Then

                DI_OpenFile(fileName)
            ElseIf fileName.Contains(String.Format("{0}\{1}", CBizCom.DEFAULT_PATH, "BroadCasts")) Then

                BroadCast_OpenFile(fileName, False, "")
            Else
                SetPNF(fileName)

            End If

        ElseIf ext = "jpg" OrElse _
           ext = "gif" OrElse _
           ext = "tif" OrElse _
           ext = "bmp" OrElse _
           ext = "png" OrElse _
           ext = "tiff" Then

            frmMDI.WorkPanelControl1.DrawToolBar.Select_Edit()
            Dim ptNew As Point = New Point(picMain.Width / 2, picMain.Height / 2)
            SetImage(fileName, ptNew, False)
            ReDrawBitmap(False, True)
            SnapShot(True)

        ElseIf ext = "xls" OrElse _
            ext = "xlsx" OrElse _
            ext = "ppt" OrElse _
            ext = "pptx" OrElse _
            ext = "doc" OrElse _
            ext = "docx" OrElse _
            ext = "pdf" Then
            SetOffice(fileName)
            If bOnenoteLogin = True Then
                LoadOnenoteSendArrDB()
            End If

        Else
            ' Reached by hwp and by any type not listed above.
            CBizCom.PNFMsgBox(CBizCom.PSMGetString(1039))
        End If

        openFileDlg.Dispose()
        Return True
    End Function

    ''' <summary>
    ''' Same load as the note branch of OpenAllFile, without the Imports or BroadCasts routing.
    ''' </summary>
    Public Sub OpenFile(ByVal fileName As String)
        CheckModifySave(True)
        CloseAllPage(False)
        SetPNF(fileName)
    End Sub

#Region "Page"

    ''' <summary>
    ''' Renders the current page at picMain size, encodes it as PNG in memory and builds a WPF
    ''' BitmapImage with the worksheet's calibration rectangle. That image is stored under the
    ''' worksheet id, and m_Bmp keeps the full bitmap.
    ''' </summary>
    Public Sub ChangeThumbnail()
        Dim nOld As Integer = GC.MaxGeneration
        Dim bmp As Bitmap
        Using gThumb As Graphics = picMain.CreateGraphics
            bmp = BoardSave.MakeScreenShot(BoardSave.OffSet, picMain.Width, picMain.Height, gThumb)
        End Using

        Dim ws As CWorkSheet = BoardSave.GetCurrentWorkSheet()
        Dim ReducedMem As MemoryStream = New MemoryStream()
        bmp.Save(ReducedMem, Imaging.ImageFormat.Png)
        ReducedMem.Seek(0, SeekOrigin.Begin)

        Dim bmi As System.Windows.Media.Imaging.BitmapImage = MakeBitmapImage(ReducedMem, ws.calibrationRect)
        ' The stream is released as soon as MakeBitmapImage returns.
        ReducedMem.Dispose()
        ReducedMem.Close()

        Me.m_Bmp = bmp

        ThumbnailImgList(ws.workSheetId) = bmi

        ' nOld holds GC.MaxGeneration, so this is a forced collection of all generations, followed
        ' by a wait for finalizers.
        GC.Collect(nOld, GCCollectionMode.Forced)
        GC.WaitForPendingFinalizers()
    End Sub

    ''' <summary>
    ''' Appends a page with refresh on and no background copy, then records it as the current left
    ''' or right drawing page.
    ''' </summary>
    Public Sub AddCurScreen()
        Call AddCurScreen(-1, True, False)
        SetDrawingPageByDevice()
    End Sub

    ''' <summary>
    ''' Sets exactly one of the left and right flags, storing the current offset in the matching
    ''' page number.
    ''' </summary>
    Public Sub SetDrawingPageByDevice()
        If bMakeWorkCurrentRight Then
            nWorkRightPageNum = BoardSave.OffSet
            bMakeWorkRightPageNum = True
            bMakeWorkLeftPageNum = False
        Else
            nWorkLeftPageNum = BoardSave.OffSet
            bMakeWorkRightPageNum = False
            bMakeWorkLeftPageNum = True
        End If
    End Sub

    ''' <summary>
    ''' Ink recognition and an open text box are finished first, so their content is settled before
    ''' PushBoardSave moves to the new page. nIndex and bBackgroundCopy are passed straight to
    ''' PushBoardSave.
    ''' </summary>
    Public Sub AddCurScreen(ByVal nIndex As Integer, ByVal bRefresh As Boolean, Optional ByVal bBackgroundCopy As Boolean = False)
        If m_bInkRec Then
            Me.SetInkRecog(False)
        End If

        If (Not RTB Is Nothing) Then
            Me.RTB_LostFocus(True)
        End If
        m_bModified = True
        frmMDI.EnabledMerge(False)

        RefreshPreview(False, True)
        Me.AllClearObject()

        If m_nMode = eMouseMode.EraserFig Or m_nMode = eMouseMode.Shakeness Then
            Me.picEditLayer.Invalidate()
        End If

        Me.PushBoardSave(nIndex, bBackgroundCopy, False)

        '================================================================
        If bPenConnect Then
            ' AndAlso binds tighter than OrElse: this holds when not streaming, or when streaming
            ' as user type 0. Then, if the work area matches the default, the new sheet's
            ' calibration and marker position are reset to the default area.
            If (m_bStreamConnect = True AndAlso frmMDI.GetUserType = 0 OrElse m_bStreamConnect = False) Then
                'Init Smart Position
                Dim ws As CWorkSheet = GetCurrentWorkSheet()
                'Init WorkArea
                Dim bIsWidthMatched As Boolean = WorkAreaComparableWithDefault(GetWorkAreaType(ws.calibrationRect), ws.smartMakerPosition, ws)
                If bIsWidthMatched Then
                    Dim wa As Rectangle = GetWorkAreaRect(GetDefaultWorkAreaType(False))
                    ws.calibrationRect = wa
                    ws.smartMakerPosition = SmartMakerStationPosition
                    SetCaliWorkAreaEachPage(GetCurrentWorkSheet, True, True)
                End If
            End If
        End If
        '================================================================
        Call ReDrawBitmap()
        m_bModified = True

        ' Called after the push so the thumbnail strip inserts at the new current offset.
        frmMDI.RefreshAddPreview(BoardSave.OffSet)

        frmMDI.Set_UndoRedoUI()
    End Sub

    Public Sub DuplicateScreen()
        If m_bInkRec Then
            Me.SetInkRecog(False)
        End If

        If (Not RTB Is Nothing) Then
            Me.RTB_LostFocus(True)
        End If
        frmMDI.EnabledMerge(False)

        RefreshPreview(False, True)
        Me.SetFigUnSelect()

        ' The calibration of the page being copied is read before the push and written onto the
        ' copy after it, so both pages share the same work area. Unlike AddCurScreen there is no
        ' pen work-area reset.
        Dim ws As CWorkSheet = GetCurrentWorkSheet()
        Dim rcCaliRect As Rectangle = ws.calibrationRect
        Dim nCaliSize As Integer = ws.calibrationSize

        ' Inserts right after the current page, with True requesting a copy of the current
        ' content.
        Me.PushBoardSave(BoardSave.OffSet + 1, True, False)

        ws = GetCurrentWorkSheet()
        ws.calibrationRect = rcCaliRect
        ws.calibrationSize = nCaliSize
        Call ReDrawBitmap()
        m_bModified = True

        frmMDI.RefreshAddPreview(BoardSave.OffSet)

        frmMDI.Set_UndoRedoUI()
    End Sub

    Public Sub DeleteCurScreen()
        Call DeleteCurScreen(True)
    End Sub

    ''' <summary>
    ''' Writes every worksheet as a PNG named ii, "_worksheet_" and the index, relative to the
    ''' working directory: ii 7 and sheet 0 give "7_worksheet_0.png".
    ''' </summary>
    Public Sub AllWorksheetImage(ByVal ii As Integer)
        Dim bmp As Bitmap
        Dim firstName As String
        For i As Integer = 0 To BoardSave.WorkSheets.Count - 1
            Using gPage As Graphics = picMain.CreateGraphics
                bmp = BoardSave.MakeScreenShot(i, picMain.Width, picMain.Height, gPage)
            End Using
            firstName = String.Format("{1}_worksheet_{0}.png", i, ii)
            bmp.Save(firstName, Imaging.ImageFormat.Png)
            bmp.Dispose()
        Next
    End Sub

    Public Sub DeleteCurScreen(ByVal bMsg As Boolean)
        If (Not RTB Is Nothing) Then
            Me.RTB_LostFocus(True)
        End If

        If m_bInkRec Then
            Me.SetInkRecog(False)
        End If
        frmMDI.EnabledMerge(False)
        ' The data table, thumbnail and, for the DI panel, the import rows found by worksheet id
        ' are all removed while OffSet still names the page being deleted. This must happen before
        ' BoardSave.Delete changes the pages.
        BoardSave.DeleteDataTable(BoardSave.OffSet)
        frmMDI.ThumbnailRemoveAt(BoardSave.OffSet)

        If nCurrentNotePanel = Select_Collection.DI Then
            ConsoleWriteLine("Select_Collection=" & nCurrentNotePanel.ToString)
            'sqlite 
            SqliteHelper.DeleteDIImportFileTableWithWorkSheet(BoardSave.GetWorkSheetID(BoardSave.OffSet))
        End If

        BoardSave.DeleteCache()
        BoardSave.Delete()
        ' History is skipped during an import.
        If Not bImporting Then
            DoTimeTravel(BoardSave, True, False)
            m_bModified = True
        End If

        RefreshPreview(False, True)
        frmMDI.Set_UndoRedoUI()

        ' Both flags are cleared, so no page stays marked as a left or right drawing page after a
        ' deletion.
        bMakeWorkLeftPageNum = False
        bMakeWorkRightPageNum = False
    End Sub
#End Region

    ''' <summary>
    ''' PrintPosition 버튼의 경우 Mouse Click 이벤트를 발생시키기 전 Dialog Close이벤트 후 Print Dialog가 실행됨.
    ''' </summary>
    Private Sub tb_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Handles the preview's print button by closing the preview with OK, so PrintPreview goes
        ' on to the print dialog instead of printing straight from the preview.
        If CType(sender, ToolStripButton).Name.ToLower().Equals("printtoolstripbutton") Then
            Me.PrintPreviewDlg.DialogResult = DialogResult.OK
            Me.PrintPreviewDlg.Close()
        End If
    End Sub

    Public Sub PrintPreview()
        If (Not RTB Is Nothing) Then
            Me.RTB_LostFocus(True)
        End If
        ' Reset so page-settings queries start from worksheet 0.
        m_nPrintIndex = 0
        PrintPreviewDlg.Document = PrintDoc
        PrintPreviewDlg.WindowState = FormWindowState.Maximized
        PrintPreviewDlg.StartPosition = FormStartPosition.Manual

        ' The print button is the first item of the dialog's toolstrip. Mono's dialog has a
        ' ToolBar instead, whose print button prints at once.
        Dim tsFocused As ToolStrip = PrintPreviewDlg.Controls.OfType(Of ToolStrip)().FirstOrDefault()
        If tsFocused IsNot Nothing Then
            Dim btnPrint As ToolStripButton = CType(tsFocused.Items(0), ToolStripButton)
            ' Removing before adding keeps a single handler when the preview is opened more than
            ' once.
            RemoveHandler btnPrint.MouseDown, AddressOf tb_ButtonClick
        AddHandler btnPrint.MouseDown, AddressOf tb_ButtonClick
            tsFocused.AutoSize = True
        End If
        Dim rcWorkMonitor As Rectangle = CBizCom.GetWorkingMonitorRect(Me.Handle)
        PrintPreviewDlg.Left = rcWorkMonitor.Left
        ' Only the default. QueryPageSettings sets orientation per worksheet.
        If picMain.Width > picMain.Height Then
            PrintDoc.DefaultPageSettings.Landscape = True
        Else
            PrintDoc.DefaultPageSettings.Landscape = False
        End If

        ' Mono's preview leaves its own page collector as the document's controller: the print
        ' that follows goes to the printer again.
        Dim printController As PrintController = PrintDoc.PrintController
        Dim result As DialogResult = PrintPreviewDlg.ShowDialog()
        PrintDoc.PrintController = printController
        ' m_bPrintStart records whether the preview led on to printing.
        If result = DialogResult.OK Then
            m_bPrintStart = True
            PrintScreen()
        Else
            m_bPrintStart = False
        End If
    End Sub

    Public Sub PrintScreen()
        Try
            ' m_bTouchRun blocks re-entry while the print dialog is open and is cleared on both
            ' the normal and the error path.
            If m_bTouchRun Then Exit Sub
            If (Not RTB Is Nothing) Then
                Me.RTB_LostFocus(True)
            End If
            m_bTouchRun = True

            m_nPrintIndex = 0
            PrintDlg.Document = PrintDoc
            ' Allows current-page and page-range printing but not selection. The index is reset
            ' again right before printing, since the preview may have moved it.
            PrintDlg.AllowCurrentPage = True
            PrintDlg.AllowSelection = False
            PrintDlg.AllowSomePages = True

            If PrintDlg.ShowDialog() = DialogResult.OK Then
                m_nPrintIndex = 0
                PrintDoc.Print()
            End If
            m_bTouchRun = False
        Catch ex As Exception
            MsgBox(ex.Message)
            m_bTouchRun = False
        End Try
    End Sub

    Private Sub PrintDoc_QueryPageSettings(ByVal sender As Object, ByVal e As System.Drawing.Printing.QueryPageSettingsEventArgs) Handles PrintDoc.QueryPageSettings
        ' m_nPrintIndex is read here, not advanced. Past the last worksheet the printer's settings
        ' are left unchanged.
        If BoardSave.WorkSheets.Count <= m_nPrintIndex Then
            Return
        End If

        Dim rcCalibrationRect As Rectangle = BoardSave.GetWorkSheet(m_nPrintIndex).calibrationRect
        ' A worksheet without calibration uses WORKAREA_RECT_DEFAULT. Wider than tall means
        ' landscape, so 1024x768 prints landscape and a square area prints portrait.
        If (rcCalibrationRect.Equals(Rectangle.Empty)) Then
            rcCalibrationRect = WORKAREA_RECT_DEFAULT
        End If

        If rcCalibrationRect.Width > rcCalibrationRect.Height Then
            e.PageSettings.Landscape = True
        Else
            e.PageSettings.Landscape = False
        End If
    End Sub

#Region "RichTextBox Process"

#End Region

End Class
