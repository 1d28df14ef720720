' Handles color choice, clearing and figure creation for the drawing surface, plus the mouse entry
' points of its three picture boxes. The color setters store a color for each tool mode (m_nMode).
' SetColor() then pushes that color either into myInk's default drawing attributes or into a
' rebuilt m_DrawPen through SetConfigPen. Clearing runs from ink strokes to local figures
' (FigureL) to the received figures and bitmaps kept per sender, then redraws or clears the layer
' bitmaps; over a room connection, SendAllClear first asks for confirmation and notifies peers.
' The SetFigureList overloads fill in defaults and end in one worker that validates, builds,
' lists, optionally selects and draws a CFigure.
Imports System.Drawing.Drawing2D
Imports BizCom.CBizCom
Imports Microsoft.Win32

Partial Public Class frmGround
    Inherits System.Windows.Forms.Form


#Region "NEW Ink"
    'For New Ink

#End Region



    ''' <summary>
    ''' Stores a color in the field that the current mode uses, then calls the parameterless
    ''' SetColor to apply it. The call is ignored while myInk is collecting a stroke, so the color
    ''' never changes mid-stroke.
    ''' </summary>
    Public Sub SetColor(ByVal cColor As Color)
        If myInk.CollectingInk Then
            Return
        End If
        If m_nMode = 1 Then
            m_PenColor = cColor
        ElseIf m_nMode = 2 Then
            m_HPenColor = cColor
        ElseIf m_nMode = 3 Then
            m_BPenColor = cColor

        ElseIf m_nMode = 90 Then
            m_PenColor = cColor
        ElseIf m_nMode = 92 Then
            m_BPenColor = cColor
        ElseIf m_nMode = 91 Then
            m_HPenColor = cColor
        ElseIf m_nMode = 9 Then

        ElseIf m_nMode = 11 Then
            m_TextColor = cColor
        ElseIf m_nMode = 10 Then
            m_TextColor = cColor
        ElseIf m_nMode = 71 Then
            Dim tempFig As CFigure
            For Each tempFig In m_SelFig.ToArray
                ' Text figures (mode 9) keep their color when the selection is recolored.
                If tempFig.m_nMode = 9 Then Continue For
                tempFig.m_Color = cColor
            Next
            'set param
            If m_bStreamConnect AndAlso frmMDI.ClientState = eNetNoteStateCollections.STATE_ON_ROOM_CONNECTION Then
                ' Only the color argument here comes from the caller; the other constructor values
                ' are fixed.
                Dim editOBJ As New PNFOBJ_Edit(0, 1, 1.0, 1.0, 0, cColor, 1, 0, Point.Empty, 0)
                frmMDI.SendEditFigure(editOBJ, m_SelFig)
            End If

            ReDrawBitmap()
            picMain.Invalidate()
            picEditLayer.Invalidate()
            ' The selection is recolored in place, so the base bitmap is redrawn, both layers are
            ' repainted and a snapshot is recorded.
            SnapShot(True)
        Else
            m_FigColor = cColor
        End If
        ' Applies the stored color to the ink control or pen. In mode 71 this changes nothing,
        ' because SetColor() has no branch for 71.
        SetColor()
    End Sub
    ''' <summary>
    ''' Opens ColorDlg preloaded with the current mode's color, and passes an OK result through
    ''' SetColor. Select Case takes the first matching case, so modes 9 and 11 get the text color
    ''' before the 4 To 24 range is reached.
    ''' </summary>
    Public Sub SetUserDefColor()
        Dim cColor As Color
        Select Case m_nMode
            Case 1
                ColorDlg.Color = m_PenColor
            Case 2
                ColorDlg.Color = m_HPenColor
            Case 3
                ColorDlg.Color = m_BPenColor
            Case 90
                ColorDlg.Color = m_PenColor
            Case 91
                ColorDlg.Color = m_HPenColor
            Case 92
                ColorDlg.Color = m_BPenColor
            Case 9, 11
                ColorDlg.Color = m_TextColor
            Case 4 To 24
                ColorDlg.Color = m_FigColor
            Case 19
                ColorDlg.Color = m_FigColor
        End Select

        If ColorDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            cColor = ColorDlg.Color
            ' A pick equal to GlobalVars.mTransColor is replaced by the fixed opaque color
            ' (0,0,65), so a user-chosen color never equals that value.
            If cColor = GlobalVars.mTransColor Then cColor = Color.FromArgb(255, 0, 0, 65)
            SetColor(cColor)
            Me.Focus()

        End If

    End Sub
    ''' <summary>
    ''' For modes 90–92, caches the matching pen color in currentPenColor and returns it. Any other
    ''' mode returns the color cached by the last such call, not a color belonging to that mode.
    ''' </summary>
    Public Function GetColor() As Color
        Select Case m_nMode
            Case 90
                currentPenColor = m_PenColor
                Return m_PenColor
            Case 92
                currentPenColor = m_BPenColor
                Return m_BPenColor
            Case 91
                currentPenColor = m_HPenColor
                Return m_HPenColor
            Case Else
                Return currentPenColor
        End Select
    End Function
    ''' <summary>
    ''' Pushes the stored color to where drawing reads it. Modes 1–3 and 24 set myInk's default
    ''' attributes, and modes 90–92 rebuild m_DrawPen. Modes 9–11 and any other mode leave both
    ''' unchanged.
    ''' </summary>
    Public Sub SetColor()
        If myInk.CollectingInk Then
            Return
        End If
        If m_nMode = 1 Then
            myInk.DefaultDrawingAttributes.Color = m_PenColor
        ElseIf m_nMode = 2 Then
            myInk.DefaultDrawingAttributes.Color = m_HPenColor
        ElseIf m_nMode = 3 Then
            myInk.DefaultDrawingAttributes.Color = m_BPenColor
        ElseIf m_nMode = 9 Or m_nMode = 11 Or m_nMode = 10 Then
            'nothing
        ElseIf m_nMode = 24 Then
            myInk.DefaultDrawingAttributes.Color = m_FigColor
        ElseIf m_nMode = 90 Then
            SetConfigPen() 'new
        ElseIf m_nMode = 91 Then
            SetConfigPen() 'new
        ElseIf m_nMode = 92 Then
            SetConfigPen() 'new
        End If
    End Sub

    ''' <summary>
    ''' Returns whether the caller may go on clearing. Offline, or outside a room connection, it
    ''' returns True without asking. Inside a room it returns False on Cancel, and on OK it notifies
    ''' peers before returning True.
    ''' </summary>
    Public Function SendAllClear() As Boolean

        If Module_Network.m_bStreamConnect AndAlso frmMDI.ClientState = eNetNoteStateCollections.STATE_ON_ROOM_CONNECTION Then
            Dim msgResult As DialogResult
            msgResult = frmMDI.ShowObvanorMsgBoxOkCancel(PSMGetString(1423))
            If msgResult = DialogResult.OK Then
                If frmMDI.GetUserType = 0 Then
                    ' User type 0 wraps the action-97 message (argument 7) in a lock/unlock pair;
                    ' other users send action 97 with argument 4 and no lock.
                    frmMDI.SendLockOrUnLock(True, CByte(7))
                    frmMDI.SendAction(97, 7, 1UI, -1)
                    frmMDI.SendLockOrUnLock(False)
                Else
                    frmMDI.SendAction(97, 4, 1UI, -1)
                End If

                Return True
            Else
                Return False
            End If

        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Clears ink, all figures (netAction 0) and the three layer graphics to transparent. picMain
    ''' itself is not invalidated here; only the edit layer is, and only in modes 71 and 96.
    ''' </summary>
    Public Sub AllClearObject()
        ConsoleWriteLine(" AllClearObject ")

        AllInkClear()
        AllFigureClear(0)
        'Drawing Base layer
        CreateBmp(True)
        m_GrBmp.Clear(Color.Transparent)
        'Drawing Background layer
        m_GrLayer.Clear(Color.Transparent)

        'Drawing Editing layer 
        m_EditLayer.Clear(Color.Transparent)


        If m_nMode = 71 Or m_nMode = 96 Then
            picEditLayer.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' m_bTouchRun works as a re-entry guard: a call made while a clear is running returns at once.
    ''' The redraw and invalidate steps that follow repaint the now-empty figure set.
    ''' </summary>
    Public Sub AllClear(Optional netAction As Byte = 0)
        If m_bTouchRun Then Return
        m_bTouchRun = True
        ConsoleWriteLine("All Clear ")
        AllInkClear()
        AllFigureClear(netAction)
        ReDrawBitmap(False, False, False)

        picMain.Invalidate()
        If m_nMode = 71 Or m_nMode = 96 Then
            picEditLayer.Invalidate()
        End If
        m_bTouchRun = False
    End Sub
    'All INK Clear
    Public Sub AllInkClear()
        ' While a stroke is being collected, nothing is deleted, so that stroke and all earlier
        ' ones survive the clear.
        Dim tempStrokes As Microsoft.Ink.Strokes = myInk.Ink.Strokes
        If Not myInk.CollectingInk Then
            myInk.Ink.DeleteStrokes(tempStrokes)
        End If
    End Sub
    ''' <summary>
    ''' Enable or disable requests that arrive mid-stroke are ignored.
    ''' </summary>
    Public Sub SetInkMode(b As Boolean)
        If Not myInk.CollectingInk Then
            myInk.Enabled = b
        End If

    End Sub
    ''' <summary>
    ''' Declared without a return type, so the Boolean comes back as Object.
    ''' </summary>
    Public Function GetInkMode()
        Dim b = myInk.Enabled
        Return b
    End Function
    ''' <summary>
    ''' Chooses what to clear from the connection state and netAction. Busy with netAction 4 clears
    ''' only the current sender's received figures; busy with any other value clears local and all
    ''' received figures; connected but not busy clears local figures, plus all received ones for
    ''' user type 0; offline clears local figures only. The selection and group lists are emptied in
    ''' every case.
    ''' </summary>
    Public Sub AllFigureClear(ByVal netAction As Byte)

        If m_bStreamConnect Then
            If frmMDI.ClientState = IMG_CLIENT_BUSY Then
                If netAction = 4 Then
                    'login user clear                    
                    RecvData_Clear_CurentUsr()
                Else
                    '전체 삭제 local clear by user clear
                    Figure_Local_Clear()
                    RecvData_Clear_All()
                End If
            Else
                Figure_Local_Clear()
                ' Outside state IMG_CLIENT_BUSY, received figures are cleared only for user type 0.
                If frmMDI.GetUserType = 0 Then
                    RecvData_Clear_All()
                End If
            End If
        Else
            Figure_Local_Clear()
        End If
        m_SelFig.Clear()
        m_GroupFig.Clear()
    End Sub

    ''' <summary>
    ''' User type 17, while streaming and unlocked, removes only non-shared figures. SetFigureList
    ''' marks figures it makes under that same condition as not shared. Every other case disposes
    ''' and removes all figures.
    ''' </summary>
    Public Sub Figure_Local_Clear()
        Dim tempFig As CFigure
        Dim i As Integer
        Dim cnt As Boolean
        If m_bStreamConnect AndAlso frmMDI.GetUserType = 17 Then
            cnt = True
        Else
            cnt = False
        End If

        If (cnt And m_bStreamUnLock) Then
            Try
                ' Runs backwards so that RemoveAt does not shift the indexes still to be visited.
                ' An exception stops the loop, and the remaining figures stay in the list.
                For i = FigureL.Count - 1 To 0 Step -1
                    tempFig = FigureL(i)
                    If tempFig.m_bShared Then Continue For

                    tempFig.Dispose()
                    FigureL.RemoveAt(i)
                Next
            Catch ex As Exception
                ConsoleWriteLine("Figure_Local_Clear Clear Memory {0}", ex.Message)
            End Try
        Else
            Try
                For Each tempFig In FigureL
                    tempFig.Dispose()
                Next
            Catch ex As Exception
                ConsoleWriteLine("Figure_Local_Clear Clear Memory {0}", ex.Message)
            End Try
            ' Runs outside the Try, so the list is emptied even if a Dispose throws.
            FigureL.Clear()
        End If
    End Sub
    ''' <summary>
    ''' Disposes and then drops the figures, bitmap and secondary bitmap stored under currentRecvId.
    ''' The three Remove calls run even if a disposal throws.
    ''' </summary>
    Public Sub RecvData_Clear_CurentUsr()
        Dim fg As CFigure
        If m_RecvFigList.ContainsKey(currentRecvId) Then
            Try
                For Each fg In m_RecvFigList.Item(currentRecvId)
                    fg.Dispose()
                Next
                If m_RecvBmpList.ContainsKey(currentRecvId) Then
                    If Not m_RecvBmpList.Item(currentRecvId) Is Nothing Then m_RecvBmpList.Item(currentRecvId).Dispose()
                End If
                If m_RecvHBmpList.ContainsKey(currentRecvId) Then
                    If Not m_RecvHBmpList.Item(currentRecvId) Is Nothing Then m_RecvHBmpList.Item(currentRecvId).Dispose()
                End If
            Catch ex As Exception
                ConsoleWriteLine("Figure_Sender_Clear Clear Memory {0}", ex.Message)
            End Try
            m_RecvFigList.Remove(currentRecvId)
            m_RecvBmpList.Remove(currentRecvId)
            m_RecvHBmpList.Remove(currentRecvId)
        End If
    End Sub
    ''' <summary>
    ''' One exception stops all later disposals, but the three Clear calls after the Try still run,
    ''' so every entry is dropped either way.
    ''' </summary>
    Public Sub RecvData_Clear_All()
        Try
            For Each tempKey As String In m_RecvFigList.Keys
                For Each fg As CFigure In m_RecvFigList.Item(tempKey)
                    fg.Dispose()
                Next
            Next
            For Each tempKey As String In m_RecvBmpList.Keys
                m_RecvBmpList.Item(tempKey).Dispose()
            Next
            For Each tempKey As String In m_RecvHBmpList.Keys
                m_RecvHBmpList.Item(tempKey).Dispose()
            Next
        Catch ex As Exception
            ConsoleWriteLine("Figure_Server_Clear Clear Memory {0}", ex.Message)
        End Try
        m_RecvFigList.Clear()
        m_RecvBmpList.Clear()
        m_RecvHBmpList.Clear()
    End Sub

#Region "Dirty work"
    ''' <summary>
    ''' Defaults to redrawing, using the current mode, sub-mode and mouse-down/up points, with no
    ''' selection, no point array and zero angles.
    ''' </summary>
    Public Function SetFigureList() As CFigure
        Return SetFigureList(True)
    End Function
    Public Function SetFigureList(ByVal bReDraw As Boolean) As CFigure
        Return SetFigureList(m_nMode, m_nSubMode, Me.m_ptMouseDown, Me.m_ptMouseUp, bReDraw, False)
    End Function
    Public Function SetFigureList(ByVal nMode As Integer, ByVal nSubMode As Integer, ByVal ptMouseDown As PointF, ByVal ptMouseUp As PointF, ByVal bReDraw As Boolean, ByVal bSelect As Boolean) As CFigure
        Return SetFigureList(nMode, nSubMode, ptMouseDown, ptMouseUp, Nothing, bReDraw, bSelect)
    End Function

    Public Function SetFigureList(ByVal nMode As Integer, ByVal nSubMode As Integer, ByVal ptMouseDown As PointF, ByVal ptMouseUp As PointF, ByVal pts() As PointF, ByVal bReDraw As Boolean, ByVal bSelect As Boolean) As CFigure
        Return SetFigureList(nMode, nSubMode, ptMouseDown, ptMouseUp, pts, 0, 0, bReDraw, bSelect)
    End Function

    ''' <summary>
    ''' Builds one figure from two points, plus an optional point array and arc angles. It returns
    ''' Nothing if CheckValidateFigure rejects the rounded points, or if an image drop fails to
    ''' send. Otherwise the figure is always added to FigureL.
    ''' </summary>
    Public Function SetFigureList(ByVal nMode As Integer, ByVal nSubMode As Integer, ByVal ptMouseDown As PointF, ByVal ptMouseUp As PointF, ByVal pts() As PointF, ByVal startAngle As Single, ByVal sweepAngle As Single, ByVal bReDraw As Boolean, ByVal bSelect As Boolean) As CFigure

        If Not CheckValidateFigure(nMode, Point.Round(ptMouseDown), Point.Round(ptMouseUp)) Then
            Return Nothing
        End If

        Dim cFig As New CFigure
        cFig.m_nMode = nMode
        cFig.m_nSubMode = nSubMode
        cFig.m_ptStart = ptMouseDown
        cFig.m_ptEnd = ptMouseUp
        ' Both the original and the current work-area size start as the current client size of
        ' picMain.
        cFig.m_WorkAreaOrg = picMain.ClientSize
        cFig.m_WorkAreaCur = picMain.ClientSize
        cFig.m_nAlpha = g_AlphaVal
        ' Figures made by user type 17 while streaming and unlocked are not shared, so
        ' Figure_Local_Clear removes them in that state.
        If m_bStreamConnect AndAlso frmMDI.GetUserType = 17 AndAlso m_bStreamUnLock Then
            cFig.m_bShared = False
        End If
        Select Case nMode

            Case 90
                cFig.m_Stroke = New CPNFStroke()
                cFig.m_Color = m_PenColor
                cFig.m_nThick = m_PenThick
                ' m_Stroke is set to this figure's new stroke, with its sub-mode set to the pen
                ' mode.
                m_Stroke = cFig.m_Stroke
                m_Stroke.m_nSubMode = nMode

            Case 91
                cFig.m_Stroke = New CPNFStroke()
                cFig.m_Color = m_HPenColor
                cFig.m_nThick = m_HPenThick
                m_Stroke = cFig.m_Stroke
                m_Stroke.m_nSubMode = nMode
                ' The highlighter's alpha comes from Htransparency and replaces g_AlphaVal. For
                ' example, 0.5 gives CInt(127.5) = 128, because CInt rounds halves to the even
                ' number.
                cFig.m_nAlpha = CInt(255 * Htransparency)

            Case 92
                cFig.m_Stroke = New CPNFStroke()
                cFig.m_Color = m_BPenColor
                cFig.m_nThick = m_BPenThick
                m_Stroke = cFig.m_Stroke
                m_Stroke.m_nSubMode = nMode

            Case 12
                ' Only eraser sub-modes 42 to 44 take their width from the eraser cursor.
                If (nSubMode >= 42 And nSubMode <= 44) Then
                    cFig.m_nEraserThick = m_nEraserCursorWidth
                End If

            Case 5, 6, 7, 4

                cFig.m_Color = m_FigColor
                cFig.m_bFillYN = g_FigFillYn
                cFig.m_nLineShape = g_LineShape
                cFig.m_nThick = Me.m_FigThick
                cFig.m_nEraserThick = m_FigThick
                cFig.m_nStartAngle = startAngle
                cFig.m_nSweepAngle = sweepAngle

            Case 9
                cFig.m_text = ""

                '2014 0117
                cFig.m_bResize = True
                cFig.m_bDrawText = False
                bEditOriginalText = False

            Case 18

                cFig.m_ptStart.X = ptMouseDown.X
                cFig.m_ptStart.Y = ptMouseDown.Y

                cFig.m_ptEnd.X = ptMouseUp.X
                cFig.m_ptEnd.Y = ptMouseUp.Y
                ' The figure gets its own copy of m_Image, and the original is disposed, so
                ' m_Image cannot be drawn from after this line.
                cFig.m_Img = New Bitmap(m_Image)
                m_Image.Dispose()


                If m_bStreamConnect AndAlso frmMDI.ClientState = eNetNoteStateCollections.STATE_ON_ROOM_CONNECTION Then
                    Dim tempb = frmMDI.SendDropImage(m_ImgUrl, cFig)
                    ' If the drop cannot be sent, the figure is disposed and never listed.
                    If Not tempb Then
                        cFig.Dispose()
                        Return Nothing
                    End If
                End If
            Case 8
                cFig.m_Color = m_FigColor
                '2014 0117
                cFig.m_bFillYN = g_FigFillYn
                cFig.m_nLineShape = g_LineShape
                ' Drawing thickness is scaled by the zoom rate, while the eraser thickness keeps
                ' the unscaled value.
                cFig.m_nThick = Me.m_FigThick * m_dZoomRate
                cFig.m_nEraserThick = m_FigThick
                cFig.SetPoints(pts)

            Case Else

        End Select
        cFig.MakeFigure()
        FigureL.Add(cFig)
        If bSelect Then
            ' Selecting the new figure first unselects all others, so it becomes the only selected
            ' figure.
            SetFigUnSelect()
            cFig.m_bSelected = True
            m_SelFig.Add(cFig)
            SetFigSelectGroup()
            SetEditOriginFigures()
        End If
        Dim tempReg As Region
        If bReDraw Then
            ' A selected figure needs a full redraw. Otherwise m_GrBmp is recreated over m_Bmp and
            ' only the new figure is painted onto it.
            If bSelect Then
                ReDrawBitmap()
            Else
                m_GrBmp.Dispose()
                m_GrBmp = Graphics.FromImage(m_Bmp)
                m_GrBmp.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                cFig.DrawFigure(m_GrBmp)
            End If
            ' Only the figure's own region of picMain is invalidated, not the whole control.
            tempReg = cFig.GetInvalidateRegion(Me.m_GrMain)

            picMain.Invalidate(tempReg)

            tempReg.Dispose()

        End If
        Return cFig
    End Function


    Public Sub SetVK()

    End Sub

#End Region

    ''' <summary>
    ''' Repaints the region of each selected figure except erasers (mode 12), then refreshes the
    ''' preview.
    ''' </summary>
    Public Sub InvalidateSelectFig()
        Dim tempFig As CFigure
        For Each tempFig In m_SelFig
            If tempFig.m_nMode <> 12 Then InvalidateFig(tempFig)
        Next
        '2014 0110 perfromace
        RefreshPreview(False, True)
    End Sub
    Public Sub InvalidateFig(ByVal fg As CFigure)
        Dim reg As Region = fg.GetInvalidateRegion(m_GrMain)
        picMain.Invalidate(reg)
        reg.Dispose()
    End Sub

    ''' <summary>
    ''' Opens the TabletTip key read-only under HKLM, and calls ShowVKeyboard when the key is absent
    ''' or has no subkeys. When subkeys exist, no keyboard is shown.
    ''' </summary>
    Public Sub ViewVK(b As Boolean)
        Dim VKREG As RegistryKey = Microsoft.Win32.Registry.LocalMachine
        Dim regKey As RegistryKey = Nothing
        ' The key is opened read-only and is Nothing if absent; on 64-bit systems it is the
        ' Wow6432Node one.
        If (Environment.Is64BitOperatingSystem) Then
            regKey = VKREG.OpenSubKey("Software\Wow6432Node\Microsoft\TabletTip", False)
        Else
            regKey = VKREG.OpenSubKey("Software\Microsoft\TabletTip", False)
        End If


        If regKey Is Nothing Then
            'Kiosk (Windows RT 8)
            ShowVKeyboard()

        ElseIf regKey.SubKeyCount = 0 Then
            ShowVKeyboard()
        End If
        If regKey IsNot Nothing Then regKey.Close()

    End Sub

#Region " 0331 이벤트 통폐합"


    ''' <summary>
    ''' Clicks are ignored during load or network start-up, and only the right button does anything.
    ''' </summary>
    Private Sub picMain_MouseClick(sender As Object, e As MouseEventArgs) Handles picMain.MouseClick
        If bLoadTimer Then Exit Sub
        If Module_Network.m_bStartNetworking = True Then Exit Sub
        If e.Button = Windows.Forms.MouseButtons.Right Then
            DoRightButton(e.Location)
        End If
    End Sub
    Private Sub picEditLayer_LostFocus(sender As Object, e As EventArgs) Handles picEditLayer.LostFocus
        ConsoleWriteLine("picEditLayer_LostFocus")
    End Sub
    Private Sub picEditLayer_MouseClick(sender As Object, e As MouseEventArgs) Handles picEditLayer.MouseClick
        If bLoadTimer Then Exit Sub

        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' Edit-layer coordinates are converted to picMain coordinates before the right-button
            ' handler runs.
            DoRightButton(GetEditPoint(e.Location))
        Else
            ' In mode 25 a left click zooms in one step with sub-mode 69 and out one step with
            ' sub-mode 70.
            If m_nMode = 25 Then
                Select Case m_nSubMode
                    Case 69
                        Me.Zoom(1)
                    Case 70
                        Me.Zoom(-1)

                End Select

            End If
        End If

    End Sub
    ''' <summary>
    ''' Replaces m_DrawPen with a round-capped pen for pen mode 90, 91 or 92, and sets the cursor to
    ''' match. GetRealThick converts the stored thickness against BoardSave's original work area, or
    ''' against picMain's client size when that area is empty. Any exception is only logged.
    ''' </summary>
    Public Sub SetConfigPen()

        Try
            If Not Me.m_DrawPen Is Nothing Then
                Me.m_DrawPen.Dispose()
            End If
            Dim tempSize = If(BoardSave.m_WorkAreaOrg = Size.Empty, picMain.ClientSize, BoardSave.m_WorkAreaOrg)
            Dim cThickRate As Single = 1.0F

            Select Case m_nMode
                Case 90

                    cThickRate = Convert.ToSingle(GetRealThick(m_PenThick, tempSize) * cThickRate)
                    m_DrawPen = New Pen(m_PenColor, cThickRate)


                    SetCursorFromPen(CInt(cThickRate), m_DrawPen.Color)

                Case 91

                    cThickRate = Convert.ToSingle(GetRealThick(m_HPenThick, tempSize) * cThickRate)
                    ' The highlighter pen is forced fully opaque; the highlighter figure's
                    ' transparency is held in m_nAlpha, which SetFigureList sets.
                    If m_HPenColor.A <> 255 Then
                        m_HPenColor = Color.FromArgb(255, m_HPenColor.R, m_HPenColor.G, m_HPenColor.B)
                    End If
                    m_DrawPen = New Pen(m_HPenColor, cThickRate)
                    SetCursorFromPen(CInt(cThickRate), m_DrawPen.Color)

                Case 92
                    cThickRate = Convert.ToSingle(GetRealThick(m_BPenThick, tempSize) * cThickRate)

                    m_DrawPen = New Pen(m_BPenColor, cThickRate)

                    If g_BrushShape = 103 Then
                        SetCursorFromPen(CInt(cThickRate), m_DrawPen.Color)
                    Else
                        ' With any brush shape other than 103, the cursor is drawn at 40% of the
                        ' pen width; a width of 20 gives CInt(8.0) = 8.
                        SetCursorFromPen(CInt(cThickRate * 0.4), m_DrawPen.Color)
                    End If

            End Select

            m_DrawPen.StartCap = LineCap.Round

            m_DrawPen.EndCap = LineCap.Round

            m_DrawPen.LineJoin = LineJoin.Round
        Catch ex As Exception
            MyConsoleWrite("SetConfigPen : " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Maps a point from picEditLayer client coordinates to picMain client coordinates, going
    ''' through screen coordinates.
    ''' </summary>
    Public Function GetEditPoint(ByVal pt As Point) As Point

        Return picMain.PointToClient(picEditLayer.PointToScreen(pt))

    End Function


    ''' <summary>
    ''' One handler serves all three picture boxes. It ignores right-button presses, presses during
    ''' a drag and presses while the popup menu is open, and always passes a fixed pressure of 255.
    ''' </summary>
    Private Sub picMain_MouseDown(sender As Object, e As MouseEventArgs) Handles picMain.MouseDown, picSub.MouseDown, picEditLayer.MouseDown

        '2016
        If m_bDrag Then Exit Sub
        If e.Button = Windows.Forms.MouseButtons.Right Then Exit Sub

        If popMenu.Visible Then Exit Sub

        ' Marks the drag as mouse-driven; the move handler relies on this flag to let moves
        ' through while m_bDrag is set.
        m_bRealMouseDrag = True

        If (Control.ModifierKeys And Keys.Control) = Keys.Control Then
            ' With Ctrl held, the four-argument overload is called directly, so the checks in the
            ' three-argument wrapper below do not run on this path.
            picMainDoMouseDown(e.Location, e.Button, 255, True)
        Else
            picMainDoMouseDown(e.Location, e.Button, 255)
        End If

    End Sub

    ''' <summary>
    ''' Filters a press, then forwards it with the last flag set to False. When bPenConnect and
    ''' bPenCCalibMode are both set, modes 96, 71, 12 and 9 always pass. Mode 91 passes when
    ''' ObvanorModelCode is 4. Any other case passes only if bAllowMouseDrawWithPen is set.
    ''' </summary>
    Public Sub picMainDoMouseDown(ByVal e As PointF, ByVal btn As Integer, ByVal press As Integer)
        If bLoadTimer Then Exit Sub
        If Module_Network.m_bStartNetworking Then Exit Sub

        If bPenConnect And bPenCCalibMode Then
            Select Case m_nMode
                Case 96, 71, 12, 9
                Case Else
                    If Not (ObvanorModelCode = 4 And m_nMode = 91) Then
                        If Not bAllowMouseDrawWithPen Then Exit Sub
                    End If
            End Select
        End If

        picMainDoMouseDown(e, btn, press, False)
    End Sub

    Private Sub picMain_MouseMove(sender As Object, e As MouseEventArgs) Handles picMain.MouseMove, picSub.MouseMove, picEditLayer.MouseMove
        If m_bMenuOpen Then Exit Sub
        ' While m_bDrag is set, only moves from a drag begun by a real mouse press are handled.
        If m_bDrag And Not m_bRealMouseDrag Then Exit Sub

        If (Control.ModifierKeys And Keys.Control) = Keys.Control Then
            picMainDoMouseMove(e.Location, e.Button, 255, True)
        Else
            picMainDoMouseMove(e.Location, e.Button, 255)
        End If

        ' In expanded full screen, when not dragging, the guide is shown while the pointer is
        ' within 30 pixels of the form's top and hidden otherwise. The form's own pointer position
        ' is used because e is relative to whichever picture box raised the event.
        If frmMDI.MainMenuStripControl1.bExpandFullScreen And Not m_bDrag Then
            If Me.PointToClient(Control.MousePosition).Y <= 30 Then
                frmMDI.ShowfullScreenGuide(ONENOTE_PUSH_TIME)
            Else
                frmMDI.HidefullScreenGuide()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Applies the same filters as picMainDoMouseDown and forwards the move with the last flag set
    ''' to False.
    ''' </summary>
    Public Sub picMainDoMouseMove(ByVal e As PointF, ByVal btn As Integer, ByVal Press As Integer)
        If bLoadTimer Then Exit Sub
        If Module_Network.m_bStartNetworking Then Exit Sub

        If bPenConnect And bPenCCalibMode Then
            Select Case m_nMode
                Case 96, 71, 12, 9
                Case Else
                    If Not (ObvanorModelCode = 4 And m_nMode = 91) Then
                        If Not bAllowMouseDrawWithPen Then Exit Sub
                    End If
            End Select
        End If

        picMainDoMouseMove(e, btn, Press, False)
    End Sub


#End Region


End Class
