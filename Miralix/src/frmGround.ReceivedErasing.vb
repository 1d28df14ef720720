' Handles drawing data received from other users over the network: the end of stroke segments,
' deletion of whole figures by the eraser, and the eraser changing or splitting figures.
' DrawActionUp scales each incoming point to the local canvas and appends it to the sender's
' stroke in m_RecvStroke. It draws the point onto that user's stream bitmap and builds the figure
' on the last point. It then copies the stream bitmap onto m_GrBmp and clears it.
' ReceiveEraserStroke and RecvDrawEraserCut remove figures through ReceiveEraserStroke_assist;
' RecvDrawEraserCut also rewrites or inserts figures in m_RecvFigList, FigureL or another
' worksheet's drawings, then calls SnapShot when the erase ends.
Imports Microsoft.Computing.Pegasus.PegasusServer
Imports Microsoft.Computing.Pegasus

Imports EvernoteSDK
Imports Evernote.EDAM.NoteStore
Imports Evernote.EDAM.UserStore
Imports Evernote.EDAM.Type
Imports Microsoft.StylusInput.PluginData
Imports Microsoft.StylusInput
Imports BizCom
Imports TalreLor

Partial Public Class frmGround
    Inherits System.Windows.Forms.Form
    Implements Microsoft.StylusInput.IStylusAsyncPlugin

    '図形保管配列


    '消しゴム切り取り保存用配列

    Public Sub DrawActionUp(ByVal nUsrType As Integer, ByVal _header As PNFMSG_DocHeader, ByVal ptMouse As PointF, ByVal nCount As Integer, ByVal objCmd As Integer, ByVal nPress As Integer)

        ' Decremented on every call, whichever branch below handles the point.
        streamDrawStatusCnt -= 1
        Dim usrId As String = _header.GetUserId

        ' Converts from the sender's canvas to the local picture box. For example, a sender canvas
        ' 1000 wide, a local picMain 500 wide and an X of 400 give 200.
        ptMouse.X *= CDbl(picMain.Width) / _header.canvasSize.GetPos.X
        ptMouse.Y *= CDbl(picMain.Height) / _header.canvasSize.GetPos.Y

        ' A partial stroke updates the local in-progress stroke m_Stroke. nCount is the point's
        ' index and objCmd the point total, so with objCmd 10 the last figure in FigureL is built
        ' when nCount reaches 9.
        If nUsrType = PNFDEF_MsgSubType.SendStrokingPartially Then

            m_ptMouseMove = ptMouse
            m_Stroke.AddItem(ptMouse, nPress)


            If nCount >= (objCmd - 1) Then
                CType(FigureL(FigureL.Count - 1), CFigure).MakeFigure()

            End If


        ElseIf (_header.pgNum = BoardSave.OffSet) Then
            'ノートPCだとm_RecvStrokeはnon-nullの初期化状態ではない可能性があるので
            'null チェックが必要
            If Not m_RecvStroke.ContainsKey(usrId) Then
                ' The AddItem that follows indexes m_RecvStroke directly, so this relies on
                ' DrawActionMove having added an entry for a user not yet seen.
                DrawActionMove(nUsrType, _header, ptMouse, nPress)
            End If

            m_RecvStroke(usrId).AddItem(ptMouse, nPress)

            ' The point is still recorded in the stroke above; only its on-screen drawing is
            ' skipped while m_bFirst is set.
            If m_bFirst Then
                ConsoleWriteLine("First Data skip drawing")
            Else
                Dim bLastElement As Boolean
                ' The last point of a stroke is the one whose index is objCmd - 1 or later.
                If nCount < (objCmd - 1) Then
                    bLastElement = False
                Else
                    bLastElement = True
                End If

                Select Case _header.GetObjType

                    ' Each call draws only the newest stretch of the stroke onto the sender's
                    ' stream bitmap. On the last point DrawLastQuard runs a second time with True
                    ' so the stroke's end is finished. Thickness goes through GetStreamThick so it
                    ' follows the current picMain size.
                    Case PNFDEF_ObjectType.Pen
                        Dim g2 As Graphics = Graphics.FromImage(GetStreamBmpFromUsrId(usrId))
                        g2.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                        Dim penThick As Single = GetStreamThick(m_Net_PenThick(usrId), picMain.Size)
                        Dim pn As System.Drawing.Pen = New Pen(m_Net_PenColor(usrId), penThick)
                        pn.LineJoin = Drawing2D.LineJoin.Round
                        pn.StartCap = Drawing2D.LineCap.Round
                        pn.EndCap = Drawing2D.LineCap.Round

                        m_RecvStroke(usrId).DrawLastQuard(g2, pn, -1, False)
                        If bLastElement Then
                            m_RecvStroke(usrId).DrawLastQuard(g2, pn, -1, bLastElement)
                        End If

                        ' The pen and Graphics are created for each point, so they are released
                        ' here on every call.
                        pn.Dispose()
                        g2.Dispose()

                    ' Brush strokes use their own colour and thickness tables and draw by pen
                    ' pressure, with no extra call for the last point.
                    Case PNFDEF_ObjectType.Brush
                        Dim g2 As Graphics = Graphics.FromImage(GetStreamBmpFromUsrId(usrId))
                        g2.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                        Dim penThick As Single = GetStreamThick(m_Net_BPenThick(usrId), picMain.Size)
                        Dim pn As System.Drawing.Pen = New Pen(m_Net_BPenColor(usrId), penThick)
                        pn.LineJoin = Drawing2D.LineJoin.Round
                        pn.StartCap = Drawing2D.LineCap.Round
                        pn.EndCap = Drawing2D.LineCap.Round
                        m_RecvStroke(usrId).DrawBrushByPenPressure(g2, pn, -1)
                        pn.Dispose()
                        g2.Dispose()

                    ' Highlighter segments go to a separate per-user bitmap at full opacity and
                    ' without antialiasing. Overlapping segments therefore do not build up darker
                    ' patches. The figure's real transparency is applied once, when this bitmap is
                    ' merged at the stroke's end.
                    Case PNFDEF_ObjectType.Hilighter
                        Dim g2 As Graphics = Graphics.FromImage(GetStreamHBmpFromUsrId(usrId))
                        g2.SmoothingMode = Drawing2D.SmoothingMode.None
                        Dim penThick As Single = GetStreamThick(m_Net_HPenThick(usrId), picMain.Size)
                        Dim srcColor As System.Drawing.Color = m_Net_HPenColor(usrId)
                        Dim distColor As System.Drawing.Color = Color.FromArgb(255, srcColor.R, srcColor.G, srcColor.B)
                        Dim pn As System.Drawing.Pen = New Pen(distColor, penThick)
                        pn.LineJoin = Drawing2D.LineJoin.Round
                        pn.StartCap = Drawing2D.LineCap.Round
                        pn.EndCap = Drawing2D.LineCap.Round
                        m_RecvStroke(usrId).DrawLastQuard(g2, pn, -1, False)
                        If bLastElement Then
                            m_RecvStroke(usrId).DrawLastQuard(g2, pn, -1, bLastElement)
                        End If


                        pn.Dispose()
                        g2.Dispose()

                End Select
            End If

            Try
                ' Work that turns the received points into a finished figure runs only for the
                ' stroke's last point.
                If nCount >= (objCmd - 1) Then

                    '図形リーコン結果から新しいCFigureを作成
                    If (_header.pgNum = BoardSave.OffSet) Then
                        Dim ar As ArrayList = Nothing
                        If m_RecvFigList.ContainsKey(usrId) Then

                            ' The sender's newest received figure is the one this stroke belongs
                            ' to. It is built and given a fresh random order key.
                            ar = m_RecvFigList(usrId)
                            Dim ii As CFigure = ar(ar.Count - 1)
                            ii.MakeFigure()

                            ii.m_orderKey = GetRandomFigureID

                            If m_bFirst Then       'ログイン時の最初の描画オブジェクトはスナップショットをしたあとのデータなので描画をスキップする
                                ConsoleWriteLine("first data skip drawing")
                            Else


                                If _header.GetObjType = PNFDEF_ObjectType.Hilighter Then

                                    ' The full-opacity highlight bitmap is drawn onto the stream
                                    ' bitmap with the figure's alpha as a fraction. For example,
                                    ' m_nAlpha 128 gives about 0.5. The bitmap is then removed
                                    ' from m_RecvHBmpList and disposed.
                                    Dim g2 As Graphics = Graphics.FromImage(GetStreamBmpFromUsrId(usrId))
                                    g2.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

                                    Dim hBmp As Bitmap = GetStreamHBmpFromUsrId(usrId)
                                    Dim srcRect As New Rectangle(0, 0, hBmp.Width, hBmp.Height)
                                    Dim destRect As RectangleF = srcRect

                                    g2.DrawImage(hBmp, Rectangle.Round(destRect), destRect.X, destRect.Y,
                                                     destRect.Width, destRect.Height, GraphicsUnit.Pixel, GetimgAttr(CInt(ii.m_nAlpha) / 255))
                                    m_RecvHBmpList.Remove(usrId)
                                    hBmp.Dispose()

                                    g2.Dispose()


                                End If

                                ' For user type 17 only, the view follows the received stroke.
                                If frmMDI.GetUserType = 17 Then

                                    Dim needScrollXmin As Integer
                                    ' The margin is the offset of a centred canvas when the client
                                    ' area is wider than picMain; otherwise it is 60 pixels. A
                                    ' client width of 1200 and a picMain width of 1000 give 100.
                                    needScrollXmin = CInt(Math.Abs(If(Me.ClientRectangle.Width >= picMain.Width = True, Me.ClientRectangle.Width / 2 - picMain.Width / 2, 60)))


                                    Dim needScrollYmin As Integer
                                    needScrollYmin = CInt(Math.Abs(If(Me.ClientRectangle.Height >= picMain.Height = True, Me.ClientRectangle.Height / 2 - picMain.Height / 2, 60)))


                                    ' If the point lies inside the visible scrolled area, with the
                                    ' margin kept free on the right and bottom, the view is left
                                    ' alone.
                                    If (HScrollPos <= ptMouse.X) AndAlso ((HScrollPos + Me.ClientSize.Width) >= ptMouse.X + needScrollXmin) AndAlso (VScrollPos <= ptMouse.Y) AndAlso ((VScrollPos + Me.ClientSize.Height) >= ptMouse.Y + needScrollYmin) Then
                                        'この場合は何もしない
                                    Else

                                        ' Scrolling is set only when the canvas is not smaller
                                        ' than the form in both directions. Subtracting half the
                                        ' client size puts the point in the centre of the view.
                                        If (Me.Width <= picMain.Width) OrElse (Me.Height <= picMain.Height) Then
                                            Me.AutoScrollPosition = New Point(CInt(ptMouse.X - Me.ClientSize.Width / 2), CInt(ptMouse.Y - Me.ClientSize.Height / 2))
                                        End If

                                        picMain.Invalidate()
                                    End If

                                End If 'マスターユーザーの場合 

                            End If 'ログイン時の最初の描画オブジェクトはスナップショットをしたあとのデータなので描画をスキップする

                        End If
                        ' The sender's figure thickness entry is dropped at every stroke end,
                        ' whether or not a received figure list existed.
                        m_Net_FigThick.Remove(usrId)
                    Else 'If程式終端 _header.pgNum = BoardSave.OffSet
                        If _header.pgNum <= BoardSave.OffSet And _header.pgNum >= 0 Then
                            Dim dwg As CDrawings = BoardSave.GetWorkSheet(CInt(_header.pgNum)).GetCurrentDrawings()
                            dwg.AddStroke(ptMouse, nPress, False, _header.GetUserId, CInt(_header.objSeqment))
                        End If

                    End If

                End If

                ' Runs for every point and not only the last one. Whatever was drawn on the stream
                ' bitmap is merged into m_GrBmp, and the stream bitmap is then cleared to
                ' transparent. Each call therefore carries over only what was drawn since the
                ' previous call.
                Dim selectImage As Bitmap = GetStreamBmpFromUsrId(usrId)

                m_GrBmp.DrawImage(selectImage, 0, 0)

                Dim gTmp As Graphics

                gTmp = Graphics.FromImage(GetStreamBmpFromUsrId(usrId))
                gTmp.Clear(Color.Transparent)
                gTmp.Dispose()

            Catch ex As Exception
                ' Errors are logged and dropped, so one bad point does not stop later points from
                ' being handled.
                ConsoleWriteLine("Receive draw up error - {0}", ex.Message)
            End Try

        ElseIf _header.pgNum <= (BoardSave.Cnt - 1) And _header.pgNum >= 0 Then

            ' Points for a page that is not shown go straight into that worksheet's drawings,
            ' passing True where the other path passes False. The page's cache is deleted so it is
            ' rebuilt when displayed.
            Dim dwg As CDrawings = BoardSave.GetWorkSheet(CInt(_header.pgNum)).GetCurrentDrawings()
            dwg.AddStroke(ptMouse, nPress, True, usrId, CInt(_header.objSeqment))
            BoardSave.GetWorkSheet(CInt(_header.pgNum)).DeleteCache()

        End If


    End Sub

  
    ''' <summary>
    ''' With Eraser_Delete the multi-object carries the ids of several figures, and each is removed.
    ''' Any other command removes the single figure named by objSeqment. In both cases SnapShot
    ''' follows.
    ''' </summary>
    Public Sub ReceiveEraserStroke(ByVal _header As PNFMSG_DocHeader, ByVal _stokeMDI As PNFOBJ_Multi)

        Try

            If _header.objCmd = PNFDEF_EraserCommand.Eraser_Delete Then
                For ii As Integer = 0 To _stokeMDI.GetFigureCnt - 1
                    ReceiveEraserStroke_assist(_header.GetUserId, _stokeMDI(ii), Convert.ToInt32(_header.pgNum))
                Next
            Else
                ReceiveEraserStroke_assist(_header.GetUserId, _header.objSeqment, Convert.ToInt32(_header.pgNum))
            End If

            SnapShot()

        Catch ex As Exception
            ' A failure part way through the loop leaves the figures already removed as they are
            ' and skips SnapShot.
            ConsoleWriteLine("Recevice Erase Stroke div error : {0}", ex.Message)
        End Try
    End Sub

  
    ''' <summary>
    ''' GetFigure fills FG through its ByRef argument from the user, object id and page. A figure
    ''' that is not found is ignored without error; a found one is removed from its page and then
    ''' disposed.
    ''' </summary>
    Public Sub ReceiveEraserStroke_assist(ByVal nUsrId As String, ByVal nObjId As UInt32, ByVal pgNum As Integer)
        Dim FG As CFigure = Nothing
        GetFigure(FG, nUsrId, nObjId, pgNum)
        If FG IsNot Nothing Then
            RemoveFigure(FG, CUInt(pgNum), nUsrId)
            FG.Dispose()

        End If
    End Sub

    ''図形変化消しゴムの受け取り
    Public Sub RecvDrawEraserCut(ByVal nUsrType As Integer, ByVal nMode As Integer, ByVal _header As PNFMSG_DocHeader, ByVal fgMDI As FigureMDI)
        'データ受信側
        Dim Cmd As Byte = _header.objCmd
        Dim nSubMode As Integer = Convert.ToInt32(_header.objCmdSub)

        Dim tempPosition As New Point()
        Dim dx As Single
        Dim dy As Single


        ' Eraser payload coordinates are in thousandths of a scaled unit. With a client width of
        ' 800 and a sender canvas of 1600, dx is 0.5, and a payload X of 400000 becomes 0.5 *
        ' 400000 / 1000 = 200. These ratios use ClientSize, whereas DrawActionUp uses Width.
        dx = picMain.ClientSize.Width / _header.canvasSize.GetPos.X
        dy = picMain.ClientSize.Height / _header.canvasSize.GetPos.Y
        Try

            Select Case Cmd


                Case PNFDEF_EraserCommand.Eraser_Stroke

                    ' Erasing a whole stroke removes the figure entirely, as a single delete does.
                    ReceiveEraserStroke_assist(_header.GetUserId, _header.objSeqment, _header.pgNum)


                ' The eraser cut part of an existing figure. Its points are replaced with the
                ' remaining ones and the figure is rebuilt.
                Case PNFDEF_EraserCommand.Eraser_Change
                    Dim eraserChange As PNFOBJ_Eraser_Item_Change = fgMDI.GetEraserChange
                    Dim F As CFigure
                    Dim fglist As ArrayList

                    ' A SOCKET_USER client keeps other users' figures per sender. It uses
                    ' m_RecvFigList on the shown page, or the worksheet's FigRecv for another
                    ' page, whose cache is then deleted.
                    If frmMDI.ClientState = CLIENT_STATUS.SOCKET_USER Then
                        If _header.pgNum <> BoardSave.OffSet Then
                            ConsoleWriteLine("Differenct page from:{0} current:{1} usr:{2}", _header.pgNum, BoardSave.OffSet, _header.GetUserId)
                            fglist = BoardSave.GetWorkSheet(CInt(_header.pgNum)).GetCurrentDrawings().FigRecv(_header.GetUserId)
                            BoardSave.GetWorkSheet(CInt(_header.pgNum)).DeleteCache()
                        Else
                            fglist = m_RecvFigList(_header.GetUserId)

                        End If
                        ' Only the first figure with the matching object id is changed. If none
                        ' matches, nothing happens.
                        For Each F In fglist
                            If F.m_ObjSeq = eraserChange.GetObjectId Then
                                Dim pt As PointF

                                F.RemovePoint()
                                For p As Integer = 0 To eraserChange.GetPointCount - 1
                                    Dim newpoint As PNFOBJ_Pen = eraserChange(p)
                                    pt.X = CSng(dx * newpoint.GetPos.X / 1000)
                                    pt.Y = CSng(dy * newpoint.GetPos.Y / 1000)
                                    ' A pressure above 1000 is divided by 1000, and anything else
                                    ' is kept as is. For example, 2500 becomes 2.5 and 800 stays
                                    ' 800.
                                    F.m_Stroke.AddItem(pt, If(newpoint.GetPress > 1000, newpoint.GetPress / 1000, newpoint.GetPress))

                                Next
                                F.MakeFigure()
                                Exit For

                            End If
                        Next

                    Else
                        ' Other clients keep figures in one list: FigureL for the shown page, or
                        ' FigBuf on another page.
                        If _header.pgNum <> BoardSave.OffSet Then
                            ConsoleWriteLine("Differenct page from:{0} current:{1} usr:{2}", _header.pgNum, BoardSave.OffSet, _header.GetUserId)
                            fglist = BoardSave.GetWorkSheet(CInt(_header.pgNum)).GetCurrentDrawings().FigBuf
                            BoardSave.GetWorkSheet(CInt(_header.pgNum)).DeleteCache()
                        Else
                            fglist = FigureL

                        End If
                        For Each F In fglist
                            If F.m_ObjSeq = eraserChange.GetObjectId Then
                                Dim pt As PointF
                                ' The stored work area is reset to the current picture size before
                                ' points scaled to the current client size are added.
                                F.m_WorkAreaCur = picMain.Size
                                F.m_WorkAreaOrg = F.m_WorkAreaCur

                                F.RemovePoint()
                                For p As Integer = 0 To eraserChange.GetPointCount - 1
                                    Dim newpoint As PNFOBJ_Pen = eraserChange(p)
                                    pt.X = CSng(dx * newpoint.GetPos.X / 1000)
                                    pt.Y = CSng(dy * newpoint.GetPos.Y / 1000)
                                    F.m_Stroke.AddItem(pt, If(newpoint.GetPress > 1000, newpoint.GetPress / 1000, newpoint.GetPress))

                                Next
                                F.MakeFigure()
                                Exit For

                            End If
                        Next

                    End If


                ' The eraser split a figure and this adds one of the resulting pieces as a new
                ' figure.
                Case PNFDEF_EraserCommand.Eraser_Add

                    Dim eraserAdd As PNFOBJ_Eraser_Item_Add = fgMDI.GetEraserAdd
                    Dim fBase As PNFOBJ_FigureBase = eraserAdd.GetFigureBase

                    Dim curfigure As New CFigure()
                    ' Mode and sub-mode are both taken from the same eraser value.
                    curfigure.m_nMode = eraserAdd.GetMode()     '本来はCDataから渡せば良いが、Pollingタイミングで消しゴムが取得できない問題の対応として、ヘッダーにて取得するように対応
                    curfigure.m_nSubMode = eraserAdd.GetMode

                    'スレッドからのオブジェクト参照のマルチスレッド呼び出しでcross-threadが発生するため、修正
                    Dim tmpThickDouble As Single = 0
                    Dim newThickDouble As Single = 0
                    Dim allNewThick As Integer = 0
                    ' With real scale, the payload thickness is an actual size. The loop looks for
                    ' the index from 0 to 5 whose GetRealThick is nearest. It stops when the
                    ' distance starts to grow and steps back one index. If indices 0 to 3 gave 2,
                    ' 4, 6 and 8 and the payload was 5, the distances would be 3, 1, 1 and 3. The
                    ' loop would stop at index 3 and step back to 2.
                    If (_header.RecvType And PNFDEF_RecvMsgType.UseRealScale) = PNFDEF_RecvMsgType.UseRealScale Then

                        For allNewThick = 0 To 5 'キャンパスの太さのパターンはたった6つのため最大ループは5回だけ
                            ''キャンパスサイズを抽出して実寸取得にて確実にパターンを取得させる
                            Dim realThick As Single = CBizCom.GetRealThick(allNewThick, New SizeF(_header.canvasSize.GetPos.X, _header.canvasSize.GetPos.Y))

                            tmpThickDouble = Math.Abs(fBase.GetThick - realThick)

                            ConsoleWriteLine("thickIdx={4},figMDI.GetSelect.GetThick={0} _header.canvasSize.GetPos.X={1} _header.canvasSize.GetPos.Y={2} realthick={3}", _
                                       fBase.GetThick, _header.canvasSize.GetPos.X, _header.canvasSize.GetPos.Y, realThick, allNewThick)

                            If (newThickDouble < tmpThickDouble) And (allNewThick > 0) Then
                                allNewThick -= 1
                                Exit For
                            Else
                                newThickDouble = tmpThickDouble
                            End If
                        Next

                        ' If the distances never grow, the For loop ends with its counter at 6,
                        ' which is pulled back to 5 here.
                        If allNewThick > 5 Then allNewThick = 5
                        If allNewThick < 0 Then allNewThick = 0


                        ' A highlighter takes its alpha from Htransparency, a fraction scaled to
                        ' 0–255. Other figures convert the payload alpha from thousandths, so 500
                        ' gives 127.5.
                        If curfigure.m_nMode = PNFDEF_ObjectType.Hilighter Then
                            curfigure.m_Color = Color.FromArgb(CInt(Htransparency * 255), fBase.GetFillColor.R, fBase.GetFillColor.G, fBase.GetFillColor.B)
                            curfigure.m_nAlpha = CSng(Htransparency * 255)
                        Else
                            curfigure.m_Color = fBase.GetFillColor
                            curfigure.m_nAlpha = CSng(255 * fBase.GetFillAlpha / 1000)
                        End If


                    Else
                        ' Without real scale, the payload thickness is used directly as the
                        ' thickness index.
                        allNewThick = fBase.GetThick
                        curfigure.m_Color = fBase.GetFillColor
                        curfigure.m_nAlpha = CSng(255 * fBase.GetFillAlpha / 1000)
                    End If
                    curfigure.m_nThick = allNewThick


                    ' Both work areas match the client size used for dx and dy, so the new points
                    ' need no further rescaling.
                    curfigure.m_WorkAreaCur = picMain.ClientSize
                    curfigure.m_WorkAreaOrg = picMain.ClientSize
                    curfigure.m_ObjSeq = eraserAdd.GetObjectId
                    ' Creates the stroke only if the new figure has none yet, and copies the
                    ' sub-mode onto it.
                    If curfigure.m_Stroke Is Nothing Then
                        curfigure.m_Stroke = New CPNFStroke
                        curfigure.m_Stroke.m_nSubMode = curfigure.m_nSubMode
                    End If


                    For p As Integer = 0 To eraserAdd.GetPointCount - 1
                        Dim newpoint As PNFOBJ_Pen = eraserAdd(p)
                        Dim pt As PointF
                        pt.X = CSng(dx * newpoint.GetPos.X / 1000)
                        pt.Y = CSng(dy * newpoint.GetPos.Y / 1000)
                        curfigure.m_Stroke.AddItem(pt, If(newpoint.GetPress > 1000, newpoint.GetPress / 1000, newpoint.GetPress))

                    Next
                    curfigure.MakeFigure()
                    ' On another page the piece is appended to the sender's FigRecv list, creating
                    ' the list if needed, and that page's cache is deleted.
                    If frmMDI.ClientState = CLIENT_STATUS.SOCKET_USER Then
                        If _header.pgNum <> BoardSave.OffSet Then
                            ConsoleWriteLine("Differenct page from:{0} current:{1} usr:{2}", _header.pgNum, BoardSave.OffSet, _header.GetUserId)
                            Dim ar As ArrayList = BoardSave.GetWorkSheet(CInt(_header.pgNum)).GetCurrentDrawings().FigRecv(_header.GetUserId)
                            If ar IsNot Nothing Then
                                ar.Add(curfigure)
                            Else
                                Dim ar2 As New ArrayList
                                ar2.Add(curfigure)
                                BoardSave.GetWorkSheet(CInt(_header.pgNum)).GetCurrentDrawings().FigRecv.Add(_header.GetUserId, ar2)
                            End If

                            BoardSave.GetWorkSheet(CInt(_header.pgNum)).DeleteCache()
                        Else

                            If m_RecvFigList.ContainsKey(_header.GetUserId) Then
                                Dim ii As Integer = eraserAdd.GetAddIndex
                                Dim cnt As Integer = m_RecvFigList(_header.GetUserId).Count

                                ConsoleWriteLine("Eraser Add Where to input Index ii={0} cnt={1}", ii, cnt)


                                ConsoleWriteLine("Before Add Eraser >>>>>>>>>>>>>>>")
                                For Each ff As CFigure In m_RecvFigList(_header.GetUserId)
                                    ConsoleWriteLine("Figure user={2} obj={0} order={1}", ff.m_ObjSeq, ff.m_orderKey, _header.GetUserId)

                                Next
                                Dim isResult As Boolean = False

                                ' Placement rules: an empty list just receives the piece. An index
                                ' below 0 or past the end appends it, with the last figure's order
                                ' key. Otherwise the piece is inserted before the figure at that
                                ' index and takes its order key. With 3 figures and index 1, the
                                ' new piece goes to position 1 and shares its key with the figure
                                ' pushed to position 2. An index of 5 appends.
                                If m_RecvFigList(_header.GetUserId).Count = 0 Then
                                    m_RecvFigList(_header.GetUserId).Add(curfigure)
                                ElseIf ii < 0 Or ii >= m_RecvFigList(_header.GetUserId).Count Then
                                    Dim refFigure As CFigure = m_RecvFigList(_header.GetUserId)(m_RecvFigList(_header.GetUserId).Count - 1)
                                    curfigure.m_orderKey = refFigure.m_orderKey
                                    m_RecvFigList(_header.GetUserId).Add(curfigure)
                                    ConsoleWriteLine("Eraser Add Where to input Index ii={0} objid={2} curFigure.m_orderKey={1}", ii, refFigure.m_orderKey, refFigure.m_ObjSeq)

                                Else
                                    Dim refFigure As CFigure = m_RecvFigList(_header.GetUserId)(ii)
                                    curfigure.m_orderKey = refFigure.m_orderKey
                                    m_RecvFigList(_header.GetUserId).Insert(ii, curfigure)
                                    ConsoleWriteLine("Eraser Insert Where to input Index ii={0} objid={2}  curFigure.m_orderKey={1}", ii, refFigure.m_orderKey, refFigure.m_ObjSeq)

                                End If

                            Else
                                ' The first figure ever received from this sender starts a new
                                ' list.
                                Dim tmpFigure As ArrayList = New ArrayList
                                tmpFigure.Add(curfigure)
                                m_RecvFigList.Add(_header.GetUserId, tmpFigure)
                            End If

                        End If

                    Else
                        ' Other clients apply the same placement rules to FigureL, or to another
                        ' page's FigBuf, without a per-sender list.
                        Dim nFigureL As ArrayList
                        If _header.pgNum <> BoardSave.OffSet Then
                            ConsoleWriteLine("Differenct page from:{0} current:{1} usr:{2}", _header.pgNum, BoardSave.OffSet, _header.GetUserId)
                            nFigureL = BoardSave.GetWorkSheet(CInt(_header.pgNum)).GetCurrentDrawings().FigBuf
                            BoardSave.GetWorkSheet(CInt(_header.pgNum)).DeleteCache()
                        Else
                            nFigureL = FigureL
                        End If

                        Dim ii As Integer = eraserAdd.GetAddIndex
                        Dim cnt As Integer = nFigureL.Count

                        ConsoleWriteLine("Eraser Add Where to input Index ii={0} cnt={1}", ii, cnt)


                        ConsoleWriteLine("Before Add Eraser >>>>>>>>>>>>>>>")
                        For Each ff As CFigure In nFigureL
                            ConsoleWriteLine("Figure user={2} obj={0} order={1}", ff.m_ObjSeq, ff.m_orderKey, _header.GetUserId)

                        Next
                        Dim isResult As Boolean = False

                        If nFigureL.Count = 0 Then
                            nFigureL.Add(curfigure)
                        ElseIf ii < 0 Or ii >= nFigureL.Count Then
                            Dim refFigure As CFigure = nFigureL(nFigureL.Count - 1)
                            curfigure.m_orderKey = refFigure.m_orderKey
                            nFigureL.Add(curfigure)
                            ConsoleWriteLine("Eraser Add Where to input Index ii={0} objid={2} curFigure.m_orderKey={1}", ii, refFigure.m_orderKey, refFigure.m_ObjSeq)

                        Else
                            Dim refFigure As CFigure = nFigureL(ii)
                            curfigure.m_orderKey = refFigure.m_orderKey
                            nFigureL.Insert(ii, curfigure)
                            ConsoleWriteLine("Eraser Insert Where to input Index ii={0} objid={2}  curFigure.m_orderKey={1}", ii, refFigure.m_orderKey, refFigure.m_ObjSeq)

                        End If

                    End If
                    ' The figure is built again after it has been placed in its list.
                    curfigure.MakeFigure()

            End Select

            ' The sub-command marks the last eraser message of a sequence, so SnapShot runs once
            ' per erase rather than once per message.
            If _header.objCmdSub = PNFDEF_EraserCommand.Eraser_End Then
                SnapShot()
                ConsoleWriteLine("Recv Eraser End")
            End If

        Catch ex As Exception
            ConsoleWriteLine("Erase process error - {0}", ex.Message)

        End Try

    End Sub


    ''' <summary>
    ''' Picks the large or small eraser size and scales it by picMain's height relative to 800, then
    ''' halves it. A size of 20 at a height of 1200 gives 20 * 1.5 / 2 = 15.
    ''' </summary>
    Public Sub SetEraserThick_Receive(ByVal nSubMode As Integer)
        If nSubMode = PNFDEF_SubMode.EraserB Then
            recvEraserThick = CDbl(GlobalVars.g_EThickB)
        Else
            recvEraserThick = CDbl(GlobalVars.g_EThickS)
        End If
        recvEraserThick *= (picMain.Height / 800)
        recvEraserThick /= 2
    End Sub

    ''図形全体を含む矩形取得（全図形を含む最小矩形）
    Public Sub GetFigAllRect(ByVal figArray As ArrayList, ByRef _figAllRect As RectangleF)
        ' The ByRef rectangle is extended with each figure's scaled bounds. While it has zero
        ' width and height it is replaced rather than joined, so callers pass an empty rectangle
        ' to start. An empty list leaves the rectangle unchanged.
        For Each F As CFigure In figArray
            If _figAllRect.Width = 0 And _figAllRect.Height = 0 Then
                _figAllRect = F.GetRectWithRate
            Else
                _figAllRect = RectangleF.Union(_figAllRect, F.GetRectWithRate)
            End If
        Next
    End Sub


    ''' <summary>
    ''' Collects eraser path points that may touch figures. A point inside the bounds of all figures
    ''' is added directly. Otherwise the segment from mainPoint to pt is tested against those
    ''' bounds. A segment that misses them adds nothing.
    ''' </summary>
    Public Sub GetInterectFigure(ByVal pt As PointF, ByVal mainPoint As PointF, ByVal _FigAllRect As RectangleF, ByRef FigArray As ArrayList)
        ''マウスPointが含まれている時（当てはまる図形を探す）
        ''if ptにコード設定すればiFを消してFigure配列全部を対象に当てはまる図形を探す

        If _FigAllRect.Contains(pt) Or _FigAllRect.Contains(mainPoint) Then ''Figure範囲にマウスPointが含まれている時（スピード向上のための仮処置
            FigArray.Add(pt)
        Else

            Dim FigRect As RectangleF = CUtil.GetRegularRectFromPoint(mainPoint, pt)
            ' A horizontal or vertical segment gives a zero-width or zero-height rectangle, which
            ' is widened to 1 so the intersection test can succeed.
            If FigRect.Width = 0 Then FigRect.Width = 1
            If FigRect.Height = 0 Then FigRect.Height = 1


            If _FigAllRect.IntersectsWith(FigRect) Then
                ' The segment's start point is added only when the list is empty. Otherwise, a
                ' start point that differs from the last stored point goes to m_ErsrCutArr
                ' instead.
                If FigArray.Count = 0 Then

                    FigArray.Add(mainPoint)
                Else
                    ' This reads the last entry as a PointF, so FigArray must hold only PointF
                    ' values.
                    Dim checkArray As PointF = FigArray(FigArray.Count - 1)
                    If checkArray <> mainPoint Then
                        m_ErsrCutArr.Add(mainPoint)
                    End If
                End If
                FigArray.Add(pt)
            End If
        End If
    End Sub


End Class
