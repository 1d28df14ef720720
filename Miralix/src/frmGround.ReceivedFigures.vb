' Finds, removes, edits and adds figures that come from a remote peer or that a caller needs to
' look up by object sequence number. Where a figure is kept depends on the client state and the
' page. In websocket note mode, the current page (BoardSave.OffSet) uses m_RecvFigList and other
' pages use the worksheet's FigRecv, both keyed by user id. Otherwise the current page uses
' FigureL and other pages use FigBuf. Incoming edit messages enter through the public
' SetRecvEditFigure, which sends each item either to the move/scale/rotate path or to
' ChangeRecvEditFigure for property changes. Received coordinates are in thousandths and are
' scaled by picMain's size divided by the sender's canvas size.
Imports Evernote.EDAM.Type
Imports Microsoft.StylusInput
Imports Microsoft.StylusInput.PluginData
Imports System.Runtime.InteropServices
Imports PenRecognize
Imports System.IO
Imports System.Net.Json
Imports System.Data.SQLite
Imports System.Drawing.Drawing2D 'GraphicsPath

Partial Public Class frmGround
    Inherits Form
    Implements IStylusAsyncPlugin

#Region "Receive file and command and make the object and command"

#End Region
#Region "Public Function Area"
    ''' <summary>
    ''' Looks up the figure whose m_ObjSeq equals nObjId and hands it back through delFig. The first
    ''' match wins. If nothing matches, delFig keeps whatever the caller passed in, so callers must
    ''' test it afterwards.
    ''' </summary>
    Public Sub GetFigure(ByRef delFig As CFigure, usrId As String, nObjId As UInteger, pgNum As Integer)
        Try
            ' In websocket note mode the search is limited to the given user's figures. In every
            ' other client state usrId is ignored and the page's whole figure list is searched.
            Select Case frmMDI.ClientState
                Case clsConnType.CT_WEBSOCKET_NOTE
                    '---------------------------------------------------
                    '
                    '   DO STOP WEBSOCKET
                    '
                    '---------------------------------------------------
                    If pgNum <> BoardSave.OffSet Then
                        ' A user with no entry on that page ends the lookup without touching
                        ' delFig.
                        If BoardSave.GetWorkSheet(pgNum).GetCurrentDrawings.FigRecv.ContainsKey(usrId) Then
                            For Each _lFig As CFigure In BoardSave.GetWorkSheet(pgNum).GetCurrentDrawings.FigRecv(usrId)
                                If _lFig.m_ObjSeq = nObjId Then
                                    delFig = _lFig
                                    ' The page's cache is deleted here, during the lookup and
                                    ' before any removal, and only when a match is found on a page
                                    ' other than the current one.
                                    BoardSave.GetWorkSheet(pgNum).DeleteCache()
                                    Exit For
                                End If
                            Next
                        Else
                            Exit Select
                        End If
                    Else
                        ' On the current page, received figures live in m_RecvFigList rather than
                        ' in the worksheet.
                        If m_RecvFigList.ContainsKey(usrId) Then
                            For Each _lFig As CFigure In m_RecvFigList(usrId)
                                If _lFig.m_ObjSeq = nObjId Then
                                    delFig = _lFig
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                ' Covers CT_P2P and every other non-websocket state; both read the local lists
                ' FigureL and FigBuf.
                Case Else

                    'localboard
                    If pgNum <> BoardSave.OffSet Then
                        For Each _lFig As CFigure In BoardSave.GetWorkSheet(pgNum).GetCurrentDrawings.FigBuf
                            If _lFig.m_ObjSeq = nObjId Then
                                delFig = _lFig
                                Exit For
                            End If
                        Next
                    Else
                        ' The current page's figures are held in FigureL.
                        For Each _lFig As CFigure In FigureL
                            If _lFig.m_ObjSeq = nObjId Then
                                delFig = _lFig
                                Exit For
                            End If
                        Next
                    End If
            End Select
        Catch ex As Exception
            ' Any exception, such as a missing worksheet, is swallowed here and delFig is left as
            ' it was.
            ConsoleWriteLine("over over over ")
        End Try

    End Sub
    ''' <summary>
    ''' Reverses GetFigure by taking delfig out of the same list GetFigure searched for that client
    ''' state and page. ArrayList.Remove compares by Equals and does nothing if the item is absent.
    ''' </summary>
    Public Sub RemoveFigure(delfig As CFigure, pgNum As UInteger, usrId As String)
        Dim fc As Integer = 0
        Dim boardModified As Boolean = False
        ' The worksheet is fetched outside the Try, so a failure in GetWorkSheet reaches the
        ' caller instead of being logged.
        Dim L As CDrawings = GetWorkSheet(pgNum).GetCurrentDrawings
        Try
            Select Case frmMDI.ClientState
                Case clsConnType.CT_WEBSOCKET_NOTE
                    '---------------------------------------------------
                    '   DO STOP WEBSOCKET
                    '---------------------------------------------------
                    If pgNum <> BoardSave.OffSet Then
                        ' A missing user key or an empty list means there is nothing to remove,
                        ' and no error is raised.
                        If L.FigRecv.ContainsKey(usrId) Then
                            If L.FigRecv(usrId).Count > 0 Then
                                L.FigRecv(usrId).Remove(delfig)
                            End If
                        End If
                    Else
                        ' Current page in websocket mode: figures are removed from the per-user
                        ' list in m_RecvFigList.
                        If m_RecvFigList.ContainsKey(usrId) Then
                            If m_RecvFigList(usrId).Count > 0 Then
                                m_RecvFigList(usrId).Remove(delfig)
                            End If

                        End If
                    End If

                Case Else
                    'localboard
                    If pgNum <> BoardSave.OffSet Then
                        ' In local mode, pages other than the current one keep their figures in
                        ' FigBuf, where GetFigure finds them.
                        L.FigBuf.Remove(delfig)
                    Else
                        ' The guard only skips the Remove when FigureL is empty.
                        If (FigureL.Count > 0) Then
                            FigureL.Remove(delfig)
                        End If
                    End If
            End Select
            ' Only a gallery figure removed from the current page triggers a snapshot. Both
            ' operands of And are evaluated, so a Nothing delfig throws here and is caught and
            ' logged below.
            If (delfig.m_nMode = clsDrawMode.DRAWMODE_GALLERY) And (pgNum = BoardSave.OffSet) Then
                SnapShot(False)
            End If
        Catch ex As Exception
            ConsoleWriteLine("Erase stroke error : {0}", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Folds received data into local drawings: it snapshots, merges every page's figure buffers,
    ''' clears received data and, unless bEnding is set, rebuilds and repaints the view.
    ''' </summary>
    Public Sub Figure_ServerToLocal(Optional bEnding As Boolean = False)
        ' The snapshot is taken before any buffers are merged or cleared.
        SnapShot(False)
        Dim i As Integer = 0
        Dim L As CDrawings
        ' Pages run from 0 to BoardSave.Cnt - 1, so each worksheet is merged once.
        For i = 0 To BoardSave.Cnt - 1 'When The First received, This work No slide data
            L = GetWorkSheet(i).GetCurrentDrawings
            L.MergeFigBufs()
        Next
        ' Received data is cleared only after every page has been merged.
        RecvData_Clear_All()

        ' When bEnding is True the redraw and invalidation are skipped, but the board is still
        ' marked modified.
        If bEnding = False Then
            DoTimeTravel(BoardSave, True, True)
            ReDrawBitmap()
            Me.picMain.Invalidate()
            If picEditLayer.Visible = True Then
                picEditLayer.Invalidate()
            End If
        End If
        ' Set on both paths, so even an ending merge counts as an unsaved change.
        m_bModified = True
        '--------------------------------------------------
    End Sub
    ''' <summary>
    ''' Flattens a user-to-list dictionary into one ArrayList, rebuilding each figure with
    ''' MakeFigure on the way. For example, keys A:[f1,f2] and B:[f3] give [f1,f2,f3], or [f3,f2,f1]
    ''' when bReverse is True.
    ''' </summary>
    Public Function GetFigureFromDictionary(_figDic As Dictionary(Of String, ArrayList), bReverse As Boolean) As ArrayList
        Dim figArray As New ArrayList
        Try
            For Each k As Object In _figDic.Keys
                ' ToArray gives a copy to iterate, so changes to the underlying list during
                ' MakeFigure cannot break the enumeration.
                For Each _fig As CFigure In _figDic(k).ToArray

                    ' Each figure is rebuilt before being added, so the returned figures reflect
                    ' their current points and properties.
                    _fig.MakeFigure()
                    figArray.Add(_fig)
                Next
            Next
        Catch ex As Exception
            ' An exception stops the flattening early, and the figures gathered so far are still
            ' returned (and reversed if requested).
            ConsoleWriteLine("GetFigureFromDictionary function error : {0}", ex.Message)
        End Try
        If bReverse = True Then figArray.Reverse()
        Return figArray
    End Function
    ''' <summary>
    ''' Applies one received edit message. For each item it reads a step code, applies a
    ''' move/scale/rotate when bit &amp;H80 is set, then applies the property change chosen by the
    ''' low nibble. It redraws at the end only for the current page and only when this is not the
    ''' first data load.
    ''' </summary>
    Public Sub SetRecvEditFigure(_header As PNFMSG_DocHeader, docEdit As PNFOBJ_Edit)

        Dim i As Integer
        ' Local-to-sender ratios. For example, picMain 1200 wide and a sender canvas 1600 wide
        ' give scaleW 0.75.
        Dim scaleW As Single = CSng(picMain.Width / _header.canvasSize.GetPos.X)
        Dim scaleH As Single = CSng(picMain.Height / _header.canvasSize.GetPos.Y)
        Dim clientState As Integer
        clientState = frmMDI.ClientState()
        Dim nextStep As Integer
        '--------------------------------------------------------------------------------------
        'Edit OBj  
        '--------------------------------------------------------------------------------------

        If docEdit IsNot Nothing Then
            ' One pass per item in the edit message; i indexes the items unless the reversed
            ' z-order case below applies.
            For i = 0 To docEdit.GetFigCount - 1
                ' GetNextStep is read on every pass. For example, &H83 means: move item i (bit
                ' &H80), then apply property step 3 to it.
                nextStep = docEdit.GetNextStep
                ' The move path only builds deltaPos in sender units divided by 1000; scaling to
                ' local pixels happens in the helper through scaleW and scaleH.
                If (nextStep And &H80) = &H80 Then
                    Dim linedata As PNFOBJ_Edit_Item = docEdit(i)
                    If linedata IsNot Nothing Then
                        Dim deltaPos As PointF = New PointF(CSng(linedata.GetPointX / 1000), CSng(linedata.GetPointY / 1000))
                        ConsoleWriteLine("Move X = {0} Move Y = {1}", CObj(deltaPos.X), CObj(deltaPos.Y))
                        SetRecvEditMoveFigure(clientState, linedata.GetObjectID, _header.GetObjTypeSub, docEdit, deltaPos, scaleW, scaleH, _header)
                    End If

                End If
                ' The low nibble picks the property change. 0 means move only, 1 to 7 are handled,
                ' and any other value exits the whole Sub, skipping the redraw at the end.
                Select Case (nextStep And &HF)
                    Case 0

                    ' Steps 1 to 4 act on the figure named by the item's own object id.
                    Case 1 To 4 ' step - desc - done
                        Dim LineData As PNFOBJ_Edit_Item
                        ' For step 4 when GetZOrder is not 1, items are taken from the end. With 3
                        ' items, i = 0 reads item 2, so figures are processed in reverse order.
                        If (nextStep And &HF) = 4 And (docEdit.GetZOrder <> 1) Then
                            LineData = docEdit(docEdit.GetFigCount - 1 - i)
                        Else
                            LineData = docEdit(i)
                        End If
                        If LineData IsNot Nothing Then
                            SetRecvEditFigure(clientState, LineData.GetObjectID, nextStep And &HF, docEdit, scaleW, scaleH, _header)
                        End If

                    ' Steps 5, 6 and 7 target the single figure named by the header's objSeqment,
                    ' once for every item in the loop.
                    Case 5 ' change text
                        SetRecvEditFigure(clientState, _header.objSeqment, nextStep And &HF, docEdit, scaleW, scaleH, _header)
                    Case 7   ' change text size
                        SetRecvEditFigure(clientState, _header.objSeqment, nextStep And &HF, docEdit, scaleW, scaleH, _header)
                    Case 6

                        SetRecvEditFigure(clientState, _header.objSeqment, nextStep And &HF, docEdit, scaleW, scaleH, _header)
                    Case Else
                        Exit Sub
                End Select

            Next
        Else
            ConsoleWriteLine("docEdit Is Nothing")
        End If
        'redraw
        If m_bFirst Then
            ConsoleWriteLine("first data skip drawing")
        Else

            ' A message for another page updates stored data only; the bitmap is rebuilt only when
            ' the edited page is on screen.
            If _header.pgNum = BoardSave.OffSet Then
                ReDrawBitmap(False)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Finds the figure to move, scale or rotate and passes it to the helper. Only CT_P2P and
    ''' CT_WEBSOCKET_NOTE are handled; any other client state changes nothing.
    ''' </summary>
    Private Sub SetRecvEditMoveFigure(clientType As Integer, recvFigId As UInteger, objSubType As Integer, docEdit As PNFOBJ_Edit, deltaPos As PointF, rx As Single, ry As Single, header As PNFMSG_DocHeader)
        ' Scale factors arrive in thousandths, so 1500 means 1.5 and 1000 means unchanged.
        Dim dscaleW As Double = docEdit.GetLastScaleWidth / 1000.0
        Dim dscaleH As Double = docEdit.GetLastScaleHeight / 1000.0
        ' The angle also arrives in thousandths, so 45000 becomes 45.
        Dim dAngel As Double = docEdit.GetLastAngle
        If dAngel <> 0 Then dAngel = dAngel / 1000.0
        If clientType = clsConnType.CT_P2P Then
            Dim localFigureL As ArrayList
            If header.pgNum = BoardSave.OffSet Then
                localFigureL = FigureL
            Else
                ' On another page the P2P figures sit in FigBuf, and that page's cache is deleted
                ' because its stored drawing is about to change.
                localFigureL = BoardSave.GetWorkSheet(header.pgNum).GetCurrentDrawings.FigBuf
                '---------------------------------------------------
                '
                '   DELETE WEBSOCKET CACHE 
                '
                '---------------------------------------------------
                BoardSave.GetWorkSheet(header.pgNum).DeleteCache()
            End If
            ' Only the first figure with a matching sequence number is edited, followed by one
            ' snapshot.
            For Each editFig As CFigure In localFigureL
                If recvFigId = editFig.m_ObjSeq Then
                    SetRecvEditMoveFigure_helper(editFig, dscaleW, dscaleH, dAngel, deltaPos, rx, ry)
                    SnapShot(False)
                    Exit For
                End If
            Next
        ElseIf clientType = clsConnType.CT_WEBSOCKET_NOTE Then
            ' In websocket mode the list is chosen by the currentRecvId field, not by a user id
            ' taken from the header.
            If header.pgNum = BoardSave.OffSet Then
                '---------------------------------------------------
                '
                '   NO NEED FOR HTTPSTREAMING
                '
                '---------------------------------------------------
                If m_RecvFigList.ContainsKey(currentRecvId) = False Then Exit Sub

                ' Current-page received figures for currentRecvId live in m_RecvFigList; a missing
                ' key exits above without changes.
                For Each editFig As CFigure In m_RecvFigList(currentRecvId)
                    If recvFigId = editFig.m_ObjSeq Then
                        SetRecvEditMoveFigure_helper(editFig, dscaleW, dscaleH, dAngel, deltaPos, rx, ry)
                        SnapShot(False)
                        Exit For
                    End If
                Next
            Else
                ' The other page's cache is deleted only when that user has figures there, before
                ' any figure is matched.
                If BoardSave.GetWorkSheet(header.pgNum).GetCurrentDrawings.FigRecv.ContainsKey(currentRecvId) = False Then Exit Sub
                BoardSave.GetWorkSheet(header.pgNum).DeleteCache()
                For Each editFig As CFigure In BoardSave.GetWorkSheet(header.pgNum).GetCurrentDrawings.FigRecv(currentRecvId)
                    If recvFigId = editFig.m_ObjSeq Then
                        SetRecvEditMoveFigure_helper(editFig, dscaleW, dscaleH, dAngel, deltaPos, rx, ry)
                        SnapShot(False)
                        Exit For
                    End If
                Next

            End If

        End If

    End Sub
    ''' <summary>
    ''' Applies scale, then rotation, then translation to one figure, all in local pixels. Scaling
    ''' drags the start and end points apart symmetrically around the center, so the figure grows in
    ''' place before it is moved.
    ''' </summary>
    Private Sub SetRecvEditMoveFigure_helper(ByRef editFig As CFigure, dScaleW As Double, dScaleH As Double, dAngel As Double, deltaPos As PointF, rx As Single, ry As Single)
        Dim rect As RectangleF

        ' Signed extents: a figure drawn right to left has a negative diffW.
        Dim diffW As Single = editFig.m_ptEnd.X - editFig.m_ptStart.X
        Dim diffH As Single = editFig.m_ptEnd.Y - editFig.m_ptStart.Y
        ' Half of the growth goes on each side. For example, start.X 100 and end.X 300 give diffW
        ' 200; at scale 1.5, scaleDistanceW = (300 - 200) / 2 = 50, so start moves to 50 and end
        ' to 350, and the center stays at 200.
        Dim scaleDistanceW As Single = CSng((diffW * dScaleW - diffW) / 2)
        Dim scaleDistanceH As Single = CSng((diffH * dScaleH - diffH) / 2)
        ' Center of the bounding box, taken from the smaller coordinate plus half of
        ' GetWidth/GetHeight, so it does not depend on which corner is the start.
        Dim figurecenter As PointF = New PointF(CSng(editFig.GetWidth / 2.0 + Math.Min(editFig.m_ptStart.X, editFig.m_ptEnd.X)), CSng(editFig.GetHeight / 2.0 + Math.Min(editFig.m_ptStart.Y, editFig.m_ptEnd.Y)))

        ' The received point is turned from sender units into local pixels here.
        deltaPos.X = deltaPos.X * rx
        deltaPos.Y = deltaPos.Y * ry
        ' No branch of this Select has a body, so it has no effect on the figure.
        Select Case editFig.m_nMode
            Case clsDrawMode.DRAWMODE_LINE
            Case clsDrawMode.DRAWMODE_RECT
            Case clsDrawMode.DRAWMODE_EARSER
            Case clsDrawMode.DRAWMODE_ROUNDRECT
            Case clsDrawMode.DRAWMODE_CIRCLE
            Case clsDrawMode.DRAWMODE_TEXT
            Case clsDrawMode.DRAWMODE_SCRAPBOOK
            Case clsDrawMode.DRAWMODE_TRIANGLE
            Case clsDrawMode.DRAWMODE_OVAL

            Case clsDrawMode.DRAWMODE_DRAGVIEW
            Case clsDrawMode.DRAWMODE_SCROLL
            Case clsDrawMode.DRAWMODE_FILLET
            Case clsDrawMode.DRAWMODE_RECTANGLE
            Case clsDrawMode.DRAWMODE_GALLERY

        End Select
        ConsoleWriteLine("editFig Type : {0}", CObj(editFig.m_nMode))
        ConsoleWriteLine("editFig W : {0}, H : {1}, Start.X : {2}, Start.Y : {3}", CObj(editFig.GetWidth), CObj(editFig.GetHeight), CObj(editFig.m_ptStart.X), CObj(editFig.m_ptStart.Y))
        ConsoleWriteLine("deltaPos.X : {0}, deltaPos.Y : {1}", CObj(deltaPos.X), CObj(deltaPos.Y))
        ConsoleWriteLine("figureCenter : {0}", CObj(figurecenter))
        ConsoleWriteLine("rx : {0}, ry : {1}", CObj(rx), CObj(ry))
        ConsoleWriteLine("scaleDistanceW={0} scaleDistanceH={1} dScaleW={2} dScaleH={3}", CObj(scaleDistanceW), CObj(scaleDistanceH), CObj(dScaleW), CObj(dScaleH))
        Try
            '
            'Scale
            '
            Dim figurestartorend As Integer
            ' Scaling runs only when at least one factor differs from 1; a pure move or rotation
            ' skips both corner drags.
            If dScaleW <> 1 Or dScaleH <> 1 Then
                ' Chooses the selection mode for dragging the start point from how start lies
                ' relative to end, so the correct corner moves whatever direction the figure was
                ' drawn in.
                If editFig.m_ptStart.X <= editFig.m_ptEnd.X And editFig.m_ptStart.Y <= editFig.m_ptEnd.Y Then
                    figurestartorend = clsSelMode.LUC_RD
                ElseIf editFig.m_ptStart.X <= editFig.m_ptEnd.X And editFig.m_ptStart.Y >= editFig.m_ptEnd.Y Then
                    figurestartorend = clsSelMode.LDC_RU
                ElseIf editFig.m_ptStart.X >= editFig.m_ptEnd.X And editFig.m_ptStart.Y >= editFig.m_ptEnd.Y Then
                    figurestartorend = clsSelMode.RDUC_LU
                Else
                    figurestartorend = clsSelMode.RUC_LD
                End If
                ' Moves the start corner outward by half the growth, using the current center.
                editFig.MoveFigure(figurestartorend, New PointF(editFig.m_ptStart.X - scaleDistanceW, editFig.m_ptStart.Y - scaleDistanceH), editFig.m_ptStart, figurecenter)
                Select Case editFig.m_nMode
                    ' Freehand stroke types need their stored min/max points refreshed after their
                    ' points move.
                    Case clsDrawMode.DRAWMODE_FINGERBRUSH, clsDrawMode.DRAWMODE_HIGHLIGHT, clsDrawMode.DRAWMODE_ERASTROKE
                        editFig.SetStrokeMinMaxPt()
                End Select

                ' The center is recomputed because the first drag changed the bounds; the second
                ' drag must use the updated center.
                figurecenter = New PointF(CSng(editFig.GetWidth / 2.0 + Math.Min(editFig.m_ptStart.X, editFig.m_ptEnd.X)), CSng(editFig.GetHeight / 2.0 + Math.Min(editFig.m_ptStart.Y, editFig.m_ptEnd.Y)))
                ConsoleWriteLine("figurecenter={0}", CObj(figurecenter))
                ' The modes here are the opposites of those chosen for the start point, because
                ' this time the end corner is dragged.
                If editFig.m_ptStart.X <= editFig.m_ptEnd.X And editFig.m_ptStart.Y <= editFig.m_ptEnd.Y Then
                    figurestartorend = clsSelMode.RDUC_LU
                ElseIf editFig.m_ptStart.X <= editFig.m_ptEnd.X And editFig.m_ptStart.Y >= editFig.m_ptEnd.Y Then
                    figurestartorend = clsSelMode.RUC_LD
                ElseIf editFig.m_ptStart.X >= editFig.m_ptEnd.X And editFig.m_ptStart.Y >= editFig.m_ptEnd.Y Then
                    figurestartorend = clsSelMode.LUC_RD
                Else
                    figurestartorend = clsSelMode.LDC_RU
                End If
                ' Moves the end corner outward by the same half-growth, which completes the
                ' symmetric resize.
                editFig.MoveFigure(figurestartorend, New PointF(editFig.m_ptEnd.X + scaleDistanceW, editFig.m_ptEnd.Y + scaleDistanceH), editFig.m_ptEnd, figurecenter)
                Select Case editFig.m_nMode
                    Case clsDrawMode.DRAWMODE_FINGERBRUSH, clsDrawMode.DRAWMODE_HIGHLIGHT, clsDrawMode.DRAWMODE_ERASTROKE
                        editFig.SetStrokeMinMaxPt()
                End Select
                figurecenter = New PointF(CSng(editFig.GetWidth / 2.0 + Math.Min(editFig.m_ptStart.X, editFig.m_ptEnd.X)), CSng(editFig.GetHeight / 2.0 + Math.Min(editFig.m_ptStart.Y, editFig.m_ptEnd.Y)))
                ConsoleWriteLine("figurecenter={0}", CObj(figurecenter))
            End If
            '
            ' ROTATE
            '
            If (dAngel <> 0) Then
                ' Rotation happens after scaling so that it pivots around the center of the
                ' resized figure.
                Select Case editFig.m_nMode
                    Case clsDrawMode.DRAWMODE_FINGERBRUSH, clsDrawMode.DRAWMODE_HIGHLIGHT, clsDrawMode.DRAWMODE_ERASTROKE
                        ' Stroke-based figures have their points rotated around the center.
                        editFig.FixPointByRotate(dAngel, figurecenter)
                    Case Else
                        ' Other figures add the angle to m_dFigAngle, so repeated edits add up;
                        ' for example, 30 then 15 gives 45.
                        editFig.m_dFigAngle += dAngel
                End Select

            End If
            ' The rectangle before the move is saved so that a text figure's font can be scaled by
            ' how much its height changed.
            rect = editFig.m_Rect
            ' The offsets handed to MoveFigure are the received point minus the current center.
            ' For example, center (200,150) and point (260,150) give offsets (60,0).
            editFig.MoveFigure(clsSelMode.SEL_INSIDE, deltaPos.X - figurecenter.X, deltaPos.Y - figurecenter.Y, figurecenter.X, figurecenter.Y)
            ConsoleWriteLine("Before Makefigure edit Rect = {0}", CObj(editFig.m_Rect))
            editFig.MakeFigure()
            ConsoleWriteLine("After Makefigure  edit Rect = {0}", CObj(editFig.m_Rect))


            ' Text is scaled by changing its font size in proportion to the new rectangle height.
            ' For example, a height going from 40 to 60 turns font size 12 into 18.
            If (editFig.m_nMode = clsDrawMode.DRAWMODE_TEXT) Then
                editFig.m_FontSize = editFig.m_FontSize * (editFig.m_Rect.Height / rect.Height)
            End If


        Catch ex As Exception
            ' A failure part way through leaves whatever steps already ran applied to the figure.
            ConsoleWriteLine("Edit error : {0}", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Picks the list that holds the figure to change and passes it to ChangeRecvEditFigure. For
    ''' other pages it deletes that page's cache afterwards; client states other than P2P and
    ''' websocket do nothing.
    ''' </summary>
    Private Sub SetRecvEditFigure(clientType As Integer, recvFigId As UInteger, nextStep As Integer, docEdit As PNFOBJ_Edit, rx As Single, ry As Single, header As PNFMSG_DocHeader)
        If clientType = clsConnType.CT_P2P Then
            If header.pgNum = BoardSave.OffSet Then
                ChangeRecvEditFigure(FigureL, recvFigId, nextStep, docEdit, rx, ry, header)
            Else
                ChangeRecvEditFigure(BoardSave.GetWorkSheet(header.pgNum).GetCurrentDrawings.FigBuf, recvFigId, nextStep, docEdit, rx, ry, header)
                BoardSave.GetWorkSheet(header.pgNum).DeleteCache()
            End If
        ElseIf clientType = clsConnType.CT_WEBSOCKET_NOTE Then
            ' On the current page the list is chosen by currentRecvId.
            If header.pgNum = BoardSave.OffSet Then
                If m_RecvFigList.ContainsKey(currentRecvId) = False Then Exit Sub
                ChangeRecvEditFigure(m_RecvFigList(currentRecvId), recvFigId, nextStep, docEdit, rx, ry, header)
            Else
                ' On other pages the list is chosen by the header's user id. A missing user exits
                ' without deleting the cache.
                If BoardSave.GetWorkSheet(header.pgNum).GetCurrentDrawings.FigRecv.ContainsKey(header.GetUserId) = False Then Exit Sub
                ChangeRecvEditFigure(BoardSave.GetWorkSheet(header.pgNum).GetCurrentDrawings.FigRecv(header.GetUserId), recvFigId, nextStep, docEdit, rx, ry, header)
                BoardSave.GetWorkSheet(header.pgNum).DeleteCache()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Applies one property change to figures in objArray whose m_ObjSeq matches recvFigId. Size,
    ''' opacity and z-order stop at the first match, and rect and text changes leave the Sub. Color,
    ''' line change and align do not break out, so the scan continues and a second figure with the
    ''' same id would also be changed.
    ''' </summary>
    Private Sub ChangeRecvEditFigure(ByRef objArray As ArrayList, recvFigId As UInteger, nextStep As Integer, docEdit As PNFOBJ_Edit, rx As Single, ry As Single, header As PNFMSG_DocHeader)

        For Each editFig As CFigure In objArray
            If recvFigId = editFig.m_ObjSeq Then
                Select Case nextStep
                    ' For text figures, m_Img is set to Nothing in addition to the color change.
                    Case PNFMSG_objCommand.OBJEDIT_ColorChange

                        editFig.m_Color = docEdit.GetColor
                        If (editFig.m_nMode = clsDrawMode.DRAWMODE_TEXT) Then
                            editFig.m_Img = Nothing
                        End If

                        ' Exit Select only leaves the Select, so the For Each keeps checking the
                        ' remaining figures.
                        Exit Select
                    Case PNFMSG_objCommand.OBJEDIT_SizeChange ' step - desc - done

                        ' Thickness arrives in thousandths; for example, 3000 gives 3.
                        editFig.m_nThick = CSng((docEdit.GetFigureSize / 1000))
                        Exit For
                    Case PNFMSG_objCommand.OBJEDIT_OpacityChange ' change opacity
                        ' Opacity arrives in thousandths and is mapped to 0 to 255. For example,
                        ' 500 gives 127.5, which CInt rounds to 128.
                        editFig.m_nAlpha = CInt((docEdit.GetOpacity / 1000) * 255)
                        Exit For
                    Case PNFMSG_objCommand.OBJEDIT_ZorderChange ' zOrder ascending
                        ' The new order key is a random figure id whose sign depends on GetZOrder:
                        ' positive when it is 1, negative otherwise.
                        If docEdit.GetZOrder = 1 Then
                            editFig.m_orderKey = Module_Network.GetRandomFigureID
                        Else
                            editFig.m_orderKey = Module_Network.GetRandomFigureID * -1
                        End If
                        Exit For
                    Case PNFMSG_objCommand.OBJEDIT_Change
                        ' Sets absolute endpoints in local pixels. For example, rx 0.75 and a
                        ' start X of 800000 give 600. The angle is reset so the new points are
                        ' taken unrotated.
                        editFig.m_ptStart.X = rx * docEdit.GetLineEdit.GetStartPoint.X / 1000
                        editFig.m_ptStart.Y = ry * docEdit.GetLineEdit.GetStartPoint.Y / 1000
                        editFig.m_ptEnd.X = rx * docEdit.GetLineEdit.GetEndPoint.X / 1000
                        editFig.m_ptEnd.Y = ry * docEdit.GetLineEdit.GetEndPoint.Y / 1000
                        editFig.m_dFigAngle = 0
                        editFig.MakeFigure()
                    Case PNFMSG_objCommand.OBJEDIT_RectChange   'rect change

                        ConsoleWriteLine("OBJEDIT_RectChange Before  m_Rect={0}", CObj(editFig.m_Rect))
                        ' The size comes from GetTextSize and the start from the message's first
                        ' item; the end is then derived as start plus size, so all three stay
                        ' consistent.
                        editFig.m_Rect.Width = rx * docEdit.GetTextSize.X / 1000
                        editFig.m_Rect.Height = ry * docEdit.GetTextSize.Y / 1000
                        ' The start point is read from the first edit item, docEdit(0), so the
                        ' message must contain at least one item.
                        editFig.m_ptStart.X = (rx * docEdit(0).GetPointX / 1000)
                        editFig.m_ptStart.Y = ry * docEdit(0).GetPointY / 1000
                        editFig.m_ptEnd.X = editFig.m_ptStart.X + editFig.m_Rect.Width
                        editFig.m_ptEnd.Y = editFig.m_ptStart.Y + editFig.m_Rect.Height
                        editFig.MakeFigure()
                        editFig.m_Img = Nothing

                        Exit Sub
                    Case PNFMSG_objCommand.OBJEDIT_TextChange
                        ' With sub-type INCRE_SIZE_H the new text arrives as HTML, and alignment,
                        ' color, font name and size are parsed out of it.
                        If header.GetObjTypeSub = INCRE_SIZE_H Then
                            Dim strmsg As String = docEdit.GetChangedText
                            Dim align As Integer = 0
                            Dim fontColor As Color = Color.Black
                            Dim figFontName As String = ""
                            ' -1 marks a font size that was not found in the HTML; only values
                            ' above -1 are applied.
                            Dim figFontSize As Single = -1
                            editFig.m_text = ParseScrapbookHtml(strmsg, align, fontColor, figFontName, figFontSize)
                            ConsoleWriteLine("ChangeRecvEditFigure font={0} fsize={1} in html", figFontName, CObj(figFontSize))
                            editFig.m_Align = align
                            editFig.m_Color = fontColor
                            If Not String.IsNullOrEmpty(figFontName) Then
                                editFig.m_FontName = figFontName
                            End If
                            If (figFontSize > -1) Then
                                editFig.m_FontSize = figFontSize
                            End If
                        Else
                            editFig.m_text = docEdit.GetChangedText
                            ' Alignment is taken only if it is one of the three known values; any
                            ' other value leaves m_Align unchanged.
                            Select Case docEdit.GetChangedTextAlign
                                Case CFigure.LEFT_ALIGN, CFigure.CENTER_ALIGN, CFigure.RIGHT_ALIGN 'legacy
                                    editFig.m_Align = docEdit.GetChangedTextAlign
                                Case Else
                                    '---------------------------------------------------
                                    '
                                    '   NO NEED TO CLIP
                                    '
                                    '---------------------------------------------------

                            End Select
                        End If
                        ConsoleWriteLine("OBJEDIT_TextChange Before  m_Rect={0}", CObj(editFig.m_Rect))
                        ' If either text dimension is 0, the width is taken from the start point's
                        ' X and the height from the end point's Y instead.
                        If docEdit.GetTextSize.X = 0 Or docEdit.GetTextSize.Y = 0 Then
                            editFig.m_Rect.Width = rx * docEdit.GetStartPoint.X / 1000
                            editFig.m_Rect.Height = ry * docEdit.GetEndPoint.Y / 1000
                        Else
                            editFig.m_Rect.Width = rx * docEdit.GetTextSize.X / 1000
                            editFig.m_Rect.Height = ry * docEdit.GetTextSize.Y / 1000
                        End If

                        ' The start point is kept and the end point is moved, so the box resizes
                        ' from its start corner.
                        editFig.m_ptEnd.X = editFig.m_ptStart.X + editFig.m_Rect.Width
                        editFig.m_ptEnd.Y = editFig.m_ptStart.Y + editFig.m_Rect.Height
                        editFig.m_Img = Nothing
                        ConsoleWriteLine("OBJEDIT_TextChange Before editFig.m_RecvFontSizeRatio={3} rect.width={1}, rect.Heigth={2}", editFig.m_text, CObj(editFig.m_Rect.Width), CObj(editFig.m_Rect.Height), CObj(editFig.m_RecvFontSizeRatio))
                        ' These three assignments run for both branches, so they replace any font
                        ' name, size or color parsed from HTML above.
                        editFig.m_FontName = docEdit.GetChangedTextFont
                        editFig.m_FontSize = CSng(docEdit.GetChangedTextSize * ry)
                        editFig.m_Color = docEdit.GetChangedTextColor
                        ConsoleWriteLine("Fixed Receive Font={0} FontSize={1}", docEdit.GetChangedTextFont, CObj(docEdit.GetChangedTextSize))
                        editFig.MakeFigure()
                        ConsoleWriteLine("Fixed Receive Font={0} FontSize={1}", editFig.m_FontName, CObj(editFig.m_FontSize))
                        ' Exit Sub here means only the first matching figure gets the text change.
                        Exit Sub
                    Case PNFMSG_objCommand.OBJEDIT_AlignChange
                        ' align change
                        Exit Select
                End Select
            End If
        Next
    End Sub
    ''' <summary>
    ''' Builds a new figure from a received shape, converts its coordinates to local pixels, sets
    ''' fill, color and opacity, and stores it with SetRecvFigureAdd. If the shape is on the current
    ''' page and this is not the first data load, it is also drawn at once.
    ''' </summary>
    Public Sub SetRecvShape(_header As PNFMSG_DocHeader, figBase As PNFOBJ_FigureBase, nThick As Integer)
        Dim editFig As New CFigure
        Dim sz As Size = picMain.Size
        Dim point2 As PointF
        Dim point1 As PointF
        ' Endpoints arrive in thousandths of sender canvas units.
        point1 = New PointF(CSng(figBase.GetStartPoint.X / 1000), CSng(figBase.GetStartPoint.Y / 1000))
        point2 = New PointF(CSng(figBase.GetEndPoint.X / 1000), CSng(figBase.GetEndPoint.Y / 1000))
        ' Scales to local pixels. For example, 800 units on a 1600-wide canvas shown in a
        ' 1200-wide picMain gives 600.
        point1.X = point1.X * CSng(picMain.Width / _header.canvasSize.GetPos.X)
        point1.Y = point1.Y * CSng(picMain.Height / _header.canvasSize.GetPos.Y)
        point2.X = point2.X * CSng(picMain.Width / _header.canvasSize.GetPos.X)
        point2.Y = point2.Y * CSng(picMain.Height / _header.canvasSize.GetPos.Y)
        ' Type, sub-type, sequence number, canvas size and endpoints are given to the new figure
        ' before thickness and MakeFigure.
        SetRecvFigureList(editFig, _header.GetObjType, _header.GetObjTypeSub, _header.objSeqment, sz, point1, point2)
        editFig.m_nThick = nThick
        Dim pgNum As Integer

        ' MakeFigure runs before fill, line shape, alpha and color are assigned below.
        editFig.MakeFigure()
        ' Fill type 1 means filled; any other value draws an outline.
        editFig.m_bFillYN = If((figBase.GetFillType = 1), True, False)
        editFig.m_nLineShape = 0
        ' Fill alpha in thousandths maps to 0 to 255. For example, 1000 gives 255 and 500 gives
        ' 128.
        editFig.m_nAlpha = CInt(255 * CSng(figBase.GetFillAlpha) / 1000.0)
        If Not editFig.m_bFillYN Then
            editFig.m_Color = figBase.GetLIneColor
        Else
            editFig.m_Color = figBase.GetFillColor
        End If
        pgNum = _header.pgNum

        Dim usrId As String
        Dim uObjSeq As Object

        usrId = _header.GetUserId
        uObjSeq = _header.objSeqment
        ' The figure is stored under GetPageNumber, while the drawing decisions below use pgNum
        ' taken from the header's pgNum field.
        SetRecvFigureAdd(editFig, _header.GetPageNumber, _header.GetUserId)
        Dim streambmp As Bitmap
        ' Only a shape on the page being shown is drawn right away; shapes for other pages are
        ' only stored.
        If BoardSave.OffSet = pgNum Then
            If m_bStreamConnect AndAlso frmMDI.ClientState = clsConnType.CT_WEBSOCKET_NOTE Then
                'streambmp
                If m_bFirst Then
                    ConsoleWriteLine("First Data skip drawing")
                Else
                    ' When streaming, the figure is drawn onto the sender's own stream bitmap and
                    ' then composited onto the main bitmap.
                    streambmp = GetStreamBmpFromUsrId(usrId)
                    Using gDraw As Graphics = Graphics.FromImage(streambmp)
                        editFig.DrawFigure(gDraw)
                    End Using
                    ' The stream bitmap is composited at the origin and then cleared to
                    ' transparent, so each shape is composited once and not carried into the next.
                    m_GrBmp.DrawImage(streambmp, 0, 0)
                    Using gClear As Graphics = Graphics.FromImage(streambmp)
                        gClear.Clear(Color.Transparent)
                    End Using
                    Me.picMain.Invalidate()
                    If picEditLayer.Visible = True Then
                        picEditLayer.Invalidate()
                    End If
                End If
            Else
                '----------FROM WEBSOCKET---------------------
                If m_bFirst Then
                    ConsoleWriteLine("First Data skip drawing")
                Else
                    ' Without streaming the figure goes straight onto the main bitmap. The picture
                    ' box is invalidated only when no drag is in progress.
                    editFig.DrawFigure(m_GrBmp)
                    If m_bDrag = False Then Me.picMain.Invalidate()
                    If picEditLayer.Visible = True Then
                        picEditLayer.Invalidate()
                    End If
                End If
                '-----------------------------------------
            End If
            ' A snapshot is taken for every current-page shape, including during the first data
            ' load when drawing is skipped.
            SnapShot(False)
        Else
            ' For pages other than the current one, nothing is drawn here; those branches only log
            ' during the first data load.
            Dim LocalBoard As CDrawings = BoardSave.GetWorkSheet(pgNum).GetCurrentDrawings
            If Module_Network.m_bStreamConnect AndAlso frmMDI.ClientState = clsConnType.CT_WEBSOCKET_NOTE Then
                'streambmp
                If m_bFirst Then
                    ConsoleWriteLine("First Data skip drawing")
                End If
                '----------FROM WEBSOCKET---------------------
            Else

                If m_bFirst Then
                    ConsoleWriteLine("First Data skip drawing")
                End If
                '-----------------------------------------
            End If
        End If
    End Sub
#End Region

End Class
