' Manages the page collection BoardSave for digitizer imports, notebook files and broadcast
' copies, and lays out the drawing surface for zoom. Each import call appends one worksheet and
' records it in SQLite. Opening or copying a notebook replaces BoardSave with the board that
' DataModel_MintNote decodes, deletes the temporary extraction folders, rebuilds figures and
' resets the view through RefreshPreview and DoTimeTravel. Zoom sizes and places picMain and its
' shadow from m_MainOrgSize and scaleState, then rescales live figures to the new size and
' redraws. A 100 ms timer ends the pen click state once the last click is more than a second old.
Imports BizCom

Partial Public Class frmGround
    Inherits System.Windows.Forms.Form
    Implements Microsoft.StylusInput.IStylusAsyncPlugin



    ''' <summary>
    ''' Appends one page for an imported file. PushBoardSync serializes these calls so concurrent
    ''' imports can't interleave their inserts into BoardSave.
    ''' </summary>
    Public Sub DIPushBoardSave(ByVal sImportFile As String)

        SyncLock PushBoardSync
            ' Pending window messages are pumped before the flag check, so handlers that clear
            ' bDIImportContinue get to run before it is read and no page is added.
            Application.DoEvents()
            If bDIImportContinue = False Then Return

            ' When the board already holds pages, the preview is refreshed and the current objects
            ' cleared before the new page is built from myInk and FigureL.
            If BoardSave.Cnt() > 0 Then
                RefreshPreview(False, False)
                AllClearObject()
            End If

            Dim drawing As CDrawings
            Dim imgold As Image = Nothing
            Dim filenew As String = String.Format("{0}\Gallery\Note\no_01.png", Application.StartupPath)

            ' The background is the gallery image no_01.png under the startup folder when that
            ' file exists. Otherwise it is a clone of picMain's current background, with its Tag
            ' copied.
            If System.IO.File.Exists(filenew) = True Then
                ' Read through the file API, which takes the \ path on every platform.
                imgold = New Bitmap(New System.IO.MemoryStream(System.IO.File.ReadAllBytes(filenew)))
                imgold.Tag = "no_01.png"
            Else
                imgold = CType(picMain.BackgroundImage.Clone, Image)
                If Not picMain.BackgroundImage.Tag Is Nothing Then
                    imgold.Tag = picMain.BackgroundImage.Tag
                End If
            End If

            drawing = Nothing
            ' Builds the page's drawings from the current ink, FigureL and the chosen background.
            drawing = New CDrawings(myInk.Ink, FigureL, imgold, 3.0F, False)

            imgold.Dispose()
            GC.Collect()

            Dim ws As New CWorkSheet
            ws.Add(drawing)
            ' Every imported page gets the calibration rectangle from GetSelectPaperSize, which is
            ' computed once per import run and cached after that.
            ws.calibrationRect = GetSelectPaperSize()

            ' Characters 0-3, 4-5, 6-7, 8-9, 10-11 and 12-13 of the file name become
            ' year/month/day hour:minute:second. A name shorter than 14 characters throws
            ' ArgumentOutOfRangeException here.
            ws.szLastUpdateDate = String.Format("{0}/{1}/{2} {3}:{4}:{5}", sImportFile.Substring(0, 4), sImportFile.Substring(4, 2), sImportFile.Substring(6, 2), sImportFile.Substring(8, 2), sImportFile.Substring(10, 2), sImportFile.Substring(12, 2))

            ' Inserting at Cnt() appends after the last page. DICurWorkSheetID then remembers the
            ' new page's id.
            BoardSave.Insert(BoardSave.Cnt(), ws)
            DICurWorkSheetID = ws.workSheetId
            ' The flag is checked again because DoEvents above may have let it change. Only a
            ' still-running import records the file in SQLite, keyed by today's yyyyMMdd, the file
            ' name, the page id and the book, and queues a thumbnail for the current offset.
            If bDIImportContinue = True Then
                SqliteHelper.InsertDIImportFile(Date.Now.ToString("yyyyMMdd"), sImportFile, ws.workSheetId, BoardSave.bookId, BoardSave.bookName)
                frmMDI.AddThumbnailLoading(BoardSave.OffSet)
            End If
            ConsoleWriteLine("68")
        End SyncLock
    End Sub

    ''' <summary>
    ''' Returns the calibration rectangle for imported pages. The first call while bFirstImport is
    ''' set computes it from nDIPaperSize, caches it in WORKAREA_RECT_CURRENT and clears the flag.
    ''' Later calls return the cached value, so a new nDIPaperSize takes effect only once
    ''' bFirstImport is set again.
    ''' </summary>
    Private Function GetSelectPaperSize() As System.Drawing.Rectangle
        Dim caliRect As Rectangle = Rectangle.Empty

        '이후 이그로운드에서 직접 계산하여 사이즈 값 유지
        If bFirstImport = True Then
            bFirstImport = False
            caliRect = GetWorkAreaRect(nDIPaperSize)
            WORKAREA_RECT_CURRENT = caliRect
        Else
            caliRect = WORKAREA_RECT_CURRENT
        End If

        Return caliRect

    End Function

    ''' <summary>
    ''' Writes the current board back to the file it was opened from, with the MDI loading bar shown
    ''' around the work.
    ''' </summary>
    Public Sub DI_SaveFile()
        frmMDI.LoadingProcessBarStart()
        defaultName = IO.Path.GetFileNameWithoutExtension(DIOpenFileFullPath)

        Dim objSave As Dictionary(Of String, Object)
        Dim dmData As DataModel_MintNote
        Dim szFilePath As String

        szFilePath = DIOpenFileFullPath
        dmData = New DataModel_MintNote(Me, BoardSave, picMain.Size, szFilePath)
        objSave = dmData.SaveDataBoard(True, False)
        ' DataModel_MintNote reports the target name in m_FileName. That path, not
        ' DIOpenFileFullPath, is what gets written and then compressed twice.
        szFilePath = dmData.m_FileName
        SaveObjectToFile(objSave, szFilePath, True)

        'zip 패키징
        '2. lol2 1차 압축
        CompressionZip(szFilePath, "info", BoardSave, Nothing, "")

        '3. lol2 2차 압축
        CompressionZip(szFilePath, "lol2", BoardSave, Nothing, "")

        ' The title uses the name captured before saving, which is the opened file's name and not
        ' m_FileName.
        frmMDI.SetTitleText(GetDisplayDIFileName(defaultName))
        frmMDI.LoadingProcessBarEnd(False)
    End Sub


    ''' <summary>
    ''' Opens a notebook for the digitizer view and returns False when SetFileInfo can't read it. A
    ''' bare name resolves to DEFAULT_PATH\Imports\&lt;name&gt;.lol2. Any argument containing
    ''' ".lol2" anywhere is taken as a full path as it stands.
    ''' </summary>
    Public Function DI_OpenFile(ByVal sNoteBook As String) As Boolean

        Dim sFilePreview As String = String.Empty

        If sNoteBook.Contains(".lol2") = False Then
            sNoteBook = String.Format("{0}\{1}\{2}.lol2", CBizCom.DEFAULT_PATH, "Imports", sNoteBook)
        End If
        DIOpenFileFullPath = sNoteBook
        ' SetFileInfo fills sFilePreview by reference. The folder holding that preview is deleted
        ' below, after SetPreviewImage has used it.
        Dim objOpen = SetFileInfo(sNoteBook, sFilePreview)
        If objOpen Is Nothing Then Return False


        Dim mDmn As New DataModel_MintNote(Me, objOpen, sFilePreview)
        BoardSave = mDmn.GetBoard()
        BoardSave.m_WorkAreaCur = picMain.ClientSize
        SetPreviewImage(sFilePreview)

        '임시 파일 삭제
        Try
            Dim stmp As String

            stmp = IO.Path.GetDirectoryName(sFilePreview)
            If IO.Directory.Exists(stmp) = True Then IO.Directory.Delete(stmp, True)

            stmp = String.Format("{0}\{1}\temp", CBizCom.DEFAULT_PATH, "Imports")
            If IO.Directory.Exists(stmp) = True Then IO.Directory.Delete(stmp, True)
        Catch ex As Exception

        End Try

        ' Ink becomes figures and the current page's figures are rebuilt before the view is reset,
        ' so the preview and thumbnails show the loaded content.
        AllBoardInkToFigure()
        BoardSave.GetCurrentDrawings.AllMakeFigure()

        ' A freshly opened file counts as unmodified.
        m_bModified = False

        frmMDI.SetTitleText(GetDisplayDIFileName(IO.Path.GetFileNameWithoutExtension(sNoteBook)))

        DoTimeTravel(BoardSave, True, True)
        RefreshPreview(True, True)

        Return True
    End Function

    ''' <summary>
    ''' Opens a broadcast notebook and returns False when it can't be read. With bChangeTitle, the
    ''' file is renamed after the book to &lt;same folder&gt;\&lt;bookName&gt;.lol2 and the source
    ''' file is deleted.
    ''' </summary>
    Public Function BroadCast_OpenFile(ByVal sNoteBook As String, ByVal bChangeTitle As Boolean, ByVal sUsrId As String) As Boolean

        Dim sFilePreview As String = String.Empty
        Dim objOpen = SetFileInfo(sNoteBook, sFilePreview)


        If objOpen Is Nothing Then Return False


        Dim szBookOrg As String = String.Empty

        '제목 변경 및 파일명 변경
        If bChangeTitle = True Then
            ' bookName is read from BoardSave before BoardSave is replaced below, so it comes from
            ' the board that was current when this was called.
            szBookOrg = BoardSave.bookName
            m_szOPenFileName = String.Format("{0}\{1}.lol2", IO.Path.GetDirectoryName(sNoteBook), szBookOrg)
            frmMDI.ChangeCurrentNoteTitle(szBookOrg, m_szOPenFileName)
            ' The source file is deleted only after SetFileInfo has already read it into objOpen.
            If IO.File.Exists(sNoteBook) Then IO.File.Delete(sNoteBook)
        Else
            szBookOrg = IO.Path.GetFileNameWithoutExtension(sNoteBook)
        End If

        ' Unlike the other open paths, this one passes sUsrId to the data model.
        Dim mDmn As New DataModel_MintNote(Me, objOpen, sFilePreview, sUsrId)
        BoardSave = mDmn.GetBoard()
        BoardSave.m_WorkAreaCur = picMain.ClientSize
        SetPreviewImage(sFilePreview)

        '임시 파일 삭제
        Try
            Dim stmp As String

            stmp = IO.Path.GetDirectoryName(sFilePreview)
            If IO.Directory.Exists(stmp) = True Then IO.Directory.Delete(stmp, True)

            ' Broadcast opens clean the BroadCasts temp folder instead of the Imports one.
            stmp = String.Format("{0}\{1}\temp", CBizCom.DEFAULT_PATH, "BroadCasts")
            If IO.Directory.Exists(stmp) = True Then IO.Directory.Delete(stmp, True)
        Catch ex As Exception

        End Try

        AllBoardInkToFigure()
        BoardSave.GetCurrentDrawings.AllMakeFigure()

        frmMDI.SetTitleText(szBookOrg)
        RefreshPreview(True, True)

        ' A renamed notebook is shown from its first page and marked modified. A plain open is
        ' left unmodified.
        If bChangeTitle = True Then
            BoardSave.SetOffSet(0)
            frmMDI.SelectThumbnail(0)
            m_bModified = True
        Else
            m_bModified = False
        End If

        DoTimeTravel(BoardSave, True, True)
        Return True
    End Function

    ''' <summary>
    ''' Builds a new book from chosen pages of the notebook at sTargetPath and makes it the current
    ''' board. nSelectedIndexes holds the zero-based indexes of the pages to keep. Any index outside
    ''' the page range matches nothing and is ignored.
    ''' </summary>
    Public Function BroadCast_CopyPage(ByVal sBookName As String, ByVal sTargetPath As String, ByVal nSelectedIndexes As List(Of Integer)) As Boolean

        Dim sFilePreview As String = String.Empty
        Dim objOpen = SetFileInfo(sTargetPath, sFilePreview)


        If objOpen Is Nothing Then Return False

        Dim mDmn As New DataModel_MintNote(Me, objOpen, sFilePreview)
        Dim redoBuf As CRedo = mDmn.GetBoard()
        redoBuf.m_WorkAreaCur = picMain.ClientSize

        '임시 파일 삭제
        Try
            Dim stmp As String

            stmp = IO.Path.GetDirectoryName(sFilePreview)
            If IO.Directory.Exists(stmp) = True Then IO.Directory.Delete(stmp, True)

            stmp = String.Format("{0}\{1}\temp", CBizCom.DEFAULT_PATH, "BroadCasts")
            If IO.Directory.Exists(stmp) = True Then IO.Directory.Delete(stmp, True)
        Catch ex As Exception

        End Try

        Dim delIndexes As New List(Of Integer)
        ' Every page, kept or not, gets a fresh random id. Any sound.wav stored under its old id
        ' is copied to a folder named by the new id, so the copy shares neither ids nor sound
        ' folders with the source.
        For i As Integer = 0 To redoBuf.Cnt - 1
            If nSelectedIndexes.Contains(i) = False Then
                delIndexes.Add(i)
            End If

            'worksheet id를 바꿔준다.
            Dim rID As Long = RandomID()
            'object tag안에 사운드 폴더 찾아서 파일도 이동되도록 하자
            Dim ws As CWorkSheet = redoBuf.GetWorkSheet(i)
            If ws.sound = True Then
                Dim wfilepath As String = String.Format("{0}\Sound\{1}\sound.wav", CBizCom.DEFAULT_PATH, ws.workSheetId.ToString)
                If System.IO.File.Exists(wfilepath) = True Then
                    Dim t_wfilepath As String = String.Format("{0}\Sound\{1}\sound.wav", CBizCom.DEFAULT_PATH, rID.ToString)
                    If IO.Directory.Exists(IO.Path.GetDirectoryName(t_wfilepath)) = False Then
                        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(t_wfilepath))
                    End If
                    System.IO.File.Copy(wfilepath, t_wfilepath, True)
                End If
            End If
            ws.workSheetId = rID
        Next

        ' Pages are deleted from the highest index down so the remaining indexes stay valid. With
        ' 5 pages and selection {1,3}, delIndexes becomes 4,2,0, and deleting in that order
        ' removes exactly pages 0, 2 and 4.
        delIndexes.Sort()
        delIndexes.Reverse()
        For i As Integer = 0 To delIndexes.Count - 1
            redoBuf.Delete(delIndexes(i))
        Next

        AllBoardInkToFigure()
        redoBuf.GetCurrentDrawings.AllMakeFigure()

        ' The trimmed buffer becomes the current board, with the given name and a new random book
        ' id, shown from page 0 and marked modified.
        BoardSave = redoBuf
        BoardSave.bookName = sBookName
        BoardSave.bookId = RandomID()
        RefreshPreview(True, True)

        BoardSave.SetOffSet(0)
        frmMDI.SelectThumbnail(0)
        m_bModified = True


        DoTimeTravel(BoardSave, True, True)
        Return True
    End Function

    Public Sub ObvanorReceiveHandle()
        SetReciveHandle(Me.Handle)
    End Sub
    ''' <summary>
    ''' The draw handle is registered together with the cached work-area rectangle.
    ''' </summary>
    Public Sub ObvanorDrawHandle()
        SetDrawHandle(picMain.Handle)
        SetCaliWorkArea(WORKAREA_RECT_CURRENT, False)
    End Sub

    ''' <summary>
    ''' Ends a mouse interaction that was left hanging, unless a pen stroke is running or model 4 is
    ''' in mode 91. The loop body runs at most once, because it ends with Exit Do, and not at all
    ''' when m_bRealMouseDrag is True. Inside, an active drag is finished through picMainDoMouseUp
    ''' at the last move point and the button-down flag is cleared.
    ''' </summary>
    Public Sub MouseFlagDisable()
        If bPenRunning = True Then Exit Sub
        If ObvanorModelCode = 4 And m_nMode = 91 Then Exit Sub
        Do Until m_bRealMouseDrag = True
            If m_bDrag = True Then
                picMainDoMouseUp(m_ptMouseMove, &H100000, 255, False)
            End If
            If m_bMouseDown = True Then
                m_bMouseDown = False
            End If
            UnVisibleEscapeDrawArea()
            Exit Do
        Loop
    End Sub

    ''' <summary>
    ''' Starts the 100 ms click timer. The Elapsed handler is attached only when the timer is
    ''' stopped, and PenClickTimerEnd detaches it, so calls to start and end are meant to pair.
    ''' </summary>
    Public Sub PenClickTimerStart()
        If m_ClickTime Is Nothing Then
            m_ClickTime = New Timers.Timer(100)
        End If
        If m_ClickTime.Enabled = False Then
            m_ClickTime.Start()
            AddHandler m_ClickTime.Elapsed, AddressOf ClickaliveTime_Elapsed
        End If
    End Sub

    ''' <summary>
    ''' Stops the timer, resets nPenClick and repaints picSub and, when it is shown, picEditLayer.
    ''' Does nothing if the timer was never created.
    ''' </summary>
    Public Sub PenClickTimerEnd()
        If m_ClickTime Is Nothing Then Return

        m_ClickTime.Stop()
        nPenClick = 0

        picSub.Invalidate()
        If picEditLayer.Visible Then
            picEditLayer.Invalidate()
        End If
        RemoveHandler m_ClickTime.Elapsed, AddressOf ClickaliveTime_Elapsed
    End Sub

    ''' <summary>
    ''' System.Timers.Timer raises this on a thread-pool thread unless a SynchronizingObject is set.
    ''' A tick 1.2 s after ClickrecvTime ends the click state; a tick at 0.9 s does nothing.
    ''' </summary>
    Public Sub ClickaliveTime_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs)
        Dim currDate As Date = e.SignalTime
        Dim procSpan As TimeSpan = currDate - ClickrecvTime
        Dim offSpan As TimeSpan = New TimeSpan(0, 0, 1)
        If procSpan > offSpan Then
            PenClickTimerEnd()
        End If
    End Sub

    Public Property HScrollPos() As Integer
        Get
            ' The thumb position of the form's own scrolling, in pixels.
            Return -AutoScrollPosition.X
        End Get
        Set(ByVal value As Integer)
            ' The setter moves only the native scroll bar thumb through SetScrollPos. It does not
            ' change AutoScrollPosition, which the getter reads.
            SetScrollPos(Me.Handle, SB_HORZ, value, True)
        End Set
    End Property
    Public Property VScrollPos() As Integer
        Get
            ' The thumb position of the form's own scrolling, in pixels.
            Return -AutoScrollPosition.Y
        End Get
        Set(ByVal value As Integer)
            SetScrollPos(Me.Handle, SB_VERT, value, True)
        End Set
    End Property

    Public Sub SetDefaultMode()
        SetPen()
    End Sub

    ''' <summary>
    ''' Reports whether a paste is possible. A stream user of type 17 whose stream is still locked
    ''' gets False, and so does the broadcast panel without a stream connection. Otherwise clipped
    ''' figures, pasteable ink, dragged list-view items or any of the clipboard formats listed below
    ''' make it True.
    ''' </summary>
    Public Function HasSelectClip() As Boolean
        If m_bStreamConnect = True AndAlso frmMDI.GetUserType = 17 And m_bStreamUnLock = False Then
            Return False
        End If


        If m_bStreamConnect = False Then
            If nCurrentNotePanel = Select_Collection.BroadCast Then
                Return False
            End If
        End If


        Dim blReturn As Boolean
        If Not m_ClipFig Is Nothing Then
            If m_ClipFig.Count > 0 Then
                blReturn = True
            Else
                blReturn = False
            End If
        End If

        If blReturn = False Then
            If myInk.Ink.CanPaste Then
                blReturn = True
            Else
                ' A null clipboard object is replaced by an empty DataObject, so the format checks
                ' below find nothing and return False.
                Dim IData As IDataObject = If(Clipboard.GetDataObject(), New DataObject())
                If IData.GetDataPresent(GetType(ListView.SelectedListViewItemCollection)) = True Then
                    blReturn = True
                ElseIf IData.GetDataPresent(DataFormats.Rtf) Then
                    blReturn = True
                ElseIf IData.GetDataPresent(DataFormats.Text) Then
                    blReturn = True
                ElseIf IData.GetDataPresent(DataFormats.Dib) Then
                    blReturn = True

                ElseIf IData.GetDataPresent(DataFormats.FileDrop) Then
                    blReturn = True
                ElseIf IData.GetDataPresent(DataFormats.Dif) Then
                    blReturn = True
                ElseIf IData.GetDataPresent(DataFormats.EnhancedMetafile) Then
                    blReturn = True
                ElseIf IData.GetDataPresent(DataFormats.MetafilePict) Then
                    blReturn = True
                ElseIf IData.GetDataPresent(DataFormats.OemText) Then
                    blReturn = True
                ElseIf IData.GetDataPresent(DataFormats.Palette) Then
                    blReturn = True
                ElseIf IData.GetDataPresent(DataFormats.PenData) Then
                    blReturn = True
                ElseIf IData.GetDataPresent(DataFormats.Riff) Then
                    blReturn = True
                ElseIf IData.GetDataPresent(DataFormats.Tiff) Then
                    blReturn = True
                ElseIf IData.GetDataPresent(DataFormats.UnicodeText) Then
                    blReturn = True
                Else
                    blReturn = False
                End If
            End If
        End If
        Return blReturn
    End Function


    ''' <summary>
    ''' Returns "current/total" with a one-based page number, so offset 2 of 5 pages gives "3/5".
    ''' With no board it returns an empty string.
    ''' </summary>
    Public Function GetPageInfo() As String
        If BoardSave Is Nothing Then
            GetPageInfo = ""
        Else
            GetPageInfo = CStr(BoardSave.OffSet + 1) & "/" & CStr(BoardSave.Cnt)
        End If

    End Function

    ''' <summary>
    ''' Steps the zoom by val positions in the table. scaleWidth(m_nZoomInx + 3) maps index -3..4 to
    ''' entries 0..7, so from index 1 a val of 1 gives index 2 and the rate scaleWidth(5). The call
    ''' is ignored while a connected stream has drawing status pending, unless m_bFirst is set.
    ''' </summary>
    Public Sub Zoom(ByVal val As Integer)
        Dim scRate As Double = 1.0
        ConsoleWriteLine("ZOOM  = !!!!!!!!!!!!!!!!!!" & val.ToString)
        If m_bStreamConnect = True AndAlso streamDrawStatusCnt > 0 And m_bFirst = False Then
            ConsoleWriteLine("GetSocketRecvStatus = TRUE !!!!!!!!!!!!!!!!!!")
            Exit Sub
        End If

        ' val is a relative step, and 0 resets to rate 1.0. A step past the ends of the
        ' scaleWidth table (index -3 to 4) returns without zooming.
        If m_nZoomInx + val > 4 Or m_nZoomInx + val < -3 Then
            Exit Sub
        End If
        If Not val = 0 Then
            m_nZoomInx += val
        End If

        ' Reaching index 0 by stepping uses rate 1.0, the same as a reset.
        If val = 0 Or m_nZoomInx = 0 Then
            scRate = 1.0
            m_nZoomInx = 0
        Else
            scRate = scaleWidth(m_nZoomInx + 3)
        End If

        Zoom(scRate, False)
        ' A step that brings the page back to 100% outside the zoom box puts the box back on 100%.
        If val <> 0 AndAlso m_nZoomInx = 0 Then RaiseEvent ScaleChanged()
        ConsoleWriteLine("Zoom~~~~")
    End Sub

    ''' <summary>
    ''' Applies an absolute zoom rate. picMain is sized to m_MainOrgSize times orgRate and placed
    ''' inside the ground panel according to scaleState, and the shadow panel is sized around it.
    ''' Then all live figures are rescaled and redrawn. Skipped when there is no board or a drag is
    ''' in progress.
    ''' </summary>
    Public Sub Zoom(ByVal orgRate As Double, ByVal bChangeCaliArea As Boolean)
        If BoardSave Is Nothing Then Exit Sub

        If m_bDrag = True Then
            ConsoleWriteLine("Zoom blocked. stream.......")
            Exit Sub
        End If

        ' Text editing is committed and the selection dropped before the rate changes, so neither
        ' stays at the old scale.
        If Not RTB Is Nothing Then
            RTB_LostFocus(True)
        End If
        SetFigUnSelect()
        m_dZoomRate = orgRate
        BoardSave.m_dZoomRate = m_dZoomRate

        ' Scrolling is reset to the origin first, so the picMain positions below are in unscrolled
        ' coordinates.
        Me.AutoScrollPosition = New System.Drawing.Point(0, 0)
        Me.SetAutoScrollMargin(0, 0)

        Dim zoomLeft As Integer = 0
        Dim zoomTop As Integer = 0
        Dim aryWidth As Integer = CInt(m_MainOrgSize.Width * orgRate)
        Dim aryHeight As Integer = CInt(m_MainOrgSize.Height * orgRate)
        Dim nGap As Integer = 60
        ' nMagnifierMargin is (10 + 60/2) * 2 = 80, so a page too large for the panel sits 40 px
        ' from the panel's left or top edge.
        Dim nMagnifierMargin As Integer = CInt(Math.Abs(10 + nGap / 2) * 2)

        Dim frmGroundSize As Size = frmMDI.GroundPanel.ClientSize
        Select Case scaleState
            Case ZoomState.NORMAL
                ' NORMAL centres the page when it fits. Panel width 1000 and page width 800 give
                ' zoomLeft 100. Vertical centring also needs room for the 80 px margin.
                If frmGroundSize.Width >= aryWidth Then
                    zoomLeft = Math.Abs((frmGroundSize.Width - aryWidth) / 2)
                Else
                    zoomLeft = nMagnifierMargin / 2
                End If
                If frmGroundSize.Height >= aryHeight + nMagnifierMargin Then
                    zoomTop = Math.Abs((frmGroundSize.Height - aryHeight) / 2)
                Else
                    zoomTop = nMagnifierMargin / 2
                End If
                Me.AutoScroll = True
            Case ZoomState.FITWIDTH
                ' FITWIDTH centres on both axes when the height fits. Otherwise the top offset
                ' copies the horizontal one.
                If frmGroundSize.Height >= aryHeight Then
                    zoomLeft = Math.Abs((frmGroundSize.Width - aryWidth) / 2)
                    zoomTop = Math.Abs((frmGroundSize.Height - aryHeight) / 2)
                Else
                    zoomLeft = Math.Abs((frmGroundSize.Width - aryWidth) / 2)
                    zoomTop = zoomLeft
                End If
                Me.AutoScroll = True
            Case ZoomState.FITPAGE
                Dim dFitPageRate As Double = 1
                ' The height is fitted first, to the panel height minus 20, keeping the aspect
                ' ratio. The width check then runs on the already reduced size and fits the width
                ' to the panel width minus 20.
                If frmGroundSize.Height <= aryHeight Then
                    ' A 1600x1200 page in a 1000x800 panel is first fitted to 1040x780, then to
                    ' 980x735, and placed at 10, 32 after integer rounding.
                    dFitPageRate = aryWidth / aryHeight

                    aryHeight = frmGroundSize.Height - 20
                    aryWidth = aryHeight * dFitPageRate
                End If
                If frmGroundSize.Width <= aryWidth Then
                    dFitPageRate = aryHeight / aryWidth

                    aryWidth = frmGroundSize.Width - 20
                    aryHeight = aryWidth * dFitPageRate
                End If

                zoomLeft = Math.Abs((frmGroundSize.Width - aryWidth) / 2)
                zoomTop = Math.Abs((frmGroundSize.Height - aryHeight) / 2)
                ' Scrolling is turned off because the page now fits inside the panel.
                Me.AutoScroll = False
        End Select

        '그림판 뷰영어
        picMain.Width = aryWidth
        picMain.Height = aryHeight
        picMain.Left = zoomLeft
        picMain.Top = zoomTop
        DrawAreaLeft = zoomLeft
        DrawAreaTop = zoomTop


        ' The shadow is 40*orgRate wider than the page and a smaller amount taller, centred on it.
        ' At rate 1, a 1200x900 page gives shadow_gap 40 and shadow_width 40*0.75 = 30. The shadow
        ' is then 1240x930, placed 20 px left of picMain and 15 px above it.
        Dim shadow_gap As Double = 40 * orgRate
        Dim shadow_width As Double = 1

        If aryWidth > aryHeight Then
            If orgRate > 1 Then
                shadow_width = shadow_gap * (aryHeight / aryWidth) * (1 / orgRate)
            Else
                shadow_width = shadow_gap * (aryHeight / aryWidth) * orgRate
            End If
        Else

            If orgRate > 1 Then
                shadow_width = shadow_gap * (aryWidth / aryHeight) * (1 / orgRate)
            Else
                shadow_width = shadow_gap * (aryWidth / aryHeight) * orgRate
            End If
        End If

        picShadows.Width = aryWidth + shadow_gap
        picShadows.Height = aryHeight + shadow_width
        picShadows.Left = zoomLeft - (shadow_gap / 2)
        picShadows.Top = zoomTop - (shadow_width / 2)

        ' The board's current and saved work areas both become the new picMain client size.
        ' RATIOPICMAIN keeps the rate for AutoScrollFixMargin.
        BoardSave.m_WorkAreaCur = picMain.ClientSize
        BoardSave.m_WorkAreaSave = BoardSave.m_WorkAreaCur
        RATIOPICMAIN = orgRate


        '재계산이 필요합니다.

        Dim chgSize As Size

        ' Live figures, every connected user's received figures and the group figure are all
        ' rescaled to the new picMain size.
        For Each cFig As CFigure In FigureL
            chgSize = cFig.m_WorkAreaOrg
            cFig.ZoomFigure(picMain.Size)
        Next

        If m_bStreamConnect = True Then
            For Each usrkey As String In m_RecvFigList.Keys
                For Each rFig As CFigure In m_RecvFigList(usrkey)
                    rFig.ZoomFigure(picMain.Size)
                Next
            Next
        End If

        If m_GroupFig.IsExistGroup() = True Then
            m_GroupFig.m_Fig.ZoomFigure(picMain.Size)
        End If

        ' RTBfg is rescaled, and RTB is committed again at its new size.
        If Not RTB Is Nothing Then
            RTBfg.ZoomFigure(picMain.Size)
            RTB_LostFocus(True)
        End If
        ' During an import the redraw, the recreation of the graphics object and the text-width
        ' update are all skipped.
        If bImporting = False Then
            If m_nMode = 71 Then
                ReDrawBitmap(True, True, False)
                picEditLayer.Invalidate()
            Else
                ReDrawBitmap(True, False, False)
            End If

            ' m_GrMain is disposed and recreated with anti-aliasing for the resized picMain.
            m_GrMain.Dispose()
            m_GrMain = picMain.CreateGraphics()
            m_GrMain.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

            If Me.AutoScroll = True Then
                AutoScrollResetMargin(zoomLeft, zoomTop)
            End If

            ' TEXTRANGE becomes the pixel width of one sample character in the default font. The
            ' log line below prints the value from before this update.
            Dim szTextSize As SizeF = GetMeasureString("닭", New Font(frmMDI.GetDefaultFontName, frmMDI.GetDefaultFontSize(), FontStyleByFontName(frmMDI.GetDefaultFontName()), GraphicsUnit.Pixel), 99999)
            ConsoleWriteLine("frmMDI.GetDefaultFontName={0} GetDefaultFontSize={1} TEXTRANGE={2}", _
                             frmMDI.GetDefaultFontName, _
                             frmMDI.GetDefaultFontSize, _
                             TEXTRANGE)
            TEXTRANGE = szTextSize.Width
        End If

        ' In mode 12 the eraser thickness is re-applied after the zoom change, and in modes 90-92
        ' the pen settings are.
        Select Case m_nMode
            Case 12
                Call SetEraserThick(m_nSubMode, True)
            Case 92, 91, 90
                Call SetConfigPen()
        End Select

    End Sub

    Public Sub AutoScrollResetMargin(ByVal pLeft As Integer, ByVal pTop As Integer)
        Dim sp As Drawing.Point = AutoScrollFixMargin(pLeft, pTop)
        Me.SetAutoScrollMargin(sp.X, sp.Y)
    End Sub

    ''' <summary>
    ''' Computes the extra scroll margin for each scaleState. In NORMAL above 100%, each overflowing
    ''' axis gets 10 px. At or below 100%, the margin is half of picMain's offset divided by the
    ''' rate, so Top 40 at rate 0.8 gives 25. FITWIDTH uses pTop minus 8/rate vertically, and
    ''' FITPAGE uses none.
    ''' </summary>
    Public Function AutoScrollFixMargin(ByVal pLeft As Integer, ByVal pTop As Integer) As System.Drawing.Point
        Dim nZoomX As Integer = 0
        Dim nZoomY As Integer = 0

        Select Case scaleState

            Case ZoomState.NORMAL
                If RATIOPICMAIN > 1 Then
                    If picMain.Height > Me.ClientRectangle.Height Then
                        nZoomY = 10
                    End If
                    If picMain.Width > Me.ClientRectangle.Width Then
                        nZoomX = 10
                    End If
                Else
                    If picMain.Height > Me.ClientRectangle.Height Then
                        nZoomY = picMain.Top / 2 / RATIOPICMAIN
                    End If
                    If picMain.Width > Me.ClientRectangle.Width Then
                        nZoomX = picMain.Left / 2 / RATIOPICMAIN
                    End If
                End If
            Case ZoomState.FITWIDTH
                nZoomX = 0
                nZoomY = pTop - (8 / RATIOPICMAIN)
            Case ZoomState.FITPAGE
                nZoomX = 0
                nZoomY = 0
        End Select

        Return New Point(nZoomX, nZoomY)

    End Function

    ''' <summary>
    ''' Rescales live figures and the current page's buffered figures to chgSize through
    ''' ZoomFigureWithCariArea. WorkAreaRatio is taken from the first live figure, or is 1 when
    ''' there are none.
    ''' </summary>
    Private Sub ReSizeEachFigureZoomRatio(ByVal chgSize As Size)
        For Each figure As CFigure In FigureL
            figure.ZoomFigureWithCariArea(chgSize, False)
        Next

        If FigureL.Count > 0 Then
            WorkAreaRatio = FigureL(0).m_WorkAreaRatio
        Else
            WorkAreaRatio = 1
        End If

        For Each figure As CFigure In BoardSave.GetCurrentDrawings().FigBuf
            figure.ZoomFigureWithCariArea(chgSize, False)
        Next
    End Sub

    ''' <summary>
    ''' Refits figures when the target height differs from the height of m_MainOrgSize; equal
    ''' heights change nothing. When shrinking, figures get the width for the original aspect ratio,
    ''' centred: 1200x900 to 1000x600 gives chgW 800 and blankW 100. When growing, live and buffered
    ''' figures get the full target width with no offset. Received figures still use the
    ''' aspect-fitted width, with blankW measured from the original width.
    ''' </summary>
    Private Sub ReSizeEachFigure(ByVal chgSize As Size)
        Dim dict As Dictionary(Of String, ArrayList) = BoardSave.GetCurrentDrawings().FigRecv
        Dim chgW, blankW As Double
        If m_MainOrgSize.Height > chgSize.Height Then
            '내려갈때
            chgW = chgSize.Height * (m_MainOrgSize.Width / m_MainOrgSize.Height)
            blankW = (chgSize.Width - chgW) / 2

            For Each figure As CFigure In FigureL
                ResizeFigurePoint(figure, chgW, chgSize, blankW, False)
            Next

            For Each figure As CFigure In BoardSave.GetCurrentDrawings().FigBuf
                ResizeFigurePoint(figure, chgW, chgSize, blankW, False)
            Next

            For Each rfig As Object In dict.Keys
                For Each figure As CFigure In dict(rfig)
                    ResizeFigurePoint(figure, chgW, chgSize, blankW, False)
                Next
            Next
        ElseIf m_MainOrgSize.Height < chgSize.Height Then
            '올라갈때

            chgW = chgSize.Height * (m_MainOrgSize.Width / m_MainOrgSize.Height)
            blankW = (m_MainOrgSize.Width - chgW) / 2
            For Each figure As CFigure In FigureL
                ResizeFigurePoint(figure, chgSize.Width, chgSize, 0, True)
            Next

            For Each figure As CFigure In BoardSave.GetCurrentDrawings().FigBuf
                ResizeFigurePoint(figure, chgSize.Width, chgSize, 0, True)
            Next

            For Each rfig As Object In dict.Keys
                For Each figure As CFigure In dict(rfig)
                    ResizeFigurePoint(figure, chgW, chgSize, blankW, False)
                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' Stores a calibration rectangle on the current worksheet.
    ''' </summary>
    Public Sub SetCaliWorkSheet(ByVal caliRect As System.Drawing.Rectangle)
        Dim ws As CWorkSheet
        ws = GetCurrentWorkSheet()
        ws.calibrationRect = caliRect
    End Sub

    Public Sub SetCaliWorkSheet(ByVal nLeft As Integer, ByVal nTop As Integer, ByVal nRight As Integer, ByVal nBottom As Integer)
        ' Edge coordinates become a Rectangle, so left 10, top 20, right 110 and bottom 70 give
        ' width 100 and height 50.
        Dim caliRect As New Rectangle(nLeft, nTop, (nRight - nLeft), (nBottom - nTop))
        SetCaliWorkSheet(caliRect)
    End Sub

End Class
