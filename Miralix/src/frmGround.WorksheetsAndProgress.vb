' Prints whiteboard worksheets, keeps the current page's work-area type in line with the connected
' device, switches drawing modes, and wraps the BoardSave notebook store that holds every
' worksheet. It also drives the shared progress dialog for Evernote and OneNote transfers, builds
' DI pages, strokes and eraser cuts from imported data, and runs the marker-erase and pen-sleep
' timers. Several methods share state. m_frmEvernoteLoading must be created by a Start call before
' the update calls reach it, DICurWorkSheetID must name a pushed DI page before strokes are added
' to it, and the timers are rebuilt after each Stop.
Imports System.Environment
Imports System.Threading
Imports System.IO
Imports TalreLor.JsonHelper
Imports TalreLor
Imports Microsoft.Ink
Imports System.Runtime.InteropServices
Imports System.Data.SQLite
Imports BizCom

Partial Public Class frmGround
    Inherits System.Windows.Forms.Form
    Implements Microsoft.StylusInput.IStylusAsyncPlugin

    ''' <summary>
    ''' These three fields carry print state across PrintPage calls: ec counts the pages already
    ''' printed in this job, ej holds the clamped first page of the range, and ek holds the sheet
    ''' count read at each page.
    ''' </summary>
    Private ec As Integer
    Private ej As Integer
    Private ek As Integer

    ''' <summary>
    ''' Handles one printed page per call and uses HasMorePages to ask for the next. The page index
    ''' is derived from the print range, the running page count and a step direction, so each call
    ''' prints one worksheet.
    ''' </summary>
    Private Sub PrintDoc_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDoc.PrintPage
        Dim targetHeight As Integer
        Dim targetWidth As Integer
        Dim addIdx As Integer = 1
        Dim iToPage As Integer = 0
        e.Graphics.PageUnit = GraphicsUnit.Display
        ' The caller sets m_bPrintStart before a job so the page counter restarts at zero. Without
        ' it, a new job would continue from the last job's count.
        If m_bPrintStart = True Then
            ec = 0
            m_bPrintStart = False
        End If
        e.PageSettings.Margins = New Drawing.Printing.Margins(0, 0, 0, 0)
        e.PageSettings.PrinterResolution.Kind = Drawing.Printing.PrinterResolutionKind.High
        ' The sheet count is read again on every page, so a sheet added or removed during printing
        ' changes the clamping limits.
        ek = BoardSave.Cnt
        addIdx = 1

        e.HasMorePages = True
        Dim nOffset As Integer
        ' CurrentPage prints only the sheet at the board offset, at its export size, and always
        ' ends the job after one page.
        If e.PageSettings.PrinterSettings.PrintRange = System.Drawing.Printing.PrintRange.CurrentPage Then
            nOffset = BoardSave.OffSet
            Dim calibrationRect As Rectangle = BoardSave.GetWorkSheet(nOffset).calibrationRect
            If calibrationRect.Equals(Rectangle.Empty) Then calibrationRect = Module_Canvas.WORKAREA_RECT_DEFAULT
            e.HasMorePages = False
            ' An empty calibration rectangle falls back to the default work area, so the export
            ' size is never derived from a zero size.
            Call GetExportImageSize(targetWidth, targetHeight, calibrationRect.Size)
            Dim img As Bitmap = Nothing
            Using gr As Graphics = picMain.CreateGraphics()
                img = BoardSave.MakeScreenShot(nOffset, targetWidth, targetHeight, gr)
            End Using
            Dim unit As System.Drawing.GraphicsUnit = System.Drawing.GraphicsUnit.Pixel
            Dim picRect As Rectangle = e.PageBounds
            e.PageSettings.Margins.Left = 0
            e.PageSettings.Margins.Top = 0
            e.PageSettings.Margins.Bottom = 0
            e.PageSettings.Margins.Right = 0

            e.Graphics.DrawImage(img, New Point(0, 0))
        Else
            ' The From and To pages are clamped into the range 1 to ek here. A bound that hits the
            ' last sheet ends the job early through HasMorePages = False.
            If e.PageSettings.PrinterSettings.PrintRange = Drawing.Printing.PrintRange.SomePages Then
                ej = e.PageSettings.PrinterSettings.FromPage
                iToPage = e.PageSettings.PrinterSettings.ToPage
                ' Reversed range such as From 4, To 2: the pages print backwards, and a zero To
                ' page becomes 1.
                If ej > iToPage Then
                    If iToPage = 0 Then
                        iToPage = 1
                    ElseIf (iToPage >= ek) Then
                        iToPage = ek
                        e.HasMorePages = False
                    End If
                    If (ej >= ek) Then
                        ej = ek
                    End If
                    ' A negative step makes the index count down from ej, so From 4, To 2 prints
                    ' sheets 4, 3 and 2.
                    addIdx = addIdx * -1

                ElseIf ej < iToPage Then
                    If (iToPage >= ek) Then iToPage = ek
                    If ej = 0 Then
                        ej = 1
                    ElseIf (ej >= ek) Then
                        ej = ek
                        e.HasMorePages = False
                    End If
                ElseIf ej = iToPage Then
                    If (iToPage >= ek) Then
                        iToPage = ek
                        ej = ek
                    ElseIf (iToPage = 0) Then
                        iToPage = 1
                        ej = 1
                    End If
                    e.HasMorePages = False
                End If
            End If

            ' The index is zero-based: ej minus one (never below zero), plus ec steps. For From 2,
            ' To 4, calls with ec 0, 1 and 2 give indexes 1, 2 and 3. With AllPages, ej is 0 and
            ' the index is simply ec.
            Dim index As Integer = If(ej - 1 < 0, 0, ej - 1) + ec * addIdx
            Dim calibrationRect As Rectangle = BoardSave.GetWorkSheet(index).calibrationRect
            If calibrationRect.Equals(Rectangle.Empty) Then calibrationRect = Module_Canvas.WORKAREA_RECT_DEFAULT
            ' The target is the full page, so the sheet is scaled to fill the page bounds.
            targetWidth = e.PageBounds.Width
            targetHeight = e.PageBounds.Height
            Dim img As Bitmap = Nothing
            Using gr As Graphics = picMain.CreateGraphics()
                img = BoardSave.MakeScreenShot(index, targetWidth, targetHeight, gr)
            End Using
            Dim picRect As Rectangle = e.PageBounds
            ' Because the target width equals the page width, the centring term is zero and only
            ' the hard-margin term remains. Without touch mode, xPos is -HardMarginX + HardMarginX
            ' = 0. In touch mode with a margin of 20, xPos is -20 - 10 = -30, which startX clamps
            ' to 0.
            Dim xPos As Integer = picRect.Width / 2 - targetWidth / 2 - e.PageSettings.HardMarginX + If(m_bTouchRun, -1 * e.PageSettings.HardMarginX / 2, e.PageSettings.HardMarginX)
            Dim yPos As Integer = picRect.Height / 2 - targetHeight / 2 - e.PageSettings.HardMarginY + If(m_bTouchRun, -1 * e.PageSettings.HardMarginY / 2, e.PageSettings.HardMarginY)
            Dim startX As Integer = If(xPos > 0, xPos, 0)
            Dim startY As Integer = If(yPos > 0, yPos, 0)

            Dim width As Integer = If(picRect.Width < targetWidth, picRect.Width, targetWidth)
            Dim height As Integer = If(picRect.Height < targetHeight, picRect.Height, targetHeight)
            Dim imagePos As Rectangle = New Rectangle(startX, startY, width, height)

            ' The whole image into imagePos; Mono's printer ignores the page unit when a source
            ' rectangle is given, and the page came out at 1.4 times its size.
            e.Graphics.DrawImage(img, imagePos)

            ' The limit is the number of further pages. AllPages with 3 sheets gives 2, so ec
            ' takes the values 0, 1 and 2. For From 4, To 2 the limit is (2-4)*-1 = 2. When ec
            ' reaches the limit, this is the last page.
            If ec < If(iToPage = 0, ek - 1, (iToPage - ej) * addIdx) Then  '어큘레이터 에서 쓰는 변수

                If e.HasMorePages = True Then
                    e.HasMorePages = True
                Else
                    ' A clamp above already ended the job, so the range is put back to AllPages
                    ' and the page fields are cleared for the next job.
                    e.PageSettings.PrinterSettings.PrintRange = Drawing.Printing.PrintRange.AllPages
                    iToPage = 0
                    ej = 0
                End If
                ec = ec + 1
            Else
                ' This is the last page of the range: the counter and page fields reset so the
                ' next job starts clean.
                e.HasMorePages = False
                ec = 0
                iToPage = 0
                ej = 0
                e.PageSettings.PrinterSettings.PrintRange = Drawing.Printing.PrintRange.AllPages
            End If

            ' After the final page, FromPage and ToPage are both reset to 1, so the next print
            ' dialog does not reuse the old range.
            If e.HasMorePages = False Then
                e.PageSettings.PrinterSettings.FromPage = 1
                e.PageSettings.PrinterSettings.ToPage = 1
            End If

        End If
        ' m_nPrintIndex advances on every page in both branches.
        m_nPrintIndex = m_nPrintIndex + 1

    End Sub

    ''' <summary>
    ''' Compares the current sheet's work-area type with the device default. When they differ, it
    ''' moves to a page that matches the device. How it does this depends on whether a broadcast
    ''' stream is connected and on whether the current page is empty.
    ''' </summary>
    Public Sub DoControlDevicePageType()
        Dim workAreaType As Integer

        Dim nowSheet As CWorkSheet = GetCurrentWorkSheet()
        If nowSheet Is Nothing Then Exit Sub
        Dim bDifferent As Boolean = False
        Dim defaultWorkAreaType As Integer = Module_Canvas.GetDefaultWorkAreaType(False)
        workAreaType = Module_Canvas.GetWorkAreaType(nowSheet.calibrationRect)
        ' When bDifferent is False, the current page already fits and only the drawing page is set
        ' by device.
        bDifferent = Module_Canvas.WorkAreaComparableWithDefault(workAreaType, nowSheet.smartMakerPosition, nowSheet)
        If bDifferent Then
            ' Nothing is done when there is no stream but the broadcast panel is selected.
            If m_bStreamConnect = False And nCurrentNotePanel = Select_Collection.BroadCast Then
            ElseIf m_bStreamConnect Then
                If frmMDI.GetUserType = USER_TYPE.BROADCAST Then
                    ' The broadcasting user locks clients and shows the loading bar only when
                    ' clients have joined and no acknowledgement is pending. Only then are figures
                    ' unselected before the new page is made.
                    If frmMDI.ClientState = CLIENT_STATE.NOTIFY_CLIENTS_JOINED And Not m_bStreamAckWait Then
                        frmMDI.LoadingProcessBarStart()
                        Me.SetFigUnSelect()

                        frmMDI.SendLockOrUnLock(True, CByte(0))
                    End If
                    ' The new page is added for the broadcasting user in every case. Joined
                    ' clients are then told to start a new page and are unlocked.
                    Me.AddCurScreen()
                    If frmMDI.ClientState = CLIENT_STATE.NOTIFY_CLIENTS_JOINED AndAlso frmMDI.GetUserType = USER_TYPE.BROADCAST Then
                        frmMDI.SendAction(START_NEW_PAGE, 0, DEFAULT_PAPER_TYPE, -1)
                        frmMDI.SendLockOrUnLock(False)
                        frmMDI.LoadingProcessBarEnd(False)
                    End If
                Else
                    ' Stream users who are not broadcasting only recheck the device against the
                    ' paper, and add no page.
                    frmMDI.CheckCurrentDeviceWithPaper(False)
                End If
            Else
                ' An empty current page is replaced rather than kept. A new screen is added, the
                ' empty page's thumbnail at OffSet-1 is deleted, and the page is resized by
                ' device.
                If GetCurrentFigureCount() = 0 Then
                    ' The title is saved first and written back onto whichever sheet is current
                    ' afterwards, so the replacement keeps the emptied page's title.
                    Dim tmp As String = GetCurrentWorkSheet().title
                    Me.AddCurScreen(-1, False, True)
                    frmMDI.ViewPanelControl1.ThumnailsListControl1.NoteDeleteByIdx(BoardSave.OffSet - 1)
                    SetDrawingPageByDevice()
                    GetCurrentWorkSheet().title = tmp
                    RefreshPreview(False, True)
                Else
                    Me.AddCurScreen()
                End If

            End If
        Else
            SetDrawingPageByDevice()
        End If
    End Sub


    ''' <summary>
    ''' This overload always passes False for bSetBtnImage.
    ''' </summary>
    Public Sub SetModeChange(ByVal nMode As Integer, ByVal nSubMode As Integer)
        SetModeChange(nMode, nSubMode, False)

    End Sub

    ''' <summary>
    ''' Switches the drawing mode. Leaving the old mode runs its clean-up first, such as dropping a
    ''' figure selection, stopping flash or committing text edits. The mode fields only change when
    ''' the sub mode differs.
    ''' </summary>
    Public Sub SetModeChange(ByVal nMode As Integer, ByVal nSubMode As Integer, ByVal bSetBtnImage As Boolean)
        MouseFlagDisable()
        picEditLayer.Visible = False
        picEditLayer.AllowDrop = False

        ' A stroke that is still being collected blocks the switch. The edit layer has already
        ' been hidden by then, but the modes and menus stay as they were.
        If Not myInk Is Nothing Then
            If myInk.CollectingInk Then Exit Sub
        End If

        ' The clean-up is chosen by the old main mode but runs only when the sub mode changes.
        ' Calling again with the same sub mode only resets the cursor and the menus.
        If m_nSubMode <> nSubMode Then
            m_nModeOld = m_nMode
            m_nSubModeOld = m_nSubMode

            'Exit Find Mode
            Select Case m_nModeOld
                ' For these modes the edit selection, its original rectangle and its angle are
                ' cleared, and the bitmap is redrawn, so no selection frame carries into the new
                ' mode.
                Case 13, 71, 96
                    m_bEditFigRedraw = False
                    Me.SetFigUnSelect()
                    EditOriginalFiguresRect = RectangleF.Empty
                    EditOriginalFiguresAngel = 0
                    ReDrawBitmap(True)
                    picMain.Invalidate()


                Case FORM_FLASH
                    SetFlash(False)

                Case WEBCAM
                    Me.Cursor = Cursors.Default

                ' An open text box is committed through its lost-focus handler before the mode
                ' changes.
                Case TEXTEDIT
                    If RTB Is Nothing Then
                    Else
                        RTB_LostFocus(True)
                    End If
            End Select

            m_nMode = nMode
            m_nSubMode = nSubMode

        End If
        If nMode = TEXTEDIT Then
            picMain.Cursor = Cursors.IBeam
        Else
            picMain.Cursor = Cursors.Default
        End If

        ' The edit menus are disabled on every call, including when the sub mode is unchanged.
        frmMainMenu.CutMenu.IsEnabled = False
        frmMainMenu.CopyMenu.IsEnabled = False
        frmMainMenu.PasteMenu.IsEnabled = False
        frmMainMenu.DeleteMenu.IsEnabled = False
        frmMainMenu.AllSelectMenu.IsEnabled = False

    End Sub

    ''' <summary>
    ''' Copies the book ID and the current worksheet ID, as strings, into the tag form.
    ''' </summary>
    Public Sub SetTagArray(ByRef _frmTag As frmTagName)


        Dim orgSheet As CWorkSheet = BoardSave.GetCurrentWorkSheet

        _frmTag.strBookID = BoardSave.bookId.ToString
        _frmTag.strWorkSheetID = orgSheet.workSheetId.ToString

    End Sub


    'BoardSave에서 노트 북에 관련된 처리
    'boardsave function

    '--------------------------------------------------------------------------------------
    Public ReadOnly Property GetBookId() As Long
        Get
            Return BoardSave.bookId
        End Get
    End Property

    Public WriteOnly Property SetOffSet() As Integer

        Set(ByVal Value As Integer)
            BoardSave.Offset = Value
        End Set

    End Property

    Public ReadOnly Property GetOffSet() As Integer
        Get
            Return BoardSave.OffSet
        End Get

    End Property

    Public ReadOnly Property GetWorkSheetCount() As Integer
        Get
            Return BoardSave.Cnt()
        End Get
    End Property

    Public Sub Insert(ByVal targetIdx As Integer, ByVal worksheet As CWorkSheet)
        BoardSave.Insert(targetIdx, worksheet)

    End Sub

    Public Sub Delete(ByVal idx As Integer)
        BoardSave.Delete(idx)

    End Sub

    Public Sub InsertModifiedFile(ByVal targetSheet As CWorkSheet, ByVal szOpen As String)
        BoardSave.InsertModifiedFile(targetSheet, szOpen)
    End Sub


    Public Function DeleteDataTable(ByVal nIndex As Integer) As String
        Return BoardSave.DeleteDataTable(nIndex)
    End Function

    Public Function GetWorkSheet(ByVal nOffset As Integer) As CWorkSheet
        Return BoardSave.GetWorkSheet(nOffset)
    End Function

    Public Function GetWorkSheetID(ByVal nOffset As Integer) As String
        Return BoardSave.GetWorkSheetID(nOffset)
    End Function

    Public Function GetWorkSheetWithID(ByVal nID As String) As Integer
        Return BoardSave.GetWorkSheetWithID(nID)
    End Function

    Public Function GetCurrentWorkSheet() As CWorkSheet
        Return BoardSave.GetCurrentWorkSheet
    End Function


    ''' <summary>
    ''' This assumes a current sheet exists. DoControlDevicePageType calls it only after checking
    ''' for one.
    ''' </summary>
    Public Function GetCurrentFigureCount() As Integer
        Dim bStrBg As CWorkSheet = BoardSave.GetCurrentWorkSheet
        Return bStrBg.GetFigureCount
    End Function


    ''' <summary>
    ''' A sheet ID that matches no sheet returns 4 rather than 0.
    ''' </summary>
    Public Function GetFigureCount(ByVal sID As String) As Integer
        ConsoleWriteLine("GetFigureCount Import Folder Idx={0} File Indx={1}", curDIFolderIndex, curDIFileIndex)

        Dim bStrBg As CWorkSheet = BoardSave.GetWorkSheet(sID)
        If bStrBg Is Nothing = False Then
            Return bStrBg.GetFigureCount()
        Else
            Return 4
        End If

    End Function


    Public Sub ChangeWorksheetIndex(ByVal nStart As Integer, ByVal changeIndexes As System.Collections.Generic.List(Of Integer))
        BoardSave.ChangeWorksheetIndex(nStart, changeIndexes)
    End Sub

    Public Function MakeScreenShot(ByVal idx As Integer, ByVal cWidth As Integer, ByVal cHeight As Integer, ByVal gr As Graphics) As Bitmap
        Return BoardSave.MakeScreenShot(idx, cWidth, cHeight, gr)
    End Function

    '---------------------------------------------------------------------------------------
    'boardsave function


    '파일 로딩 활성화 
    'Evernote file get
    Public Sub UpdateBookName(ByVal sBookName As String)
        m_frmEvernoteLoading.UpdateBookName(sBookName)


    End Sub

    Public Sub UpdateBookCount()
        m_frmEvernoteLoading.UpdateBookProgress()

    End Sub

    Public Sub ResetFileCount()
        m_frmEvernoteLoading.ResetValue()


    End Sub

    Public Sub UpdateFileCount(ByVal nCount As Integer, ByVal nPartial As Double)
        m_frmEvernoteLoading.UpdateFileCount(nCount, nPartial)


    End Sub

    Public Sub ProcessMaximumValue(ByVal nCount As Integer)
        m_frmEvernoteLoading.ResetValue()
        m_frmEvernoteLoading.ProcessMaximumValue(nCount)


    End Sub


    ''' <summary>
    ''' Prepares the loading dialog for a transfer: it sets the status text, sets the overall steps
    ''' to 6 and the book bar to maxValue, and places the user name.
    ''' </summary>
    Public Sub EvernoteChangeLoadingMaxValue(ByVal sText As String, ByVal maxValue As Integer, ByVal UserName As String)
        ' When no dialog exists, frmMDI's Dropbox loading start is called before the dialog
        ' members below are used.
        If m_frmEvernoteLoading Is Nothing Then
            Me.frmMDI.DropboxLoadingStart()

        End If

        m_frmEvernoteLoading.procState_TextChange(False)


        m_frmEvernoteLoading.UpdateStatusTitle1(sText)

        m_frmEvernoteLoading.ProcessMaximumValue(6)
        m_frmEvernoteLoading.BookProcessMaximumValue(maxValue)
        ' For the Korean, Japanese and Chinese UI, the name goes in front in the Asian label.
        ' Otherwise it goes after, in the English label. The other label is cleared so that only
        ' one label shows the name.
        Select Case GetLanguage()
            Case "Korean", "Japanese", "Chinese1", "Chinese2"
                EvernoteChangeEnglish_Auth(String.Empty)
                EvernoteChangeAsia_Auth(UserName & " ")
            Case Else
                EvernoteChangeAsia_Auth(String.Empty)
                EvernoteChangeEnglish_Auth(" " & UserName)
        End Select

        ' The upload status text hides both process-state rows. Any other text shows them.
        Select Case sText
            Case CBizCom.PSMGetString(Resource_String_ko_KR.uploading_evernote)
                Call EvernoteChangeVisibilityprocState1(System.Windows.Visibility.Hidden)
                Call EvernoteChangeVisibilityprocState(System.Windows.Visibility.Hidden)
            Case Else
                Call EvernoteChangeVisibilityprocState1(System.Windows.Visibility.Visible)
                Call EvernoteChangeVisibilityprocState(System.Windows.Visibility.Visible)
        End Select

    End Sub

    Public Sub EvernoteChangeAsia_Auth(ByVal sText As String)
        m_frmEvernoteLoading.UpdateAsia_Auth(sText)
    End Sub

    Public Sub EvernoteChangeEnglish_Auth(ByVal sText As String)
        m_frmEvernoteLoading.UpdateEnglish_Auth(sText)
    End Sub


    ''' <summary>
    ''' The animation and visibility helpers do nothing when no dialog is open. The update helpers
    ''' above call the dialog without such a check.
    ''' </summary>
    Public Sub EvernoteChangeDownLoadingAnimation()
        If m_frmEvernoteLoading Is Nothing Then
        Else
            m_frmEvernoteLoading.ChangeDownLoadingAnimation()
        End If

    End Sub

    Public Sub EvernoteChangeUpLoadingAnimation()
        If m_frmEvernoteLoading Is Nothing Then
        Else
            m_frmEvernoteLoading.ChangeUpLoadingAnimation()
        End If

    End Sub

    Public Sub EvernoteChangeVisibilityprocState1(ByVal Visibile As System.Windows.Visibility)
        If m_frmEvernoteLoading Is Nothing Then
        Else
            m_frmEvernoteLoading.ChangeVisibilityprocState1(Visibile)
        End If
    End Sub
    Public Sub EvernoteChangeVisibilityprocState(ByVal Visibile As System.Windows.Visibility)
        If m_frmEvernoteLoading Is Nothing Then
        Else
            m_frmEvernoteLoading.ChangeVisibilityprocState(Visibile)
        End If
    End Sub


    ''' <summary>
    ''' Creates the shared loading dialog for the Evernote channel and centres it on this form.
    ''' ShowDialog blocks the calling thread until the dialog closes.
    ''' </summary>
    Private Sub EvernoteLoadProcessBar()
        If bPenConnect Then bPenCCalibMode = False
        m_frmEvernoteLoading = New frmEvernoteloading(Me)
        m_frmEvernoteLoading.ChannelString = "evernote"
        m_frmEvernoteLoading.Left = Me.Width / 2 - m_frmEvernoteLoading.Width / 2
        m_frmEvernoteLoading.Top = Me.Height / 2 - m_frmEvernoteLoading.Height / 2


        m_frmEvernoteLoading.ShowDialog()
    End Sub


    Public Sub EvernoteLoadingProcessBarStart()
        EvernoteLoadProcessBar()
    End Sub

    ''' <summary>
    ''' Finishes and releases the dialog. A second call does nothing, because the field is already
    ''' Nothing.
    ''' </summary>
    Public Sub EvernoteLoadingProcessBarEnd(Optional ByVal bDownload As Boolean = False)
        If m_frmEvernoteLoading Is Nothing Then Exit Sub
        m_frmEvernoteLoading.Finish()
        m_frmEvernoteLoading = Nothing
    End Sub


    ''' <summary>
    ''' OneNote uses the same dialog field and form as Evernote and differs only in ChannelString,
    ''' so only one transfer dialog can exist at a time.
    ''' </summary>
    Private Sub OnenoteLoadProcessBar()
        If bPenConnect Then bPenCCalibMode = False
        m_frmEvernoteLoading = New frmEvernoteloading(Me)
        m_frmEvernoteLoading.ChannelString = "onenote"
        m_frmEvernoteLoading.Left = Me.Width / 2 - m_frmEvernoteLoading.Width / 2
        m_frmEvernoteLoading.Top = Me.Height / 2 - m_frmEvernoteLoading.Height / 2


        m_frmEvernoteLoading.ShowDialog()
    End Sub


    Public Sub OnenoteLoadingProcessBarStart()
        OnenoteLoadProcessBar()
    End Sub

    Public Sub OnenoteLoadingProcessBarEnd(Optional ByVal bDownload As Boolean = False)
        If m_frmEvernoteLoading Is Nothing Then Exit Sub
        m_frmEvernoteLoading.Finish()
        m_frmEvernoteLoading = Nothing
    End Sub

    ''' <summary>
    ''' Prepares the marker: it switches to free pen if needed, resets the thickness when m_PenThick
    ''' differs from nSMThick, and then applies the colour.
    ''' </summary>
    Public Sub SetObvanorMarkerInit(ByVal _color As System.Drawing.Color)

        If m_nMode <> PEN_FREE Then
            frmMDI.PenMode()
        End If

        If m_PenThick <> nSMThick Then
            frmMDI.SetThick(m_PenThick)
        End If

        frmMDI.Setcolor(_color)
    End Sub

    ''' <summary>
    ''' The target sheet is bAccUseWk when it is set, and otherwise DICurWorkSheetID.
    ''' </summary>
    Private Sub AddDILastStroke(ByVal press As Integer)
        Dim newDrawing As CDrawings = Nothing
        If String.IsNullOrEmpty(bAccUseWk) Then
            newDrawing = BoardSave.GetWorkSheet(DICurWorkSheetID).GetCurrentDrawings()
        Else
            newDrawing = BoardSave.GetWorkSheet(bAccUseWk).GetCurrentDrawings()

        End If
        newDrawing.AddLastStroke(press)
        ' The override is cleared after each use, so bAccUseWk redirects exactly one stroke call.
        bAccUseWk = String.Empty

    End Sub

    Private Sub AddDIStroke(ByVal pt As PointF, ByVal press As Integer, ByVal bMake As Boolean)
        Dim newDrawing As CDrawings = Nothing
        If String.IsNullOrEmpty(bAccUseWk) Then
            newDrawing = BoardSave.GetWorkSheet(DICurWorkSheetID).GetCurrentDrawings()
        Else
            newDrawing = BoardSave.GetWorkSheet(bAccUseWk).GetCurrentDrawings()

        End If
        newDrawing.AddStroke(pt, press, bMake, Nothing, 0)
        bAccUseWk = String.Empty
    End Sub

    ''' <summary>
    ''' Starts a new figure on the DI current sheet at the first point of a stroke. The style
    ''' depends on the model code.
    ''' </summary>
    Private Sub SetDIFigureList(ByVal pt As PointF, ByVal press As Integer, ByVal penTiming As Integer)
        Dim newDrawing As CDrawings = BoardSave.GetWorkSheet(DICurWorkSheetID).GetCurrentDrawings()
        'Remove previous stroke
        If newDrawing.FigBuf.Count > 0 Then
            Dim past As CFigure = CType(newDrawing.FigBuf(newDrawing.FigBuf.Count - 1), CFigure)
            Dim stroke1 = past.m_Stroke
            If stroke1.Count < 3 Then
                newDrawing.FigBuf.Remove(past)
            End If
        End If

        Dim fig As CFigure = New CFigure
        fig.m_WorkAreaOrg = picMain.Size
        fig.m_WorkAreaCur = picMain.Size
        fig.m_nAlpha = g_AlphaVal
        fig.m_Stroke = New CPNFStroke
        ' On OBVANOR_NOTE3 the figure is a free pen, 1 thick, with its colour taken from
        ' penTiming. Other models draw a black highlighter with thickness 0.
        If ObvanorModelCode = OBVANOR_NOTE3 Then
            fig.m_nMode = PEN_FREE
            fig.m_nSubMode = PEN_FREE
            fig.m_Stroke.m_nSubMode = PEN_FREE
            fig.m_Color = GetMarkerColor(penTiming)
            fig.m_nThick = 1

        Else
            fig.m_nMode = HIGHLIGHTER
            fig.m_nSubMode = HIGHLIGHTER
            fig.m_Stroke.m_nSubMode = HIGHLIGHTER
            fig.m_Color = Color.Black
            fig.m_nThick = 0
        End If
        fig.m_Stroke.AddItem(pt, press)

        fig.MakeFigure()
        newDrawing.FigBuf.Add(fig)

    End Sub

    ''' <summary>
    ''' Runs the eraser in three phases: 1 starts a path, 2 adds points, and 3 finishes. Cutting is
    ''' batched over the collected path points.
    ''' </summary>
    Public Sub DIEraseProcess(ByVal pt As PointF, ByVal nStatus As Integer)

        Select Case nStatus
            Case 1

                renderIdxDI = 0
                If eraseCutArray Is Nothing Then
                    eraseCutArray = New List(Of EraseCutItem)
                Else
                    eraseCutArray.Clear()

                End If
                m_ErsrCutArr.Clear()
                m_ErsrCutArr.Add(pt)
            Case 2
                ' A move that rounds to the same pixel as m_DIMouseMove is dropped, so repeated
                ' reports do not count towards the batch.
                If Point.Round(pt) = Point.Round(m_DIMouseMove) Then
                    ConsoleWriteLine("DIEraseProcess Ignore same point")
                    Return
                End If
                m_ErsrCutArr.Add(pt)

                renderIdxDI = renderIdxDI + 1

                ' A cut runs on every 4th kept move. The path then restarts from the previous
                ' point and the current point, so the next batch joins the last one without a gap.
                If renderIdxDI Mod 4 = 0 Then
                    DoEraserCut2(BoardSave.GetCurrentDrawings().FigBuf, nDIErsrCursorWidth)

                    m_ErsrCutArr.Clear()
                    m_ErsrCutArr.Add(m_DIMouseMove)
                    m_ErsrCutArr.Add(pt)

                End If
            ' On release, the points left over since the last batch are cut.
            Case 3

                DoEraserCut2(BoardSave.GetCurrentDrawings().FigBuf, nDIErsrCursorWidth)
        End Select
    End Sub
    ''' <summary>
    ''' Replaces the open book with a new one made from a DI import, named by today's month and day.
    ''' </summary>
    Public Sub DI_NewFile(ByVal sNoteBook As String, ByVal sImportFile As String)


        CloseAllPage(False)
        ' The imported pages make the whole book: the new book's empty page goes.
        BoardSave.DeleteAllPage()
        RefreshPreview(True, True)
        BoardSave.bookName = GetTodayWithMonthAndDay()

        DIPushBoardSave(sImportFile)

    End Sub

    ''' <summary>
    ''' Builds a worksheet for a DI import and inserts it at nIndex. With bCopy it copies the
    ''' current drawings; otherwise it builds them from the live ink. While the import continues,
    ''' the file is recorded in SQLite and a thumbnail is queued.
    ''' </summary>
    Public Sub DIPushBoardSaveDuplicate(ByVal nIndex As Integer, ByVal sImportFile As String, ByVal bCopy As Boolean)
        ' PushBoardSync lets only one page push run at a time.
        SyncLock PushBoardSync
            Application.DoEvents()
            If BoardSave.Cnt > 0 Then
                RefreshPreview(False, False)

                AllClearObject()
                Application.DoEvents()
            End If


            Dim bmp As Image = Nothing
            Dim FileName As String = String.Format("{0}\Gallery\Note\no_01.png", Application.StartupPath)

            ' The gallery image is used as the background when it exists. Otherwise the background
            ' is a clone of picMain's background, carrying its tag.
            If System.IO.File.Exists(FileName) Then
                bmp = New Bitmap(FileName)
                bmp.Tag = "no_01.png"
            Else
                bmp = picMain.BackgroundImage.Clone()
                If picMain.BackgroundImage.Tag Is Nothing = False Then
                    bmp.Tag = picMain.BackgroundImage.Tag
                End If
            End If

            Dim osDrawing As CDrawings = New CDrawings
            If bCopy Then
                BoardSave.GetCurrentWorkSheet.GetCurrentDrawings.CopyTo(osDrawing)
            Else
                osDrawing = New CDrawings(myInk.Ink, FigureL, bmp, 3, False)
            End If

            bmp.Dispose()
            GC.Collect()

            Dim stUndo As CWorkSheet = New CWorkSheet

            stUndo.Add(osDrawing)

            stUndo.calibrationRect = GetSelectPaperSize()
            ' The update date comes from the first 14 characters of the file name, taken as
            ' YYYYMMDDhhmmss and written as YYYY/MM/DD hh:mm:ss. A shorter name makes Substring
            ' throw.
            stUndo.szLastUpdateDate = String.Format("{0}/{1}/{2} {3}:{4}:{5}", sImportFile.Substring(0, 4), sImportFile.Substring(4, 2), sImportFile.Substring(6, 2), sImportFile.Substring(8, 2), sImportFile.Substring(10, 2), sImportFile.Substring(12, 2))
            BoardSave.Insert(nIndex, stUndo)

            ' Later DI strokes go to this new sheet, because AddDIStroke and SetDIFigureList read
            ' DICurWorkSheetID.
            DICurWorkSheetID = stUndo.workSheetId

            ' A stopped import keeps the inserted page but skips the SQLite record and the
            ' thumbnail. Returning here also releases the lock.
            If Not bDIImportContinue Then
                Return
            End If

            SqliteHelper.InsertDIImportFile(Date.Now.ToString("yyyyMMdd"), sImportFile, stUndo.workSheetId, BoardSave.bookId, BoardSave.bookName)

            frmMDI.AddThumbnailLoading(BoardSave.OffSet)

        End SyncLock
    End Sub

    Private Sub MarkerEraseTimer_Ticks(sender As Object, e As System.Timers.ElapsedEventArgs) Handles MarkerEraseTimer.Elapsed
        ConsoleWriteLine("MarkerEraseTimer_Ticks")
        MarkerEraseTimer.Stop()
        SetNullCursor2(False)
        UnVisibleEscapeDrawArea()
    End Sub

    ''' <summary>
    ''' Starts a one-shot, 2-second countdown and records the start time. Calling it again while
    ''' running restarts the countdown instead of adding a second timer.
    ''' </summary>
    Public Sub MarkerEraseTimerStart()
        ConsoleWriteLine("MarkerEraseTimerStart")

        MarkerEraseTime = Date.Now

        ' Assigning a new timer to this WithEvents field attaches MarkerEraseTimer_Ticks. Setting
        ' the field to Nothing in the stop method detaches it.
        If MarkerEraseTimer Is Nothing Then
            MarkerEraseTimer = New System.Timers.Timer(2000)
            MarkerEraseTimer.AutoReset = False
            MarkerEraseTimer.Start()
        Else
            MarkerEraseTimer.Stop()
            MarkerEraseTimer.Interval = 2000
            MarkerEraseTimer.Start()

        End If
    End Sub


    ''' <summary>
    ''' Stops and disposes the timer. Any error is only logged, and the field is always cleared so
    ''' the next start builds a fresh timer.
    ''' </summary>
    Public Sub MarkerEraseTimerStop()
        ConsoleWriteLine("MarkerEraseTimerStop")
        If MarkerEraseTimer Is Nothing Then Return

        Try
            MarkerEraseTimer.Stop()
            MarkerEraseTimer.Close()
        Catch ex As Exception
            ConsoleWriteLine("PenStateTimer Stop error : " + ex.Message)
        End Try

        MarkerEraseTimer = Nothing
    End Sub


    ''' <summary>
    ''' True shows the sleep window on this form's working monitor, owned by frmMDI. An instance
    ''' that was already disposed is replaced first. False disposes and drops the window.
    ''' </summary>
    Public Sub PenSleepPopup(ByVal bSleep As Boolean)
        If bSleep Then
            If frmPenSt Is Nothing = False AndAlso frmPenSt.IsDisposed Then
                ConsoleWriteLine("PenSleepPopup frmPenSt is displosed")
                frmPenSt = Nothing

            End If
            If frmPenSt Is Nothing Then
                frmPenSt = New frmPenSleep(CBizCom.GetWorkingMonitorRect(Me.Handle))
                frmPenSt.Owner = frmMDI
                frmPenSt.Show()
            End If
        Else
            If frmPenSt Is Nothing = False Then
                frmPenSt.Dispose()
                frmPenSt.Close()
                frmPenSt = Nothing
            End If
        End If
    End Sub
    ''' <summary>
    ''' The timer is stopped so that it fires only once. The popup is then marshalled to the form's
    ''' thread through BeginInvoke.
    ''' </summary>
    Private Sub PenSleepTimer_Ticks(sender As Object, e As System.Timers.ElapsedEventArgs) Handles PenSleepTimer.Elapsed
        If PenSleepTimer Is Nothing = False Then PenSleepTimer.Stop()

        Dim d As penSleep_Delegate = New penSleep_Delegate(AddressOf Me.PenSleepPopup)
        Me.BeginInvoke(d, New Object() {True})
    End Sub

    ''' <summary>
    ''' Stopping first clears the timer, so the start after it always begins a fresh countdown. The
    ''' default is 600000 ms, which is 10 minutes.
    ''' </summary>
    Public Sub PenSleepTimerReset(Optional ByVal interval As Integer = 600000)
        PenSleepTimerStop()
        PenSleepTimerStart(interval)
    End Sub
    ''' <summary>
    ''' OBVANOR_NOTE3 never starts the sleep timer.
    ''' </summary>
    Public Sub PenSleepTimerStart(Optional ByVal interval As Integer = 600000)

        If ObvanorModelCode = OBVANOR_NOTE3 Then Exit Sub
        If PenSleepTimer Is Nothing Then PenSleepTimer = New System.Timers.Timer
        ' A timer that is already running keeps its countdown. Only PenSleepTimerReset restarts
        ' it.
        If PenSleepTimer.Enabled = False Then
            PenSleepTimer.Interval = interval
            PenSleepTimer.Start()
        End If


    End Sub
    Public Sub PenSleepTimerStop()
        If PenSleepTimer Is Nothing Then Return
        Try
            PenSleepTimer.Stop()
            PenSleepTimer.Close()
        Catch ex As Exception
            ConsoleWriteLine("PenStateTimer Stop error : " + ex.Message)
        End Try

        PenSleepTimer = Nothing
    End Sub

    ''' <summary>
    ''' Reads the DI list from native code into a byte buffer and hands the buffer to a background
    ''' STA thread.
    ''' </summary>
    Public Sub SetDIList()
        Dim DIListFile As Byte() = Nothing

        Try
            Dim nSize As Integer = 0
            ' The first call passes a null pointer and nSize, and nSize then sets the length of
            ' the buffer allocated next.
            GetDIList(IntPtr.Zero, nSize)
            DIListFile = Array.CreateInstance(GetType(Byte), nSize)
            ' The buffer is pinned so that native code can write to a fixed address. It is freed
            ' right after the second call.
            Dim gch As GCHandle = GCHandle.Alloc(DIListFile, GCHandleType.Pinned)
            GetDIList(gch.AddrOfPinnedObject(), nSize)
            gch.Free()
        Catch ex As Exception
            ConsoleWriteLine("SetDilist error - " + ex.Message)
        End Try
        ConsoleWriteLine("Set di list done")

        ' The thread starts even when reading the list failed, in which case DIListFile can still
        ' be Nothing.
        Dim ProcessThread As New Thread(AddressOf em)
        ProcessThread.IsBackground = True
        ProcessThread.SetApartmentState(ApartmentState.STA)
        ProcessThread.Start(DIListFile)

    End Sub


End Class
