' Fits the drawing canvas to the current worksheet's calibration rectangle and decides whether the
' device's station position can serve that work area. It shows edge strips around picMain when pen
' input leaves the canvas, and rescales figures after the canvas is resized. It also saves pending
' work and records the open book. SetPenOverPicture must place the four strips before
' VisibleEscapePicture shows them. UnVisibleEscapeDrawArea stops the marker-erase timer that
' VisibleEscapePicture starts, and it hides the strips again. WORKAREA_RECT_CURRENT is shared
' state, written by SetCaliWorkAreaEachPage and read back by later calls.
Imports System.Drawing.Drawing2D

Imports Spring.Social.Dropbox.Api

Imports Microsoft.Ink
Imports System.Threading.Thread
Imports TalreLor
Imports OfficeMan.OfficeMan
Imports TalreLor.CStroke
Imports System.IO

Partial Public Class frmGround
    Inherits Form

    ''' <summary>
    ''' Takes one of three branches. If the worksheet has no calibration rectangle, the default area
    ''' is used. If the rectangle already matches the current area and no import is running, only
    ''' the scale is refreshed. Any other rectangle becomes the current area.
    ''' </summary>
    Public Sub SetCaliWorkAreaEachPage(curWorkSheet As CWorkSheet, bResizeWorkArea As Boolean, bSelectCari As Boolean)
        Dim caliRect As Rectangle = curWorkSheet.calibrationRect
        ConsoleWriteLine("SetCaliWorkAreaEachPage  caliRect = {0}", caliRect)
        If caliRect = RectangleF.Empty Then
            ' With no stream connection and model code 4, the device calibration is sent only when
            ' neither make-work page-number flag is set. In every other case it is always sent.
            If m_bStreamConnect = False And ObvanorModelCode = 4 Then
                If bMakeWorkLeftPageNum = False And bMakeWorkRightPageNum = False Then
                    SetCaliWorkSheet(WORKAREA_RECT_DEFAULT)
                End If
            Else
                SetCaliWorkSheet(WORKAREA_RECT_DEFAULT)
            End If
            WORKAREA_RECT_CURRENT = WORKAREA_RECT_DEFAULT
            SetScaleWorkArea(WORKAREA_RECT_DEFAULT, bResizeWorkArea)
        ElseIf WORKAREA_RECT_CURRENT.Equals(caliRect) And bImporting = False Then
            Dim nCurRatio As Integer = (100 * picMain.Height) / picMain.Width
            Dim nCaliRatio As Integer = (100 * caliRect.Height) / caliRect.Width

            If nCurRatio <> nCaliRatio Then
                SetScaleWorkArea(caliRect, bResizeWorkArea)
            End If
        Else
            WORKAREA_RECT_CURRENT = caliRect
            If m_bStreamConnect = False And ObvanorModelCode = 4 Then
                If bMakeWorkLeftPageNum = False And bMakeWorkRightPageNum = False Then
                    SetCaliWorkSheet(caliRect)
                End If
            Else
                SetCaliWorkSheet(caliRect)
            End If
            SetScaleWorkArea(caliRect, bResizeWorkArea)
        End If
        ConsoleWriteLine("SetCaliWorkAreaEachPage  WORKAREA_RECT_CURRENT = {0}", WORKAREA_RECT_CURRENT)
        ' When asked, passes the resulting current area to the MDI form so it can mark the
        ' matching work-area choice.
        If bSelectCari Then
            frmMDI.SetCaliWorkAreaChecked(WORKAREA_RECT_CURRENT)
        End If
        ' With a pen or USB device connected, the current area is pushed to the device only when
        ' ShowDevicePositionPopUp returns False.
        If bPenConnect Or bUsbConnect Then
            If ShowDevicePositionPopUp() = False Then
                SetCaliWorkArea(WORKAREA_RECT_CURRENT, False)
            End If
        End If

        If picEditLayer.Visible Then
            picEditLayer.Invalidate()
        End If
    End Sub


    ''' <summary>
    ''' Maps the current worksheet's calibration rectangle to a work-area type and checks it against
    ''' the model code and station position. Paper sizes are rejected only on model 4. The remaining
    ''' fixed types are rejected on models 3 and below, and on model 4 unless the position is 2 or
    ''' 3, 1, or 4 for their group. Model codes above 4 are never rejected.
    ''' </summary>
    Public Function IsNotSupportDevicePosition() As Boolean
        Dim bNotSupport As Boolean = False
        Select Case GetWorkAreaType(Me.BoardSave.GetCurrentWorkSheet.calibrationRect)
            Case WorkAreaType.LETTER, WorkAreaType.A4, WorkAreaType.A5, WorkAreaType.B5, WorkAreaType.B6
                If ObvanorModelCode = 4 Then
                    bNotSupport = True
                End If
            Case WorkAreaType.FT_6X4, WorkAreaType.FT_6X5, WorkAreaType.FT_8X4, WorkAreaType.FT_8X5, WorkAreaType.FLIP_7X10
                If ObvanorModelCode <= 3 Then
                    bNotSupport = True
                ElseIf ObvanorModelCode = 4 Then
                    If SmartMakerStationPosition <> 2 And SmartMakerStationPosition <> 3 Then
                        bNotSupport = True
                    End If
                End If
            Case WorkAreaType.TFT_3X5, WorkAreaType.TFT_3X6, WorkAreaType.TFT_4X6
                If ObvanorModelCode <= 3 Then
                    bNotSupport = True
                ElseIf ObvanorModelCode = 4 Then
                    If SmartMakerStationPosition <> 1 Then
                        bNotSupport = True
                    End If
                End If
            Case WorkAreaType.BFT_3X5, WorkAreaType.BFT_3X6, WorkAreaType.BFT_4X6
                If ObvanorModelCode <= 3 Then
                    bNotSupport = True
                ElseIf ObvanorModelCode = 4 Then
                    If SmartMakerStationPosition <> 4 Then
                        bNotSupport = True
                    End If
                End If
            ' For a manual area on model 4, the station position must equal the one stored with
            ' the worksheet. When the rectangle's top is below 570, its width must reach
            ' Cali_LETTER.Width + 20 and its height Cali_A4.Height + 20. For example, a top of 500
            ' with a width only 10 beyond letter width is rejected.
            Case WorkAreaType.MANUAL
                If ObvanorModelCode = 4 Then
                    If SmartMakerStationPosition <> BoardSave.GetCurrentWorkSheet.smartMakerPosition Then
                        bNotSupport = True
                    ElseIf BoardSave.GetCurrentWorkSheet.calibrationRect.Top < 570 And BoardSave.GetCurrentWorkSheet.calibrationRect.Size.Width < Cali_LETTER.Width + 20 Then
                        bNotSupport = True
                    ElseIf BoardSave.GetCurrentWorkSheet.calibrationRect.Top < 570 And BoardSave.GetCurrentWorkSheet.calibrationRect.Size.Height < Cali_A4.Height + 20 Then
                        bNotSupport = True
                    End If
                End If
        End Select

        Return bNotSupport
    End Function

    ''' <summary>
    ''' Places 25-pixel strips just outside each side of picMain, matching its height or width. This
    ''' must be run again whenever picMain moves or is resized.
    ''' </summary>
    Private Sub SetPenOverPicture()
        Dim nPicturePenOverSize As Double = 25

        picPenOverLeft.Width = nPicturePenOverSize
        picPenOverLeft.Height = (picMain.Height)
        picPenOverRight.Width = nPicturePenOverSize
        picPenOverRight.Height = (picMain.Height)

        picPenOverTop.Width = (picMain.Width)
        picPenOverTop.Height = nPicturePenOverSize
        picPenOverBottom.Width = (picMain.Width)
        picPenOverBottom.Height = nPicturePenOverSize

        picPenOverLeft.Left = (picMain.Left - picPenOverLeft.Width)
        picPenOverLeft.Top = (picMain.Top)
        picPenOverRight.Left = (picMain.Right)
        picPenOverRight.Top = (picMain.Top)

        picPenOverTop.Left = (picMain.Left)
        picPenOverTop.Top = (picMain.Top - picPenOverTop.Height)
        picPenOverBottom.Left = (picMain.Left)
        picPenOverBottom.Top = (picMain.Bottom)

    End Sub
    ''' <summary>
    ''' Starts by hiding all four strips, then shows at most one for picP outside picMain's bounds.
    ''' X is tested before Y, so a point both left of and above the canvas shows only the left
    ''' strip.
    ''' </summary>
    Private Sub VisibleEscapePicture(OriginP As PointF, picP As PointF)
        picPenOverBottom.Visible = False
        picPenOverTop.Visible = False
        picPenOverRight.Visible = False
        picPenOverLeft.Visible = False

        If picP.X < 0 Then
            picPenOverLeft.Visible = True
            picPenOverLeft.BringToFront()
        ElseIf picP.X > picMain.Width Then
            picPenOverRight.Visible = True
            picPenOverRight.BringToFront()
        ElseIf picP.Y < 0 Then
            picPenOverTop.Visible = True
            picPenOverTop.BringToFront()
        ElseIf picP.Y > picMain.Height Then
            picPenOverBottom.Visible = True
            picPenOverBottom.BringToFront()
        End If

        ' A second test on the untransformed point uses SmartMakerStationPosition on model 4 and
        ' nSPPosition otherwise. Positions 2 and 3 compare X with the calibration area's left
        ' edge, and 1 and 4 compare Y with its top. This can show a second strip, and only a match
        ' here starts the marker-erase timer.
        Dim bvisibledown As Boolean = False
        Select Case If(ObvanorModelCode = 4, SmartMakerStationPosition, nSPPosition)
            Case 2
                If OriginP.X < WORKAREA_RECT_CALIB_WS_OFF.Left Then
                    'left edge
                    picPenOverLeft.Visible = True
                    picPenOverLeft.BringToFront()
                    bvisibledown = True
                End If
            Case 3
                If OriginP.X < WORKAREA_RECT_CALIB_WS_OFF.Left Then
                    picPenOverRight.Visible = True
                    picPenOverRight.BringToFront()
                    bvisibledown = True
                End If
            Case 1
                If OriginP.Y < WORKAREA_RECT_CALIB_WS_OFF.Top Then
                    picPenOverTop.Visible = True
                    picPenOverTop.BringToFront()
                    bvisibledown = True
                End If
            Case 4
                If OriginP.Y < WORKAREA_RECT_CALIB_WS_OFF.Top Then
                    'bottom edge
                    picPenOverBottom.Visible = True
                    picPenOverBottom.BringToFront()
                    bvisibledown = True
                End If
        End Select

        If bvisibledown = True Then
            MarkerEraseTimerStart()
        End If
    End Sub

    ''' <summary>
    ''' The timer is always stopped. While the edit layer is visible, the canvas and edit layer are
    ''' only repainted and the strips stay as they are. Otherwise the strips are hidden, picMain is
    ''' raised and picSub is hidden.
    ''' </summary>
    Private Sub UnVisibleEscapeDrawArea()
        ConsoleWriteLine("UnVisibleEscapeDrawArea")
        MarkerEraseTimerStop()
        If picEditLayer.Visible Then
            ConsoleWriteLine("UnVisibleEscapeDrawArea    1")
            picMain.Invalidate()
            picEditLayer.Invalidate()
        Else
            ConsoleWriteLine("UnVisibleEscapeDrawArea    2")
            picPenOverLeft.Visible = False
            picPenOverRight.Visible = False
            picPenOverTop.Visible = False
            picPenOverBottom.Visible = False

            picMain.BringToFront()
            picSub.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' The unit CJR0 is 10 to the power of minus c_unit, and each option floors a shifted value to
    ''' a multiple of it. For rounding with c_val 1.27 and c_unit 1, CJR0 is 0.1, (1.27 + 0.05) /
    ''' 0.1 = 13.2 floors to 13, and the result is 1.3.
    ''' </summary>
    Function CJRound(ByVal c_val As Double, ByVal c_opt As Integer, ByVal c_unit As Integer) As Double

        'c_val
        '반올림,내림,올림 할 대상 숫자를 입력하는 변수 

        'c_opt
        '2이면 반올림
        '3이면 올림
        '4이면 절삭 

        'c_unit
        '소숫점 이하 보여줄 단위
        Dim dblRes As Double
        Dim i As Integer
        Dim CJR0 As Double
        Dim strT1 As String
        CJR0 = 10 ^ (c_unit * -1)

        Select Case c_opt
            '반올림
            Case 2
                CJR0 = Int((c_val + CJR0 / 2) / CJR0) * CJR0
            '올림
            Case 3
                ' Rounding up adds one unit minus a tiny epsilon before flooring, so exact
                ' multiples stay unchanged. The epsilon shrinks as the integer part gets longer:
                ' 12.31 at one decimal has two digits, so the epsilon is 1e-13, 124.0999… floors
                ' to 124, and the result is 12.4.
                CJR0 = Int((c_val + (CJR0 - (10 ^ (-1 * (15 - Len(Format(Int(c_val), "")))))) _
                    ) / CJR0) * CJR0
            '절삭
            Case 4
                CJR0 = Int(c_val / CJR0) * CJR0

            Case Else
                CJR0 = c_val
        End Select

        ' Formats with exactly c_unit zeros after the point and parses the text back, which trims
        ' floating-point noise left by the multiplication.
        If c_unit > 0 Then
            strT1 = "0."
            For i = 1 To c_unit
                strT1 = strT1 + "0"
            Next
            dblRes = Val(Format(CJR0, strT1))
        Else
            dblRes = CJR0
        End If
        Return dblRes

    End Function

    ''' <summary>
    ''' Rescales every figure to the current canvas size: the worksheet's redo buffer, the live
    ''' FigureL list, and, while streaming is connected, the figures received for currentRecvId.
    ''' Received figures use ClientSize. The zoom rate and size are then stored on BoardSave, and
    ''' the bitmap is rebuilt, so this belongs after picMain is resized.
    ''' </summary>
    Public Sub RedrawWithNewPicSize()
        Dim workSheet As CWorkSheet = BoardSave.GetCurrentWorkSheet
        For Each CDrawing As CDrawings In workSheet.RedoBuf
            For Each fg In CDrawing.FigBuf
                ConsoleWriteLine("RedrawWithNewPicSize fg.m_WorkAreaCur={0} ,fg.m_WorkAreaOrg={1} ,picMain.Size={2}", fg.m_WorkAreaCur, fg.m_WorkAreaOrg, picMain.Size)
                fg.ZoomFigure(picMain.Size)
            Next
        Next
        For Each fg In FigureL
            fg.ZoomFigure(picMain.Size)
        Next
        If m_bStreamConnect AndAlso frmMDI.ClientState <> ConnectStatus.DISCONNECTED AndAlso m_RecvFigList.ContainsKey(currentRecvId) Then
            For Each fg In m_RecvFigList(currentRecvId)
                fg.ZoomFigure(picMain.ClientSize)
            Next
        End If

        BoardSave.m_dZoomRate = m_dZoomRate
        BoardSave.m_WorkAreaCur = picMain.Size
        ReDrawBitmap(True, False, True)
        picMain.Invalidate()
    End Sub

    ''' <summary>
    ''' The autosave directory is deleted first, and any error there is ignored. Unsaved work with
    ''' no file name goes through SaveNewFile. Otherwise it is saved according to the active note
    ''' panel. The database is flushed at the end, and the method always returns True.
    ''' </summary>
    Public Function CheckModifySave(Optional bDBSave As Boolean = True) As Boolean
        Dim bookPath As String = BizCom.CBizCom.GetAutoSaveDir()
        Try
            If IO.Directory.Exists(bookPath) Then
                IO.Directory.Delete(bookPath, True)
            End If
        Catch ex As Exception
        End Try
        If m_bModified Then
            If String.IsNullOrEmpty(m_szOPenFileName) Then
                If SaveNewFile() = True Then
                    m_bModified = False
                Else
                    m_bModified = True
                End If
            Else
                If nCurrentNotePanel = Select_Collection.DI Then
                    DI_SaveFile()
                ElseIf nCurrentNotePanel = Select_Collection.BroadCast Then
                    SaveFileToBroadcast(m_szOPenFileName, False)
                Else
                    SaveFile(m_szOPenFileName, String.Empty, bDBSave)
                End If
                m_bModified = False
            End If
        End If

        ' For the Collection panel with an open file, records the book id, name and page offset as
        ' the last opened book.
        If (String.IsNullOrEmpty(m_szOPenFileName) = False AndAlso nCurrentNotePanel = Select_Collection.Collection) Then
            Dim idx As Integer = BoardSave.bookId
            Dim bkname As String = BoardSave.bookName
            Dim pgname As Integer = BoardSave.OffSet
            SqliteHelper.InsertBookOpen(idx, bkname, pgname)
        End If

        SqliteHelper.SaveDB()
        Return True
    End Function

    ''' <summary>
    ''' The default name is string 1273 followed by the book count plus one, so with four stored
    ''' books it ends in 5. The dialog's name replaces it only on OK. A clash under DEFAULT_PATH is
    ''' renamed through CheckFileNameToChange, and the method always returns True.
    ''' </summary>
    Public Function SaveNewFile(Optional bMustInout As Boolean = False) As Boolean
        Dim oDialog As New dropboxFileName(1113, frmMDI)
        Dim szSaveName As String = BizCom.CBizCom.PSMGetString(1273) & " " & (SqliteHelper.GetBookCount() + 1).ToString
        oDialog.m_szDefaultName = szSaveName
        If oDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
            szSaveName = oDialog.GetBookname
        End If
        m_szOPenFileName = String.Format("{0}\{1}.lol2", BizCom.CBizCom.DEFAULT_PATH, szSaveName)
        If IO.File.Exists(m_szOPenFileName) Then
            m_szOPenFileName = String.Format("{0}\{1}", BizCom.CBizCom.DEFAULT_PATH, CheckFileNameToChange(m_szOPenFileName, True, String.Empty))
        End If
        BoardSave.bookName = IO.Path.GetFileNameWithoutExtension(szSaveName)
        SaveFile(m_szOPenFileName, szSaveName, True)
        BoardSave.InsertModifiedFile(Me.GetCurrentWorkSheet, m_szOPenFileName)
        frmMDI.AddFileViewItem(m_szOPenFileName, szSaveName)
        oDialog.Dispose()
        Return True
    End Function
    ''' <summary>
    ''' Finds the helper window by its title and forwards the message. Nothing happens when that
    ''' window is absent, and any exception is discarded.
    ''' </summary>
    Public Sub CallPenonPC(ByVal flag As Integer, ByVal wParam As Integer, ByVal lParam As Integer)
        Try
            Dim hwd As IntPtr = CUtil.FindWindow(Nothing, "_____PENONPC______")
            If hwd <> IntPtr.Zero Then
                CUtil.SendMessage(hwd, flag, wParam, lParam)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Hovering over any canvas layer gives the form focus, except in text mode, where focus is
    ''' left alone.
    ''' </summary>
    Private Sub frmGround_MouseHover(ByVal sender As Object, ByVal e As EventArgs) Handles picMain.MouseHover, picSub.MouseHover, picEditLayer.MouseHover
        If bTextMode Then
            Exit Sub
        ElseIf Me.Focused = False Then
            Me.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Launches PNFSpotLighter.exe from the startup folder with the working monitor's left, top,
    ''' width and height as arguments. Any error is shown in a message box.
    ''' </summary>
    Public Sub SetFlash(ByVal bShow As Boolean, Optional ByVal bSetBtnImage As Boolean = False)
        Try
            Dim moniRect As Rectangle = BizCom.CBizCom.GetWorkingMonitorRect(Me.Handle)
            Shell(Application.StartupPath & "\PNFSpotLighter.exe " & moniRect.Left.ToString & " " & moniRect.Top.ToString & " " & moniRect.Width.ToString & " " & moniRect.Height.ToString, AppWinStyle.MinimizedFocus)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            Exit Sub
        End Try
    End Sub
End Class
