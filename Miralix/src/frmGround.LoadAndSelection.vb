' Manages figure and ink selection, group edits, the right-click edit menu, keyboard shortcuts,
' form start-up, page sizing and pen settings kept in the registry. Selection state is shared
' through m_SelFig (selected figures) and m_GroupFig (their group frame), and m_nMode decides
' whether figures or ink strokes are acted on. After a drag, ReGroup applies the group's resize,
' rotate or move to each member, rebuilds the group and clears both overlay layers. DoRightButton
' asks SetEditMenuCheck which commands apply, and the key handlers call the same actions. On load
' the stylus is set up and LoadProperty reads the registry; SaveProperty writes the values back.
Option Strict Off
Option Explicit On

Imports PenRecognize
Imports TalreLor
Imports System.IO
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices
Imports BizCom
Imports System.Data.OleDb
Imports System.Drawing.Imaging
Imports Microsoft.StylusInput
Imports Microsoft.StylusInput.PluginData
Imports Microsoft.Ink

Partial Public Class frmGround
    Inherits System.Windows.Forms.Form
    Implements IStylusAsyncPlugin

    ' 현재 마우스포인터 상태

    ' Scale

    'mainbox의 original size 

    ' tab key etc...

    Public Sub SetFigSelect(ByVal bSel As Boolean)
        ' bSel False clears the selection and True selects everything; only FIGEDIT, FIGGROUP and
        ' INKEDIT are handled, and any other mode leaves the selection as it is.
        Select Case m_nMode
            Case FIGEDIT, FIGGROUP
                If bSel = False Then
                    If m_SelFig IsNot Nothing Then
                        If m_SelFig.Count > 0 Then
                            Dim qq As CFigure
                            Dim o As Object
                            m_bEditFigRedraw = True
                            For Each o In m_SelFig
                                qq = CType(o, CFigure)
                                qq.m_bSelected = False
                                ' Clearing m_GroupParent detaches each figure from the group
                                ' before m_GroupFig is cleared, so no figure keeps a link to an
                                ' emptied group. If m_SelFig is Nothing or empty, m_GroupFig is
                                ' not cleared here.
                                qq.m_GroupParent = Nothing
                            Next o

                            m_SelFig.Clear()
                            m_GroupFig.Clear()
                        End If
                    End If

                Else
                    Dim cFig As CFigure

                    m_bEditFigRedraw = True
                    ' Both lists are emptied before refilling, so selecting all twice does not add
                    ' figures twice.
                    m_SelFig.Clear()
                    m_GroupFig.Clear()
                    ' In a streamed session a student selects only when m_bStreamUnLock is set,
                    ' and then only figures whose m_bShared is False. When locked, nothing is
                    ' selected, but SetFigSelectGroup still runs on the empty list.
                    If m_bStreamConnect AndAlso frmMDI.GetUserType = Consts.USER_TYPE_STUDENT Then
                        '학생
                        If m_bStreamUnLock Then
                            '선택 잠금 풀였으면
                            For Each cFig In FigureL
                                If cFig.m_bShared = True Then
                                Else
                                    cFig.m_bSelected = True
                                    m_SelFig.Add(cFig)
                                End If
                            Next cFig
                        End If
                    Else
                        For Each cFig In FigureL
                            cFig.m_bSelected = True
                            m_SelFig.Add(cFig)
                        Next cFig
                    End If
                    ' Runs after the selection list is complete so the group is built from the
                    ' final set.
                    SetFigSelectGroup()
                End If
            Case INKEDIT
                If bSel = False Then
                    ' Selection is reset only when it holds strokes.
                    If myInk.Selection.Count > 0 Then
                        myInk.Selection = Nothing
                    End If
                Else
                    ' Assigning the whole Strokes collection selects every stroke on the page.
                    myInk.Selection = myInk.Ink.Strokes
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Ends a group edit. With a group, every selected figure receives the group's change and the
    ''' group is rebuilt; without one, only the first selected figure is re-made when it is rotated.
    ''' The two drawing layers are cleared in every path.
    ''' </summary>
    Public Sub ReGroup()
        If m_GroupFig.IsExistGroup Then
            ' The center and angle are read before any figure moves, so rotation pivots on the
            ' group's center as it was before the edit.
            Dim fcent As PointF = m_GroupFig.m_Fig.GetCenterPointWithRate()
            Dim dOrgAngle As Double = m_GroupFig.m_dAngle
            Select Case m_nSubMode
                Case FIGSIZE
                    Dim cFig As CFigure
                    Dim o As Object
                    For Each o In m_SelFig
                        cFig = CType(o, CFigure)
                        cFig.m_bSelected = True
                        ' Each member gets the same move built from the mouse-up and mouse-down
                        ' points, both passed through GetEditPoint, then ReSizeFigure; the group
                        ' frame gets the same move and is rebuilt.
                        cFig.MoveFigure(m_nSubMode, GetEditPoint(Point.Round(m_ptMouseUp)), GetEditPoint(Point.Round(m_ptMouseDown)))
                        cFig.ReSizeFigure()
                    Next o
                    If m_GroupFig.IsExistGroup Then
                        m_GroupFig.m_Fig.MoveFigure(m_nSubMode, GetEditPoint(Point.Round(m_ptMouseUp)), GetEditPoint(Point.Round(m_ptMouseDown)))
                        m_GroupFig.m_Fig.MakeFigure()
                    End If
                Case FIGROTATE
                    Dim ptCentPosi As PointF
                    Dim ptOblique As PointF
                    Dim cFig As CFigure
                    Dim o As Object
                    For Each o In m_SelFig
                        cFig = CType(o, CFigure)
                        ' Members move only when the group angle is nonzero. Each member's center
                        ' is rotated around the group center, and the offset is rescaled from the
                        ' current to the original work area. Example: an X offset of 10 with
                        ' original width 768 and current width 1536 gives 5.
                        If dOrgAngle <> 0.0# Then
                            ptCentPosi = cFig.GetCenterPointWithRate
                            ptOblique = CUtil.RotatePoint(ptCentPosi, fcent, dOrgAngle)
                            Select Case cFig.m_nMode
                                ' These modes are rebuilt, then MakeStrokeRotateZero runs, and
                                ' they are rebuilt once more after the Select.
                                Case PAGE, PAGEVIA, URL
                                    cFig.MoveFigure(FIGSIZE, _
                                                    CDbl((ptOblique.X - ptCentPosi.X) * cFig.m_WorkAreaOrg.Width / cFig.m_WorkAreaCur.Width), _
                                                    CDbl((ptOblique.Y - ptCentPosi.Y) * cFig.m_WorkAreaOrg.Height / cFig.m_WorkAreaCur.Height))
                                    cFig.m_dFigAngle += dOrgAngle
                                    cFig.MakeFigure()
                                    cFig.MakeStrokeRotateZero()
                                Case Else
                                    cFig.MoveFigure(FIGSIZE, _
                                           CDbl((ptOblique.X - ptCentPosi.X) * cFig.m_WorkAreaOrg.Width / cFig.m_WorkAreaCur.Width), _
                                           CDbl((ptOblique.Y - ptCentPosi.Y) * cFig.m_WorkAreaOrg.Height / cFig.m_WorkAreaCur.Height))
                                    cFig.m_dFigAngle += dOrgAngle
                            End Select
                            cFig.MakeFigure()
                        End If
                    Next o
                Case Else
                    Dim rcCent As PointF = m_GroupFig.m_Fig.GetCenterPointWithRate()
                    Dim rcGrp As RectangleF = m_GroupFig.m_Fig.GetRectWithRate()
                    ' Other sub modes move the whole group from the mouse-move and mouse-down
                    ' points, using the group's center and bounds taken before the move.
                    m_GroupFig.MoveGroup(m_nSubMode, m_ptMouseMove, m_ptMouseDown, rcCent, rcGrp, True)
            End Select
            ' Only a moderator in a streamed session sends the change, and only after the members
            ' have been updated.
            If m_bStreamConnect AndAlso frmMDI.ClientState = Consts.ROLE_TYPE_MODERATOR Then
                Call SetSendEditMoveFigures()
            End If
            ' InitValue then ReMakeFigure resets the group's edit values and rebuilds its frame
            ' from the moved members.
            Call m_GroupFig.InitValue()
            Call m_GroupFig.ReMakeFigure()
        Else
            ' With no group, only the first selected figure is considered; the moderator's send
            ' happens before its rotation is rebuilt.
            If m_SelFig IsNot Nothing AndAlso m_SelFig.Count > 0 Then
                If m_bStreamConnect AndAlso frmMDI.ClientState = Consts.ROLE_TYPE_MODERATOR Then
                    Call SetSendEditMoveFigures()
                End If
                Dim cFig As CFigure = CType(m_SelFig.Item(0), CFigure)
                Dim dOrgAngle As Double = cFig.m_dFigAngle
                ' Nothing is rebuilt when the figure's angle is 0. For PAGE, PAGEVIA and URL the
                ' strokes are reset to zero rotation first, and SetFigSelectGroup rebuilds the
                ' group afterwards.
                If dOrgAngle <> 0.0# Then

                    Select Case cFig.m_nMode
                        Case PAGE, PAGEVIA, URL
                            cFig.MakeStrokeRotateZero()
                    End Select

                    cFig.MakeFigure()
                    SetFigSelectGroup()
                End If
            End If
        End If

        ' Both layers are cleared to transparent so no drag outline is left on screen.
        m_GrLayer.Clear(Color.Transparent)
        m_EditLayer.Clear(Color.Transparent)
    End Sub
    ''' <summary>
    ''' Deselects through SetFigSelect(False), then clears both overlay layers so selection marks
    ''' disappear.
    ''' </summary>
    Public Sub SetFigUnSelect()
        ConsoleWriteLine("SetFigUnSelect Sel Count = {0}", m_SelFig.Count)

        SetFigSelect(False)

        m_GrLayer.Clear(Color.Transparent)
        m_EditLayer.Clear(Color.Transparent)
    End Sub

    Public Sub DoRightButton(ByVal location As Point)

        ' Each menu item gets localized text from PSMGetString and a new font of the Korean locale
        ' family at its current size, on every right click.
        copyMenuItem.Text = CBizCom.PSMGetString(PSM_COPY_MENU)
        copyMenuItem.Font = New Font(CBizCom.GetLocaleFont(CBizCom.KOREA), copyMenuItem.Font.Size)
        cutMenuItem.Text = CBizCom.PSMGetString(PSM_CUT_MENU)
        cutMenuItem.Font = New Font(CBizCom.GetLocaleFont(CBizCom.KOREA), cutMenuItem.Font.Size)
        pasteMenuItem.Text = CBizCom.PSMGetString(PSM_PASTE_MENU)
        pasteMenuItem.Font = New Font(CBizCom.GetLocaleFont(CBizCom.KOREA), pasteMenuItem.Font.Size)
        DeleteToolStripMenuItem.Text = CBizCom.PSMGetString(PSM_DELETE_MENU)
        DeleteToolStripMenuItem.Font = New Font(CBizCom.GetLocaleFont(CBizCom.KOREA), DeleteToolStripMenuItem.Font.Size)
        SelectAllToolStripMenuItem.Text = CBizCom.PSMGetString(PSM_SELECTALL_MENU)
        SelectAllToolStripMenuItem.Font = New Font(CBizCom.GetLocaleFont(CBizCom.KOREA), SelectAllToolStripMenuItem.Font.Size)
        SendBookToEmail.Text = CBizCom.PSMGetString(PSM_ATTACH_MAIL_PAGE)
        SendBookToEmail.Font = New Font(CBizCom.GetLocaleFont(CBizCom.KOREA), SendBookToEmail.Font.Size)

        ConvertToNext.Text = CBizCom.PSMGetString(PSM_CONVERT_NEXT)
        ConvertToNext.Font = New Font(CBizCom.GetLocaleFont(CBizCom.KOREA), ConvertToNext.Font.Size)

        BringToFrontToolStripMenuItem.Text = CBizCom.PSMGetString(PSM_FRONT)
        BringToFrontToolStripMenuItem.Font = New Font(CBizCom.GetLocaleFont(CBizCom.KOREA), BringToFrontToolStripMenuItem.Font.Size)
        BringToBehindToolStripMenuItem.Text = CBizCom.PSMGetString(PSM_BEHIND)
        BringToBehindToolStripMenuItem.Font = New Font(CBizCom.GetLocaleFont(CBizCom.KOREA), BringToBehindToolStripMenuItem.Font.Size)

        Dim bChkCopyCut, bChkDel, bChkModify As Boolean
        bChkCopyCut = False

        bChkDel = False
        bChkModify = False

        Dim bPaste, bAlign, bBringObject, bUnGroup, bSelectAll, bConvert As Boolean
        ' SetEditMenuCheck resets all flags itself, so the values set above do not affect the
        ' result.
        SetEditMenuCheck(bChkCopyCut, bChkDel, bChkModify, bPaste, bSelectAll, bBringObject, bAlign, bUnGroup, bConvert)
        popMenu.Visible = True

        copyMenuItem.Enabled = bChkCopyCut
        cutMenuItem.Enabled = bChkCopyCut
        DeleteToolStripMenuItem.Enabled = bChkDel
        pasteMenuItem.Enabled = bPaste
        SelectAllToolStripMenuItem.Enabled = bSelectAll
        BringToFrontToolStripMenuItem.Enabled = bBringObject
        BringToBehindToolStripMenuItem.Enabled = bBringObject

        ' Sending the page by mail is enabled whatever the selection.
        SendBookToEmail.Enabled = True

        ConvertToNext.Enabled = bConvert

        ' The point comes in picMain coordinates; adding picMain's offset turns it into form
        ' coordinates for popMenu.Show(Me, ...).
        location.X += picMain.Location.X
        location.Y += picMain.Location.Y

        popMenu.Show(Me, location)

    End Sub


    ''' <summary>
    ''' Returns enable flags through ByRef arguments. Every flag starts False, and in modes other
    ''' than FIGEDIT, INKEDIT and FIGGROUP all stay False, paste included.
    ''' </summary>
    Public Sub SetEditMenuCheck(ByRef bChkCopyCut As Boolean, ByRef bChkDel As Boolean, ByRef bChkModify As Boolean, ByRef bPaste As Boolean, ByRef bSelAll As Boolean, ByRef bBring As Boolean, ByRef bAlign As Boolean, ByRef bUnGroup As Boolean, ByRef bConvert As Boolean)


        bChkCopyCut = False
        bChkDel = False
        bChkModify = False
        bPaste = False
        bAlign = False
        bBring = False
        bSelAll = False
        bUnGroup = False
        bConvert = False

        If Not (m_nMode = FIGEDIT Or m_nMode = INKEDIT Or m_nMode = FIGGROUP) Then
            Return
        End If

        Select Case m_nMode
            Case FIGEDIT, FIGGROUP
                Dim pFigure As CFigure
                Dim cFig As CFigure
                Dim o As Object
                ' With several figures, convert stays True only if every one is a stroke; for
                ' example, three strokes and one picture give False. An existing group turns
                ' alignment off.
                If m_SelFig.Count > 1 Then
                    bConvert = True

                    For Each o In m_SelFig
                        pFigure = CType(o, CFigure)
                        If IsStroke(pFigure.m_nMode) Then
                        Else

                            bConvert = False
                            Exit For
                        End If
                    Next o

                    bChkCopyCut = True
                    bChkDel = True
                    bChkModify = False
                    bBring = True
                    bAlign = True
                    If m_GroupFig.IsExistGroup Then
                        bBring = True
                        bAlign = False
                    End If
                    bUnGroup = True

                ElseIf m_SelFig.Count = 1 Then
                    bChkCopyCut = True
                    bChkDel = True
                    ' For a single figure, modify is off for PICTURE, VOICE and HTML, and convert
                    ' follows IsStroke. Bring is True in both branches below.
                    cFig = CType(m_SelFig.Item(0), CFigure)
                    Select Case cFig.m_nMode
                        Case PICTURE, VOICE, HTML
                            bChkModify = False
                        Case Else
                            bChkModify = True
                    End Select


                    bConvert = IsStroke(cFig.m_nMode)

                    If FigureL.Count > 1 Then
                        bBring = True
                    Else

                        bBring = True
                    End If
                End If
                ' Select all is offered whenever the page has at least one figure, even if nothing
                ' is selected.
                If FigureL.Count > 0 Then
                    bSelAll = True
                Else

                    bSelAll = False
                End If
            Case INKEDIT
                ' In ink mode, copy, cut, delete and modify depend only on whether strokes are
                ' selected; bring is always off.
                If myInk.Selection.Count > 0 Then
                    bChkCopyCut = True
                    bChkDel = True
                    bChkModify = True
                End If
                If myInk.Ink.Strokes.Count > 0 Then
                    bSelAll = True
                Else
                    bSelAll = False
                End If
                bBring = False
        End Select
        ' Paste depends on HasSelectClip in all three edit modes.
        bPaste = HasSelectClip()

        ' Streaming overrides the results above: copy, cut and paste are turned off, and students
        ' lose select all. Delete and bring are not affected.
        If m_bStreamConnect Then
            bChkCopyCut = False
            bPaste = False
            If frmMDI.GetUserType = Consts.USER_TYPE_STUDENT Then
                bSelAll = False
            End If
        End If
    End Sub
    ''' <summary>
    ''' Keys are ignored while networking starts, for a locked student, on the broadcast panel
    ''' outside streaming, and during a drag. Ctrl is read from the live keyboard state rather than
    ''' from e.
    ''' </summary>
    Private Sub frmGround_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        '강의모드 들어가는 경우.. Stream Connect Ready.. ... 등 강의 시작했을 때..
        '강의     "            Start Set....   
        If m_bStartNetworking Then
            Exit Sub
        Else
            If m_bStreamConnect AndAlso frmMDI.GetUserType = Consts.USER_TYPE_STUDENT AndAlso Not m_bStreamUnLock Then
                '학생들 잠금 
                Exit Sub
            End If
        End If

        If Not m_bStreamConnect Then
            '' 방송모드 클릭이벤트 일때
            If nCurrentNotePanel = Select_Collection.BroadCast Then
                Exit Sub
            End If
        End If

        If m_bDrag Then
            Exit Sub
        End If

        If e.Shift Then
            ' Any key pressed with Shift held clears m_bShiftPress.
            m_bShiftPress = False
        End If

        '' cut 
        If My.Computer.Keyboard.CtrlKeyDown = True AndAlso e.KeyCode = Keys.X Then
            '방송중 Cut, Copy,Paste 대한 처리 
            '방송중인경우 처리하지 않음.
            If m_bStreamConnect = True Then
                ' Returning here ends the whole handler, so no later shortcut in this event is
                ' checked while streaming.
                Exit Sub
            End If
            Call DoCutEvent()
        End If

        '' copy
        If My.Computer.Keyboard.CtrlKeyDown = True AndAlso e.KeyCode = Keys.C Then
            If m_bStreamConnect = True Then
                Exit Sub
            End If
            Call DoCopyEvent()
        End If
        '' paste
        If My.Computer.Keyboard.CtrlKeyDown = True AndAlso e.KeyCode = Keys.V AndAlso RTB Is Nothing Then
            If m_bStreamConnect = True Then
                Exit Sub
            End If
            ' Paste, like select all below, is skipped while RTB exists.
            Call DoPasteEvent()
        End If


        ' Escape ends text editing through RTB_LostFocus(True).
        If e.KeyValue = Keys.Escape Then
            If Not RTB Is Nothing Then
                RTB_LostFocus(True)
            End If
        End If

        If e.KeyValue = Keys.Delete Then
            ' Delete removes figures only in FIGEDIT and only when no text box is open.
            If RTB Is Nothing And m_nMode = FIGEDIT Then
                Call DoDeleteEvent()
            End If
        End If


        ' Ctrl+A reuses the menu handler, passing Nothing for sender and args.
        If My.Computer.Keyboard.CtrlKeyDown = True AndAlso e.KeyCode = Keys.A AndAlso RTB Is Nothing Then
            SelectAllToolStripMenuItem_Click(Nothing, Nothing)
        End If


        ' Undo and redo are disabled while streaming; the ElseIf lets one key press trigger only
        ' one of them.
        If My.Computer.Keyboard.CtrlKeyDown = True AndAlso e.KeyCode = Keys.Z AndAlso Not m_bStreamConnect Then
            Call SetUndo()
        ElseIf My.Computer.Keyboard.CtrlKeyDown = True AndAlso e.KeyCode = Keys.Y AndAlso Not m_bStreamConnect Then
            Call SetRedo()
        End If

    End Sub


    Private Sub frmGround_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
        ' Releasing either Shift key resets m_bShiftPress.
        If e.KeyCode = Keys.ShiftKey Then  'ShiftKey는 왼쪽과 오른쪽 쉬프트키가 눌렸을 때 동작 해당 동작을 막기 위해서 shift bool변수로 체크
            m_bShiftPress = False
        End If

        Select Case m_nMode
            Case FIGEDIT, INKEDIT, FIGTEXT
            Case DRAWPEN, DRAWTEMP    '글을 쓰기 전 글 입력 모드기 때문에 esc누르면 입력모드 빠져 나감

                ' In DRAWPEN and DRAWTEMP, Escape calls SetPen(True); the other mode branches do
                ' nothing.
                If e.KeyCode = Keys.Escape Then
                    SetPen(True)
                End If
            Case Else
        End Select

        ' Escape also leaves full screen: the flag and menu check are reset before
        ' ViewFullScreen(False) is called.
        If e.KeyCode = Keys.Escape Then
            If frmMDI.MainMenuStripControl1.bExpandFullScreen = True Then
                frmMDI.MainMenuStripControl1.bExpandFullScreen = False
                frmMDI.MainMenuStripControl1.ViewFullScreen.IsChecked = False

                frmMDI.ViewFullScreen(False)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Clicking the form outside an open text box ends its editing.
    ''' </summary>
    Private Sub frmGround_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseClick
        If Not RTB Is Nothing Then
            RTB_LostFocus(True)
        End If
    End Sub

    Private Sub frmGround_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' picMain stays hidden until SetInitVisible shows it.
        Me.picMain.Visible = False
        InkReset(True)
        ' InkReset runs before the RealTimeStylus is attached to picMain; the form registers
        ' itself as the async plugin, so stylus packets reach this class.
        myStylus = New RealTimeStylus(picMain, True)
        myStylus.AsyncPluginCollection.Add(Me)
        myStylus.Enabled = True

        LoadProperty()
        m_bDrag = False
        m_bMouseDown = False

        ' Zoom starts at index 0 with rate 1.0.
        m_bTouchRun = False
        m_nZoomInx = 0
        m_dZoomRate = 1.0#

        picMain.AllowDrop = True

        ' Builds the highlighter alpha matrix from Htransparency into the shared imgattr.
        SetHPenAlpha()

        '이동시
        imgattrMove.SetColorMatrix(colMatrix2, ColorMatrixFlag.Default, ColorAdjustType.Bitmap)

        ' The full-screen exit button gets its localized tooltip.
        ToolTip1.SetToolTip(btnExitFullScreen, CBizCom.PSMGetString(TOOLTIP_FULLSCREEN))
    End Sub
    ''' <summary>
    ''' Returns new ImageAttributes with an identity color matrix except for alpha scaled by the
    ''' given value; drawing with 0.5 turns a pixel alpha of 255 into about 128. Each call creates a
    ''' new object.
    ''' </summary>
    Public Function GetimgAttr(ByVal alpha As Double) As ImageAttributes
        Dim imgattr As New System.Drawing.Imaging.ImageAttributes()
        Dim cm As System.Drawing.Imaging.ColorMatrix
        Dim ary As Single()() = New Single(4)() {New Single(4) {1, 0, 0, 0, 0}, New Single(4) {0, 1, 0, 0, 0}, New Single(4) {0, 0, 1, 0, 0}, New Single(4) {0, 0, 0, Convert.ToSingle(alpha), 0}, New Single(5) {0, 0, 0, 0, 1, 0}}
        cm = New System.Drawing.Imaging.ColorMatrix(ary)
        imgattr.SetColorMatrix(cm, System.Drawing.Imaging.ColorMatrixFlag.Default, System.Drawing.Imaging.ColorAdjustType.Bitmap)
        Return imgattr

    End Function
    ''' <summary>
    ''' Same matrix as GetimgAttr but from Htransparency, stored in the imgattr field, which is
    ''' created once and then reused.
    ''' </summary>
    Public Sub SetHPenAlpha()
        Dim cm As System.Drawing.Imaging.ColorMatrix
        If imgattr Is Nothing Then
            imgattr = New System.Drawing.Imaging.ImageAttributes()
        End If
        Dim ary As Single()() = New Single(4)() {New Single(4) {1, 0, 0, 0, 0}, New Single(4) {0, 1, 0, 0, 0}, New Single(4) {0, 0, 1, 0, 0}, New Single(4) {0, 0, 0, Convert.ToSingle(Htransparency), 0}, New Single(5) {0, 0, 0, 0, 1, 0}}
        cm = New System.Drawing.Imaging.ColorMatrix(ary)
        imgattr.SetColorMatrix(cm, System.Drawing.Imaging.ColorMatrixFlag.Default, System.Drawing.Imaging.ColorAdjustType.Bitmap)
    End Sub

    Public Sub SetInitVisible(ByVal bVisible As Boolean)
        Me.Visible = bVisible
        picMain.Visible = bVisible
        picShadows.Visible = bVisible

        ' The edit layer fills the form and is brought to the front so it lies over the other
        ' pictures.
        picEditLayer.Dock = DockStyle.Fill
        picEditLayer.BringToFront()
    End Sub

    Public Sub SetInitWorkSheet()
        Call SetInitPageSize()
        Call SetPixelToInk()
    End Sub
    ''' <summary>
    ''' Fixes the page width at 768 and derives the height from the aspect of WORKAREA_RECT_DEFAULT;
    ''' the quotient is rounded into an Integer, so a 4:3 rectangle gives 576.
    ''' </summary>
    Public Sub SetInitPageSize()
        Dim nMainWidth, nMainHeight As Integer
        nMainWidth = 768
        nMainHeight = (nMainWidth * WORKAREA_RECT_DEFAULT.Height) / WORKAREA_RECT_DEFAULT.Width

        picMain.Width = nMainWidth
        picMain.Height = nMainHeight

        ' The bitmaps are recreated for the new size before a new Graphics is taken from picMain.
        Call CreateBmp(True)

        ' The old Graphics is disposed before it is replaced.
        If Not m_GrMain Is Nothing Then m_GrMain.Dispose()

        m_GrMain = picMain.CreateGraphics
        m_GrMain.SmoothingMode = SmoothingMode.AntiAlias
        ' The unzoomed client size becomes the original work area, the base that ReGroup uses to
        ' rescale offsets.
        m_MainOrgSize = picMain.ClientSize
        BoardSave.m_WorkAreaOrg = m_MainOrgSize
        Call AutoScrollResetMargin(0, 0)
    End Sub

    ''' <summary>
    ''' Converts the pixel point (100,100) to ink space and divides by 100 to get ink units per
    ''' pixel. It needs m_GrMain, which is why SetInitWorkSheet sizes the page first; it does
    ''' nothing without myInk.
    ''' </summary>
    Public Sub SetPixelToInk()
        If myInk Is Nothing Then Exit Sub
        Dim testp As Point
        testp.X = 100
        testp.Y = 100
        myInk.Renderer.PixelToInkSpace(m_GrMain, testp)
        m_RatePixelToInk = testp.X / 100
    End Sub

    Public Sub LoadEvent()
        ' Tells listeners the current default pen color, which is read from the registry at load.
        RaiseEvent SelectedDefaultColorChanged(m_PenColor)
    End Sub

    Public Sub LoadProperty()

        'Load Colors And Maximum Undo Buffer from Registry
        Dim keyGeneral As Microsoft.Win32.RegistryKey = Nothing
        ' The True flag is passed when reading and False when saving. Missing values fall back to
        ' the defaults given in GetValue.
        If GetRegistryKey(keyGeneral, True) = True Then
            m_PenColor = System.Drawing.Color.FromArgb(CType(keyGeneral.GetValue("PenColor", System.Drawing.Color.Black.ToArgb), Integer))
            currentPenColor = m_PenColor

            m_PenThick = CType(keyGeneral.GetValue("PenThick", g_LThick1), Integer)

            m_HPenColor = System.Drawing.Color.FromArgb(CType(keyGeneral.GetValue("HPenColor", System.Drawing.Color.Yellow.ToArgb), Integer))
            m_HPenThick = CType(keyGeneral.GetValue("HPenThick", g_LThick4), Integer)

            m_BPenColor = System.Drawing.Color.FromArgb(CType(keyGeneral.GetValue("BPenColor", System.Drawing.Color.Blue.ToArgb), Integer))
            m_BPenThick = CType(keyGeneral.GetValue("BPenThick", g_LThick2), Integer)

            m_FigColor = System.Drawing.Color.FromArgb(CType(keyGeneral.GetValue("FigColor", System.Drawing.Color.Blue.ToArgb), Integer))
            m_FigThick = CType(keyGeneral.GetValue("FigThick", g_LThick2), Integer)

            ' A missing undo or page limit reads as 0 and becomes 10.
            m_nMaxUndoBuf = CType(keyGeneral.GetValue("MaxUndoBuf"), Integer)
            If m_nMaxUndoBuf = 0 Then m_nMaxUndoBuf = 10
            m_nMaxPage = CType(keyGeneral.GetValue("MaxPage"), Integer)
            If m_nMaxPage = 0 Then m_nMaxPage = 10

            ' USED needs nothing more; NOFILE, NOMATCH and OVER each call DeleteOCRLicense with
            ' the result.
            m_bTextConvert = CheckCrypt()
            Select Case m_bTextConvert
                Case CryptResult.USED
                Case CryptResult.NOFILE, CryptResult.NOMATCH
                    DeleteOCRLicense(m_bTextConvert)
                Case CryptResult.OVER
                    DeleteOCRLicense(m_bTextConvert)
            End Select

            MCU2SHOWMSG = CType(keyGeneral.GetValue("MCU2SHOWMSG", False), Boolean)
            keyGeneral.Close()
            Return
        Else


            ' Set Default Colors
            m_PenColor = System.Drawing.Color.Black
            ' With no registry key, fixed defaults are used; some differ from the registry
            ' fallbacks, such as pen thickness g_LThick2 instead of g_LThick1.
            m_PenThick = g_LThick2

            m_HPenColor = System.Drawing.Color.Yellow
            m_HPenThick = g_LThick4

            m_BPenColor = System.Drawing.Color.FromArgb(-16735256)
            m_BPenThick = g_LThick3

            m_FigColor = System.Drawing.Color.Blue
            m_FigThick = g_LThick3

            m_TextColor = System.Drawing.Color.Black

            ' Set Maximum Undo Buffer
            m_nMaxUndoBuf = 10

            ' Set Maximum Page
            m_nMaxPage = 10
            ' The license is reported as NOFILE here without calling CheckCrypt.
            m_bTextConvert = CryptResult.NOFILE

            Return
        End If
    End Sub

    ''' <summary>
    ''' Writes the current pen, highlighter, figure and text settings plus global view options to
    ''' the registry, if the key can be obtained.
    ''' </summary>
    Public Sub SaveProperty()
        Dim keyGeneral As Microsoft.Win32.RegistryKey = Nothing
        If GetRegistryKey(keyGeneral, False) = True Then
            keyGeneral.SetValue("TextColor", m_TextColor.ToArgb)
            keyGeneral.SetValue("PenColor", m_PenColor.ToArgb)
            keyGeneral.SetValue("PenThick", m_PenThick)

            keyGeneral.SetValue("HPenColor", m_HPenColor.ToArgb)
            keyGeneral.SetValue("HPenThick", m_HPenThick)

            keyGeneral.SetValue("BPenColor", m_BPenColor.ToArgb)
            keyGeneral.SetValue("BPenThick", m_BPenThick)

            keyGeneral.SetValue("FigColor", m_FigColor.ToArgb)
            keyGeneral.SetValue("FigThick", m_FigThick)

            keyGeneral.SetValue("MaxUndoBuf", m_nMaxUndoBuf)
            keyGeneral.SetValue("MaxPage", m_nMaxPage)
            keyGeneral.SetValue("Alpha", g_AlphaVal)

            keyGeneral.SetValue("LineShape", g_LineShape)
            keyGeneral.SetValue("FigFillYn", g_FigFillYn)

            'Pen Touch Only
            keyGeneral.SetValue("PenTouch", g_PenTouch)
            keyGeneral.SetValue("BrushFactor", g_BrushFactor)
            keyGeneral.SetValue("BrushShape", g_BrushShape)

            'Book Page Related
            keyGeneral.SetValue("PageViewYn", g_PageViewYn)
            keyGeneral.SetValue("FigTextViewYn", g_FigTextViewYn)
            keyGeneral.SetValue("StrokeCorrection", g_StrokeCorrectionYn)
            keyGeneral.SetValue("PageOrientation", g_PageOrientation)
            keyGeneral.SetValue("RightBtnDouble", g_RightDoubleClick)
            keyGeneral.SetValue("FnBtnSingle", g_FnSingleClick)
            keyGeneral.SetValue("FnBtnDouble", g_FnDoubleClick)


            ' Saves the default path from CBizCom, not a path chosen on this form.
            keyGeneral.SetValue("SavePath", CBizCom.DEFAULT_PATH)

            ' The open book name and page offset are saved as the last book and page.
            keyGeneral.SetValue("LastBook", BoardSave.bookName)
            keyGeneral.SetValue("LastPage", BoardSave.OffSet)
            keyGeneral.SetValue("MCU2SHOWMSG", MCU2SHOWMSG)

            keyGeneral.Close()
        End If
    End Sub

End Class
